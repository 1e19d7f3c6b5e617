Namespace Global.App

    ''' <summary>
    ''' The settings window: every setting of AppConfig.Settings in a property grid. OK saves them to
    ''' the settings file; Cancel drops the changes (the settings are read again from the file).
    ''' </summary>
    Public Class SettingsForm
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' The grid is given AppConfig.Settings itself, and a PropertyGrid writes each edit
        ''' straight into the object it shows. The live settings have therefore already changed
        ''' before OK or Cancel is pressed.
        ''' </summary>
        Friend grdSettings As New PropertyGrid()
        Private WithEvents btnOK As New Button()
        Private WithEvents btnCancel As New Button()

        Public Sub New()
            Text = "Settings"
            StartPosition = FormStartPosition.CenterScreen
            ClientSize = New Size(420, 480)
            grdSettings.SetBounds(8, 8, 404, 428)
            grdSettings.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            grdSettings.PropertySort = PropertySort.Alphabetical
            grdSettings.ToolbarVisible = False
            ' The object bound here is the one Save writes out and Reload replaces. For that
            ' reason Cancel must read the file again; merely closing the form would keep the
            ' edits.
            grdSettings.SelectedObject = AppConfig.Settings
            btnOK.Text = "OK"
            btnOK.SetBounds(256, 446, 75, 25)
            btnOK.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            btnCancel.Text = "Cancel"
            btnCancel.DialogResult = DialogResult.Cancel
            btnCancel.SetBounds(337, 446, 75, 25)
            btnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            ' Enter runs btnOK_Click. btnOK has no DialogResult of its own, so the form stays open
            ' until the handler has saved.
            AcceptButton = btnOK
            CancelButton = btnCancel
            Controls.AddRange(New Control() {grdSettings, btnOK, btnCancel})
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            ' The save comes first because setting DialogResult on a modal form closes it. If Save
            ' throws, DialogResult is never set and the form stays open.
            AppConfig.Settings.Save()
            DialogResult = DialogResult.OK
        End Sub

        Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
            ' The grid's edits are already in the settings, so they are dropped by reading the
            ' settings again. Escape reaches this handler too, through CancelButton, and
            ' btnCancel's DialogResult then closes a modal form.
            AppConfig.Reload()
        End Sub

    End Class

End Namespace
