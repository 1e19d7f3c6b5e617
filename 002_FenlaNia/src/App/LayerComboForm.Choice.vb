Namespace Global.App
Partial Friend Class LayerComboForm

    ''' <summary>The surface chosen in the combo is the one the map tools and the profile window
    ''' work on (written for the build: nothing else sets WindowInterop.ProfileName).</summary>
    Private Sub LayerComboBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LayerComboBox.SelectedIndexChanged, LayerComboBox.TextChanged
        WindowInterop.ProfileName = Trim(LayerComboBox.Text)
    End Sub

End Class
End Namespace
