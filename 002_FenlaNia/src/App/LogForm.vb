Namespace Global.App

    ''' <summary>
    ''' The log viewer: shows the log file that LogFile writes (ET_ReadLog), and empties it
    ''' (ET_ClearLog).
    ''' </summary>
    Public Class LogForm
        Inherits System.Windows.Forms.Form

        Friend txtLog As New TextBox()
        Private WithEvents btnClear As New Button()
        Private WithEvents btnClose As New Button()

        Public Sub New()
            Text = "Log"
            StartPosition = FormStartPosition.CenterScreen
            ClientSize = New Size(560, 380)
            txtLog.Multiline = True
            txtLog.ReadOnly = True
            txtLog.ScrollBars = ScrollBars.Both
            txtLog.WordWrap = False
            txtLog.Font = New Font(FontFamily.GenericMonospace, 9)
            txtLog.SetBounds(8, 8, 544, 328)
            txtLog.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            btnClear.Text = "Clear log"
            btnClear.SetBounds(8, 346, 90, 25)
            btnClear.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
            btnClose.Text = "Close"
            btnClose.DialogResult = DialogResult.Cancel
            btnClose.SetBounds(477, 346, 75, 25)
            btnClose.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            CancelButton = btnClose
            Controls.AddRange(New Control() {txtLog, btnClear, btnClose})
            ShowLog()
        End Sub

        ''' <summary>The log as ET_ReadLog gives it (each line led by a carriage return), one line a
        ''' row; empty when there is no log file yet.</summary>
        Private Sub ShowLog()
            Dim sLog As String = String.Empty
            If LogFile.ET_ReadLog(sLog) Then
                txtLog.Text = sLog.TrimStart(ChrW(13)).Replace(vbCr, vbCrLf)
                txtLog.SelectionStart = txtLog.TextLength
            Else
                txtLog.Text = String.Empty
            End If
        End Sub

        Private Sub btnClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClear.Click
            If LogFile.ET_ClearLog() Then ShowLog()
        End Sub

    End Class

End Namespace
