<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETG_SlopeAspectHill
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmETG_SlopeAspectHill))
        Me.WizardControl = New NorlaTro.Wizard
        Me.ResultPage = New NorlaTro.WizardPage
        Me.cmbFormat = New System.Windows.Forms.ComboBox
        Me.labS4 = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.HillGroup = New System.Windows.Forms.GroupBox
        Me.AltitudeBox = New System.Windows.Forms.TextBox
        Me.AzimuthBox = New System.Windows.Forms.TextBox
        Me.AzimuthUnitLabel = New System.Windows.Forms.Label
        Me.AzimuthLabel = New System.Windows.Forms.Label
        Me.SlopeGroup = New System.Windows.Forms.GroupBox
        Me.PercentRadio = New System.Windows.Forms.RadioButton
        Me.DegreesRadio = New System.Windows.Forms.RadioButton
        Me.WizardControl.SuspendLayout()
        Me.ResultPage.SuspendLayout()
        Me.HillGroup.SuspendLayout()
        Me.SlopeGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'WizardControl
        '
        Me.WizardControl.Controls.Add(Me.ResultPage)
        Me.WizardControl.HelpTitle = "Slope"
        Me.WizardControl.Location = New System.Drawing.Point(12, 12)
        Me.WizardControl.MaximumSize = New System.Drawing.Size(460, 290)
        Me.WizardControl.MinimumSize = New System.Drawing.Size(460, 290)
        Me.WizardControl.Name = "Wizard1"
        Me.WizardControl.Pages.Add(Me.ResultPage)
        Me.WizardControl.Size = New System.Drawing.Size(460, 290)
        Me.WizardControl.StartItemIndex = 0
        Me.WizardControl.TabIndex = 0
        '
        'ResultPage
        '
        Me.ResultPage.BackEnabled = True
        Me.ResultPage.Controls.Add(Me.cmbFormat)
        Me.ResultPage.Controls.Add(Me.labS4)
        Me.ResultPage.Controls.Add(Me.cmdResultShape)
        Me.ResultPage.Controls.Add(Me.txtResult)
        Me.ResultPage.Controls.Add(Me.cmbLay)
        Me.ResultPage.Controls.Add(Me.labS1)
        Me.ResultPage.Controls.Add(Me.labS0)
        Me.ResultPage.Controls.Add(Me.HillGroup)
        Me.ResultPage.Controls.Add(Me.SlopeGroup)
        Me.ResultPage.FinishEnabled = False
        Me.ResultPage.HelpText = "Computes the rate of change of value from each grid cell to its neighbors."
        Me.ResultPage.Location = New System.Drawing.Point(0, 50)
        Me.ResultPage.Name = "WizardPage1"
        Me.ResultPage.NextEnabled = False
        Me.ResultPage.Size = New System.Drawing.Size(285, 200)
        Me.ResultPage.TabIndex = 21
        Me.ResultPage.TabStop = False
        '
        'cmbFormat
        '
        Me.cmbFormat.BackColor = System.Drawing.SystemColors.Window
        Me.cmbFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbFormat.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbFormat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbFormat.Location = New System.Drawing.Point(175, 102)
        Me.cmbFormat.Name = "cmbFormat"
        Me.cmbFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbFormat.Size = New System.Drawing.Size(104, 22)
        Me.cmbFormat.TabIndex = 21
        Me.cmbFormat.Visible = False
        '
        'labS4
        '
        Me.labS4.BackColor = System.Drawing.SystemColors.Control
        Me.labS4.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS4.Location = New System.Drawing.Point(7, 105)
        Me.labS4.Name = "labS4"
        Me.labS4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS4.Size = New System.Drawing.Size(162, 19)
        Me.labS4.TabIndex = 20
        Me.labS4.Text = "Output Format :"
        Me.labS4.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(245, 68)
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
        Me.txtResult.Location = New System.Drawing.Point(16, 69)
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
        Me.cmbLay.Location = New System.Drawing.Point(131, 13)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(148, 22)
        Me.cmbLay.TabIndex = 17
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(7, 51)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Save Output to :"
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(6, 16)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(177, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Choose Input Layer :"
        '
        'HillGroup
        '
        Me.HillGroup.Controls.Add(Me.AltitudeBox)
        Me.HillGroup.Controls.Add(Me.AzimuthBox)
        Me.HillGroup.Controls.Add(Me.AzimuthUnitLabel)
        Me.HillGroup.Controls.Add(Me.AzimuthLabel)
        Me.HillGroup.Location = New System.Drawing.Point(6, 130)
        Me.HillGroup.Name = "fraHill"
        Me.HillGroup.Size = New System.Drawing.Size(273, 64)
        Me.HillGroup.TabIndex = 23
        Me.HillGroup.TabStop = False
        Me.HillGroup.Text = "Hillshade Properties"
        Me.HillGroup.Visible = False
        '
        'AltitudeBox
        '
        Me.AltitudeBox.Location = New System.Drawing.Point(235, 29)
        Me.AltitudeBox.Name = "txtAlt"
        Me.AltitudeBox.Size = New System.Drawing.Size(31, 20)
        Me.AltitudeBox.TabIndex = 3
        Me.AltitudeBox.Text = "45"
        Me.AltitudeBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'AzimuthBox
        '
        Me.AzimuthBox.Location = New System.Drawing.Point(100, 29)
        Me.AzimuthBox.Name = "txtAzimuth"
        Me.AzimuthBox.Size = New System.Drawing.Size(31, 20)
        Me.AzimuthBox.TabIndex = 2
        Me.AzimuthBox.Text = "315"
        Me.AzimuthBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'AzimuthUnitLabel
        '
        Me.AzimuthUnitLabel.AutoSize = True
        Me.AzimuthUnitLabel.Location = New System.Drawing.Point(145, 32)
        Me.AzimuthUnitLabel.Name = "Label2"
        Me.AzimuthUnitLabel.Size = New System.Drawing.Size(90, 13)
        Me.AzimuthUnitLabel.TabIndex = 1
        Me.AzimuthUnitLabel.Text = "Altitude (degrees)"
        '
        'AzimuthLabel
        '
        Me.AzimuthLabel.AutoSize = True
        Me.AzimuthLabel.Location = New System.Drawing.Point(6, 32)
        Me.AzimuthLabel.Name = "Label1"
        Me.AzimuthLabel.Size = New System.Drawing.Size(95, 13)
        Me.AzimuthLabel.TabIndex = 0
        Me.AzimuthLabel.Text = "Azimuth (degrees)"
        '
        'SlopeGroup
        '
        Me.SlopeGroup.Controls.Add(Me.PercentRadio)
        Me.SlopeGroup.Controls.Add(Me.DegreesRadio)
        Me.SlopeGroup.Location = New System.Drawing.Point(6, 130)
        Me.SlopeGroup.Name = "fraSlope"
        Me.SlopeGroup.Size = New System.Drawing.Size(273, 64)
        Me.SlopeGroup.TabIndex = 22
        Me.SlopeGroup.TabStop = False
        Me.SlopeGroup.Text = "Output Measurement Options"
        Me.SlopeGroup.Visible = False
        '
        'PercentRadio
        '
        Me.PercentRadio.AutoSize = True
        Me.PercentRadio.Location = New System.Drawing.Point(149, 28)
        Me.PercentRadio.Name = "opPercent"
        Me.PercentRadio.Size = New System.Drawing.Size(86, 17)
        Me.PercentRadio.TabIndex = 1
        Me.PercentRadio.Text = "Percent Rise"
        Me.PercentRadio.UseVisualStyleBackColor = True
        '
        'DegreesRadio
        '
        Me.DegreesRadio.AutoSize = True
        Me.DegreesRadio.Checked = True
        Me.DegreesRadio.Location = New System.Drawing.Point(33, 28)
        Me.DegreesRadio.Name = "opDegrees"
        Me.DegreesRadio.Size = New System.Drawing.Size(65, 17)
        Me.DegreesRadio.TabIndex = 0
        Me.DegreesRadio.TabStop = True
        Me.DegreesRadio.Text = "Degrees"
        Me.DegreesRadio.UseVisualStyleBackColor = True
        '
        'frmETG_SlopeAspectHill
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.WizardControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "frmETG_SlopeAspectHill"
        Me.Text = "Slope"
        Me.WizardControl.ResumeLayout(False)
        Me.ResultPage.ResumeLayout(False)
        Me.ResultPage.PerformLayout()
        Me.HillGroup.ResumeLayout(False)
        Me.HillGroup.PerformLayout()
        Me.SlopeGroup.ResumeLayout(False)
        Me.SlopeGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WizardControl As NorlaTro.Wizard
    Friend WithEvents ResultPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents cmbFormat As System.Windows.Forms.ComboBox
    Public WithEvents labS4 As System.Windows.Forms.Label
    Friend WithEvents SlopeGroup As System.Windows.Forms.GroupBox
    Friend WithEvents PercentRadio As System.Windows.Forms.RadioButton
    Friend WithEvents DegreesRadio As System.Windows.Forms.RadioButton
    Friend WithEvents HillGroup As System.Windows.Forms.GroupBox
    Friend WithEvents AltitudeBox As System.Windows.Forms.TextBox
    Friend WithEvents AzimuthBox As System.Windows.Forms.TextBox
    Friend WithEvents AzimuthUnitLabel As System.Windows.Forms.Label
    Friend WithEvents AzimuthLabel As System.Windows.Forms.Label
End Class
