Namespace Global.App

    ''' <summary>
    ''' The data-request window: who asks, for which area and data, and to whom the request goes.
    ''' Send opens a new e-mail with the request in the user's mail program (SpatialFunctions.OpenEmail).
    ''' </summary>
    Public Class SurfaceForm
        Inherits System.Windows.Forms.Form

        Friend txtTo As New TextBox()
        Friend txtName As New TextBox()
        Friend txtOrganisation As New TextBox()
        Friend txtArea As New TextBox()
        Friend txtData As New TextBox()
        Private WithEvents btnSend As New Button()
        Private WithEvents btnClose As New Button()

        Public Sub New()
            Text = "Data Request"
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            StartPosition = FormStartPosition.CenterScreen
            ClientSize = New Size(420, 290)
            AddRow("Send to:", txtTo, 12, 20)
            AddRow("Name:", txtName, 42, 20)
            AddRow("Organisation:", txtOrganisation, 72, 20)
            AddRow("Area:", txtArea, 102, 20)
            AddRow("Data wanted:", txtData, 132, 110)
            txtData.Multiline = True
            btnSend.Text = "Send"
            btnSend.SetBounds(252, 255, 75, 25)
            btnClose.Text = "Close"
            btnClose.DialogResult = DialogResult.Cancel
            btnClose.SetBounds(333, 255, 75, 25)
            CancelButton = btnClose
            Controls.AddRange(New Control() {btnSend, btnClose})
        End Sub

        Private Sub AddRow(ByVal caption As String, ByVal box As TextBox, ByVal top As Integer, ByVal height As Integer)
            Dim lbl As New Label()
            lbl.Text = caption
            lbl.SetBounds(12, top + 3, 90, 18)
            box.SetBounds(108, top, 300, height)
            Controls.Add(lbl)
            Controls.Add(box)
        End Sub

        ''' <summary>The request as the body of the e-mail, one field a line.</summary>
        Friend Function RequestText() As String
            Return "Name: " & txtName.Text & vbCrLf & "Organisation: " & txtOrganisation.Text & vbCrLf &
                   "Area: " & txtArea.Text & vbCrLf & "Data wanted: " & txtData.Text
        End Function

        Private Sub btnSend_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSend.Click
            If txtTo.Text.Trim().Length = 0 Then
                MsgBox("Please give the address the request is sent to.", MsgBoxStyle.Exclamation, Text)
                Return
            End If
            If SpatialFunctions.OpenEmail(txtTo.Text.Trim(), "Data Request", RequestText()) Then
                LogFile.ET_WriteLogEntry("Data request for " & txtArea.Text, "SurfaceForm", True)
                Close()
            Else
                MsgBox("No mail program could be started.", MsgBoxStyle.Exclamation, Text)
            End If
        End Sub

    End Class

End Namespace
