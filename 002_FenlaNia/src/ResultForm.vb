' The result window the tool dialogs show after a run (no file held it), written from their uses:
' its caption (Text) names the tool, dwf holds the outcome message; OK closes it.
Public Class ResultForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents dwf As New System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As New System.Windows.Forms.Button

    Public Sub New()
        ClientSize = New System.Drawing.Size(360, 150)
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        MaximizeBox = False : MinimizeBox = False : ShowInTaskbar = False
        dwf.Multiline = True : dwf.ReadOnly = True
        dwf.SetBounds(10, 10, 340, 95)
        cmdOK.Text = "OK"
        cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        cmdOK.SetBounds(275, 115, 75, 25)
        Controls.Add(dwf) : Controls.Add(cmdOK)
        AcceptButton = cmdOK
    End Sub

End Class
