Imports ESRI.ArcGIS.Framework

''' <summary>
''' The window behind the ETSCommand tool control: ArcMap hosts its etgPanel on a toolbar (the
''' command's hWnd). The panel's button opens the wizard launcher, App.WizardForm.
''' </summary>
Public Class frmETSCommand
    Inherits System.Windows.Forms.Form

    Friend WithEvents etgPanel As System.Windows.Forms.Panel
    Friend WithEvents WizardsButton As System.Windows.Forms.Button
    Private m_application As IApplication

    Public Sub New()
        etgPanel = New System.Windows.Forms.Panel()
        WizardsButton = New System.Windows.Forms.Button()
        etgPanel.SuspendLayout()
        SuspendLayout()
        WizardsButton.Dock = DockStyle.Fill
        WizardsButton.Image = App.ImageResources.ets2
        WizardsButton.ImageAlign = ContentAlignment.MiddleLeft
        WizardsButton.Text = "Wizards"
        WizardsButton.TextAlign = ContentAlignment.MiddleRight
        etgPanel.Size = New Size(110, 26)
        etgPanel.Controls.Add(WizardsButton)
        ClientSize = etgPanel.Size
        FormBorderStyle = FormBorderStyle.None
        ShowInTaskbar = False
        Controls.Add(etgPanel)
        etgPanel.ResumeLayout(False)
        ResumeLayout(False)
    End Sub

    ''' <summary>The application the panel belongs to, set by ETSCommand.OnCreate.</summary>
    Public Property Application() As IApplication
        Get
            Return m_application
        End Get
        Set(ByVal value As IApplication)
            m_application = value
        End Set
    End Property

    ''' <summary>Each click opens a new launcher window.</summary>
    Private Sub WizardsButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles WizardsButton.Click
        Dim launcher As New App.WizardForm()
        launcher.Show()
    End Sub

End Class
