Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

' frmETG_ClipRasterEnvelope: the members it calls that no file held, written from its callers (the
' constructor, the extent layer list's SelectedIndexChanged and Finish).
Partial Public Class frmETG_ClipRasterEnvelope

    ''' <summary>Takes the extent of the layer chosen in cmbLayExtent (a polygon feature layer or a
    ''' raster layer of the map) into the coordinate boxes and its spatial reference into
    ''' m_SpatialRef; the boxes' TextChanged then decides whether Finish is enabled.</summary>
    Private Sub ET_FillXYCoordsFromLayer()
        Dim sName As String = If(cmbLayExtent.SelectedItem Is Nothing, "", CStr(cmbLayExtent.SelectedItem))
        Dim pGeoDs As IGeoDataset = LayerFinder.ET_GetLayerGeoDataset(sName)
        If pGeoDs Is Nothing Then Exit Sub
        If pGeoDs.SpatialReference IsNot Nothing Then m_SpatialRef = pGeoDs.SpatialReference
        Dim pEnv As IEnvelope = pGeoDs.Extent
        XminTextBox.Text = CStr(pEnv.XMin)
        XmaxTextBox.Text = CStr(pEnv.XMax)
        YminTextBox.Text = CStr(pEnv.YMin)
        YmaxTextBox.Text = CStr(pEnv.YMax)
    End Sub

    ''' <summary>A random whole number as text (a name part for a temporary raster).</summary>
    Private Shared Function ET_GetNewRandomNumber() As String
        Static rnd As New Random()
        Return CStr(rnd.Next(1, Integer.MaxValue))
    End Function

End Class
