<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETS_Visibility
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
    Friend WithEvents MainWizard As NorlaTro.Wizard

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmETS_Visibility))
        Me.MainWizard = New NorlaTro.Wizard
        Me.SelectionPage = New NorlaTro.WizardPage
        Me.SecondLayerCombo = New System.Windows.Forms.ComboBox
        Me.TinLayerPrompt = New System.Windows.Forms.Label
        Me.TinLayerCombo = New System.Windows.Forms.ComboBox
        Me.TinLabel = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.LayerCombo = New System.Windows.Forms.ComboBox
        Me.LayerPromptS1 = New System.Windows.Forms.Label
        Me.LayerPromptS0 = New System.Windows.Forms.Label
        Me.OffsetPage = New NorlaTro.WizardPage
        Me.RadioWaveTextBox = New System.Windows.Forms.TextBox
        Me.RefractionTextBox = New System.Windows.Forms.TextBox
        Me.RadioWaveCheck = New System.Windows.Forms.CheckBox
        Me.RefractionCheck = New System.Windows.Forms.CheckBox
        Me.CurvCheck = New System.Windows.Forms.CheckBox
        Me.cmbTargetOffset = New System.Windows.Forms.ComboBox
        Me.cmbObserverOffset = New System.Windows.Forms.ComboBox
        Me.OffsetLabel = New System.Windows.Forms.Label
        Me.SettingsLabel = New System.Windows.Forms.Label
        Me.MainWizard.SuspendLayout()
        Me.SelectionPage.SuspendLayout()
        Me.OffsetPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.SelectionPage)
        Me.MainWizard.Controls.Add(Me.OffsetPage)
        Me.MainWizard.HelpTitle = "Visibility Analysis"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "Wizard1"
        Me.MainWizard.Pages.Add(Me.SelectionPage)
        Me.MainWizard.Pages.Add(Me.OffsetPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'SelectionPage
        '
        Me.SelectionPage.BackEnabled = True
        Me.SelectionPage.Controls.Add(Me.SecondLayerCombo)
        Me.SelectionPage.Controls.Add(Me.TinLayerPrompt)
        Me.SelectionPage.Controls.Add(Me.TinLayerCombo)
        Me.SelectionPage.Controls.Add(Me.TinLabel)
        Me.SelectionPage.Controls.Add(Me.cmdResultShape)
        Me.SelectionPage.Controls.Add(Me.txtResult)
        Me.SelectionPage.Controls.Add(Me.LayerCombo)
        Me.SelectionPage.Controls.Add(Me.LayerPromptS1)
        Me.SelectionPage.Controls.Add(Me.LayerPromptS0)
        Me.SelectionPage.FinishEnabled = True
        Me.SelectionPage.HelpText = "This tool expects a TIN and a target surface to determine visibility from a obser" & _
            "ver surface point. Please select TIN, observer and target surfaces and a name fo" & _
            "r the result shape layer."
        Me.SelectionPage.Location = New System.Drawing.Point(0, 50)
        Me.SelectionPage.Name = "WizardPage1"
        Me.SelectionPage.NextEnabled = False
        Me.SelectionPage.Size = New System.Drawing.Size(285, 200)
        Me.SelectionPage.TabIndex = 21
        Me.SelectionPage.TabStop = False
        '
        'SecondLayerCombo
        '
        Me.SecondLayerCombo.BackColor = System.Drawing.SystemColors.Window
        Me.SecondLayerCombo.Cursor = System.Windows.Forms.Cursors.Default
        Me.SecondLayerCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SecondLayerCombo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SecondLayerCombo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SecondLayerCombo.Location = New System.Drawing.Point(141, 65)
        Me.SecondLayerCombo.Name = "cmbLay1"
        Me.SecondLayerCombo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SecondLayerCombo.Size = New System.Drawing.Size(138, 22)
        Me.SecondLayerCombo.TabIndex = 23
        Me.SecondLayerCombo.Visible = False
        '
        'TinLayerPrompt
        '
        Me.TinLayerPrompt.BackColor = System.Drawing.SystemColors.Control
        Me.TinLayerPrompt.Cursor = System.Windows.Forms.Cursors.Default
        Me.TinLayerPrompt.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TinLayerPrompt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TinLayerPrompt.Location = New System.Drawing.Point(6, 144)
        Me.TinLayerPrompt.Name = "labS2"
        Me.TinLayerPrompt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TinLayerPrompt.Size = New System.Drawing.Size(254, 17)
        Me.TinLayerPrompt.TabIndex = 22
        Me.TinLayerPrompt.Text = "Reference Surface Layer:"
        Me.TinLayerPrompt.Visible = False
        '
        'TinLayerCombo
        '
        Me.TinLayerCombo.BackColor = System.Drawing.SystemColors.Window
        Me.TinLayerCombo.Cursor = System.Windows.Forms.Cursors.Default
        Me.TinLayerCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TinLayerCombo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TinLayerCombo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TinLayerCombo.Location = New System.Drawing.Point(141, 108)
        Me.TinLayerCombo.Name = "cmbTINLay"
        Me.TinLayerCombo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TinLayerCombo.Size = New System.Drawing.Size(138, 22)
        Me.TinLayerCombo.TabIndex = 21
        Me.TinLayerCombo.Visible = False
        '
        'TinLabel
        '
        Me.TinLabel.BackColor = System.Drawing.SystemColors.Control
        Me.TinLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.TinLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TinLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TinLabel.Location = New System.Drawing.Point(6, 108)
        Me.TinLabel.Name = "labTIN"
        Me.TinLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TinLabel.Size = New System.Drawing.Size(127, 20)
        Me.TinLabel.TabIndex = 20
        Me.TinLabel.Text = "ET TIN Layer:"
        Me.TinLabel.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 164)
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
        Me.txtResult.Location = New System.Drawing.Point(9, 164)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(220, 20)
        Me.txtResult.TabIndex = 18
        Me.txtResult.Visible = False
        '
        'LayerCombo
        '
        Me.LayerCombo.BackColor = System.Drawing.SystemColors.Window
        Me.LayerCombo.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LayerCombo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerCombo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LayerCombo.Location = New System.Drawing.Point(141, 22)
        Me.LayerCombo.Name = "cmbLay"
        Me.LayerCombo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerCombo.Size = New System.Drawing.Size(138, 22)
        Me.LayerCombo.TabIndex = 17
        '
        'LayerPromptS1
        '
        Me.LayerPromptS1.BackColor = System.Drawing.SystemColors.Control
        Me.LayerPromptS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerPromptS1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerPromptS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LayerPromptS1.Location = New System.Drawing.Point(6, 65)
        Me.LayerPromptS1.Name = "labS1"
        Me.LayerPromptS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerPromptS1.Size = New System.Drawing.Size(127, 28)
        Me.LayerPromptS1.TabIndex = 16
        Me.LayerPromptS1.Text = "Observer Surface Layer:"
        Me.LayerPromptS1.Visible = False
        '
        'LayerPromptS0
        '
        Me.LayerPromptS0.BackColor = System.Drawing.SystemColors.Control
        Me.LayerPromptS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerPromptS0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerPromptS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LayerPromptS0.Location = New System.Drawing.Point(6, 22)
        Me.LayerPromptS0.Name = "labS0"
        Me.LayerPromptS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerPromptS0.Size = New System.Drawing.Size(127, 32)
        Me.LayerPromptS0.TabIndex = 15
        Me.LayerPromptS0.Text = "Target Layer:"
        '
        'OffsetPage
        '
        Me.OffsetPage.BackEnabled = True
        Me.OffsetPage.Controls.Add(Me.RadioWaveTextBox)
        Me.OffsetPage.Controls.Add(Me.RefractionTextBox)
        Me.OffsetPage.Controls.Add(Me.RadioWaveCheck)
        Me.OffsetPage.Controls.Add(Me.RefractionCheck)
        Me.OffsetPage.Controls.Add(Me.CurvCheck)
        Me.OffsetPage.Controls.Add(Me.cmbTargetOffset)
        Me.OffsetPage.Controls.Add(Me.cmbObserverOffset)
        Me.OffsetPage.Controls.Add(Me.OffsetLabel)
        Me.OffsetPage.Controls.Add(Me.SettingsLabel)
        Me.OffsetPage.FinishEnabled = False
        Me.OffsetPage.HelpText = "Mark the obstacles and specify their height."
        Me.OffsetPage.Location = New System.Drawing.Point(0, 50)
        Me.OffsetPage.Name = "WizardPage2"
        Me.OffsetPage.NextEnabled = False
        Me.OffsetPage.Size = New System.Drawing.Size(285, 200)
        Me.OffsetPage.TabIndex = 22
        Me.OffsetPage.TabStop = False
        '
        'RadioWaveTextBox
        '
        Me.RadioWaveTextBox.Location = New System.Drawing.Point(188, 169)
        Me.RadioWaveTextBox.Name = "txtRadioWave"
        Me.RadioWaveTextBox.Size = New System.Drawing.Size(55, 20)
        Me.RadioWaveTextBox.TabIndex = 24
        Me.RadioWaveTextBox.Text = "1.0"
        Me.RadioWaveTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RefractionTextBox
        '
        Me.RefractionTextBox.Location = New System.Drawing.Point(188, 133)
        Me.RefractionTextBox.Name = "txtRefract"
        Me.RefractionTextBox.Size = New System.Drawing.Size(55, 20)
        Me.RefractionTextBox.TabIndex = 23
        Me.RefractionTextBox.Text = "0.0"
        Me.RefractionTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RadioWaveCheck
        '
        Me.RadioWaveCheck.Location = New System.Drawing.Point(9, 164)
        Me.RadioWaveCheck.Name = "chkRadioWave"
        Me.RadioWaveCheck.Size = New System.Drawing.Size(173, 30)
        Me.RadioWaveCheck.TabIndex = 22
        Me.RadioWaveCheck.Text = "Consider Radio Wave Effect (TVI)"
        Me.RadioWaveCheck.UseVisualStyleBackColor = True
        '
        'RefractionCheck
        '
        Me.RefractionCheck.AutoSize = True
        Me.RefractionCheck.Location = New System.Drawing.Point(9, 135)
        Me.RefractionCheck.Name = "chkRefraction"
        Me.RefractionCheck.Size = New System.Drawing.Size(154, 17)
        Me.RefractionCheck.TabIndex = 21
        Me.RefractionCheck.Text = "Consider Refraction Effect"
        Me.RefractionCheck.UseVisualStyleBackColor = True
        '
        'CurvCheck
        '
        Me.CurvCheck.AutoSize = True
        Me.CurvCheck.Location = New System.Drawing.Point(9, 106)
        Me.CurvCheck.Name = "chkCurv"
        Me.CurvCheck.Size = New System.Drawing.Size(178, 17)
        Me.CurvCheck.TabIndex = 20
        Me.CurvCheck.Text = "Consider Earth-Curva&ture Effect"
        Me.CurvCheck.UseVisualStyleBackColor = True
        '
        'cmbTargetOffset
        '
        Me.cmbTargetOffset.BackColor = System.Drawing.SystemColors.Window
        Me.cmbTargetOffset.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbTargetOffset.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTargetOffset.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTargetOffset.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbTargetOffset.Location = New System.Drawing.Point(141, 64)
        Me.cmbTargetOffset.Name = "cmbTargetOffset"
        Me.cmbTargetOffset.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbTargetOffset.Size = New System.Drawing.Size(138, 22)
        Me.cmbTargetOffset.TabIndex = 19
        '
        'cmbObserverOffset
        '
        Me.cmbObserverOffset.BackColor = System.Drawing.SystemColors.Window
        Me.cmbObserverOffset.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbObserverOffset.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbObserverOffset.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbObserverOffset.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbObserverOffset.Location = New System.Drawing.Point(141, 23)
        Me.cmbObserverOffset.Name = "cmbObserverOffset"
        Me.cmbObserverOffset.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbObserverOffset.Size = New System.Drawing.Size(138, 22)
        Me.cmbObserverOffset.TabIndex = 18
        '
        'OffsetLabel
        '
        Me.OffsetLabel.AutoSize = True
        Me.OffsetLabel.Location = New System.Drawing.Point(6, 67)
        Me.OffsetLabel.Name = "Label2"
        Me.OffsetLabel.Size = New System.Drawing.Size(97, 13)
        Me.OffsetLabel.TabIndex = 1
        Me.OffsetLabel.Text = "Target Offset Field:"
        '
        'SettingsLabel
        '
        Me.SettingsLabel.AutoSize = True
        Me.SettingsLabel.Location = New System.Drawing.Point(6, 26)
        Me.SettingsLabel.Name = "Label1"
        Me.SettingsLabel.Size = New System.Drawing.Size(106, 13)
        Me.SettingsLabel.TabIndex = 0
        Me.SettingsLabel.Text = "Observer Offset Field:"
        '
        'frmETS_Visibility
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "frmETS_Visibility"
        Me.Text = "ET SurfaceTools: Visibility Analysis"
        Me.MainWizard.ResumeLayout(False)
        Me.SelectionPage.ResumeLayout(False)
        Me.SelectionPage.PerformLayout()
        Me.OffsetPage.ResumeLayout(False)
        Me.OffsetPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SelectionPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents LayerCombo As System.Windows.Forms.ComboBox
    Public WithEvents LayerPromptS1 As System.Windows.Forms.Label
    Public WithEvents LayerPromptS0 As System.Windows.Forms.Label
    Public WithEvents TinLayerCombo As System.Windows.Forms.ComboBox
    Public WithEvents TinLabel As System.Windows.Forms.Label
    Friend WithEvents OffsetPage As NorlaTro.WizardPage
    Public WithEvents TinLayerPrompt As System.Windows.Forms.Label
    Public WithEvents SecondLayerCombo As System.Windows.Forms.ComboBox
    Friend WithEvents RadioWaveTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RefractionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RadioWaveCheck As System.Windows.Forms.CheckBox
    Friend WithEvents RefractionCheck As System.Windows.Forms.CheckBox
    Friend WithEvents CurvCheck As System.Windows.Forms.CheckBox
    Public WithEvents cmbTargetOffset As System.Windows.Forms.ComboBox
    Public WithEvents cmbObserverOffset As System.Windows.Forms.ComboBox
    Friend WithEvents OffsetLabel As System.Windows.Forms.Label
    Friend WithEvents SettingsLabel As System.Windows.Forms.Label
End Class
