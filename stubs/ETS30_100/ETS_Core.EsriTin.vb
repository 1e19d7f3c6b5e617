' Replacement for the missing core engine assembly ETS30_100: the engine methods of group EsriTin,
' declared with the signatures their GP and dialog callers imply. Each reads the TIN's triangles
' (EngineData.TinTriangles) and runs the job shared with the ET TIN methods (TinData, in
' EngineData.Tins.vb) or its own (TinJobs, in EngineData.EsriTins.vb), writing a shapefile (or an ASCII grid)
' at the path the caller names. An exception becomes Nothing with its text in the message.

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Partial Public Interface _ETS_Core
    Function SlopeFromEsriTin(ByVal pTIN As ITin, ByVal pFolderPath As String, ByVal pClassBreaks As Object, ByVal b As Boolean, ByRef pErrorReturn As String) As IFeatureClass
    Function AspectFromEsriTin(ByVal tin As ITin, ByVal outFeatureCoverName As String, ByRef errorReport As String) As IFeatureClass
    Function EdgesFromEsriTin(ByVal pTin As ITin, ByVal output As String, ByVal bSmooth As Boolean, ByVal EdgeValueStr As String, ByRef errMsg As String) As Object
    Function NodesFromEsriTin(ByVal theTin As ITin, ByVal outLocationBase As String, ByVal boolTest As Boolean, ByRef outName As String) As IFeatureClass
    Function PeaksAndSinksFromEsriTin(ByVal TIN As ITin, ByVal sTempOut As String, ByVal bMaintainCount As Boolean, ByVal bUTF8Encoding As Boolean, ByRef sLogFile As String) As IFeatureClass
    Function InterpolateContoursEsriTin(ByVal pTinInLayer As ITin, ByVal pTriOutputFC As String, ByVal pContourInterval As Object, ByVal pBaseZ As Double, ByVal value1 As Integer, ByVal bCreateSuperelevations As Boolean, ByRef strMapUnit As String, Optional ByVal bForceZ As Boolean = False) As IFeatureClass
    Function VolumeOfEsriTin(ByVal pTin As ITin, ByVal dSurfaceLevel As Double, ByRef dVolumeFill As Double, ByRef dVolumeCut As Double, ByRef dWallArea As Double, ByRef dArea As Double, ByRef sMssg As String) As Boolean
    Function VolumeOfPolygonsEsriTin(ByVal pFeatClass1 As IFeatureClass, ByVal pTin As ITin, ByVal sOutFC As String, ByVal fSrcVal As Double, ByVal sZField As String, ByRef sOutTypeField As String) As IFeatureClass
    Function CutFillEsriTin(ByVal fcInputLayer As IFeatureClass, ByVal tinInput As ITin, ByVal outFeatClass As String, ByVal forceheight As Double, ByVal selDirection As String, ByRef typeOfCut As String) As IFeatureClass
    Function VisibilityEsriTin(ByVal pinTin As ITin, ByVal pInPtsFC As IFeatureClass, ByVal pInTargetFC As IFeatureClass, ByVal outputName As String, ByVal obsFieldName As String, ByVal tarFieldName As String, ByVal outtargP As Boolean, ByVal refractConst As Double, ByVal refractfactor As Double, ByRef srcRef As String) As IFeatureClass
    Function PolygonToMultipatchEsriTin(ByVal pOutputFeat As IFeatureClass, ByVal pInputTin1 As ITin, ByVal strOutputName As String, ByRef ET_Message As String) As IFeatureClass
    Function Polygon3DCharsEsriTin(ByVal pPolygonFC As IFeatureClass, ByVal pTin As ITin, ByVal sOutName As String, ByRef sMessage As String) As IFeatureClass
    Function FeaturesTo3DEsriTin(ByVal pInputFeatureClass As IFeatureClass, ByVal pTin As ITin, ByVal strOutputTin As String, ByVal bolPreserveShape As Boolean, ByRef strOutputMsgs As String) As IFeatureClass
    Function EsriTIN2TIN(ByVal pinTIN As Object, ByVal sOutfc As String, ByVal sclsStr As String, ByVal value1 As Boolean, ByVal True4 As Boolean, ByVal True5 As Boolean, ByVal True6 As Boolean, ByVal azim As Double, ByVal vBound As Double, ByVal True9 As Boolean, ByRef sLight As String) As IFeatureClass
    Function EsriTIN2Raster(ByVal pTin As ITin, ByVal sRasPath As String, ByVal sRasName As String, ByVal sRasterExten As String, ByVal dInCellSize As Double, ByRef sOutRasterExt As String) As IRasterDataset2
End Interface

Partial Public Class ETS_CoreClass

    ''' <summary>Called by ETS_GPSlopeFromEsriTIN.vb.</summary>
    Public Function SlopeFromEsriTin(ByVal pTIN As ITin, ByVal pFolderPath As String, ByVal pClassBreaks As Object, ByVal b As Boolean, ByRef pErrorReturn As String) As IFeatureClass Implements _ETS_Core.SlopeFromEsriTin
        Dim ramp As System.Collections.IEnumerable = TryCast(pClassBreaks, System.Collections.IEnumerable)
        Dim breaks As List(Of Double) = If(ramp Is Nothing, Nothing, ramp.Cast(Of Object)().Select(Function(o) CDbl(o)).OrderBy(Function(v) v).ToList())
        Return EsriJob(Function() TinData.SlopeTriangles(EngineData.TinTriangles(pTIN), pFolderPath, EngineData.SpatialReferenceOf(pTIN), breaks, b), pTIN, pErrorReturn)
    End Function

    ''' <summary>Called by ETS_GPAspectFromESRITIN.vb.</summary>
    Public Function AspectFromEsriTin(ByVal tin As ITin, ByVal outFeatureCoverName As String, ByRef errorReport As String) As IFeatureClass Implements _ETS_Core.AspectFromEsriTin
        Return EsriJob(Function() TinData.AspectTriangles(EngineData.TinTriangles(tin), outFeatureCoverName, EngineData.SpatialReferenceOf(tin)), tin, errorReport)
    End Function

    ''' <summary>Called by ETS_GPEdgesEsriTIN.vb and frmTIN2EdgesNodes.vb: as EdgesFromETTin, bSmooth
    ''' (the dialog's Z check box) gives each shared edge once.</summary>
    Public Function EdgesFromEsriTin(ByVal pTin As ITin, ByVal output As String, ByVal bSmooth As Boolean, ByVal EdgeValueStr As String, ByRef errMsg As String) As Object Implements _ETS_Core.EdgesFromEsriTin
        ' The stand-in's TINs hold no breaklines: every edge is a regular edge, none hard or soft,
        ' so a type naming hard, soft or both edges selects no edge; any other type (none) takes
        ' every edge, each once.
        Dim typed As Boolean = System.Text.RegularExpressions.Regex.IsMatch(If(EdgeValueStr, ""), "hard|soft|both", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Return EsriJob(Function() TinData.EdgeLines(If(typed, New List(Of P3()), EngineData.TinTriangles(pTin)), output, EngineData.SpatialReferenceOf(pTin), bSmooth), pTin, errMsg)
    End Function

    ''' <summary>Called by ETS_GPNodesEsriTIN.vb and frmTIN2EdgesNodes.vb: as NodesFromETTin, boolTest
    ''' (the dialog's Z check box) gives each node once.</summary>
    Public Function NodesFromEsriTin(ByVal theTin As ITin, ByVal outLocationBase As String, ByVal boolTest As Boolean, ByRef outName As String) As IFeatureClass Implements _ETS_Core.NodesFromEsriTin
        Return EsriJob(Function() TinData.NodePoints(EngineData.TinTriangles(theTin), outLocationBase, EngineData.SpatialReferenceOf(theTin), boolTest), theTin, outName)
    End Function

    ''' <summary>Called by ETS_GPPeaksAndSinksEsriTIN.vb.</summary>
    Public Function PeaksAndSinksFromEsriTin(ByVal TIN As ITin, ByVal sTempOut As String, ByVal bMaintainCount As Boolean, ByVal bUTF8Encoding As Boolean, ByRef sLogFile As String) As IFeatureClass Implements _ETS_Core.PeaksAndSinksFromEsriTin
        Return EsriJob(Function() TinData.PeakSinkPoints(EngineData.TinTriangles(TIN), sTempOut, EngineData.SpatialReferenceOf(TIN), bMaintainCount, bUTF8Encoding), TIN, sLogFile)
    End Function

    ''' <summary>Called by ETS_GPContoursFromEsriTIN.vb and frmInterpolateContours.vb: as
    ''' InterpolateContoursETTin, value1 the smoothing passes.</summary>
    Public Function InterpolateContoursEsriTin(ByVal pTinInLayer As ITin, ByVal pTriOutputFC As String, ByVal pContourInterval As Object, ByVal pBaseZ As Double, ByVal value1 As Integer, ByVal bCreateSuperelevations As Boolean, ByRef strMapUnit As String, Optional ByVal bForceZ As Boolean = False) As IFeatureClass Implements _ETS_Core.InterpolateContoursEsriTin
        Return EsriJob(Function() TinData.ContourLines(EngineData.TinTriangles(pTinInLayer), pTriOutputFC, EngineData.SpatialReferenceOf(pTinInLayer), CDbl(pContourInterval), pBaseZ, bCreateSuperelevations, value1, bForceZ), pTinInLayer, strMapUnit)
    End Function

    ''' <summary>Called by ETS_GPVolumeOfEsriTIN.vb.</summary>
    Public Function VolumeOfEsriTin(ByVal pTin As ITin, ByVal dSurfaceLevel As Double, ByRef dVolumeFill As Double, ByRef dVolumeCut As Double, ByRef dWallArea As Double, ByRef dArea As Double, ByRef sMssg As String) As Boolean Implements _ETS_Core.VolumeOfEsriTin
        Return TinJobs.Volume(EngineData.TinTriangles(pTin), dSurfaceLevel, dVolumeFill, dVolumeCut, dWallArea, dArea, sMssg)
    End Function

    ''' <summary>Called by ETS_GPVolumeOfPolygonsEsriTIN.vb.</summary>
    Public Function VolumeOfPolygonsEsriTin(ByVal pFeatClass1 As IFeatureClass, ByVal pTin As ITin, ByVal sOutFC As String, ByVal fSrcVal As Double, ByVal sZField As String, ByRef sOutTypeField As String) As IFeatureClass Implements _ETS_Core.VolumeOfPolygonsEsriTin
        Return EsriJob(Function() TinData.VolumesInPolygons(EngineData.TinTriangles(pTin), pFeatClass1, sOutFC, fSrcVal, sZField, False), pTin, sOutTypeField)
    End Function

    ''' <summary>Called by ETS_GPCutFillEsriTIN.vb.</summary>
    Public Function CutFillEsriTin(ByVal fcInputLayer As IFeatureClass, ByVal tinInput As ITin, ByVal outFeatClass As String, ByVal forceheight As Double, ByVal selDirection As String, ByRef typeOfCut As String) As IFeatureClass Implements _ETS_Core.CutFillEsriTin
        Return EsriJob(Function() TinData.VolumesInPolygons(EngineData.TinTriangles(tinInput), fcInputLayer, outFeatClass, forceheight, selDirection, True), tinInput, typeOfCut)
    End Function

    ''' <summary>Called by ETS_GPVisibilityEsriTIN.vb.</summary>
    Public Function VisibilityEsriTin(ByVal pinTin As ITin, ByVal pInPtsFC As IFeatureClass, ByVal pInTargetFC As IFeatureClass, ByVal outputName As String, ByVal obsFieldName As String, ByVal tarFieldName As String, ByVal outtargP As Boolean, ByVal refractConst As Double, ByVal refractfactor As Double, ByRef srcRef As String) As IFeatureClass Implements _ETS_Core.VisibilityEsriTin
        Return EsriJob(Function() TinData.SightLines(EngineData.TinTriangles(pinTin), pInPtsFC, pInTargetFC, outputName, obsFieldName, tarFieldName, outtargP, refractConst, refractfactor), pinTin, srcRef)
    End Function

    ''' <summary>Called by ETS_GPPolygonToMultipatchEsriTIN.vb.</summary>
    Public Function PolygonToMultipatchEsriTin(ByVal pOutputFeat As IFeatureClass, ByVal pInputTin1 As ITin, ByVal strOutputName As String, ByRef ET_Message As String) As IFeatureClass Implements _ETS_Core.PolygonToMultipatchEsriTin
        Return EsriJob(Function() TinJobs.DrapedMultipatch(EngineData.TinTriangles(pInputTin1), pOutputFeat, strOutputName), pInputTin1, ET_Message)
    End Function

    ''' <summary>Called by ETS_GPPolygon3dCharsEsriTIN.vb and frmMultipatchToFromPolygon.vb.</summary>
    Public Function Polygon3DCharsEsriTin(ByVal pPolygonFC As IFeatureClass, ByVal pTin As ITin, ByVal sOutName As String, ByRef sMessage As String) As IFeatureClass Implements _ETS_Core.Polygon3DCharsEsriTin
        Return EsriJob(Function() TinData.Polygon3DChars(EngineData.TinTriangles(pTin), pPolygonFC, sOutName), pTin, sMessage)
    End Function

    ''' <summary>Called by ETS_GPFeaturesTo3DEsriTIN.vb.</summary>
    Public Function FeaturesTo3DEsriTin(ByVal pInputFeatureClass As IFeatureClass, ByVal pTin As ITin, ByVal strOutputTin As String, ByVal bolPreserveShape As Boolean, ByRef strOutputMsgs As String) As IFeatureClass Implements _ETS_Core.FeaturesTo3DEsriTin
        Return EsriJob(Function() TinData.FeaturesTo3D(EngineData.TinTriangles(pTin), pInputFeatureClass, strOutputTin, bolPreserveShape), pTin, strOutputMsgs)
    End Function

    ''' <summary>Called by ETS_GPEsriTINToPolygonZ.vb.</summary>
    Public Function EsriTIN2TIN(ByVal pinTIN As Object, ByVal sOutfc As String, ByVal sclsStr As String, ByVal value1 As Boolean, ByVal True4 As Boolean, ByVal True5 As Boolean, ByVal True6 As Boolean, ByVal azim As Double, ByVal vBound As Double, ByVal True9 As Boolean, ByRef sLight As String) As IFeatureClass Implements _ETS_Core.EsriTIN2TIN
        Dim tin As ITin = TryCast(pinTIN, ITin)
        Return EsriJob(Function() TinJobs.TrianglesAsPolygons(EngineData.TinTriangles(tin), EngineData.SpatialReferenceOf(tin), sOutfc, value1, True4, True5, True6, azim, vBound, True9), tin, sLight)
    End Function

    ''' <summary>Runs a job on a TIN's triangles: Nothing with the reason in msg when there is no
    ''' TIN or the job fails.</summary>
    Private Shared Function EsriJob(ByVal job As Func(Of IFeatureClass), ByVal tin As ITin, ByRef msg As String) As IFeatureClass
        If tin Is Nothing OrElse tin.IsEmpty Then msg = "no TIN with triangles was given" : Return Nothing
        Try
            Return job()
        Catch ex As Exception
            msg = ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>Called by ETS_GPEsriTINToRaster.vb.</summary>
    Public Function EsriTIN2Raster(ByVal pTin As ITin, ByVal sRasPath As String, ByVal sRasName As String, ByVal sRasterExten As String, ByVal dInCellSize As Double, ByRef sOutRasterExt As String) As IRasterDataset2 Implements _ETS_Core.EsriTIN2Raster
        Dim tris As List(Of P3()) = EngineData.TinTriangles(pTin)
        If tris.Count = 0 Then sOutRasterExt = "the TIN has no triangles" : Return Nothing
        If Not dInCellSize > 0 Then sOutRasterExt = "the cell size must be above 0" : Return Nothing
        Dim e = TinKernels.Extent(tris)
        Dim g As New GridData With {.CellSize = dInCellSize, .XLL = e.XMin, .YLL = e.YMin, .NoData = -9999,
                                    .NCols = Math.Max(1, CInt(Math.Ceiling((e.XMax - e.XMin) / dInCellSize))), .NRows = Math.Max(1, CInt(Math.Ceiling((e.YMax - e.YMin) / dInCellSize))),
                                    .SpatialReference = EngineData.SpatialReferenceOf(pTin)}
        g.Cells = TinKernels.TinToGrid(tris, g.XLL, g.YLL + g.NRows * dInCellSize, dInCellSize, g.NCols, g.NRows, g.NoData)
        Dim file As String = System.IO.Path.Combine(If(sRasPath, ""), sRasName)
        If System.IO.Path.GetExtension(file) = "" AndAlso Not String.IsNullOrEmpty(sRasterExten) Then file &= If(sRasterExten.StartsWith("."), "", ".") & sRasterExten
        g.Write(file)
        sOutRasterExt = file
        Return AsciiGridDataset.Open(file)
    End Function

End Class
