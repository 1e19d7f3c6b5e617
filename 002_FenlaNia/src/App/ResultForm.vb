Namespace Global.App

    ''' <summary>
    ''' The window a wizard dialog shows when its run is over: the run's outcome (or the engine's
    ''' message) in one read-only text box and an OK button. Written from its callers, which set
    ''' Text, txtReturnData.Text and the position, then call ShowDialog.
    ''' </summary>
    Partial Public Class ResultForm
        Inherits System.Windows.Forms.Form

        Friend WithEvents txtReturnData As System.Windows.Forms.TextBox
        Friend WithEvents cmdOK As System.Windows.Forms.Button

        Public Sub New()
            txtReturnData = New System.Windows.Forms.TextBox With {
                .Multiline = True, .ReadOnly = True, .ScrollBars = System.Windows.Forms.ScrollBars.Vertical,
                .Dock = System.Windows.Forms.DockStyle.Fill}
            cmdOK = New System.Windows.Forms.Button With {
                .Text = "OK", .DialogResult = System.Windows.Forms.DialogResult.OK,
                .Dock = System.Windows.Forms.DockStyle.Bottom}
            ClientSize = New System.Drawing.Size(360, 160)
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            Controls.Add(txtReturnData)
            Controls.Add(cmdOK)
            AcceptButton = cmdOK
        End Sub

    End Class

End Namespace
