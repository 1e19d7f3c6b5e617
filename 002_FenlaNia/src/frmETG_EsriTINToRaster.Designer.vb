<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETG_EsriTINToRaster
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmETG_EsriTINToRaster))
        Me.ExportWizard = New NorlaTro.Wizard
        Me.FormatPage = New NorlaTro.WizardPage
        Me.cmbFormat = New System.Windows.Forms.ComboBox
        Me.labS4 = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.CellSizePage = New NorlaTro.WizardPage
        Me.UnitsLabel = New System.Windows.Forms.Label
        Me.CellSizeTextBox = New System.Windows.Forms.TextBox
        Me.labS2 = New System.Windows.Forms.Label
        Me.ExportWizard.SuspendLayout()
        Me.FormatPage.SuspendLayout()
        Me.CellSizePage.SuspendLayout()
        Me.SuspendLayout()
        '
        'ExportWizard
        '
        Me.ExportWizard.Controls.Add(Me.FormatPage)
        Me.ExportWizard.Controls.Add(Me.CellSizePage)
        Me.ExportWizard.HelpTitle = "Generate Raster from TIN"
        Me.ExportWizard.Location = New System.Drawing.Point(12, 12)
        Me.ExportWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.ExportWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.ExportWizard.Name = "Wizard1"
        Me.ExportWizard.Pages.Add(Me.FormatPage)
        Me.ExportWizard.Pages.Add(Me.CellSizePage)
        Me.ExportWizard.Size = New System.Drawing.Size(460, 290)
        Me.ExportWizard.StartItemIndex = 0
        Me.ExportWizard.TabIndex = 0
        '
        'FormatPage
        '
        Me.FormatPage.BackEnabled = True
        Me.FormatPage.Controls.Add(Me.cmbFormat)
        Me.FormatPage.Controls.Add(Me.labS4)
        Me.FormatPage.Controls.Add(Me.cmdResultShape)
        Me.FormatPage.Controls.Add(Me.txtResult)
        Me.FormatPage.Controls.Add(Me.cmbLay)
        Me.FormatPage.Controls.Add(Me.labS1)
        Me.FormatPage.Controls.Add(Me.labS0)
        Me.FormatPage.FinishEnabled = False
        Me.FormatPage.HelpText = "Please enter a name for the Raster Dataset that you wish to generate from the TIN" & _
            "."
        Me.FormatPage.Location = New System.Drawing.Point(0, 50)
        Me.FormatPage.Name = "WizardPage1"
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
        'labS4
        '
        Me.labS4.BackColor = System.Drawing.SystemColors.Control
        Me.labS4.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS4.Location = New System.Drawing.Point(15, 141)
        Me.labS4.Name = "labS4"
        Me.labS4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS4.Size = New System.Drawing.Size(254, 17)
        Me.labS4.TabIndex = 20
        Me.labS4.Text = "Format for new raster dataset:"
        Me.labS4.Visible = False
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
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(15, 84)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Select a path and enter a name for the output Raster Dataset:"
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(15, 25)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(177, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Select a TIN Layer:"
        '
        'CellSizePage
        '
        Me.CellSizePage.BackEnabled = True
        Me.CellSizePage.Controls.Add(Me.UnitsLabel)
        Me.CellSizePage.Controls.Add(Me.CellSizeTextBox)
        Me.CellSizePage.Controls.Add(Me.labS2)
        Me.CellSizePage.FinishEnabled = False
        Me.CellSizePage.HelpText = "Please enter a name for the Raster Dataset that you wish to generate from the TIN" & _
            "."
        Me.CellSizePage.Location = New System.Drawing.Point(0, 50)
        Me.CellSizePage.Name = "WizardPage2"
        Me.CellSizePage.NextEnabled = False
        Me.CellSizePage.Size = New System.Drawing.Size(285, 200)
        Me.CellSizePage.TabIndex = 22
        Me.CellSizePage.TabStop = False
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(220, 22)
        Me.UnitsLabel.Name = "lblUnits"
        Me.UnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.UnitsLabel.TabIndex = 28
        Me.UnitsLabel.Text = " Units"
        '
        'CellSizeTextBox
        '
        Me.CellSizeTextBox.Location = New System.Drawing.Point(148, 19)
        Me.CellSizeTextBox.Name = "txtCellSize"
        Me.CellSizeTextBox.Size = New System.Drawing.Size(66, 20)
        Me.CellSizeTextBox.TabIndex = 26
        Me.CellSizeTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labS2
        '
        Me.labS2.BackColor = System.Drawing.SystemColors.Control
        Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS2.Location = New System.Drawing.Point(21, 22)
        Me.labS2.Name = "labS2"
        Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS2.Size = New System.Drawing.Size(103, 16)
        Me.labS2.TabIndex = 18
        Me.labS2.Text = "Enter a cell size:"
        '
        'frmETG_EsriTINToRaster
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.ExportWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "frmETG_EsriTINToRaster"
        Me.Text = "Generate Raster from TIN"
        Me.ExportWizard.ResumeLayout(False)
        Me.FormatPage.ResumeLayout(False)
        Me.FormatPage.PerformLayout()
        Me.CellSizePage.ResumeLayout(False)
        Me.CellSizePage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ExportWizard As NorlaTro.Wizard
    Friend WithEvents FormatPage As NorlaTro.WizardPage
    Friend WithEvents CellSizePage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents labS2 As System.Windows.Forms.Label
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents CellSizeTextBox As System.Windows.Forms.TextBox
    Public WithEvents cmbFormat As System.Windows.Forms.ComboBox
    Public WithEvents labS4 As System.Windows.Forms.Label
End Class
