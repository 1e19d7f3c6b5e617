Imports NorlaTro
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmZonalStatistics
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmZonalStatistics))
        Me.SurveyWizard = New Wizard
        Me.SettingsPage = New WizardPage
        Me.PrefixBox = New System.Windows.Forms.TextBox
        Me.PrefixLabel = New System.Windows.Forms.Label
        Me.cmbRasterLay = New System.Windows.Forms.ComboBox
        Me.labTIN = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.SurveyWizard.SuspendLayout()
        Me.SettingsPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'SurveyWizard
        '
        Me.SurveyWizard.Controls.Add(Me.SettingsPage)
        Me.SurveyWizard.HelpTitle = ""
        Me.SurveyWizard.Location = New System.Drawing.Point(12, 12)
        Me.SurveyWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.SurveyWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.SurveyWizard.Name = "Wizard1"
        Me.SurveyWizard.Pages.Add(Me.SettingsPage)
        Me.SurveyWizard.Size = New System.Drawing.Size(460, 290)
        Me.SurveyWizard.StartItemIndex = 0
        Me.SurveyWizard.TabIndex = 0
        '
        'SettingsPage
        '
        Me.SettingsPage.BackEnabled = True
        Me.SettingsPage.Controls.Add(Me.PrefixBox)
        Me.SettingsPage.Controls.Add(Me.PrefixLabel)
        Me.SettingsPage.Controls.Add(Me.cmbRasterLay)
        Me.SettingsPage.Controls.Add(Me.labTIN)
        Me.SettingsPage.Controls.Add(Me.cmdResultShape)
        Me.SettingsPage.Controls.Add(Me.txtResult)
        Me.SettingsPage.Controls.Add(Me.cmbLay)
        Me.SettingsPage.Controls.Add(Me.labS1)
        Me.SettingsPage.Controls.Add(Me.labS0)
        Me.SettingsPage.FinishEnabled = False
        Me.SettingsPage.HelpText = ""
        Me.SettingsPage.Location = New System.Drawing.Point(0, 50)
        Me.SettingsPage.Name = "WizardPage1"
        Me.SettingsPage.NextEnabled = False
        Me.SettingsPage.Size = New System.Drawing.Size(285, 200)
        Me.SettingsPage.TabIndex = 21
        Me.SettingsPage.TabStop = False
        '
        'PrefixBox
        '
        Me.PrefixBox.Location = New System.Drawing.Point(248, 168)
        Me.PrefixBox.Name = "txtPrefix"
        Me.PrefixBox.Size = New System.Drawing.Size(25, 20)
        Me.PrefixBox.TabIndex = 24
        Me.PrefixBox.Visible = False
        '
        'PrefixLabel
        '
        Me.PrefixLabel.Location = New System.Drawing.Point(22, 164)
        Me.PrefixLabel.Name = "labPrefix"
        Me.PrefixLabel.Size = New System.Drawing.Size(220, 28)
        Me.PrefixLabel.TabIndex = 23
        Me.PrefixLabel.Text = "Aggregate only one result Feature Class"
        Me.PrefixLabel.Visible = False
        '
        'cmbRasterLay
        '
        Me.cmbRasterLay.BackColor = System.Drawing.SystemColors.Window
        Me.cmbRasterLay.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbRasterLay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRasterLay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbRasterLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbRasterLay.Location = New System.Drawing.Point(22, 81)
        Me.cmbRasterLay.Name = "cmbRasterLay"
        Me.cmbRasterLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbRasterLay.Size = New System.Drawing.Size(220, 22)
        Me.cmbRasterLay.TabIndex = 21
        Me.cmbRasterLay.Visible = False
        '
        'labTIN
        '
        Me.labTIN.BackColor = System.Drawing.SystemColors.Control
        Me.labTIN.Cursor = System.Windows.Forms.Cursors.Default
        Me.labTIN.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labTIN.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labTIN.Location = New System.Drawing.Point(10, 64)
        Me.labTIN.Name = "labTIN"
        Me.labTIN.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labTIN.Size = New System.Drawing.Size(127, 14)
        Me.labTIN.TabIndex = 20
        Me.labTIN.Text = "Surface Raster"
        Me.labTIN.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(248, 131)
        Me.cmdResultShape.Name = "cmdResultShape"
        Me.cmdResultShape.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdResultShape.Size = New System.Drawing.Size(25, 21)
        Me.cmdResultShape.TabIndex = 19
        Me.cmdResultShape.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdResultShape.UseVisualStyleBackColor = False
        Me.cmdResultShape.Visible = False
        '
        'txtResult
        '
        Me.txtResult.AcceptsReturn = True
        Me.txtResult.BackColor = System.Drawing.SystemColors.Window
        Me.txtResult.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtResult.Enabled = False
        Me.txtResult.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(22, 131)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(220, 20)
        Me.txtResult.TabIndex = 18
        Me.txtResult.Visible = False
        '
        'cmbLay
        '
        Me.cmbLay.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLay.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay.Location = New System.Drawing.Point(22, 33)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(220, 22)
        Me.cmbLay.TabIndex = 17
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(10, 111)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Result Feature Class"
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.AutoSize = True
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(10, 16)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(208, 14)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Zone Feature Layer"
        '
        'frmZonalStatistics
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.SurveyWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "frmZonalStatistics"
        Me.Text = "Zonal Statistics"
        Me.SurveyWizard.ResumeLayout(False)
        Me.SettingsPage.ResumeLayout(False)
        Me.SettingsPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SurveyWizard As Wizard
    Friend WithEvents SettingsPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents cmbRasterLay As System.Windows.Forms.ComboBox
    Public WithEvents labTIN As System.Windows.Forms.Label
    Friend WithEvents PrefixBox As System.Windows.Forms.TextBox
    Friend WithEvents PrefixLabel As System.Windows.Forms.Label
End Class
