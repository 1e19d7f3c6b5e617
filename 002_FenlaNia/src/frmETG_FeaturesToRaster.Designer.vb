<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETG_FeaturesToRaster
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmETG_FeaturesToRaster))
        Me.MainWizard = New NorlaTro.Wizard()
        Me.FirstPage = New NorlaTro.WizardPage()
        Me.cmbFormat = New System.Windows.Forms.ComboBox()
        Me.FormatLabel = New System.Windows.Forms.Label()
        Me.cmdResultShape = New System.Windows.Forms.Button()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.LayerCombo = New System.Windows.Forms.ComboBox()
        Me.LayerLabel = New System.Windows.Forms.Label()
        Me.LayerPromptLabel = New System.Windows.Forms.Label()
        Me.SecondPage = New NorlaTro.WizardPage()
        Me.RasterCombo = New System.Windows.Forms.ComboBox()
        Me.RasterLabel = New System.Windows.Forms.Label()
        Me.PriorityCombo = New System.Windows.Forms.ComboBox()
        Me.PriorityLabel = New System.Windows.Forms.Label()
        Me.UnitsLabel = New System.Windows.Forms.Label()
        Me.CellSizeTextBox = New System.Windows.Forms.TextBox()
        Me.FieldList = New System.Windows.Forms.ComboBox()
        Me.FieldPromptLabel = New System.Windows.Forms.Label()
        Me.FormatPromptLabel = New System.Windows.Forms.Label()
        Me.MainWizard.SuspendLayout()
        Me.FirstPage.SuspendLayout()
        Me.SecondPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.FirstPage)
        Me.MainWizard.Controls.Add(Me.SecondPage)
        Me.MainWizard.HelpTitle = "Feature Template to Raster"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "Wizard1"
        Me.MainWizard.Pages.Add(Me.FirstPage)
        Me.MainWizard.Pages.Add(Me.SecondPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'FirstPage
        '
        Me.FirstPage.BackEnabled = True
        Me.FirstPage.Controls.Add(Me.cmbFormat)
        Me.FirstPage.Controls.Add(Me.FormatLabel)
        Me.FirstPage.Controls.Add(Me.cmdResultShape)
        Me.FirstPage.Controls.Add(Me.txtResult)
        Me.FirstPage.Controls.Add(Me.LayerCombo)
        Me.FirstPage.Controls.Add(Me.LayerLabel)
        Me.FirstPage.Controls.Add(Me.LayerPromptLabel)
        Me.FirstPage.FinishEnabled = False
        Me.FirstPage.HelpText = "You have to specify the combination of parameters. The raster will be created sak" & _
            "ing in account the specified input coordinate and vertical units." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.FirstPage.Location = New System.Drawing.Point(0, 50)
        Me.FirstPage.Name = "WizardPage1"
        Me.FirstPage.NextEnabled = False
        Me.FirstPage.Size = New System.Drawing.Size(285, 200)
        Me.FirstPage.TabIndex = 21
        Me.FirstPage.TabStop = False
        '
        'cmbFormat
        '
        Me.cmbFormat.BackColor = System.Drawing.SystemColors.Window
        Me.cmbFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbFormat.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbFormat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbFormat.Location = New System.Drawing.Point(15, 161)
        Me.cmbFormat.Name = "cmbFormat"
        Me.cmbFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbFormat.Size = New System.Drawing.Size(223, 22)
        Me.cmbFormat.TabIndex = 21
        Me.cmbFormat.Visible = False
        '
        'FormatLabel
        '
        Me.FormatLabel.BackColor = System.Drawing.SystemColors.Control
        Me.FormatLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormatLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormatLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FormatLabel.Location = New System.Drawing.Point(15, 141)
        Me.FormatLabel.Name = "labS4"
        Me.FormatLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FormatLabel.Size = New System.Drawing.Size(254, 17)
        Me.FormatLabel.TabIndex = 20
        Me.FormatLabel.Text = "Please specify text file to hold attribute table:"
        Me.FormatLabel.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 103)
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
        Me.txtResult.Location = New System.Drawing.Point(15, 104)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(223, 20)
        Me.txtResult.TabIndex = 18
        Me.txtResult.Visible = False
        '
        'LayerCombo
        '
        Me.LayerCombo.BackColor = System.Drawing.SystemColors.Window
        Me.LayerCombo.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerCombo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerCombo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LayerCombo.Location = New System.Drawing.Point(15, 45)
        Me.LayerCombo.Name = "cmbLay"
        Me.LayerCombo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerCombo.Size = New System.Drawing.Size(254, 22)
        Me.LayerCombo.TabIndex = 17
        '
        'LayerLabel
        '
        Me.LayerLabel.BackColor = System.Drawing.SystemColors.Control
        Me.LayerLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LayerLabel.Location = New System.Drawing.Point(15, 84)
        Me.LayerLabel.Name = "labS1"
        Me.LayerLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerLabel.Size = New System.Drawing.Size(254, 17)
        Me.LayerLabel.TabIndex = 16
        Me.LayerLabel.Text = "Output Raster File Name:"
        Me.LayerLabel.Visible = False
        '
        'LayerPromptLabel
        '
        Me.LayerPromptLabel.BackColor = System.Drawing.SystemColors.Control
        Me.LayerPromptLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerPromptLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerPromptLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LayerPromptLabel.Location = New System.Drawing.Point(15, 25)
        Me.LayerPromptLabel.Name = "labS0"
        Me.LayerPromptLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerPromptLabel.Size = New System.Drawing.Size(177, 17)
        Me.LayerPromptLabel.TabIndex = 15
        Me.LayerPromptLabel.Text = "Input Feature Template:"
        '
        'SecondPage
        '
        Me.SecondPage.BackEnabled = True
        Me.SecondPage.Controls.Add(Me.RasterCombo)
        Me.SecondPage.Controls.Add(Me.RasterLabel)
        Me.SecondPage.Controls.Add(Me.PriorityCombo)
        Me.SecondPage.Controls.Add(Me.PriorityLabel)
        Me.SecondPage.Controls.Add(Me.UnitsLabel)
        Me.SecondPage.Controls.Add(Me.CellSizeTextBox)
        Me.SecondPage.Controls.Add(Me.FieldList)
        Me.SecondPage.Controls.Add(Me.FieldPromptLabel)
        Me.SecondPage.Controls.Add(Me.FormatPromptLabel)
        Me.SecondPage.FinishEnabled = False
        Me.SecondPage.HelpText = "You have to specify the combination of parameters. The raster will be created sak" & _
            "ing in account the specified input coordinate and vertical units." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.SecondPage.Location = New System.Drawing.Point(0, 50)
        Me.SecondPage.Name = "WizardPage2"
        Me.SecondPage.NextEnabled = False
        Me.SecondPage.Size = New System.Drawing.Size(285, 200)
        Me.SecondPage.TabIndex = 22
        Me.SecondPage.TabStop = False
        '
        'RasterCombo
        '
        Me.RasterCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RasterCombo.FormattingEnabled = True
        Me.RasterCombo.Location = New System.Drawing.Point(18, 173)
        Me.RasterCombo.Name = "cmbRaster"
        Me.RasterCombo.Size = New System.Drawing.Size(229, 21)
        Me.RasterCombo.TabIndex = 32
        '
        'RasterLabel
        '
        Me.RasterLabel.AutoSize = True
        Me.RasterLabel.Location = New System.Drawing.Point(15, 157)
        Me.RasterLabel.Name = "Label2"
        Me.RasterLabel.Size = New System.Drawing.Size(173, 13)
        Me.RasterLabel.TabIndex = 31
        Me.RasterLabel.Text = "Optional Raster for Snap and Clip:"
        '
        'PriorityCombo
        '
        Me.PriorityCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PriorityCombo.FormattingEnabled = True
        Me.PriorityCombo.Location = New System.Drawing.Point(18, 116)
        Me.PriorityCombo.Name = "cmbPriority"
        Me.PriorityCombo.Size = New System.Drawing.Size(229, 21)
        Me.PriorityCombo.TabIndex = 30
        '
        'PriorityLabel
        '
        Me.PriorityLabel.AutoSize = True
        Me.PriorityLabel.Location = New System.Drawing.Point(15, 100)
        Me.PriorityLabel.Name = "Label1"
        Me.PriorityLabel.Size = New System.Drawing.Size(141, 13)
        Me.PriorityLabel.TabIndex = 29
        Me.PriorityLabel.Text = "Priority Field (largest value):"
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(217, 60)
        Me.UnitsLabel.Name = "lblUnits"
        Me.UnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.UnitsLabel.TabIndex = 28
        Me.UnitsLabel.Text = "units"
        '
        'CellSizeTextBox
        '
        Me.CellSizeTextBox.Location = New System.Drawing.Point(145, 57)
        Me.CellSizeTextBox.Name = "txtCellSize"
        Me.CellSizeTextBox.Size = New System.Drawing.Size(66, 20)
        Me.CellSizeTextBox.TabIndex = 26
        Me.CellSizeTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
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
        'FieldPromptLabel
        '
        Me.FieldPromptLabel.BackColor = System.Drawing.SystemColors.Control
        Me.FieldPromptLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.FieldPromptLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FieldPromptLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FieldPromptLabel.Location = New System.Drawing.Point(15, 22)
        Me.FieldPromptLabel.Name = "labS3"
        Me.FieldPromptLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FieldPromptLabel.Size = New System.Drawing.Size(160, 13)
        Me.FieldPromptLabel.TabIndex = 20
        Me.FieldPromptLabel.Text = "Assign Raster Values from Field:"
        '
        'FormatPromptLabel
        '
        Me.FormatPromptLabel.BackColor = System.Drawing.SystemColors.Control
        Me.FormatPromptLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormatPromptLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormatPromptLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FormatPromptLabel.Location = New System.Drawing.Point(15, 60)
        Me.FormatPromptLabel.Name = "labS2"
        Me.FormatPromptLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FormatPromptLabel.Size = New System.Drawing.Size(103, 16)
        Me.FormatPromptLabel.TabIndex = 18
        Me.FormatPromptLabel.Text = "Output Cell Size:"
        '
        'frmETG_FeaturesToRaster
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "frmETG_FeaturesToRaster"
        Me.Text = "Feature Template to Raster"
        Me.MainWizard.ResumeLayout(False)
        Me.FirstPage.ResumeLayout(False)
        Me.FirstPage.PerformLayout()
        Me.SecondPage.ResumeLayout(False)
        Me.SecondPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents FirstPage As NorlaTro.WizardPage
    Friend WithEvents SecondPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents LayerCombo As System.Windows.Forms.ComboBox
    Public WithEvents LayerLabel As System.Windows.Forms.Label
    Public WithEvents LayerPromptLabel As System.Windows.Forms.Label
    Public WithEvents FormatPromptLabel As System.Windows.Forms.Label
    Public WithEvents FieldPromptLabel As System.Windows.Forms.Label
    Friend WithEvents FieldList As System.Windows.Forms.ComboBox
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents CellSizeTextBox As System.Windows.Forms.TextBox
    Public WithEvents cmbFormat As System.Windows.Forms.ComboBox
    Public WithEvents FormatLabel As System.Windows.Forms.Label
    Friend WithEvents RasterCombo As System.Windows.Forms.ComboBox
    Friend WithEvents RasterLabel As System.Windows.Forms.Label
    Friend WithEvents PriorityCombo As System.Windows.Forms.ComboBox
    Friend WithEvents PriorityLabel As System.Windows.Forms.Label
End Class
