<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETG_ContoursToRaster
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmETG_ContoursToRaster))
        Me.MainWizard = New NorlaTro.Wizard()
        Me.FormatPage = New NorlaTro.WizardPage()
        Me.cmbFormat = New System.Windows.Forms.ComboBox()
        Me.FormatLabel = New System.Windows.Forms.Label()
        Me.cmdResultShape = New System.Windows.Forms.Button()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.cmbLay = New System.Windows.Forms.ComboBox()
        Me.ResultLabel = New System.Windows.Forms.Label()
        Me.LayerLabel = New System.Windows.Forms.Label()
        Me.FieldPage = New NorlaTro.WizardPage()
        Me.UnitsLabel = New System.Windows.Forms.Label()
        Me.CellSizeBox = New System.Windows.Forms.TextBox()
        Me.FieldCombo = New System.Windows.Forms.ComboBox()
        Me.FieldLabel = New System.Windows.Forms.Label()
        Me.CellSizeLabel = New System.Windows.Forms.Label()
        Me.MainWizard.SuspendLayout()
        Me.FormatPage.SuspendLayout()
        Me.FieldPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.FormatPage)
        Me.MainWizard.Controls.Add(Me.FieldPage)
        Me.MainWizard.HelpTitle = ""
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "MainWizard"
        Me.MainWizard.Pages.Add(Me.FormatPage)
        Me.MainWizard.Pages.Add(Me.FieldPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'FormatPage
        '
        Me.FormatPage.BackEnabled = True
        Me.FormatPage.Controls.Add(Me.cmbFormat)
        Me.FormatPage.Controls.Add(Me.FormatLabel)
        Me.FormatPage.Controls.Add(Me.cmdResultShape)
        Me.FormatPage.Controls.Add(Me.txtResult)
        Me.FormatPage.Controls.Add(Me.cmbLay)
        Me.FormatPage.Controls.Add(Me.ResultLabel)
        Me.FormatPage.Controls.Add(Me.LayerLabel)
        Me.FormatPage.FinishEnabled = False
        Me.FormatPage.HelpText = ""
        Me.FormatPage.Location = New System.Drawing.Point(0, 50)
        Me.FormatPage.Name = "FormatPage"
        Me.FormatPage.NextEnabled = False
        Me.FormatPage.Size = New System.Drawing.Size(285, 200)
        Me.FormatPage.TabIndex = 21
        Me.FormatPage.TabStop = False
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
        Me.FormatLabel.Name = "FormatLabel"
        Me.FormatLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FormatLabel.Size = New System.Drawing.Size(254, 17)
        Me.FormatLabel.TabIndex = 20
        Me.FormatLabel.Text = "Select the number format:"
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
        'cmbLay
        '
        Me.cmbLay.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLay.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay.Location = New System.Drawing.Point(15, 45)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(254, 22)
        Me.cmbLay.TabIndex = 17
        '
        'ResultLabel
        '
        Me.ResultLabel.BackColor = System.Drawing.SystemColors.Control
        Me.ResultLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ResultLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ResultLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ResultLabel.Location = New System.Drawing.Point(15, 84)
        Me.ResultLabel.Name = "ResultLabel"
        Me.ResultLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ResultLabel.Size = New System.Drawing.Size(254, 17)
        Me.ResultLabel.TabIndex = 16
        Me.ResultLabel.Text = "Save result as:"
        Me.ResultLabel.Visible = False
        '
        'LayerLabel
        '
        Me.LayerLabel.BackColor = System.Drawing.SystemColors.Control
        Me.LayerLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LayerLabel.Location = New System.Drawing.Point(15, 25)
        Me.LayerLabel.Name = "LayerLabel"
        Me.LayerLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerLabel.Size = New System.Drawing.Size(177, 17)
        Me.LayerLabel.TabIndex = 15
        Me.LayerLabel.Text = "Select a contour layer: "
        '
        'FieldPage
        '
        Me.FieldPage.BackEnabled = True
        Me.FieldPage.Controls.Add(Me.UnitsLabel)
        Me.FieldPage.Controls.Add(Me.CellSizeBox)
        Me.FieldPage.Controls.Add(Me.FieldCombo)
        Me.FieldPage.Controls.Add(Me.FieldLabel)
        Me.FieldPage.Controls.Add(Me.CellSizeLabel)
        Me.FieldPage.FinishEnabled = False
        Me.FieldPage.HelpText = ""
        Me.FieldPage.Location = New System.Drawing.Point(0, 50)
        Me.FieldPage.Name = "FieldPage"
        Me.FieldPage.NextEnabled = False
        Me.FieldPage.Size = New System.Drawing.Size(285, 200)
        Me.FieldPage.TabIndex = 22
        Me.FieldPage.TabStop = False
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(208, 119)
        Me.UnitsLabel.Name = "UnitsLabel"
        Me.UnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.UnitsLabel.TabIndex = 28
        Me.UnitsLabel.Text = "Units"
        '
        'CellSizeBox
        '
        Me.CellSizeBox.Location = New System.Drawing.Point(136, 116)
        Me.CellSizeBox.Name = "CellSizeBox"
        Me.CellSizeBox.Size = New System.Drawing.Size(66, 20)
        Me.CellSizeBox.TabIndex = 26
        Me.CellSizeBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'FieldCombo
        '
        Me.FieldCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FieldCombo.FormattingEnabled = True
        Me.FieldCombo.Location = New System.Drawing.Point(12, 47)
        Me.FieldCombo.Name = "FieldCombo"
        Me.FieldCombo.Size = New System.Drawing.Size(229, 21)
        Me.FieldCombo.TabIndex = 27
        '
        'FieldLabel
        '
        Me.FieldLabel.BackColor = System.Drawing.SystemColors.Control
        Me.FieldLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.FieldLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FieldLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FieldLabel.Location = New System.Drawing.Point(15, 16)
        Me.FieldLabel.Name = "FieldLabel"
        Me.FieldLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FieldLabel.Size = New System.Drawing.Size(187, 17)
        Me.FieldLabel.TabIndex = 20
        Me.FieldLabel.Text = "Select the attribute field:"
        '
        'CellSizeLabel
        '
        Me.CellSizeLabel.BackColor = System.Drawing.SystemColors.Control
        Me.CellSizeLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.CellSizeLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CellSizeLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CellSizeLabel.Location = New System.Drawing.Point(9, 119)
        Me.CellSizeLabel.Name = "CellSizeLabel"
        Me.CellSizeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CellSizeLabel.Size = New System.Drawing.Size(103, 16)
        Me.CellSizeLabel.TabIndex = 18
        Me.CellSizeLabel.Text = "Cell size: "
        '
        'frmETG_ContoursToRaster
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "frmETG_ContoursToRaster"
        Me.Text = ""
        Me.MainWizard.ResumeLayout(False)
        Me.FormatPage.ResumeLayout(False)
        Me.FormatPage.PerformLayout()
        Me.FieldPage.ResumeLayout(False)
        Me.FieldPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents FormatPage As NorlaTro.WizardPage
    Friend WithEvents FieldPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents ResultLabel As System.Windows.Forms.Label
    Public WithEvents LayerLabel As System.Windows.Forms.Label
    Public WithEvents CellSizeLabel As System.Windows.Forms.Label
    Public WithEvents FieldLabel As System.Windows.Forms.Label
    Friend WithEvents FieldCombo As System.Windows.Forms.ComboBox
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents CellSizeBox As System.Windows.Forms.TextBox
    Public WithEvents cmbFormat As System.Windows.Forms.ComboBox
    Public WithEvents FormatLabel As System.Windows.Forms.Label
End Class
