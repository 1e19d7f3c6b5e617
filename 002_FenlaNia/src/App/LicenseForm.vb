Namespace Global.App

    ''' <summary>
    ''' The registration window: the user's name, company and licence key. Register asks the licence
    ''' component (STE_GenFR) whether the product is licensed and shows its answer; the key typed is
    ''' not passed on, so no key can license the product here.
    ''' </summary>
    Public Class LicenseForm
        Inherits FenlaNia.frmETS_DialogBase

        Friend txtName As New TextBox With {.Width = 218}
        Friend txtCompany As New TextBox With {.Width = 218}
        Friend txtKey As New TextBox With {.Width = 218}
        Friend lblStatus As New Label()
        Private WithEvents btnRegister As New Button()
        Private WithEvents btnClose As New Button()

        Public Sub New()
            MyBase.New("Register")
            StartPosition = FormStartPosition.CenterScreen
            ClientSize = New Size(400, 200)
            AddRow("Name:", txtName)
            AddRow("Company:", txtCompany)
            AddRow("Licence key:", txtKey)
            lblStatus.SetBounds(12, 106, 376, 48)
            btnRegister.Text = "Register"
            btnRegister.SetBounds(232, 165, 75, 25)
            btnClose.Text = "Close"
            btnClose.DialogResult = DialogResult.Cancel
            btnClose.SetBounds(313, 165, 75, 25)
            AcceptButton = btnRegister
            CancelButton = btnClose
            Controls.AddRange(New Control() {lblStatus, btnRegister, btnClose})
            ShowState()
        End Sub

        ''' <summary>Shows what the licence component answers; True when it licenses the product.</summary>
        Private Function ShowState() As Boolean
            If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New ETS30_100.STE_GenFRClass()
            Dim sMessage As Object = String.Empty
            Dim sInfo As Object = String.Empty
            Dim bLicensed As Boolean = WindowInterop.GeneratorForm.IsLicensed(sMessage, sInfo)
            If bLicensed Then
                lblStatus.Text = "Registered to " & CStr(sMessage) & " " & CStr(sInfo)
            Else
                lblStatus.Text = "Not registered: " & CStr(sMessage)
            End If
            Return bLicensed
        End Function

        Private Sub btnRegister_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRegister.Click
            If ShowState() Then
                LogFile.ET_WriteLogEntry("Registered", "LicenseForm", True)
            Else
                LogFile.ET_WriteLogEntry("Registration refused", "LicenseForm", True)
            End If
        End Sub

    End Class

    ''' <summary>
    ''' The activation window of a floating licence: the request code to send and the activation code
    ''' received. Activate asks the licence component (STE_GenFR); the code typed is not passed on.
    ''' </summary>
    Public Class LicenseForm2
        Inherits FenlaNia.frmETS_DialogBase

        Friend txtRequest As New TextBox With {.Width = 218}
        Friend txtActivation As New TextBox With {.Width = 218}
        Friend lblStatus As New Label()
        Private WithEvents btnActivate As New Button()
        Private WithEvents btnClose As New Button()

        Public Sub New()
            MyBase.New("Activation")
            StartPosition = FormStartPosition.CenterScreen
            ClientSize = New Size(400, 170)
            txtRequest.ReadOnly = True
            txtRequest.Text = Environment.MachineName
            AddRow("Request code:", txtRequest)
            AddRow("Activation code:", txtActivation)
            lblStatus.SetBounds(12, 76, 376, 48)
            btnActivate.Text = "Activate"
            btnActivate.SetBounds(232, 135, 75, 25)
            btnClose.Text = "Close"
            btnClose.DialogResult = DialogResult.Cancel
            btnClose.SetBounds(313, 135, 75, 25)
            AcceptButton = btnActivate
            CancelButton = btnClose
            Controls.AddRange(New Control() {lblStatus, btnActivate, btnClose})
        End Sub

        Private Sub btnActivate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnActivate.Click
            If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New ETS30_100.STE_GenFRClass()
            Dim sMessage As Object = String.Empty
            Dim sInfo As Object = String.Empty
            If WindowInterop.GeneratorForm.IsLicensed(sMessage, sInfo) Then
                lblStatus.Text = "Activated"
            Else
                lblStatus.Text = "Not activated: " & CStr(sMessage)
            End If
        End Sub

    End Class

End Namespace
