' Stand-in for a member of the missing engine assembly ETS30_100 (addition): the
' export feature class the profile window's "save to a new layer" writes into. It creates a plain
' Z-enabled shapefile; it checks and grants no licence.

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Partial Public Interface _STE_GenFR
    Function PE_CreateExportFClass(ByVal sFullName As String, ByVal sGeomType As String, ByVal lowElev As Double, ByVal highElev As Double, ByVal pApp As ESRI.ArcGIS.Framework.AppRef) As IFeatureClass
End Interface

Partial Public Class STE_GenFRClass
    ''' <summary>A new shapefile at sFullName: Z points ("PointsZ", with a text field
    ''' ETstationField) or Z polylines (any other type string), in the focus map's spatial
    ''' reference. The elevation range is not stored.</summary>
    Public Function PE_CreateExportFClass(ByVal sFullName As String, ByVal sGeomType As String, ByVal lowElev As Double, ByVal highElev As Double, ByVal pApp As ESRI.ArcGIS.Framework.AppRef) As IFeatureClass Implements _STE_GenFR.PE_CreateExportFClass
        Dim sr As ISpatialReference = Nothing
        Dim doc As ESRI.ArcGIS.ArcMapUI.IMxDocument = TryCast(If(pApp Is Nothing, Nothing, pApp.Document), ESRI.ArcGIS.ArcMapUI.IMxDocument)
        If doc IsNot Nothing Then sr = doc.FocusMap.SpatialReference
        Dim extra As New List(Of IField)
        Dim gt As esriGeometryType = esriGeometryType.esriGeometryPolyline
        If sGeomType = "PointsZ" Then
            gt = esriGeometryType.esriGeometryPoint
            extra.Add(AnalysisData.NewField("ETstationField", esriFieldType.esriFieldTypeString))
        End If
        Return AnalysisData.NewFeatureClass(sFullName, gt, True, sr, extra)
    End Function
End Class

Partial Public Interface _STE_GenFR
    Function PE_CreateProfileFClass(ByVal sFullName As String, ByVal sFolderCode As String, ByVal pApp As ESRI.ArcGIS.Framework.AppRef) As IFeatureClass
End Interface

Partial Public Class STE_GenFRClass
    ''' <summary>A new polyline shapefile at sFullName for the profile graphics drawn on the map,
    ''' with a text field GrLayer naming the graphics layer of each line, in the focus map's
    ''' spatial reference. The folder code is not used here.</summary>
    Public Function PE_CreateProfileFClass(ByVal sFullName As String, ByVal sFolderCode As String, ByVal pApp As ESRI.ArcGIS.Framework.AppRef) As IFeatureClass Implements _STE_GenFR.PE_CreateProfileFClass
        Dim sr As ISpatialReference = Nothing
        Dim doc As ESRI.ArcGIS.ArcMapUI.IMxDocument = TryCast(If(pApp Is Nothing, Nothing, pApp.Document), ESRI.ArcGIS.ArcMapUI.IMxDocument)
        If doc IsNot Nothing Then sr = doc.FocusMap.SpatialReference
        Return AnalysisData.NewFeatureClass(sFullName, esriGeometryType.esriGeometryPolyline, False, sr, New List(Of IField) From {AnalysisData.NewField("GrLayer", esriFieldType.esriFieldTypeString)})
    End Function
End Class
