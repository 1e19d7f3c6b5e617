' Replacement for the missing core engine assembly ETS30_100: the engine methods of job group EsriTin (JOBS.md),
' declared with the signatures their GP callers imply. Not written yet: each returns Nothing and
' says so in its ByRef message.

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Partial Public Interface _ETS_Core
    Function SlopeFromEsriTin(ByVal pTIN As ITin, ByVal pFolderPath As String, ByVal pClassBreaks As Object, ByVal b As Boolean, ByRef pErrorReturn As String) As IFeatureClass
    Function AspectFromEsriTin(ByVal tin As ITin, ByVal outFeatureCoverName As String, ByRef errorReport As String) As IFeatureClass
    Function EdgesFromEsriTin(ByVal pTin As ITin, ByVal output As String, ByVal bSmooth As Boolean, ByVal EdgeValueStr As String, ByRef errMsg As String) As Object
    Function NodesFromEsriTin(ByVal theTin As ITin, ByVal outLocationBase As String, ByVal boolTest As Boolean, ByRef outName As String) As IFeatureClass
    Function PeaksAndSinksFromEsriTin(ByVal TIN As ITin, ByVal sTempOut As String, ByVal bMaintainCount As Boolean, ByVal bUTF8Encoding As Boolean, ByRef sLogFile As String) As IFeatureClass
    Function InterpolateContoursEsriTin(ByVal pTinInLayer As ITin, ByVal pTriOutputFC As String, ByVal pContourInterval As Object, ByVal pBaseZ As Double, ByVal value1 As Integer, ByVal bCreateSuperelevations As Boolean, ByRef strMapUnit As String) As IFeatureClass
    Function VolumeOfEsriTin(ByVal pTin As ITin, ByVal dSurfaceLevel As Double, ByVal dVolumeFill As Double, ByVal dVolumeCut As Double, ByVal dWallArea As Double, ByVal dArea As Double, ByRef sMssg As String) As Boolean
    Function VolumeOfPolygonsEsriTin(ByVal pFeatClass1 As IFeatureClass, ByVal pTin As ITin, ByVal sOutFC As String, ByVal fSrcVal As Double, ByVal sZField As String, ByRef sOutTypeField As String) As IFeatureClass
    Function CutFillEsriTin(ByVal fcInputLayer As IFeatureClass, ByVal tinInput As ITin, ByVal outFeatClass As String, ByVal forceheight As Double, ByVal selDirection As String, ByRef typeOfCut As String) As IFeatureClass
    Function VisibilityEsriTin(ByVal pinTin As ITin, ByVal pInPtsFC As IFeatureClass, ByVal pInTargetFC As IFeatureClass, ByVal outputName As String, ByVal obsFieldName As String, ByVal tarFieldName As String, ByVal outtargP As Boolean, ByVal refractConst As Double, ByVal refractfactor As Double, ByRef srcRef As String) As IFeatureClass
    Function PolygonToMultipatchEsriTin(ByVal pOutputFeat As IFeatureClass, ByVal pInputTin1 As ITin, ByVal strOutputName As String, ByRef ET_Message As String) As IFeatureClass
    Function FeaturesTo3DEsriTin(ByVal pInputFeatureClass As IFeatureClass, ByVal pTin As ITin, ByVal strOutputTin As String, ByVal bolPreserveShape As Boolean, ByRef strOutputMsgs As String) As IFeatureClass
    Function EsriTIN2TIN(ByVal pinTIN As Object, ByVal sOutfc As String, ByVal sclsStr As String, ByVal value1 As Boolean, ByVal True4 As Boolean, ByVal True5 As Boolean, ByVal True6 As Boolean, ByVal azim As Double, ByVal vBound As Double, ByVal True9 As Boolean, ByRef sLight As String) As IFeatureClass
    Function EsriTIN2Raster(ByVal pTin As ITin, ByVal sRasPath As String, ByVal sRasName As String, ByVal sRasterExten As String, ByVal dInCellSize As Double, ByRef sOutRasterExt As String) As IRasterDataset2
End Interface

Partial Public Class ETS_CoreClass

    ''' <summary>Called by ETS_GPSlopeFromEsriTIN.vb.</summary>
    Public Function SlopeFromEsriTin(ByVal pTIN As ITin, ByVal pFolderPath As String, ByVal pClassBreaks As Object, ByVal b As Boolean, ByRef pErrorReturn As String) As IFeatureClass Implements _ETS_Core.SlopeFromEsriTin
        pErrorReturn = ETS_CoreClass.NotWritten("SlopeFromEsriTin")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPAspectFromESRITIN.vb.</summary>
    Public Function AspectFromEsriTin(ByVal tin As ITin, ByVal outFeatureCoverName As String, ByRef errorReport As String) As IFeatureClass Implements _ETS_Core.AspectFromEsriTin
        errorReport = ETS_CoreClass.NotWritten("AspectFromEsriTin")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPEdgesEsriTIN.vb.</summary>
    Public Function EdgesFromEsriTin(ByVal pTin As ITin, ByVal output As String, ByVal bSmooth As Boolean, ByVal EdgeValueStr As String, ByRef errMsg As String) As Object Implements _ETS_Core.EdgesFromEsriTin
        errMsg = ETS_CoreClass.NotWritten("EdgesFromEsriTin")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPNodesEsriTIN.vb.</summary>
    Public Function NodesFromEsriTin(ByVal theTin As ITin, ByVal outLocationBase As String, ByVal boolTest As Boolean, ByRef outName As String) As IFeatureClass Implements _ETS_Core.NodesFromEsriTin
        outName = ETS_CoreClass.NotWritten("NodesFromEsriTin")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPPeaksAndSinksEsriTIN.vb.</summary>
    Public Function PeaksAndSinksFromEsriTin(ByVal TIN As ITin, ByVal sTempOut As String, ByVal bMaintainCount As Boolean, ByVal bUTF8Encoding As Boolean, ByRef sLogFile As String) As IFeatureClass Implements _ETS_Core.PeaksAndSinksFromEsriTin
        sLogFile = ETS_CoreClass.NotWritten("PeaksAndSinksFromEsriTin")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPContoursFromEsriTIN.vb.</summary>
    Public Function InterpolateContoursEsriTin(ByVal pTinInLayer As ITin, ByVal pTriOutputFC As String, ByVal pContourInterval As Object, ByVal pBaseZ As Double, ByVal value1 As Integer, ByVal bCreateSuperelevations As Boolean, ByRef strMapUnit As String) As IFeatureClass Implements _ETS_Core.InterpolateContoursEsriTin
        strMapUnit = ETS_CoreClass.NotWritten("InterpolateContoursEsriTin")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPVolumeOfEsriTIN.vb.</summary>
    Public Function VolumeOfEsriTin(ByVal pTin As ITin, ByVal dSurfaceLevel As Double, ByVal dVolumeFill As Double, ByVal dVolumeCut As Double, ByVal dWallArea As Double, ByVal dArea As Double, ByRef sMssg As String) As Boolean Implements _ETS_Core.VolumeOfEsriTin
        sMssg = ETS_CoreClass.NotWritten("VolumeOfEsriTin")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPVolumeOfPolygonsEsriTIN.vb.</summary>
    Public Function VolumeOfPolygonsEsriTin(ByVal pFeatClass1 As IFeatureClass, ByVal pTin As ITin, ByVal sOutFC As String, ByVal fSrcVal As Double, ByVal sZField As String, ByRef sOutTypeField As String) As IFeatureClass Implements _ETS_Core.VolumeOfPolygonsEsriTin
        sOutTypeField = ETS_CoreClass.NotWritten("VolumeOfPolygonsEsriTin")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPCutFillEsriTIN.vb.</summary>
    Public Function CutFillEsriTin(ByVal fcInputLayer As IFeatureClass, ByVal tinInput As ITin, ByVal outFeatClass As String, ByVal forceheight As Double, ByVal selDirection As String, ByRef typeOfCut As String) As IFeatureClass Implements _ETS_Core.CutFillEsriTin
        typeOfCut = ETS_CoreClass.NotWritten("CutFillEsriTin")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPVisibilityEsriTIN.vb.</summary>
    Public Function VisibilityEsriTin(ByVal pinTin As ITin, ByVal pInPtsFC As IFeatureClass, ByVal pInTargetFC As IFeatureClass, ByVal outputName As String, ByVal obsFieldName As String, ByVal tarFieldName As String, ByVal outtargP As Boolean, ByVal refractConst As Double, ByVal refractfactor As Double, ByRef srcRef As String) As IFeatureClass Implements _ETS_Core.VisibilityEsriTin
        srcRef = ETS_CoreClass.NotWritten("VisibilityEsriTin")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPPolygonToMultipatchEsriTIN.vb.</summary>
    Public Function PolygonToMultipatchEsriTin(ByVal pOutputFeat As IFeatureClass, ByVal pInputTin1 As ITin, ByVal strOutputName As String, ByRef ET_Message As String) As IFeatureClass Implements _ETS_Core.PolygonToMultipatchEsriTin
        ET_Message = ETS_CoreClass.NotWritten("PolygonToMultipatchEsriTin")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPFeaturesTo3DEsriTIN.vb.</summary>
    Public Function FeaturesTo3DEsriTin(ByVal pInputFeatureClass As IFeatureClass, ByVal pTin As ITin, ByVal strOutputTin As String, ByVal bolPreserveShape As Boolean, ByRef strOutputMsgs As String) As IFeatureClass Implements _ETS_Core.FeaturesTo3DEsriTin
        strOutputMsgs = ETS_CoreClass.NotWritten("FeaturesTo3DEsriTin")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPEsriTINToPolygonZ.vb.</summary>
    Public Function EsriTIN2TIN(ByVal pinTIN As Object, ByVal sOutfc As String, ByVal sclsStr As String, ByVal value1 As Boolean, ByVal True4 As Boolean, ByVal True5 As Boolean, ByVal True6 As Boolean, ByVal azim As Double, ByVal vBound As Double, ByVal True9 As Boolean, ByRef sLight As String) As IFeatureClass Implements _ETS_Core.EsriTIN2TIN
        sLight = ETS_CoreClass.NotWritten("EsriTIN2TIN")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPEsriTINToRaster.vb.</summary>
    Public Function EsriTIN2Raster(ByVal pTin As ITin, ByVal sRasPath As String, ByVal sRasName As String, ByVal sRasterExten As String, ByVal dInCellSize As Double, ByRef sOutRasterExt As String) As IRasterDataset2 Implements _ETS_Core.EsriTIN2Raster
        sOutRasterExt = ETS_CoreClass.NotWritten("EsriTIN2Raster")
        Return Nothing
    End Function

End Class
