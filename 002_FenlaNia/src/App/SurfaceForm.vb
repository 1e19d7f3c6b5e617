Namespace Global.App

    ''' <summary>
    ''' The data-request window: who asks, for which area and data, and to whom the request goes.
    ''' Send opens a new e-mail with the request in the user's mail program (SpatialFunctions.OpenEmail).
    ''' </summary>
    Public Class SurfaceForm
        Inherits FenlaNia.frmETS_DialogBase

        ''' <summary>
        ''' Only the width is set here; the place of each box comes from AddRow in
        ''' frmETS_DialogBase, called in the constructor's order.
        ''' </summary>
        Friend txtTo As New TextBox With {.Width = 238}
        Friend txtName As New TextBox With {.Width = 238}
        Friend txtOrganisation As New TextBox With {.Width = 238}
        Friend txtArea As New TextBox With {.Width = 238}
        ''' <summary>
        ''' The one multi-line box; its text ends the mail body and may hold its own line breaks.
        ''' </summary>
        Friend txtData As New TextBox With {.Multiline = True, .Width = 238, .Height = 110}
        Private WithEvents btnSend As New Button()
        Private WithEvents btnClose As New Button()

        Public Sub New()
            MyBase.New("Data Request")
            StartPosition = FormStartPosition.CenterScreen
            ClientSize = New Size(420, 290)
            ' txtTo is the recipient only and never enters RequestText; the other four rows make
            ' up the body.
            AddRow("Send to:", txtTo)
            AddRow("Name:", txtName)
            AddRow("Organisation:", txtOrganisation)
            AddRow("Area:", txtArea)
            AddRow("Data wanted:", txtData)
            btnSend.Text = "Send"
            ' Send and Close are placed by fixed coordinates under the rows that AddRow lays out.
            btnSend.SetBounds(252, 255, 75, 25)
            btnClose.Text = "Close"
            btnClose.DialogResult = DialogResult.Cancel
            btnClose.SetBounds(333, 255, 75, 25)
            ' Escape clicks Close, whose DialogResult of Cancel closes the form when it is shown
            ' modally.
            CancelButton = btnClose
            Controls.AddRange(New Control() {btnSend, btnClose})
        End Sub

        ''' <summary>The request as the body of the e-mail, one field a line.</summary>
        Friend Function RequestText() As String
            ' Fields are joined with CRLF and may be empty. For example, Name "A", Organisation
            ' empty, Area "North" and Data "DEM" give "Name: A", "Organisation: ", "Area: North"
            ' and "Data wanted: DEM" on four lines.
            Return "Name: " & txtName.Text & vbCrLf & "Organisation: " & txtOrganisation.Text & vbCrLf &
                   "Area: " & txtArea.Text & vbCrLf & "Data wanted: " & txtData.Text
        End Function

        Private Sub btnSend_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSend.Click
            ' The address is the only required field; an empty or all-blank address stops here and
            ' leaves the form open with everything typed.
            If txtTo.Text.Trim().Length = 0 Then
                MsgBox("Please give the address the request is sent to.", MsgBoxStyle.Exclamation, Text)
                Return
            End If
            ' The trimmed address and a fixed subject are passed; True from OpenEmail means a mail
            ' program was started.
            If SpatialFunctions.OpenEmail(txtTo.Text.Trim(), "Data Request", RequestText()) Then
                ' The log entry names only the area. On failure the form stays open, so the user
                ' can retry without retyping.
                LogFile.ET_WriteLogEntry("Data request for " & txtArea.Text, "SurfaceForm", True)
                Close()
            Else
                MsgBox("No mail program could be started.", MsgBoxStyle.Exclamation, Text)
            End If
        End Sub

    End Class

End Namespace
