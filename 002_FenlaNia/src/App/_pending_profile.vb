' TEMPORARY (profile branch): minimal versions of App members that other helpers own (the app helper
' brings LayerFinder in) and that the profile window needs before those land. Only the members the
' profile files call. The lead replaces every piece with the owners' versions at merge, then deletes
' this file.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry

Namespace Global.App

    Public Module ProfileLayerConstants_Pending
        Public Const gETPointType As String = "Raster"
        Public Const gETBreakDelineateType As String = "Tin"
        Public Const gETISurfaceType As String = "Surface"
        Public Const gETTINBREAKAREA As String = "TinBreakArea"
    End Module

    Partial Module LayerFinder
        ''' <summary>Names of the raster and TIN layers of the focus map, then of its PolygonZ TIN
        ''' layers (polygon feature layers with Z); Nothing for an empty map.</summary>
        Public Function ET_GfenlaNiaLayers(ByVal pTyp As String, Optional ByVal bVis As Boolean = False, Optional ByVal lInvalidCount As Integer = 0) As Collection
            Dim pMap As IMap = CType(FenlaNia.ETHelperFunctions.m_App.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap
            If pMap.LayerCount = 0 Then Return Nothing
            Dim c As New Collection
            For pass As Integer = 0 To 1
                For i As Integer = 0 To pMap.LayerCount - 1
                    Dim l As ILayer = pMap.Layer(i)
                    If bVis AndAlso Not l.Visible Then Continue For
                    Dim take As Boolean
                    If pass = 0 Then
                        take = TypeOf l Is IRasterLayer OrElse TypeOf l Is ITinLayer
                    Else
                        Dim fl As IFeatureLayer = TryCast(l, IFeatureLayer)
                        take = pTyp = gETISurfaceType AndAlso fl IsNot Nothing AndAlso fl.FeatureClass IsNot Nothing AndAlso fl.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon AndAlso CType(fl.FeatureClass.Fields.Field(fl.FeatureClass.FindField(fl.FeatureClass.ShapeFieldName)).GeometryDef.HasZ, Boolean)
                    End If
                    If take AndAlso Not c.Contains(l.Name) Then c.Add(l.Name, l.Name)
                Next
            Next
            Return c
        End Function

        ''' <summary>Names of the focus map's feature layers whose shape type's name holds pTyp.</summary>
        Public Function ET_GetFeatureLayers(ByRef pTyp As String, Optional ByVal bVis As Boolean = False) As Collection
            Dim pMap As IMap = CType(FenlaNia.ETHelperFunctions.m_App.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap
            Dim c As New Collection
            For i As Integer = 0 To pMap.LayerCount - 1
                Dim fl As IFeatureLayer = TryCast(pMap.Layer(i), IFeatureLayer)
                If fl Is Nothing OrElse fl.FeatureClass Is Nothing Then Continue For
                If bVis AndAlso Not fl.Visible Then Continue For
                If Not c.Contains(fl.Name) Then c.Add(fl.Name, fl.Name)
            Next
            Return c
        End Function
    End Module

End Namespace

' TEMPORARY (profile branch): its own profile window and map-drawing helpers, while their files are
' not in the build yet; dropped as they come in.
Partial Public Class frmETS_Profile
    Inherits System.Windows.Forms.Form
    Public ReadOnly Property pPolyline As ESRI.ArcGIS.Geometry.IPolyline
    Public Sub newProfile(ByVal pPolyline As ESRI.ArcGIS.Geometry.IPolyline)
    End Sub
End Class

Namespace Global.App
    Module GraphicElementHelpers
        Public Sub ShowStationOnMap(ByVal pPolyline As Object, ByVal station As Double, ByVal mode As String)
        End Sub
        Public Sub ETS_DeleteGraphicElements(ByVal sName As String, ByVal bMap As Boolean, ByVal bAll As Boolean)
        End Sub
        Public Sub ETS_DrawPolyline(ByVal pPl As ESRI.ArcGIS.Geometry.IPolyline, ByVal bMap As Boolean, ByVal sName As String, ByVal lColor As Integer, ByVal dWidth As Double, ByVal iStyle As Integer)
        End Sub
    End Module
End Namespace
