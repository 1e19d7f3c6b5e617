' Replacement for the missing core engine assembly ETS30_100: the engine methods of group Rasters,
' declared with the signatures their GP tools and dialogs imply. Each reads the input raster (an
' ASCII grid of the stand-in) into a KGrid, runs its kernel (Kernels/RasterKernelsSurface.vb) and
' writes the result as an ASCII grid at folder\name as the caller names it; Nothing with the reason
' in the ByRef message when it cannot.

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Partial Public Interface _ETS_Core
    Function CreateConstantRaster(ByVal sPath As String, ByVal sFilename As String, ByVal sExtension As String, ByVal ext As IEnvelope, ByVal sref As ISpatialReference, ByVal sDataType As String, ByVal Cellsize As Double, ByVal ConstantValue As Single, ByRef sCommand As String) As IRasterDataset2
    Function CreateRandomRaster(ByVal Folder As String, ByVal RasterName As String, ByVal Extension As String, ByVal pEnv As Object, ByVal pSpatRef As ISpatialReference, ByVal lngCellSize As Double, ByVal lngNumFeat As Integer, ByVal NumClass As Integer, ByRef UVPict As String) As IRasterDataset2
    Function SlopeRaster(ByVal pInRaster As IRaster, ByVal strFileNameSlopePath As String, ByVal strFileNameSlopeNameShort As String, ByVal strFileNameSlopeName As String, ByVal bAsPercent As Boolean, ByRef strSuffix As String) As IRasterDataset2
    Function AspectRaster(ByVal pInRaster As IRaster, ByVal strDrive As String, ByVal strPath As String, ByVal strRasterName As String, ByRef strPath2 As String) As IRasterDataset2
    Function HillshadeRaster(ByVal pInRaster As IRaster, ByVal sFolder As String, ByVal sName As String, ByVal sFormat As String, ByVal dAzimuth As Double, ByVal dAltitude As Double, ByRef sMessage As String) As IRasterDataset2
    Function SmoothRaster(ByVal pFullRaster As IRaster, ByVal sParentName As String, ByVal sOutName As String, ByVal sFolder As String, ByVal sOutStatsType As String, ByRef sPixelDepth As String) As IRasterDataset2
    Function CleanBoundaries(ByVal inrst As IRaster, ByVal eFol As String, ByVal ieFC As String, ByVal pNameRas As String, ByRef outname2 As String) As IRasterDataset2
    Function ClipRasterWithEnvelope(ByVal inputRaster As IRaster, ByVal theClipEnvelope As IEnvelope, ByVal outputWorkspace As String, ByVal outputname As String, ByVal errormessage As String, ByRef messagelevel As String) As IRasterDataset2
    Function ClipRasterWithFeatures(ByVal pRaster As IRaster, ByVal pFeatureClass As IFeatureClass, ByVal sOutWS As Object, ByVal sOutRasterName As String, ByVal arg4 As Object, ByRef sOurRaster As Object) As IRasterDataset2
    Function EraseRasterWithFeatures(ByVal pInRaster As IRaster, ByVal pPolyFC As IFeatureClass, ByVal sOutRasterDatasetNameizedOnly As String, ByVal sOutRasterDatasetPath As String, ByVal sOutRasterDatasetNameOnly As String, ByRef sOutExistingRaster As String) As IRasterDataset2
End Interface

Partial Public Class ETS_CoreClass

    ''' <summary>ETS_GPConstantRaster, frmETG_ConstantRandom (constant): every cell of the extent
    ''' (cell size Cellsize) the constant; sDataType INTEGER gives whole numbers, else floats.
    ''' NoData is -9999 (-9998 when that is the constant).</summary>
    Public Function CreateConstantRaster(ByVal sPath As String, ByVal sFilename As String, ByVal sExtension As String, ByVal ext As IEnvelope, ByVal sref As ISpatialReference, ByVal sDataType As String, ByVal Cellsize As Double, ByVal ConstantValue As Single, ByRef sCommand As String) As IRasterDataset2 Implements _ETS_Core.CreateConstantRaster
        Try
            If ext Is Nothing OrElse ext.IsEmpty Then sCommand = ": no output extent" : Return Nothing
            If Cellsize <= 0 Then sCommand = ": the cell size must be greater than 0" : Return Nothing
            Dim whole As Boolean = UCase(sDataType).StartsWith("INT")
            Dim v As Double = If(whole, Math.Round(CDbl(ConstantValue)), CDbl(ConstantValue))
            Dim g As KGrid = KGrid.ForExtent(ext.XMin, ext.YMin, ext.XMax, ext.YMax, Cellsize, If(v = -9999, -9998, -9999))
            Return RasterData.WriteGrid(RasterKernelsSurface.ConstantGrid(g, v), sPath, sFilename, whole, sref)
        Catch ex As Exception
            sCommand = ": " & ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>ETS_GPRandomRaster (pEnv an IGPEnvelope): a surface of 1..lngNumFeat random hills no
    ''' higher than NumClass. frmETG_ConstantRandom (random, pEnv an IEnvelope): whole numbers drawn
    ''' uniformly from lngNumFeat (minimum) to NumClass (maximum).</summary>
    Public Function CreateRandomRaster(ByVal Folder As String, ByVal RasterName As String, ByVal Extension As String, ByVal pEnv As Object, ByVal pSpatRef As ISpatialReference, ByVal lngCellSize As Double, ByVal lngNumFeat As Integer, ByVal NumClass As Integer, ByRef UVPict As String) As IRasterDataset2 Implements _ETS_Core.CreateRandomRaster
        Try
            Dim hills As Boolean = TypeOf pEnv Is IGPEnvelope
            Dim ext As IEnvelope = If(hills, CType(pEnv, IGPEnvelope).Extent, TryCast(pEnv, IEnvelope))
            If ext Is Nothing OrElse ext.IsEmpty Then UVPict = ": no output extent" : Return Nothing
            If lngCellSize <= 0 Then UVPict = ": the cell size must be greater than 0" : Return Nothing
            Dim g As KGrid = KGrid.ForExtent(ext.XMin, ext.YMin, ext.XMax, ext.YMax, lngCellSize, -9999)
            Dim rnd As New Random()
            If hills Then
                If lngNumFeat < 1 OrElse NumClass <= 0 Then UVPict = ": the number of hills and the height must be greater than 0" : Return Nothing
                Return RasterData.WriteGrid(RasterKernelsSurface.RandomHillsGrid(g, lngNumFeat, NumClass, rnd), Folder, RasterName, False, pSpatRef)
            End If
            If lngNumFeat > NumClass Then UVPict = ": the minimum is greater than the maximum" : Return Nothing
            Return RasterData.WriteGrid(RasterKernelsSurface.RandomUniformGrid(g, lngNumFeat, NumClass, True, rnd), Folder, RasterName, True, pSpatRef)
        Catch ex As Exception
            UVPict = ": " & ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>Runs a kernel on the input raster and writes its result at folder\name.</summary>
    Private Shared Function RasterToRaster(ByVal r As IRaster, ByVal folder As String, ByVal name As String, ByVal whole As Boolean,
                                           ByVal kernel As Func(Of KGrid, KGrid), ByRef msg As String) As IRasterDataset2
        Try
            Dim g As KGrid = AnalysisData.GridOfRaster(r)
            If g Is Nothing Then msg = ": no input raster" : Return Nothing
            Dim o As KGrid = kernel(g)
            If o Is Nothing Then msg = ": no cell of the input is left" : Return Nothing
            Return RasterData.WriteGrid(o, folder, name, whole, EngineData.SpatialReferenceOf(r))
        Catch ex As Exception
            msg = ": " & ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>ETS_GPRasterSlope, frmETG_SlopeAspectHill: slope in degrees, or percent rise when bAsPercent.</summary>
    Public Function SlopeRaster(ByVal pInRaster As IRaster, ByVal strFileNameSlopePath As String, ByVal strFileNameSlopeNameShort As String, ByVal strFileNameSlopeName As String, ByVal bAsPercent As Boolean, ByRef strSuffix As String) As IRasterDataset2 Implements _ETS_Core.SlopeRaster
        Return RasterToRaster(pInRaster, strFileNameSlopePath, strFileNameSlopeNameShort, False, Function(g) RasterKernelsSurface.SlopeGrid(g, bAsPercent), strSuffix)
    End Function

    ''' <summary>ETS_GPRasterAspect, frmETG_SlopeAspectHill: aspect clockwise from north, flat cells -1.</summary>
    Public Function AspectRaster(ByVal pInRaster As IRaster, ByVal strDrive As String, ByVal strPath As String, ByVal strRasterName As String, ByRef strPath2 As String) As IRasterDataset2 Implements _ETS_Core.AspectRaster
        Return RasterToRaster(pInRaster, strDrive, strPath, False, Function(g) RasterKernelsSurface.AspectGrid(g), strPath2)
    End Function

    ''' <summary>ETS_GPRasterHillshade, frmETG_SlopeAspectHill: illumination 0..255 from a light at
    ''' dAzimuth (clockwise from north) and dAltitude (degrees above the horizon).</summary>
    Public Function HillshadeRaster(ByVal pInRaster As IRaster, ByVal sFolder As String, ByVal sName As String, ByVal sFormat As String, ByVal dAzimuth As Double, ByVal dAltitude As Double, ByRef sMessage As String) As IRasterDataset2 Implements _ETS_Core.HillshadeRaster
        Return RasterToRaster(pInRaster, sFolder, sName, True, Function(g) RasterKernelsSurface.HillshadeGrid(g, dAzimuth, dAltitude), sMessage)
    End Function

    ''' <summary>ETS_GPSmoothRaster, frmETG_Smooth: mean of each cell's neighbourhood, 5 x 5 when
    ''' sOutStatsType names a 5 x 5 window, else 3 x 3.</summary>
    Public Function SmoothRaster(ByVal pFullRaster As IRaster, ByVal sParentName As String, ByVal sOutName As String, ByVal sFolder As String, ByVal sOutStatsType As String, ByRef sPixelDepth As String) As IRasterDataset2 Implements _ETS_Core.SmoothRaster
        Dim size As Integer = If(UCase(If(sOutStatsType, "")).Replace(" ", "").Contains("5X5"), 5, 3)
        Return RasterToRaster(pFullRaster, sParentName, sOutName, False, Function(g) RasterKernelsSurface.SmoothGrid(g, size), sPixelDepth)
    End Function

    ''' <summary>ETS_GPCleanBoundaries, frmETG_Smooth (generalise): zone edges smoothed by expanding
    ''' and shrinking the zones; the cells stay whole numbers when the input's are.</summary>
    Public Function CleanBoundaries(ByVal inrst As IRaster, ByVal eFol As String, ByVal ieFC As String, ByVal pNameRas As String, ByRef outname2 As String) As IRasterDataset2 Implements _ETS_Core.CleanBoundaries
        Return RasterToRaster(inrst, eFol, ieFC, RasterData.IsWhole(inrst), Function(g) RasterKernelsSurface.BoundaryCleanGrid(g), outname2)
    End Function

    ''' <summary>ETS_GPClipRasterWithEnvelope, frmETG_ClipRasterEnvelope: the cells overlapping the envelope.</summary>
    Public Function ClipRasterWithEnvelope(ByVal inputRaster As IRaster, ByVal theClipEnvelope As IEnvelope, ByVal outputWorkspace As String, ByVal outputname As String, ByVal errormessage As String, ByRef messagelevel As String) As IRasterDataset2 Implements _ETS_Core.ClipRasterWithEnvelope
        If theClipEnvelope Is Nothing OrElse theClipEnvelope.IsEmpty Then messagelevel = ": no clip envelope" : Return Nothing
        Return RasterToRaster(inputRaster, outputWorkspace, outputname, RasterData.IsWhole(inputRaster),
                              Function(g) RasterKernelsSurface.ClipToEnvelope(g, theClipEnvelope.XMin, theClipEnvelope.YMin, theClipEnvelope.XMax, theClipEnvelope.YMax), messagelevel)
    End Function

    ''' <summary>ETS_GPClipRasterWithPolygons, frmETG_ClipEraseRaster (clip): the cells whose centre
    ''' is inside a polygon, cut down to the polygons' envelope.</summary>
    Public Function ClipRasterWithFeatures(ByVal pRaster As IRaster, ByVal pFeatureClass As IFeatureClass, ByVal sOutWS As Object, ByVal sOutRasterName As String, ByVal arg4 As Object, ByRef sOurRaster As Object) As IRasterDataset2 Implements _ETS_Core.ClipRasterWithFeatures
        Dim msg As String = String.Empty
        Dim res As IRasterDataset2 = MaskRaster(pRaster, pFeatureClass, CStr(sOutWS), sOutRasterName, True, msg)
        If res Is Nothing Then sOurRaster = msg
        Return res
    End Function

    ''' <summary>ETS_GPEraseRasterWithPolygons, frmETG_ClipEraseRaster (erase): the cells whose centre
    ''' is inside a polygon become NoData.</summary>
    Public Function EraseRasterWithFeatures(ByVal pInRaster As IRaster, ByVal pPolyFC As IFeatureClass, ByVal sOutRasterDatasetNameizedOnly As String, ByVal sOutRasterDatasetPath As String, ByVal sOutRasterDatasetNameOnly As String, ByRef sOutExistingRaster As String) As IRasterDataset2 Implements _ETS_Core.EraseRasterWithFeatures
        Return MaskRaster(pInRaster, pPolyFC, sOutRasterDatasetNameizedOnly, sOutRasterDatasetPath, False, sOutExistingRaster)
    End Function

    Private Shared Function MaskRaster(ByVal r As IRaster, ByVal fc As IFeatureClass, ByVal folder As String, ByVal name As String,
                                       ByVal keepInside As Boolean, ByRef msg As String) As IRasterDataset2
        If fc Is Nothing Then msg = ": no polygon feature class" : Return Nothing
        Dim polys As List(Of KShape) = RasterData.PolygonsOf(fc)
        If polys.Count = 0 Then msg = ": the feature class holds no polygon" : Return Nothing
        Return RasterToRaster(r, folder, name, RasterData.IsWhole(r), Function(g) RasterKernelsSurface.MaskWithPolygons(g, polys, keepInside), msg)
    End Function

End Class
