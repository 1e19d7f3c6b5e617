<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETG_ConstantRandom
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmETG_ConstantRandom))
        Me.MainWizard = New NorlaTro.Wizard
        Me.FirstPage = New NorlaTro.WizardPage
        Me.RandomGroup = New System.Windows.Forms.GroupBox
        Me.RandomLabel3 = New System.Windows.Forms.Label
        Me.RandomMaxTextBox = New System.Windows.Forms.TextBox
        Me.RandomLabel2 = New System.Windows.Forms.Label
        Me.RandomMinTextBox = New System.Windows.Forms.TextBox
        Me.ConstantOptionsGroup = New System.Windows.Forms.GroupBox
        Me.ConstantHintLabel = New System.Windows.Forms.Label
        Me.FloatOption = New System.Windows.Forms.RadioButton
        Me.IntOption = New System.Windows.Forms.RadioButton
        Me.ConstantValueTextBox = New System.Windows.Forms.TextBox
        Me.cmbFormat = New System.Windows.Forms.ComboBox
        Me.labS4 = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.SecondPage = New NorlaTro.WizardPage
        Me.MaxYTextBox = New System.Windows.Forms.TextBox
        Me.MinYTextBox = New System.Windows.Forms.TextBox
        Me.MaxXTextBox = New System.Windows.Forms.TextBox
        Me.MinXTextBox = New System.Windows.Forms.TextBox
        Me.MaxYLabel = New System.Windows.Forms.Label
        Me.MinYLabel = New System.Windows.Forms.Label
        Me.MaxXLabel = New System.Windows.Forms.Label
        Me.MinXLabel = New System.Windows.Forms.Label
        Me.WidthGroup = New System.Windows.Forms.GroupBox
        Me.OutputCsButton = New System.Windows.Forms.Button
        Me.SpatialRefLabel = New System.Windows.Forms.Label
        Me.UnitsLabel = New System.Windows.Forms.Label
        Me.CellSizeTextBox = New System.Windows.Forms.TextBox
        Me.labS2 = New System.Windows.Forms.Label
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS0 = New System.Windows.Forms.Label
        Me.MainWizard.SuspendLayout()
        Me.FirstPage.SuspendLayout()
        Me.RandomGroup.SuspendLayout()
        Me.ConstantOptionsGroup.SuspendLayout()
        Me.SecondPage.SuspendLayout()
        Me.WidthGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.FirstPage)
        Me.MainWizard.Controls.Add(Me.SecondPage)
        Me.MainWizard.HelpTitle = "Creating a random or constant raster"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "MainWizard"
        Me.MainWizard.Pages.Add(Me.FirstPage)
        Me.MainWizard.Pages.Add(Me.SecondPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'FirstPage
        '
        Me.FirstPage.BackEnabled = True
        Me.FirstPage.Controls.Add(Me.RandomGroup)
        Me.FirstPage.Controls.Add(Me.ConstantOptionsGroup)
        Me.FirstPage.Controls.Add(Me.cmbFormat)
        Me.FirstPage.Controls.Add(Me.labS4)
        Me.FirstPage.Controls.Add(Me.cmdResultShape)
        Me.FirstPage.Controls.Add(Me.txtResult)
        Me.FirstPage.Controls.Add(Me.labS1)
        Me.FirstPage.FinishEnabled = False
        Me.FirstPage.HelpText = "this is a test"
        Me.FirstPage.Location = New System.Drawing.Point(0, 50)
        Me.FirstPage.Name = "FirstPage"
        Me.FirstPage.NextEnabled = False
        Me.FirstPage.Size = New System.Drawing.Size(285, 200)
        Me.FirstPage.TabIndex = 21
        Me.FirstPage.TabStop = False
        '
        'RandomGroup
        '
        Me.RandomGroup.Controls.Add(Me.RandomLabel3)
        Me.RandomGroup.Controls.Add(Me.RandomMaxTextBox)
        Me.RandomGroup.Controls.Add(Me.RandomLabel2)
        Me.RandomGroup.Controls.Add(Me.RandomMinTextBox)
        Me.RandomGroup.Location = New System.Drawing.Point(18, 94)
        Me.RandomGroup.Name = "RandomGroup"
        Me.RandomGroup.Size = New System.Drawing.Size(255, 100)
        Me.RandomGroup.TabIndex = 39
        Me.RandomGroup.TabStop = False
        Me.RandomGroup.Text = "Constant values range:"
        Me.RandomGroup.Visible = False
        '
        'RandomLabel3
        '
        Me.RandomLabel3.AutoSize = True
        Me.RandomLabel3.Location = New System.Drawing.Point(48, 37)
        Me.RandomLabel3.Name = "RandomLabel3"
        Me.RandomLabel3.Size = New System.Drawing.Size(80, 13)
        Me.RandomLabel3.TabIndex = 39
        Me.RandomLabel3.Text = "Constant value:"
        '
        'RandomMaxTextBox
        '
        Me.RandomMaxTextBox.Location = New System.Drawing.Point(147, 60)
        Me.RandomMaxTextBox.Name = "RandomMaxTextBox"
        Me.RandomMaxTextBox.Size = New System.Drawing.Size(66, 20)
        Me.RandomMaxTextBox.TabIndex = 38
        Me.RandomMaxTextBox.Text = "0"
        Me.RandomMaxTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RandomLabel2
        '
        Me.RandomLabel2.AutoSize = True
        Me.RandomLabel2.Location = New System.Drawing.Point(48, 64)
        Me.RandomLabel2.Name = "RandomLabel2"
        Me.RandomLabel2.Size = New System.Drawing.Size(83, 13)
        Me.RandomLabel2.TabIndex = 37
        Me.RandomLabel2.Text = "Constant value:"
        '
        'RandomMinTextBox
        '
        Me.RandomMinTextBox.Location = New System.Drawing.Point(147, 34)
        Me.RandomMinTextBox.Name = "RandomMinTextBox"
        Me.RandomMinTextBox.Size = New System.Drawing.Size(66, 20)
        Me.RandomMinTextBox.TabIndex = 34
        Me.RandomMinTextBox.Text = "0"
        Me.RandomMinTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ConstantOptionsGroup
        '
        Me.ConstantOptionsGroup.Controls.Add(Me.ConstantHintLabel)
        Me.ConstantOptionsGroup.Controls.Add(Me.FloatOption)
        Me.ConstantOptionsGroup.Controls.Add(Me.IntOption)
        Me.ConstantOptionsGroup.Controls.Add(Me.ConstantValueTextBox)
        Me.ConstantOptionsGroup.Location = New System.Drawing.Point(18, 104)
        Me.ConstantOptionsGroup.Name = "ConstantOptionsGroup"
        Me.ConstantOptionsGroup.Size = New System.Drawing.Size(255, 90)
        Me.ConstantOptionsGroup.TabIndex = 22
        Me.ConstantOptionsGroup.TabStop = False
        Me.ConstantOptionsGroup.Text = "Random values range:"
        Me.ConstantOptionsGroup.Visible = False
        '
        'ConstantHintLabel
        '
        Me.ConstantHintLabel.AutoSize = True
        Me.ConstantHintLabel.Location = New System.Drawing.Point(3, 67)
        Me.ConstantHintLabel.Name = "ConstantHintLabel"
        Me.ConstantHintLabel.Size = New System.Drawing.Size(148, 13)
        Me.ConstantHintLabel.TabIndex = 37
        Me.ConstantHintLabel.Text = "Random resamples from 0-1:"
        '
        'FloatOption
        '
        Me.FloatOption.AutoSize = True
        Me.FloatOption.Location = New System.Drawing.Point(165, 28)
        Me.FloatOption.Name = "FloatOption"
        Me.FloatOption.Size = New System.Drawing.Size(48, 17)
        Me.FloatOption.TabIndex = 36
        Me.FloatOption.Text = "Float"
        Me.FloatOption.UseVisualStyleBackColor = True
        '
        'IntOption
        '
        Me.IntOption.AutoSize = True
        Me.IntOption.Checked = True
        Me.IntOption.Location = New System.Drawing.Point(14, 28)
        Me.IntOption.Name = "IntOption"
        Me.IntOption.Size = New System.Drawing.Size(58, 17)
        Me.IntOption.TabIndex = 35
        Me.IntOption.TabStop = True
        Me.IntOption.Text = "Integer"
        Me.IntOption.UseVisualStyleBackColor = True
        '
        'ConstantValueTextBox
        '
        Me.ConstantValueTextBox.Location = New System.Drawing.Point(165, 64)
        Me.ConstantValueTextBox.Name = "ConstantValueTextBox"
        Me.ConstantValueTextBox.Size = New System.Drawing.Size(66, 20)
        Me.ConstantValueTextBox.TabIndex = 34
        Me.ConstantValueTextBox.Text = "0"
        Me.ConstantValueTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cmbFormat
        '
        Me.cmbFormat.BackColor = System.Drawing.SystemColors.Window
        Me.cmbFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbFormat.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbFormat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbFormat.Location = New System.Drawing.Point(160, 65)
        Me.cmbFormat.Name = "cmbFormat"
        Me.cmbFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbFormat.Size = New System.Drawing.Size(113, 22)
        Me.cmbFormat.TabIndex = 21
        '
        'labS4
        '
        Me.labS4.BackColor = System.Drawing.SystemColors.Control
        Me.labS4.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS4.Location = New System.Drawing.Point(6, 68)
        Me.labS4.Name = "labS4"
        Me.labS4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS4.Size = New System.Drawing.Size(163, 19)
        Me.labS4.TabIndex = 20
        Me.labS4.Text = "Select output raster format:"
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 28)
        Me.cmdResultShape.Name = "cmdResultShape"
        Me.cmdResultShape.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdResultShape.Size = New System.Drawing.Size(25, 21)
        Me.cmdResultShape.TabIndex = 19
        Me.cmdResultShape.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdResultShape.UseVisualStyleBackColor = False
        '
        'txtResult
        '
        Me.txtResult.AcceptsReturn = True
        Me.txtResult.BackColor = System.Drawing.SystemColors.Window
        Me.txtResult.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtResult.Enabled = False
        Me.txtResult.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(15, 29)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(223, 20)
        Me.txtResult.TabIndex = 18
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(12, 9)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Type a name for the raster to be created:"
        '
        'SecondPage
        '
        Me.SecondPage.BackEnabled = True
        Me.SecondPage.Controls.Add(Me.MaxYTextBox)
        Me.SecondPage.Controls.Add(Me.MinYTextBox)
        Me.SecondPage.Controls.Add(Me.MaxXTextBox)
        Me.SecondPage.Controls.Add(Me.MinXTextBox)
        Me.SecondPage.Controls.Add(Me.MaxYLabel)
        Me.SecondPage.Controls.Add(Me.MinYLabel)
        Me.SecondPage.Controls.Add(Me.MaxXLabel)
        Me.SecondPage.Controls.Add(Me.MinXLabel)
        Me.SecondPage.Controls.Add(Me.WidthGroup)
        Me.SecondPage.Controls.Add(Me.UnitsLabel)
        Me.SecondPage.Controls.Add(Me.CellSizeTextBox)
        Me.SecondPage.Controls.Add(Me.labS2)
        Me.SecondPage.Controls.Add(Me.cmbLay)
        Me.SecondPage.Controls.Add(Me.labS0)
        Me.SecondPage.FinishEnabled = False
        Me.SecondPage.HelpText = "Choose the parameters from where the extent and the spatial reference of the last" & _
            " layer generated."
        Me.SecondPage.Location = New System.Drawing.Point(0, 50)
        Me.SecondPage.Name = "SecondPage"
        Me.SecondPage.NextEnabled = False
        Me.SecondPage.Size = New System.Drawing.Size(285, 200)
        Me.SecondPage.TabIndex = 22
        Me.SecondPage.TabStop = False
        '
        'MaxYTextBox
        '
        Me.MaxYTextBox.Location = New System.Drawing.Point(189, 108)
        Me.MaxYTextBox.Name = "MaxYTextBox"
        Me.MaxYTextBox.Size = New System.Drawing.Size(85, 20)
        Me.MaxYTextBox.TabIndex = 50
        Me.MaxYTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'MinYTextBox
        '
        Me.MinYTextBox.Location = New System.Drawing.Point(189, 82)
        Me.MinYTextBox.Name = "MinYTextBox"
        Me.MinYTextBox.Size = New System.Drawing.Size(85, 20)
        Me.MinYTextBox.TabIndex = 49
        Me.MinYTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'MaxXTextBox
        '
        Me.MaxXTextBox.Location = New System.Drawing.Point(54, 108)
        Me.MaxXTextBox.Name = "MaxXTextBox"
        Me.MaxXTextBox.Size = New System.Drawing.Size(85, 20)
        Me.MaxXTextBox.TabIndex = 48
        Me.MaxXTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'MinXTextBox
        '
        Me.MinXTextBox.Location = New System.Drawing.Point(54, 82)
        Me.MinXTextBox.Name = "MinXTextBox"
        Me.MinXTextBox.Size = New System.Drawing.Size(85, 20)
        Me.MinXTextBox.TabIndex = 47
        Me.MinXTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'MaxYLabel
        '
        Me.MaxYLabel.AutoSize = True
        Me.MaxYLabel.Location = New System.Drawing.Point(146, 111)
        Me.MaxYLabel.Name = "MaxYLabel"
        Me.MaxYLabel.Size = New System.Drawing.Size(40, 13)
        Me.MaxYLabel.TabIndex = 46
        Me.MaxYLabel.Text = "Y max.:"
        '
        'MinYLabel
        '
        Me.MinYLabel.AutoSize = True
        Me.MinYLabel.Location = New System.Drawing.Point(146, 85)
        Me.MinYLabel.Name = "MinYLabel"
        Me.MinYLabel.Size = New System.Drawing.Size(37, 13)
        Me.MinYLabel.TabIndex = 45
        Me.MinYLabel.Text = "Y min.:"
        '
        'MaxXLabel
        '
        Me.MaxXLabel.AutoSize = True
        Me.MaxXLabel.Location = New System.Drawing.Point(11, 111)
        Me.MaxXLabel.Name = "MaxXLabel"
        Me.MaxXLabel.Size = New System.Drawing.Size(40, 13)
        Me.MaxXLabel.TabIndex = 44
        Me.MaxXLabel.Text = "X max.:"
        '
        'MinXLabel
        '
        Me.MinXLabel.AutoSize = True
        Me.MinXLabel.Location = New System.Drawing.Point(11, 85)
        Me.MinXLabel.Name = "MinXLabel"
        Me.MinXLabel.Size = New System.Drawing.Size(37, 13)
        Me.MinXLabel.TabIndex = 43
        Me.MinXLabel.Text = "X min.:"
        '
        'WidthGroup
        '
        Me.WidthGroup.Controls.Add(Me.OutputCsButton)
        Me.WidthGroup.Controls.Add(Me.SpatialRefLabel)
        Me.WidthGroup.Location = New System.Drawing.Point(10, 137)
        Me.WidthGroup.Name = "WidthGroup"
        Me.WidthGroup.Size = New System.Drawing.Size(272, 57)
        Me.WidthGroup.TabIndex = 35
        Me.WidthGroup.TabStop = False
        Me.WidthGroup.Text = "Output coordinate System:"
        '
        'OutputCsButton
        '
        Me.OutputCsButton.Location = New System.Drawing.Point(3, 32)
        Me.OutputCsButton.Name = "OutputCsButton"
        Me.OutputCsButton.Size = New System.Drawing.Size(260, 23)
        Me.OutputCsButton.TabIndex = 4
        Me.OutputCsButton.Text = "Change..."
        Me.OutputCsButton.UseVisualStyleBackColor = True
        '
        'SpatialRefLabel
        '
        Me.SpatialRefLabel.AutoSize = True
        Me.SpatialRefLabel.Location = New System.Drawing.Point(8, 16)
        Me.SpatialRefLabel.Name = "SpatialRefLabel"
        Me.SpatialRefLabel.Size = New System.Drawing.Size(56, 13)
        Me.SpatialRefLabel.TabIndex = 3
        Me.SpatialRefLabel.Text = "Unknown"
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(214, 18)
        Me.UnitsLabel.Name = "UnitsLabel"
        Me.UnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.UnitsLabel.TabIndex = 34
        Me.UnitsLabel.Text = "Units"
        '
        'CellSizeTextBox
        '
        Me.CellSizeTextBox.Location = New System.Drawing.Point(142, 15)
        Me.CellSizeTextBox.Name = "CellSizeTextBox"
        Me.CellSizeTextBox.Size = New System.Drawing.Size(66, 20)
        Me.CellSizeTextBox.TabIndex = 33
        Me.CellSizeTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labS2
        '
        Me.labS2.BackColor = System.Drawing.SystemColors.Control
        Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS2.Location = New System.Drawing.Point(11, 16)
        Me.labS2.Name = "labS2"
        Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS2.Size = New System.Drawing.Size(103, 16)
        Me.labS2.TabIndex = 32
        Me.labS2.Text = "Raster cell size:"
        '
        'cmbLay
        '
        Me.cmbLay.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLay.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay.Location = New System.Drawing.Point(165, 46)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(109, 22)
        Me.cmbLay.TabIndex = 19
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(10, 49)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(177, 17)
        Me.labS0.TabIndex = 18
        Me.labS0.Text = "Use an existing layer as model:"
        '
        'frmETG_ConstantRandom
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "frmETG_ConstantRandom"
        Me.Text = "Creating a random or constant raster"
        Me.MainWizard.ResumeLayout(False)
        Me.FirstPage.ResumeLayout(False)
        Me.FirstPage.PerformLayout()
        Me.RandomGroup.ResumeLayout(False)
        Me.RandomGroup.PerformLayout()
        Me.ConstantOptionsGroup.ResumeLayout(False)
        Me.ConstantOptionsGroup.PerformLayout()
        Me.SecondPage.ResumeLayout(False)
        Me.SecondPage.PerformLayout()
        Me.WidthGroup.ResumeLayout(False)
        Me.WidthGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents FirstPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents cmbFormat As System.Windows.Forms.ComboBox
    Public WithEvents labS4 As System.Windows.Forms.Label
    Friend WithEvents ConstantOptionsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SecondPage As NorlaTro.WizardPage
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS0 As System.Windows.Forms.Label
    Friend WithEvents ConstantValueTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents CellSizeTextBox As System.Windows.Forms.TextBox
    Public WithEvents labS2 As System.Windows.Forms.Label
    Friend WithEvents ConstantHintLabel As System.Windows.Forms.Label
    Friend WithEvents FloatOption As System.Windows.Forms.RadioButton
    Friend WithEvents IntOption As System.Windows.Forms.RadioButton
    Friend WithEvents MaxYTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MinYTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MaxXTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MinXTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MaxYLabel As System.Windows.Forms.Label
    Friend WithEvents MinYLabel As System.Windows.Forms.Label
    Friend WithEvents MaxXLabel As System.Windows.Forms.Label
    Friend WithEvents MinXLabel As System.Windows.Forms.Label
    Friend WithEvents WidthGroup As System.Windows.Forms.GroupBox
    Friend WithEvents OutputCsButton As System.Windows.Forms.Button
    Friend WithEvents SpatialRefLabel As System.Windows.Forms.Label
    Friend WithEvents RandomGroup As System.Windows.Forms.GroupBox
    Friend WithEvents RandomLabel3 As System.Windows.Forms.Label
    Friend WithEvents RandomMaxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RandomLabel2 As System.Windows.Forms.Label
    Friend WithEvents RandomMinTextBox As System.Windows.Forms.TextBox
End Class
