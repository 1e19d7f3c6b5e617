' Replacement for the missing core engine assembly ETS30_100: the engine methods of job group ETTin (JOBS.md),
' declared with the signatures their GP callers imply. Not written yet: each returns Nothing and
' says so in its ByRef message.

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Partial Public Interface _ETS_Core
    Function BuildETTin(ByVal inputFeatureLayer As IFeatureClass, ByVal sName As String, ByVal sPath As String, ByRef outString As String) As IFeatureClass
    Function AnalyzeETTin(ByVal tinLayer As IFeatureClass, ByVal sPolygonName As String, ByVal value1 As Boolean, ByVal True3 As Boolean, ByVal True4 As Boolean, ByVal True5 As Boolean, ByVal domAngle As Double, ByVal zenithAngle As Double, ByVal True8 As Boolean, ByRef strResultMsg As String) As IFeatureClass
    Function SlopeFromETTin(ByVal ipFClass As IFeatureClass, ByVal strOutFClass As String, ByVal vClassbreaks As Object, ByVal blnSlopePercent As Boolean, ByRef strPath As String) As IFeatureClass
    Function AspectFromETTin(ByVal fcInTin As IFeatureClass, ByVal outFeatureCoverName As String, ByRef errorReport As String) As IFeatureClass
    Function NodesFromETTin(ByVal pInputFClass As IFeatureClass, ByVal sOutNodesFCLass As String, ByVal bStandAlone As Boolean, ByRef sLogFile As String) As IFeatureClass
    Function PeaksAndSinksFromETTin(ByVal inputFCPoint As IFeatureClass, ByVal outFCName As String, ByVal treatFlatAsAPeak As Boolean, ByVal addXY As Boolean, ByRef message_not_used As String) As IFeatureClass
    Function InterpolateContoursETTin(ByVal InputTIN As IFeatureClass, ByVal strOutputContoursName As String, ByVal dInterval As Double, ByVal dContAttr As Double, ByVal arg4 As Object, ByVal bIndex As Boolean, ByRef strReturnMessage As String) As IFeatureClass
    Function VolumeOfPolygonsETTin(ByVal pFeatureClassBase As IFeatureClass, ByVal pFeatureClassSheet As IFeatureClass, ByVal resultLayer As String, ByVal plVertical As Double, ByVal sHc As String, ByRef sOut As String) As IFeatureClass
    Function VisibilityETTin(ByVal pfcBuffer As IFeatureClass, ByVal pToPointFC As IFeatureClass, ByVal pFromPointFC As IFeatureClass, ByVal lyrOutput As String, ByVal ToBasefieldName As String, ByVal FromBasefieldName As String, ByVal bo1 As Boolean, ByVal ds As Double, ByVal dsFactor As Double, ByRef oname As String) As IFeatureClass
    Function PolygonToMultipatchETTin(ByVal inFeatureClass As IFeatureClass, ByVal surfaceFeatureClass As IFeatureClass, ByVal outPutPath As String, ByRef message2 As String) As IFeatureClass
    Function Polygon3DCharsETTin(ByVal pPolygonFC As IFeatureClass, ByVal pInFeatureClass As IFeatureClass, ByVal strOutTinFC As String, ByRef strMsgBreak As String) As IFeatureClass
End Interface

Partial Public Class ETS_CoreClass

    ''' <summary>Called by ETS_GPBuildTIN.vb.</summary>
    Public Function BuildETTin(ByVal inputFeatureLayer As IFeatureClass, ByVal sName As String, ByVal sPath As String, ByRef outString As String) As IFeatureClass Implements _ETS_Core.BuildETTin
        outString = ETS_CoreClass.NotWritten("BuildETTin")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPAnalyzeTIN.vb.</summary>
    Public Function AnalyzeETTin(ByVal tinLayer As IFeatureClass, ByVal sPolygonName As String, ByVal value1 As Boolean, ByVal True3 As Boolean, ByVal True4 As Boolean, ByVal True5 As Boolean, ByVal domAngle As Double, ByVal zenithAngle As Double, ByVal True8 As Boolean, ByRef strResultMsg As String) As IFeatureClass Implements _ETS_Core.AnalyzeETTin
        strResultMsg = ETS_CoreClass.NotWritten("AnalyzeETTin")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPSlopeFromPolygonZTIN.vb.</summary>
    Public Function SlopeFromETTin(ByVal ipFClass As IFeatureClass, ByVal strOutFClass As String, ByVal vClassbreaks As Object, ByVal blnSlopePercent As Boolean, ByRef strPath As String) As IFeatureClass Implements _ETS_Core.SlopeFromETTin
        strPath = ETS_CoreClass.NotWritten("SlopeFromETTin")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPAspectFromPolygonZTIN.vb.</summary>
    Public Function AspectFromETTin(ByVal fcInTin As IFeatureClass, ByVal outFeatureCoverName As String, ByRef errorReport As String) As IFeatureClass Implements _ETS_Core.AspectFromETTin
        errorReport = ETS_CoreClass.NotWritten("AspectFromETTin")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPNodesPolygonZTIN.vb.</summary>
    Public Function NodesFromETTin(ByVal pInputFClass As IFeatureClass, ByVal sOutNodesFCLass As String, ByVal bStandAlone As Boolean, ByRef sLogFile As String) As IFeatureClass Implements _ETS_Core.NodesFromETTin
        sLogFile = ETS_CoreClass.NotWritten("NodesFromETTin")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPPeaksAndSinksPolygonZTIN.vb.</summary>
    Public Function PeaksAndSinksFromETTin(ByVal inputFCPoint As IFeatureClass, ByVal outFCName As String, ByVal treatFlatAsAPeak As Boolean, ByVal addXY As Boolean, ByRef message_not_used As String) As IFeatureClass Implements _ETS_Core.PeaksAndSinksFromETTin
        message_not_used = ETS_CoreClass.NotWritten("PeaksAndSinksFromETTin")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPContoursFromPolygonZTIN.vb.</summary>
    Public Function InterpolateContoursETTin(ByVal InputTIN As IFeatureClass, ByVal strOutputContoursName As String, ByVal dInterval As Double, ByVal dContAttr As Double, ByVal arg4 As Object, ByVal bIndex As Boolean, ByRef strReturnMessage As String) As IFeatureClass Implements _ETS_Core.InterpolateContoursETTin
        strReturnMessage = ETS_CoreClass.NotWritten("InterpolateContoursETTin")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPVolumeOfPolygonsPolygonZTIN.vb.</summary>
    Public Function VolumeOfPolygonsETTin(ByVal pFeatureClassBase As IFeatureClass, ByVal pFeatureClassSheet As IFeatureClass, ByVal resultLayer As String, ByVal plVertical As Double, ByVal sHc As String, ByRef sOut As String) As IFeatureClass Implements _ETS_Core.VolumeOfPolygonsETTin
        sOut = ETS_CoreClass.NotWritten("VolumeOfPolygonsETTin")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPVisibilityPolygonZTIN.vb.</summary>
    Public Function VisibilityETTin(ByVal pfcBuffer As IFeatureClass, ByVal pToPointFC As IFeatureClass, ByVal pFromPointFC As IFeatureClass, ByVal lyrOutput As String, ByVal ToBasefieldName As String, ByVal FromBasefieldName As String, ByVal bo1 As Boolean, ByVal ds As Double, ByVal dsFactor As Double, ByRef oname As String) As IFeatureClass Implements _ETS_Core.VisibilityETTin
        oname = ETS_CoreClass.NotWritten("VisibilityETTin")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPPolygonToMultipatchPolygonZTIN.vb.</summary>
    Public Function PolygonToMultipatchETTin(ByVal inFeatureClass As IFeatureClass, ByVal surfaceFeatureClass As IFeatureClass, ByVal outPutPath As String, ByRef message2 As String) As IFeatureClass Implements _ETS_Core.PolygonToMultipatchETTin
        message2 = ETS_CoreClass.NotWritten("PolygonToMultipatchETTin")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPPolygon3dCharsPolygonZTIN.vb.</summary>
    Public Function Polygon3DCharsETTin(ByVal pPolygonFC As IFeatureClass, ByVal pInFeatureClass As IFeatureClass, ByVal strOutTinFC As String, ByRef strMsgBreak As String) As IFeatureClass Implements _ETS_Core.Polygon3DCharsETTin
        strMsgBreak = ETS_CoreClass.NotWritten("Polygon3DCharsETTin")
        Return Nothing
    End Function

End Class
