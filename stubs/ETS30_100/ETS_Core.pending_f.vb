' Temporary (helper F): the declaration of a raster engine method that frmInterpolateContours
' calls, owned by the raster-analysis group (ETS_Core.Analysis.vb); the lead reconciles it at merge.

Imports ESRI.ArcGIS.Geodatabase

Partial Public Interface _ETS_Core
    Function InterpolateContoursRaster(ByVal pRaster As IRaster, ByVal strOutputContours As String, ByVal dInterval As Double, ByVal dBase As Double, ByVal tolerance As Object, ByVal bSmooth As Boolean, ByRef strMsg As String) As IFeatureClass
End Interface

Partial Public Class ETS_CoreClass
    Public Function InterpolateContoursRaster(ByVal pRaster As IRaster, ByVal strOutputContours As String, ByVal dInterval As Double, ByVal dBase As Double, ByVal tolerance As Object, ByVal bSmooth As Boolean, ByRef strMsg As String) As IFeatureClass Implements _ETS_Core.InterpolateContoursRaster
        strMsg = ETS_CoreClass.NotWritten("InterpolateContoursRaster")
        Return Nothing
    End Function
End Class
