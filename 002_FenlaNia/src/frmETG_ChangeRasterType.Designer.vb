<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETG_ChangeRasterType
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmETG_ChangeRasterType))
        Me.MainWizard = New NorlaTro.Wizard
        Me.WizardPage = New NorlaTro.WizardPage
        Me.NeighborGroup = New System.Windows.Forms.GroupBox
        Me.InputTypeLabel = New System.Windows.Forms.Label
        Me.OutputTypeComboBox = New System.Windows.Forms.ComboBox
        Me.OutputLabel = New System.Windows.Forms.Label
        Me.PromptLabel = New System.Windows.Forms.Label
        Me.cmbFormat = New System.Windows.Forms.ComboBox
        Me.labS4 = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.MainWizard.SuspendLayout()
        Me.WizardPage.SuspendLayout()
        Me.NeighborGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.WizardPage)
        Me.MainWizard.HelpTitle = "Wizard page 1"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "MainWizard"
        Me.MainWizard.Pages.Add(Me.WizardPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'WizardPage
        '
        Me.WizardPage.BackEnabled = True
        Me.WizardPage.Controls.Add(Me.NeighborGroup)
        Me.WizardPage.Controls.Add(Me.cmbFormat)
        Me.WizardPage.Controls.Add(Me.labS4)
        Me.WizardPage.Controls.Add(Me.cmdResultShape)
        Me.WizardPage.Controls.Add(Me.txtResult)
        Me.WizardPage.Controls.Add(Me.cmbLay)
        Me.WizardPage.Controls.Add(Me.labS1)
        Me.WizardPage.Controls.Add(Me.labS0)
        Me.WizardPage.FinishEnabled = False
        Me.WizardPage.HelpText = "Please provide the necessary information for the elevation surface."
        Me.WizardPage.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage.Name = "WizardPage"
        Me.WizardPage.NextEnabled = False
        Me.WizardPage.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage.TabIndex = 21
        Me.WizardPage.TabStop = False
        '
        'NeighborGroup
        '
        Me.NeighborGroup.Controls.Add(Me.InputTypeLabel)
        Me.NeighborGroup.Controls.Add(Me.OutputTypeComboBox)
        Me.NeighborGroup.Controls.Add(Me.OutputLabel)
        Me.NeighborGroup.Controls.Add(Me.PromptLabel)
        Me.NeighborGroup.Location = New System.Drawing.Point(15, 118)
        Me.NeighborGroup.Name = "NeighborGroup"
        Me.NeighborGroup.Size = New System.Drawing.Size(255, 76)
        Me.NeighborGroup.TabIndex = 22
        Me.NeighborGroup.TabStop = False
        Me.NeighborGroup.Visible = False
        '
        'InputTypeLabel
        '
        Me.InputTypeLabel.AutoSize = True
        Me.InputTypeLabel.Location = New System.Drawing.Point(115, 16)
        Me.InputTypeLabel.Name = "InputTypeLabel"
        Me.InputTypeLabel.Size = New System.Drawing.Size(32, 13)
        Me.InputTypeLabel.TabIndex = 3
        Me.InputTypeLabel.Text = "2002"
        '
        'OutputTypeComboBox
        '
        Me.OutputTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OutputTypeComboBox.FormattingEnabled = True
        Me.OutputTypeComboBox.Location = New System.Drawing.Point(118, 49)
        Me.OutputTypeComboBox.Name = "OutputTypeComboBox"
        Me.OutputTypeComboBox.Size = New System.Drawing.Size(92, 21)
        Me.OutputTypeComboBox.TabIndex = 2
        '
        'OutputLabel
        '
        Me.OutputLabel.AutoSize = True
        Me.OutputLabel.Location = New System.Drawing.Point(5, 52)
        Me.OutputLabel.Name = "OutputLabel"
        Me.OutputLabel.Size = New System.Drawing.Size(94, 13)
        Me.OutputLabel.TabIndex = 1
        Me.OutputLabel.Text = "Output pixel type"
        '
        'PromptLabel
        '
        Me.PromptLabel.AutoSize = True
        Me.PromptLabel.Location = New System.Drawing.Point(6, 16)
        Me.PromptLabel.Name = "PromptLabel"
        Me.PromptLabel.Size = New System.Drawing.Size(86, 13)
        Me.PromptLabel.TabIndex = 0
        Me.PromptLabel.Text = "Input pixel type"
        '
        'cmbFormat
        '
        Me.cmbFormat.BackColor = System.Drawing.SystemColors.Window
        Me.cmbFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbFormat.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbFormat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbFormat.Location = New System.Drawing.Point(180, 90)
        Me.cmbFormat.Name = "cmbFormat"
        Me.cmbFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbFormat.Size = New System.Drawing.Size(86, 22)
        Me.cmbFormat.TabIndex = 21
        Me.cmbFormat.Visible = False
        '
        'labS4
        '
        Me.labS4.BackColor = System.Drawing.SystemColors.Control
        Me.labS4.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS4.Location = New System.Drawing.Point(12, 93)
        Me.labS4.Name = "labS4"
        Me.labS4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS4.Size = New System.Drawing.Size(162, 19)
        Me.labS4.TabIndex = 20
        Me.labS4.Text = "Changing file format to:"
        Me.labS4.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(242, 63)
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
        Me.txtResult.Location = New System.Drawing.Point(13, 64)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(223, 20)
        Me.txtResult.TabIndex = 18
        Me.txtResult.Visible = False
        '
        'cmbLay
        '
        Me.cmbLay.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLay.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay.Location = New System.Drawing.Point(131, 19)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(136, 22)
        Me.cmbLay.TabIndex = 17
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(12, 49)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Output raster"
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(12, 22)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(177, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Select the input raster layer"
        '
        'frmETG_ChangeRasterType
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "frmETG_ChangeRasterType"
        Me.Text = "Wizard page 1"
        Me.MainWizard.ResumeLayout(False)
        Me.WizardPage.ResumeLayout(False)
        Me.WizardPage.PerformLayout()
        Me.NeighborGroup.ResumeLayout(False)
        Me.NeighborGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents WizardPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents cmbFormat As System.Windows.Forms.ComboBox
    Public WithEvents labS4 As System.Windows.Forms.Label
    Friend WithEvents NeighborGroup As System.Windows.Forms.GroupBox
    Friend WithEvents OutputLabel As System.Windows.Forms.Label
    Friend WithEvents OutputTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents InputTypeLabel As System.Windows.Forms.Label
    Friend WithEvents PromptLabel As System.Windows.Forms.Label
End Class
