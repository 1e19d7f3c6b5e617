' The controls of ETShowInfo (written for the build: the form's designer file was not among the
' sources): an information window with its OK button.
Partial Class ETShowInfo
    Friend WithEvents ETOK As System.Windows.Forms.Button

    Public Sub New()
        ETOK = New System.Windows.Forms.Button()
        ETOK.Text = "OK"
        ETOK.SetBounds(112, 60, 75, 25)
        Me.AcceptButton = ETOK
        Me.ClientSize = New System.Drawing.Size(300, 96)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Controls.Add(ETOK)
    End Sub
End Class
