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
