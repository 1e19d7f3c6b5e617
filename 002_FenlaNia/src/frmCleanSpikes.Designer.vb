<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCleanSpikes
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCleanSpikes))
        Me.Wizard = New NorlaTro.Wizard
        Me.WizardPage = New NorlaTro.WizardPage
        Me._fraSlope2 = New System.Windows.Forms.GroupBox
        Me._txtTol2 = New System.Windows.Forms.TextBox
        Me._opDegrees2 = New System.Windows.Forms.RadioButton
        Me._opPercent = New System.Windows.Forms.RadioButton
        Me._txtNodata2 = New System.Windows.Forms.TextBox
        Me.labS2 = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS3 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.NameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.LayerColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.HiddenColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Wizard.SuspendLayout()
        Me.WizardPage.SuspendLayout()
        Me._fraSlope2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Wizard
        '
        Me.Wizard.Controls.Add(Me.WizardPage)
        Me.Wizard.HelpTitle = "Clean Spikes"
        Me.Wizard.Location = New System.Drawing.Point(12, 12)
        Me.Wizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.Wizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.Wizard.Name = "Wizard1"
        Me.Wizard.Pages.Add(Me.WizardPage)
        Me.Wizard.Size = New System.Drawing.Size(460, 290)
        Me.Wizard.StartItemIndex = 0
        Me.Wizard.TabIndex = 0
        '
        'WizardPage
        '
        Me.WizardPage.BackEnabled = True
        Me.WizardPage.Controls.Add(Me._fraSlope2)
        Me.WizardPage.Controls.Add(Me._txtNodata2)
        Me.WizardPage.Controls.Add(Me.labS2)
        Me.WizardPage.Controls.Add(Me.cmdResultShape)
        Me.WizardPage.Controls.Add(Me.txtResult)
        Me.WizardPage.Controls.Add(Me.cmbLay)
        Me.WizardPage.Controls.Add(Me.labS3)
        Me.WizardPage.Controls.Add(Me.labS0)
        Me.WizardPage.FinishEnabled = True
        Me.WizardPage.HelpText = "Use this tool to remove any spikes in a surface layer.  For each pixel where the " & _
            "change in slope between it and its eight neighboring pixels is greater than a giv" & _
            "en tolerance, this tool sets the pixel to no data."
        Me.WizardPage.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage.Name = "WizardPage1"
        Me.WizardPage.NextEnabled = False
        Me.WizardPage.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage.TabIndex = 21
        Me.WizardPage.TabStop = False
        '
        '_fraSlope2
        '
        Me._fraSlope2.Controls.Add(Me._txtTol2)
        Me._fraSlope2.Controls.Add(Me._opDegrees2)
        Me._fraSlope2.Controls.Add(Me._opPercent)
        Me._fraSlope2.Location = New System.Drawing.Point(9, 138)
        Me._fraSlope2.Name = "fraSlope"
        Me._fraSlope2.Size = New System.Drawing.Size(269, 56)
        Me._fraSlope2.TabIndex = 36
        Me._fraSlope2.TabStop = False
        Me._fraSlope2.Text = "Slope Measurement Units:"
        Me._fraSlope2.Visible = False
        '
        '_txtTol2
        '
        Me._txtTol2.BackColor = System.Drawing.SystemColors.Window
        Me._txtTol2.Location = New System.Drawing.Point(200, 25)
        Me._txtTol2.Name = "txtTol"
        Me._txtTol2.Size = New System.Drawing.Size(51, 20)
        Me._txtTol2.TabIndex = 36
        Me._txtTol2.Text = "40"
        Me._txtTol2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        '_opDegrees2
        '
        Me._opDegrees2.AutoSize = True
        Me._opDegrees2.Location = New System.Drawing.Point(110, 26)
        Me._opDegrees2.Name = "opDegrees"
        Me._opDegrees2.Size = New System.Drawing.Size(65, 17)
        Me._opDegrees2.TabIndex = 1
        Me._opDegrees2.Text = "Degrees"
        Me._opDegrees2.UseVisualStyleBackColor = True
        '
        '_opPercent
        '
        Me._opPercent.AutoSize = True
        Me._opPercent.Checked = True
        Me._opPercent.Location = New System.Drawing.Point(13, 26)
        Me._opPercent.Name = "opPercent"
        Me._opPercent.Size = New System.Drawing.Size(62, 17)
        Me._opPercent.TabIndex = 0
        Me._opPercent.TabStop = True
        Me._opPercent.Text = "Percent"
        Me._opPercent.UseVisualStyleBackColor = True
        '
        '_txtNodata2
        '
        Me._txtNodata2.BackColor = System.Drawing.SystemColors.Window
        Me._txtNodata2.Location = New System.Drawing.Point(174, 112)
        Me._txtNodata2.Name = "txtNodata"
        Me._txtNodata2.Size = New System.Drawing.Size(86, 20)
        Me._txtNodata2.TabIndex = 35
        Me._txtNodata2.Text = "-1000000000"
        Me._txtNodata2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me._txtNodata2.Visible = False
        '
        'labS2
        '
        Me.labS2.BackColor = System.Drawing.SystemColors.Control
        Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS2.Location = New System.Drawing.Point(6, 115)
        Me.labS2.Name = "labS2"
        Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS2.Size = New System.Drawing.Size(149, 17)
        Me.labS2.TabIndex = 29
        Me.labS2.Text = "Set No Data Values To:"
        Me.labS2.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(253, 75)
        Me.cmdResultShape.Name = "cmdResultShape"
        Me.cmdResultShape.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdResultShape.Size = New System.Drawing.Size(25, 21)
        Me.cmdResultShape.TabIndex = 27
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
        Me.txtResult.Location = New System.Drawing.Point(18, 76)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(229, 20)
        Me.txtResult.TabIndex = 26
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
        Me.cmbLay.Size = New System.Drawing.Size(144, 22)
        Me.cmbLay.TabIndex = 25
        '
        'labS3
        '
        Me.labS3.BackColor = System.Drawing.SystemColors.Control
        Me.labS3.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS3.Location = New System.Drawing.Point(6, 56)
        Me.labS3.Name = "labS3"
        Me.labS3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS3.Size = New System.Drawing.Size(254, 17)
        Me.labS3.TabIndex = 24
        Me.labS3.Text = "Enter the Slope Tolerance and Select the Units of Measurement:"
        Me.labS3.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(6, 22)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(131, 19)
        Me.labS0.TabIndex = 23
        Me.labS0.Text = "Input Elevation Layer:"
        '
        'NameColumn
        '
        Me.NameColumn.HeaderText = "Display Name"
        Me.NameColumn.Name = "DataGridViewTextBoxColumn1"
        Me.NameColumn.ReadOnly = True
        Me.NameColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.NameColumn.Width = 80
        '
        'LayerColumn
        '
        Me.LayerColumn.HeaderText = "File Location"
        Me.LayerColumn.Name = "DataGridViewTextBoxColumn2"
        Me.LayerColumn.ReadOnly = True
        Me.LayerColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.LayerColumn.Width = 150
        '
        'HiddenColumn
        '
        Me.HiddenColumn.HeaderText = "File Type"
        Me.HiddenColumn.Name = "DataGridViewTextBoxColumn3"
        Me.HiddenColumn.ReadOnly = True
        Me.HiddenColumn.Visible = False
        Me.HiddenColumn.Width = 80
        '
        'frmCleanSpikes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.Wizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "frmCleanSpikes"
        Me.Text = "Clean Spikes"
        Me.Wizard.ResumeLayout(False)
        Me.WizardPage.ResumeLayout(False)
        Me.WizardPage.PerformLayout()
        Me._fraSlope2.ResumeLayout(False)
        Me._fraSlope2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Wizard As NorlaTro.Wizard
    Friend WithEvents WizardPage As NorlaTro.WizardPage
    Friend WithEvents NameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LayerColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HiddenColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents labS2 As System.Windows.Forms.Label
    Friend WithEvents _txtNodata2 As System.Windows.Forms.TextBox
    Public WithEvents labS3 As System.Windows.Forms.Label
    Friend WithEvents _fraSlope2 As System.Windows.Forms.GroupBox
    Friend WithEvents _opPercent As System.Windows.Forms.RadioButton
    Friend WithEvents _opDegrees2 As System.Windows.Forms.RadioButton
    Friend WithEvents _txtTol2 As System.Windows.Forms.TextBox
End Class
