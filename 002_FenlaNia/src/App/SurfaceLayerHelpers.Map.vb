' SurfaceLayerHelpers members that only the map tools call, written from their callers:
' the sight line, cross-section, feature and graphic tools open or update the profile window for a
' line, and check the surface's resolution where the user clicked.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace Global.App
Partial Module SurfaceLayerHelpers

    ''' <summary>
    ''' Opens the profile window for the line in the given display type (mode), or, when it is open
    ''' in that mode, draws the new line's profiles in it (every profile of the elevation mode).
    ''' </summary>
    Public Sub newVisibilityProfile(ByVal pPolyline As IPolyline, ByVal sMode As String)
        If pPolyline Is Nothing Then Exit Sub
        Dim form As FenlaNia.frmETS_Profile = WindowInterop.ProfileForm
        If form IsNot Nothing AndAlso Not form.IsDisposed AndAlso form.DisplayType = sMode Then
            If sMode = StringTable.sw(43445) Then form.newProfile(pPolyline) Else form.newVisibilityProfile(pPolyline)
            form.Activate()
            Exit Sub
        End If
        If form IsNot Nothing AndAlso Not form.IsDisposed Then form.Close()
        WindowInterop.ProfileForm = New FenlaNia.frmETS_Profile(pPolyline, sMode)
        If WindowInterop.ProfileForm.IsDisposed Then Exit Sub
        ' Only the elevation profile mode fills the window as it opens; in the others the line's
        ' profile over the chosen surface is drawn into it.
        If WindowInterop.ProfileForm.cControl.ColProfiles.Count = 0 Then WindowInterop.ProfileForm.newVisibilityProfile(pPolyline)
        WindowInterop.ProfileForm.Show()
    End Sub

    ''' <summary>
    ''' The XY resolution of the surface layer surfName where it holds pPoint: a raster's cell size,
    ''' else the sample distance heights are read at; -1000000000 when the surface gives no height
    ''' there (or there is no such surface).
    ''' </summary>
    Public Function ET_Get_XY_Resolution(ByVal surfName As String, ByVal pPoint As IPoint) As Double
        If ETdirectChargeInfo(surfName, pPoint) = NO_HEIGHT Then Return NO_HEIGHT
        Dim pLayer As IRasterLayer = TryCast(FindLayer(surfName), IRasterLayer)
        If pLayer IsNot Nothing Then Return CType(pLayer.Raster, ESRI.ArcGIS.DataSourcesRaster.IRasterProps).MeanCellSize.X
        Return AppConfig.Settings.SampleDistance
    End Function

End Module
End Namespace
