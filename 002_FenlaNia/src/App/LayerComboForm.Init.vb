Namespace Global.App
Partial Friend Class LayerComboForm

    ''' <summary>The form holds the surface layer combo box.</summary>
    Private Sub InitializeComponent()
        LayerComboBox = New System.Windows.Forms.ComboBox()
        SuspendLayout()
        LayerComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        LayerComboBox.Dock = DockStyle.Fill
        ClientSize = New Size(180, 21)
        FormBorderStyle = FormBorderStyle.None
        ShowInTaskbar = False
        Controls.Add(LayerComboBox)
        ResumeLayout(False)
    End Sub

End Class
End Namespace
