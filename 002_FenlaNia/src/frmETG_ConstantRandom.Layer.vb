Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

' frmETG_ConstantRandom: the member it calls that no file held, written from its callers (the
' constructor and the layer list's SelectedIndexChanged).
Partial Public Class frmETG_ConstantRandom

    ''' <summary>Takes the extent and spatial reference of the layer chosen in cmbLay (a feature or
    ''' raster layer of the map) into the extent boxes and m_SpRef, shows the spatial reference and
    ''' its units, then checks whether Finish may be enabled.</summary>
    Private Sub UpdateLayerInfo()
        Dim sName As String = If(cmbLay.SelectedItem Is Nothing, "", CStr(cmbLay.SelectedItem))
        Dim pGeoDs As IGeoDataset = LayerFinder.ET_GetLayerGeoDataset(sName)
        If pGeoDs IsNot Nothing Then
            Dim pEnv As IEnvelope = pGeoDs.Extent
            MinXTextBox.Text = CStr(pEnv.XMin)
            MaxXTextBox.Text = CStr(pEnv.XMax)
            MinYTextBox.Text = CStr(pEnv.YMin)
            MaxYTextBox.Text = CStr(pEnv.YMax)
            If pGeoDs.SpatialReference IsNot Nothing Then m_SpRef = pGeoDs.SpatialReference
        End If
        If m_SpRef IsNot Nothing Then
            SpatialRefLabel.Text = m_SpRef.Name
            UnitsLabel.Text = SpatialFunctions.ET_GetCoordUnits(m_SpRef)
        End If
        TestFinish()
    End Sub

End Class
