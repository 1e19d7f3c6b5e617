<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETG_RasterVolume
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmETG_RasterVolume))
        Me.HelpWizard = New NorlaTro.Wizard
        Me.ParametersPage = New NorlaTro.WizardPage
        Me.LevelTextBox = New System.Windows.Forms.TextBox
        Me.labS2 = New System.Windows.Forms.Label
        Me.OptionGroup = New System.Windows.Forms.GroupBox
        Me.BothRadio = New System.Windows.Forms.RadioButton
        Me.AboveRadio = New System.Windows.Forms.RadioButton
        Me.BelowRadio = New System.Windows.Forms.RadioButton
        Me.cmbFormat = New System.Windows.Forms.ComboBox
        Me.labS4 = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.HelpWizard.SuspendLayout()
        Me.ParametersPage.SuspendLayout()
        Me.OptionGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'HelpWizard
        '
        Me.HelpWizard.Controls.Add(Me.ParametersPage)
        Me.HelpWizard.HelpTitle = "Create Raster Volume"
        Me.HelpWizard.Location = New System.Drawing.Point(12, 12)
        Me.HelpWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.HelpWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.HelpWizard.Name = "Wizard1"
        Me.HelpWizard.Pages.Add(Me.ParametersPage)
        Me.HelpWizard.Size = New System.Drawing.Size(460, 290)
        Me.HelpWizard.StartItemIndex = 0
        Me.HelpWizard.TabIndex = 0
        '
        'ParametersPage
        '
        Me.ParametersPage.BackEnabled = True
        Me.ParametersPage.Controls.Add(Me.LevelTextBox)
        Me.ParametersPage.Controls.Add(Me.labS2)
        Me.ParametersPage.Controls.Add(Me.OptionGroup)
        Me.ParametersPage.Controls.Add(Me.cmbFormat)
        Me.ParametersPage.Controls.Add(Me.labS4)
        Me.ParametersPage.Controls.Add(Me.cmdResultShape)
        Me.ParametersPage.Controls.Add(Me.txtResult)
        Me.ParametersPage.Controls.Add(Me.cmbLay)
        Me.ParametersPage.Controls.Add(Me.labS1)
        Me.ParametersPage.Controls.Add(Me.labS0)
        Me.ParametersPage.FinishEnabled = False
        Me.ParametersPage.HelpText = "..."
        Me.ParametersPage.Location = New System.Drawing.Point(0, 50)
        Me.ParametersPage.Name = "WizardPage1"
        Me.ParametersPage.NextEnabled = False
        Me.ParametersPage.Size = New System.Drawing.Size(285, 200)
        Me.ParametersPage.TabIndex = 21
        Me.ParametersPage.TabStop = False
        '
        'LevelTextBox
        '
        Me.LevelTextBox.Location = New System.Drawing.Point(202, 119)
        Me.LevelTextBox.Name = "txtLevel"
        Me.LevelTextBox.Size = New System.Drawing.Size(76, 20)
        Me.LevelTextBox.TabIndex = 24
        Me.LevelTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.LevelTextBox.Visible = False
        '
        'labS2
        '
        Me.labS2.BackColor = System.Drawing.SystemColors.Control
        Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS2.Location = New System.Drawing.Point(15, 122)
        Me.labS2.Name = "labS2"
        Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS2.Size = New System.Drawing.Size(181, 19)
        Me.labS2.TabIndex = 23
        Me.labS2.Text = "Reference plane is the level at:"
        Me.labS2.Visible = False
        '
        'OptionGroup
        '
        Me.OptionGroup.Controls.Add(Me.BothRadio)
        Me.OptionGroup.Controls.Add(Me.AboveRadio)
        Me.OptionGroup.Controls.Add(Me.BelowRadio)
        Me.OptionGroup.Location = New System.Drawing.Point(18, 145)
        Me.OptionGroup.Name = "fraOption"
        Me.OptionGroup.Size = New System.Drawing.Size(260, 49)
        Me.OptionGroup.TabIndex = 22
        Me.OptionGroup.TabStop = False
        Me.OptionGroup.Text = "Calculate volume"
        Me.OptionGroup.Visible = False
        '
        'BothRadio
        '
        Me.BothRadio.AutoSize = True
        Me.BothRadio.Checked = True
        Me.BothRadio.Location = New System.Drawing.Point(140, 19)
        Me.BothRadio.Name = "opBoth"
        Me.BothRadio.Size = New System.Drawing.Size(109, 17)
        Me.BothRadio.TabIndex = 2
        Me.BothRadio.TabStop = True
        Me.BothRadio.Text = "Above and below"
        Me.BothRadio.UseVisualStyleBackColor = True
        '
        'AboveRadio
        '
        Me.AboveRadio.AutoSize = True
        Me.AboveRadio.Location = New System.Drawing.Point(72, 19)
        Me.AboveRadio.Name = "opAbove"
        Me.AboveRadio.Size = New System.Drawing.Size(56, 17)
        Me.AboveRadio.TabIndex = 1
        Me.AboveRadio.Text = "Above"
        Me.AboveRadio.UseVisualStyleBackColor = True
        '
        'BelowRadio
        '
        Me.BelowRadio.AutoSize = True
        Me.BelowRadio.Location = New System.Drawing.Point(6, 19)
        Me.BelowRadio.Name = "opBelow"
        Me.BelowRadio.Size = New System.Drawing.Size(54, 17)
        Me.BelowRadio.TabIndex = 0
        Me.BelowRadio.Text = "Below"
        Me.BelowRadio.UseVisualStyleBackColor = True
        '
        'cmbFormat
        '
        Me.cmbFormat.BackColor = System.Drawing.SystemColors.Window
        Me.cmbFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbFormat.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbFormat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbFormat.Location = New System.Drawing.Point(183, 86)
        Me.cmbFormat.Name = "cmbFormat"
        Me.cmbFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbFormat.Size = New System.Drawing.Size(96, 22)
        Me.cmbFormat.TabIndex = 21
        Me.cmbFormat.Visible = False
        '
        'labS4
        '
        Me.labS4.BackColor = System.Drawing.SystemColors.Control
        Me.labS4.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS4.Location = New System.Drawing.Point(15, 89)
        Me.labS4.Name = "labS4"
        Me.labS4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS4.Size = New System.Drawing.Size(162, 19)
        Me.labS4.TabIndex = 20
        Me.labS4.Text = "Raster format:"
        Me.labS4.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 59)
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
        Me.txtResult.Location = New System.Drawing.Point(15, 60)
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
        Me.cmbLay.Location = New System.Drawing.Point(148, 13)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(131, 22)
        Me.cmbLay.TabIndex = 17
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(15, 42)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Output generated for active map under active data frame:"
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(15, 16)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(177, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "DEM Raster layer to perform Volume on:"
        '
        'frmETG_RasterVolume
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.HelpWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "frmETG_RasterVolume"
        Me.Text = "Create Raster Volume"
        Me.HelpWizard.ResumeLayout(False)
        Me.ParametersPage.ResumeLayout(False)
        Me.ParametersPage.PerformLayout()
        Me.OptionGroup.ResumeLayout(False)
        Me.OptionGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HelpWizard As NorlaTro.Wizard
    Friend WithEvents ParametersPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents cmbFormat As System.Windows.Forms.ComboBox
    Public WithEvents labS4 As System.Windows.Forms.Label
    Friend WithEvents OptionGroup As System.Windows.Forms.GroupBox
    Friend WithEvents AboveRadio As System.Windows.Forms.RadioButton
    Friend WithEvents BelowRadio As System.Windows.Forms.RadioButton
    Friend WithEvents LevelTextBox As System.Windows.Forms.TextBox
    Public WithEvents labS2 As System.Windows.Forms.Label
    Friend WithEvents BothRadio As System.Windows.Forms.RadioButton
End Class
