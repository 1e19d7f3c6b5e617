<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETG_Viewshed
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmETG_Viewshed))
        Me.MainWizard = New NorlaTro.Wizard
        Me.RasterPage = New NorlaTro.WizardPage
        Me.cmbRasterLay = New System.Windows.Forms.ComboBox
        Me.labS2 = New System.Windows.Forms.Label
        Me.cmbFormat = New System.Windows.Forms.ComboBox
        Me.labS4 = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.OptionsPage = New NorlaTro.WizardPage
        Me.UnitsLabel = New System.Windows.Forms.Label
        Me.RadioWaveTextBox = New System.Windows.Forms.TextBox
        Me.RefractTextBox = New System.Windows.Forms.TextBox
        Me.RadioWaveCheckBox = New System.Windows.Forms.CheckBox
        Me.RefractionCheckBox = New System.Windows.Forms.CheckBox
        Me.CurvCheckBox = New System.Windows.Forms.CheckBox
        Me.CutoffTextBox = New System.Windows.Forms.TextBox
        Me.OffsetTextBox = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.FieldList = New System.Windows.Forms.ComboBox
        Me.labS3 = New System.Windows.Forms.Label
        Me.MainWizard.SuspendLayout()
        Me.RasterPage.SuspendLayout()
        Me.OptionsPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.RasterPage)
        Me.MainWizard.Controls.Add(Me.OptionsPage)
        Me.MainWizard.HelpTitle = "Viewshed"
        Me.MainWizard.Location = New System.Drawing.Point(12, 6)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "Wizard1"
        Me.MainWizard.Pages.Add(Me.RasterPage)
        Me.MainWizard.Pages.Add(Me.OptionsPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'RasterPage
        '
        Me.RasterPage.BackEnabled = True
        Me.RasterPage.Controls.Add(Me.cmbRasterLay)
        Me.RasterPage.Controls.Add(Me.labS2)
        Me.RasterPage.Controls.Add(Me.cmbFormat)
        Me.RasterPage.Controls.Add(Me.labS4)
        Me.RasterPage.Controls.Add(Me.cmdResultShape)
        Me.RasterPage.Controls.Add(Me.txtResult)
        Me.RasterPage.Controls.Add(Me.cmbLay)
        Me.RasterPage.Controls.Add(Me.labS1)
        Me.RasterPage.Controls.Add(Me.labS0)
        Me.RasterPage.FinishEnabled = False
        Me.RasterPage.HelpText = Global.App.StringTable.sw(15384)
        Me.RasterPage.Location = New System.Drawing.Point(0, 50)
        Me.RasterPage.Name = "WizardPage1"
        Me.RasterPage.NextEnabled = False
        Me.RasterPage.Size = New System.Drawing.Size(285, 200)
        Me.RasterPage.TabIndex = 21
        Me.RasterPage.TabStop = False
        '
        'cmbRasterLay
        '
        Me.cmbRasterLay.BackColor = System.Drawing.SystemColors.Window
        Me.cmbRasterLay.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbRasterLay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRasterLay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbRasterLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbRasterLay.Location = New System.Drawing.Point(147, 60)
        Me.cmbRasterLay.Name = "cmbRasterLay"
        Me.cmbRasterLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbRasterLay.Size = New System.Drawing.Size(132, 22)
        Me.cmbRasterLay.TabIndex = 23
        Me.cmbRasterLay.Visible = False
        '
        'labS2
        '
        Me.labS2.BackColor = System.Drawing.SystemColors.Control
        Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS2.Location = New System.Drawing.Point(6, 63)
        Me.labS2.Name = "labS2"
        Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS2.Size = New System.Drawing.Size(127, 20)
        Me.labS2.TabIndex = 22
        Me.labS2.Text = "Digital Elevation Surface"
        Me.labS2.Visible = False
        '
        'cmbFormat
        '
        Me.cmbFormat.BackColor = System.Drawing.SystemColors.Window
        Me.cmbFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbFormat.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbFormat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbFormat.Location = New System.Drawing.Point(147, 161)
        Me.cmbFormat.Name = "cmbFormat"
        Me.cmbFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbFormat.Size = New System.Drawing.Size(132, 22)
        Me.cmbFormat.TabIndex = 21
        Me.cmbFormat.Visible = False
        '
        'labS4
        '
        Me.labS4.BackColor = System.Drawing.SystemColors.Control
        Me.labS4.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS4.Location = New System.Drawing.Point(6, 161)
        Me.labS4.Name = "labS4"
        Me.labS4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS4.Size = New System.Drawing.Size(127, 36)
        Me.labS4.TabIndex = 20
        Me.labS4.Text = "Output Raster Format"
        Me.labS4.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 117)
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
        Me.txtResult.Location = New System.Drawing.Point(15, 118)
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
        Me.cmbLay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay.Location = New System.Drawing.Point(147, 19)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(132, 22)
        Me.cmbLay.TabIndex = 17
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(6, 98)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Output Viewshed Raster"
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(6, 24)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(135, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Observer Points Layer"
        '
        'OptionsPage
        '
        Me.OptionsPage.BackEnabled = True
        Me.OptionsPage.Controls.Add(Me.UnitsLabel)
        Me.OptionsPage.Controls.Add(Me.RadioWaveTextBox)
        Me.OptionsPage.Controls.Add(Me.RefractTextBox)
        Me.OptionsPage.Controls.Add(Me.RadioWaveCheckBox)
        Me.OptionsPage.Controls.Add(Me.RefractionCheckBox)
        Me.OptionsPage.Controls.Add(Me.CurvCheckBox)
        Me.OptionsPage.Controls.Add(Me.CutoffTextBox)
        Me.OptionsPage.Controls.Add(Me.OffsetTextBox)
        Me.OptionsPage.Controls.Add(Me.Label2)
        Me.OptionsPage.Controls.Add(Me.Label1)
        Me.OptionsPage.Controls.Add(Me.FieldList)
        Me.OptionsPage.Controls.Add(Me.labS3)
        Me.OptionsPage.FinishEnabled = False
        Me.OptionsPage.HelpText = Global.App.StringTable.sw(15384)
        Me.OptionsPage.Location = New System.Drawing.Point(0, 50)
        Me.OptionsPage.Name = "WizardPage2"
        Me.OptionsPage.NextEnabled = False
        Me.OptionsPage.Size = New System.Drawing.Size(285, 200)
        Me.OptionsPage.TabIndex = 22
        Me.OptionsPage.TabStop = False
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(227, 76)
        Me.UnitsLabel.Name = "labUnits"
        Me.UnitsLabel.Size = New System.Drawing.Size(52, 13)
        Me.UnitsLabel.TabIndex = 37
        Me.UnitsLabel.Text = "Map Units"
        '
        'RadioWaveTextBox
        '
        Me.RadioWaveTextBox.Location = New System.Drawing.Point(197, 170)
        Me.RadioWaveTextBox.Name = "txtRadioWave"
        Me.RadioWaveTextBox.Size = New System.Drawing.Size(55, 20)
        Me.RadioWaveTextBox.TabIndex = 36
        Me.RadioWaveTextBox.Text = "0.25"
        Me.RadioWaveTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RefractTextBox
        '
        Me.RefractTextBox.Location = New System.Drawing.Point(197, 132)
        Me.RefractTextBox.Name = "txtRefract"
        Me.RefractTextBox.Size = New System.Drawing.Size(55, 20)
        Me.RefractTextBox.TabIndex = 35
        Me.RefractTextBox.Text = "0.13"
        Me.RefractTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RadioWaveCheckBox
        '
        Me.RadioWaveCheckBox.Location = New System.Drawing.Point(17, 165)
        Me.RadioWaveCheckBox.Name = "chkRadioWave"
        Me.RadioWaveCheckBox.Size = New System.Drawing.Size(173, 30)
        Me.RadioWaveCheckBox.TabIndex = 34
        Me.RadioWaveCheckBox.Text = "Correction for Radio Wave"
        Me.RadioWaveCheckBox.UseVisualStyleBackColor = True
        '
        'RefractionCheckBox
        '
        Me.RefractionCheckBox.AutoSize = True
        Me.RefractionCheckBox.Location = New System.Drawing.Point(18, 134)
        Me.RefractionCheckBox.Name = "chkRefraction"
        Me.RefractionCheckBox.Size = New System.Drawing.Size(154, 17)
        Me.RefractionCheckBox.TabIndex = 33
        Me.RefractionCheckBox.Text = "Correction for Refraction"
        Me.RefractionCheckBox.UseVisualStyleBackColor = True
        '
        'CurvCheckBox
        '
        Me.CurvCheckBox.AutoSize = True
        Me.CurvCheckBox.Location = New System.Drawing.Point(18, 103)
        Me.CurvCheckBox.Name = "chkCurv"
        Me.CurvCheckBox.Size = New System.Drawing.Size(178, 17)
        Me.CurvCheckBox.TabIndex = 32
        Me.CurvCheckBox.Text = "Correction for Earth's Curvature"
        Me.CurvCheckBox.UseVisualStyleBackColor = True
        '
        'CutoffTextBox
        '
        Me.CutoffTextBox.Location = New System.Drawing.Point(145, 73)
        Me.CutoffTextBox.Name = "txtOffB"
        Me.CutoffTextBox.Size = New System.Drawing.Size(76, 20)
        Me.CutoffTextBox.TabIndex = 31
        Me.CutoffTextBox.Text = "0"
        Me.CutoffTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OffsetTextBox
        '
        Me.OffsetTextBox.Location = New System.Drawing.Point(145, 46)
        Me.OffsetTextBox.Name = "txtCutoff"
        Me.OffsetTextBox.Size = New System.Drawing.Size(76, 20)
        Me.OffsetTextBox.TabIndex = 30
        Me.OffsetTextBox.Text = "0"
        Me.OffsetTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(15, 76)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(98, 13)
        Me.Label2.TabIndex = 29
        Me.Label2.Text = "Offset B"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(15, 49)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(81, 13)
        Me.Label1.TabIndex = 28
        Me.Label1.Text = "Cutoff Angle"
        '
        'FieldList
        '
        Me.FieldList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FieldList.FormattingEnabled = True
        Me.FieldList.Location = New System.Drawing.Point(145, 19)
        Me.FieldList.Name = "lstFields"
        Me.FieldList.Size = New System.Drawing.Size(98, 21)
        Me.FieldList.TabIndex = 27
        '
        'labS3
        '
        Me.labS3.BackColor = System.Drawing.SystemColors.Control
        Me.labS3.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS3.Location = New System.Drawing.Point(15, 22)
        Me.labS3.Name = "labS3"
        Me.labS3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS3.Size = New System.Drawing.Size(160, 13)
        Me.labS3.TabIndex = 20
        Me.labS3.Text = "Observer Points Height Field"
        '
        'frmETG_Viewshed
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "frmETG_Viewshed"
        Me.Text = "Viewshed"
        Me.MainWizard.ResumeLayout(False)
        Me.RasterPage.ResumeLayout(False)
        Me.RasterPage.PerformLayout()
        Me.OptionsPage.ResumeLayout(False)
        Me.OptionsPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents RasterPage As NorlaTro.WizardPage
    Friend WithEvents OptionsPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents labS3 As System.Windows.Forms.Label
    Friend WithEvents FieldList As System.Windows.Forms.ComboBox
    Public WithEvents cmbFormat As System.Windows.Forms.ComboBox
    Public WithEvents labS4 As System.Windows.Forms.Label
    Public WithEvents cmbRasterLay As System.Windows.Forms.ComboBox
    Public WithEvents labS2 As System.Windows.Forms.Label
    Friend WithEvents CutoffTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OffsetTextBox As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents RadioWaveTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RefractTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RadioWaveCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RefractionCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents CurvCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
End Class
