' Replacement for the missing core engine assembly ETS30_100: the engine methods of job group Rasters (JOBS.md),
' declared with the signatures their GP callers imply. Not written yet: each returns Nothing and
' says so in its ByRef message.

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Partial Public Interface _ETS_Core
    Function CreateConstantRaster(ByVal sPath As String, ByVal sFilename As String, ByVal sExtension As String, ByVal ext As IEnvelope, ByVal sref As ISpatialReference, ByVal sDataType As String, ByVal Cellsize As Double, ByVal Nodata As Single, ByRef sCommand As String) As IRasterDataset2
    Function CreateRandomRaster(ByVal Folder As String, ByVal RasterName As String, ByVal Extension As String, ByVal pEnv As IGPEnvelope, ByVal pSpatRef As ISpatialReference, ByVal lngCellSize As Double, ByVal lngNumFeat As Integer, ByVal NumClass As Integer, ByRef UVPict As String) As IRasterDataset2
    Function SlopeRaster(ByVal pInRaster As IRaster, ByVal strFileNameSlopePath As String, ByVal strFileNameSlopeNameShort As String, ByVal strFileNameSlopeName As String, ByVal bAsPercent As Boolean, ByRef strSuffix As String) As IRasterDataset2
    Function AspectRaster(ByVal pInRaster As IRaster, ByVal strDrive As String, ByVal strPath As String, ByVal strRasterName As String, ByRef strPath2 As String) As IRasterDataset2
    Function SmoothRaster(ByVal pFullRaster As IRaster, ByVal sParentName As String, ByVal sOutName As String, ByVal sFolder As String, ByVal sOutStatsType As String, ByRef sPixelDepth As String) As IRasterDataset2
    Function CleanBoundaries(ByVal inrst As IRaster, ByVal eFol As String, ByVal ieFC As String, ByVal pNameRas As String, ByRef outname2 As String) As IRasterDataset2
    Function ClipRasterWithEnvelope(ByVal inputRaster As IRaster, ByVal theClipEnvelope As IEnvelope, ByVal outputWorkspace As String, ByVal outputname As String, ByVal errormessage As String, ByRef messagelevel As String) As IRasterDataset2
    Function ClipRasterWithFeatures(ByVal pRaster As IRaster, ByVal pFeatureClass As IFeatureClass, ByVal sOutWS As Object, ByVal sOutRasterName As String, ByVal arg4 As Object, ByRef sOurRaster As Object) As IRasterDataset2
    Function EraseRasterWithFeatures(ByVal pInRaster As IRaster, ByVal pPolyFC As IFeatureClass, ByVal sOutRasterDatasetNameizedOnly As String, ByVal sOutRasterDatasetPath As String, ByVal sOutRasterDatasetNameOnly As String, ByRef sOutExistingRaster As String) As IRasterDataset2
End Interface

Partial Public Class ETS_CoreClass

    ''' <summary>Called by ETS_GPConstantRaster.vb.</summary>
    Public Function CreateConstantRaster(ByVal sPath As String, ByVal sFilename As String, ByVal sExtension As String, ByVal ext As IEnvelope, ByVal sref As ISpatialReference, ByVal sDataType As String, ByVal Cellsize As Double, ByVal Nodata As Single, ByRef sCommand As String) As IRasterDataset2 Implements _ETS_Core.CreateConstantRaster
        sCommand = ETS_CoreClass.NotWritten("CreateConstantRaster")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPRandomRaster.vb.</summary>
    Public Function CreateRandomRaster(ByVal Folder As String, ByVal RasterName As String, ByVal Extension As String, ByVal pEnv As IGPEnvelope, ByVal pSpatRef As ISpatialReference, ByVal lngCellSize As Double, ByVal lngNumFeat As Integer, ByVal NumClass As Integer, ByRef UVPict As String) As IRasterDataset2 Implements _ETS_Core.CreateRandomRaster
        UVPict = ETS_CoreClass.NotWritten("CreateRandomRaster")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPRasterSlope.vb.</summary>
    Public Function SlopeRaster(ByVal pInRaster As IRaster, ByVal strFileNameSlopePath As String, ByVal strFileNameSlopeNameShort As String, ByVal strFileNameSlopeName As String, ByVal bAsPercent As Boolean, ByRef strSuffix As String) As IRasterDataset2 Implements _ETS_Core.SlopeRaster
        strSuffix = ETS_CoreClass.NotWritten("SlopeRaster")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPRasterAspect.vb.</summary>
    Public Function AspectRaster(ByVal pInRaster As IRaster, ByVal strDrive As String, ByVal strPath As String, ByVal strRasterName As String, ByRef strPath2 As String) As IRasterDataset2 Implements _ETS_Core.AspectRaster
        strPath2 = ETS_CoreClass.NotWritten("AspectRaster")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPSmoothRaster.vb.</summary>
    Public Function SmoothRaster(ByVal pFullRaster As IRaster, ByVal sParentName As String, ByVal sOutName As String, ByVal sFolder As String, ByVal sOutStatsType As String, ByRef sPixelDepth As String) As IRasterDataset2 Implements _ETS_Core.SmoothRaster
        sPixelDepth = ETS_CoreClass.NotWritten("SmoothRaster")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPCleanBoundaries.vb.</summary>
    Public Function CleanBoundaries(ByVal inrst As IRaster, ByVal eFol As String, ByVal ieFC As String, ByVal pNameRas As String, ByRef outname2 As String) As IRasterDataset2 Implements _ETS_Core.CleanBoundaries
        outname2 = ETS_CoreClass.NotWritten("CleanBoundaries")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPClipRasterWithEnvelope.vb.</summary>
    Public Function ClipRasterWithEnvelope(ByVal inputRaster As IRaster, ByVal theClipEnvelope As IEnvelope, ByVal outputWorkspace As String, ByVal outputname As String, ByVal errormessage As String, ByRef messagelevel As String) As IRasterDataset2 Implements _ETS_Core.ClipRasterWithEnvelope
        messagelevel = ETS_CoreClass.NotWritten("ClipRasterWithEnvelope")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPClipRasterWithPolygons.vb.</summary>
    Public Function ClipRasterWithFeatures(ByVal pRaster As IRaster, ByVal pFeatureClass As IFeatureClass, ByVal sOutWS As Object, ByVal sOutRasterName As String, ByVal arg4 As Object, ByRef sOurRaster As Object) As IRasterDataset2 Implements _ETS_Core.ClipRasterWithFeatures
        
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPEraseRasterWithPolygons.vb.</summary>
    Public Function EraseRasterWithFeatures(ByVal pInRaster As IRaster, ByVal pPolyFC As IFeatureClass, ByVal sOutRasterDatasetNameizedOnly As String, ByVal sOutRasterDatasetPath As String, ByVal sOutRasterDatasetNameOnly As String, ByRef sOutExistingRaster As String) As IRasterDataset2 Implements _ETS_Core.EraseRasterWithFeatures
        sOutExistingRaster = ETS_CoreClass.NotWritten("EraseRasterWithFeatures")
        Return Nothing
    End Function

End Class
