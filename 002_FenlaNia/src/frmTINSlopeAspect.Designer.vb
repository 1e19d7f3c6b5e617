<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTINSlopeAspect
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing Then
				If Not components Is Nothing Then
					components.Dispose()
				End If
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTINSlopeAspect))
        Me.MainWizard = New NorlaTro.Wizard
        Me.FirstPage = New NorlaTro.WizardPage
        Me.BreaksGroup = New System.Windows.Forms.GroupBox
        Me.cmdSource = New System.Windows.Forms.Button
        Me.txtSource = New System.Windows.Forms.TextBox
        Me.SlopeUnitsGroup = New System.Windows.Forms.GroupBox
        Me.PercentOption = New System.Windows.Forms.RadioButton
        Me.DegreesOption = New System.Windows.Forms.RadioButton
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.MainWizard.SuspendLayout()
        Me.FirstPage.SuspendLayout()
        Me.BreaksGroup.SuspendLayout()
        Me.SlopeUnitsGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.FirstPage)
        Me.MainWizard.HelpTitle = "Select Pages by Clicking Item in List on Left"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "Wizard1"
        Me.MainWizard.Pages.Add(Me.FirstPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'FirstPage
        '
        Me.FirstPage.BackEnabled = True
        Me.FirstPage.Controls.Add(Me.BreaksGroup)
        Me.FirstPage.Controls.Add(Me.SlopeUnitsGroup)
        Me.FirstPage.Controls.Add(Me.cmdResultShape)
        Me.FirstPage.Controls.Add(Me.txtResult)
        Me.FirstPage.Controls.Add(Me.cmbLay)
        Me.FirstPage.Controls.Add(Me.labS1)
        Me.FirstPage.Controls.Add(Me.labS0)
        Me.FirstPage.FinishEnabled = False
        Me.FirstPage.HelpText = "Conduct Surface Slope and Aspect Analysis. See the helpfile for important informat" & _
            "ion."
        Me.FirstPage.Location = New System.Drawing.Point(0, 50)
        Me.FirstPage.Name = "WizardPage1"
        Me.FirstPage.NextEnabled = False
        Me.FirstPage.Size = New System.Drawing.Size(285, 200)
        Me.FirstPage.TabIndex = 21
        Me.FirstPage.TabStop = False
        '
        'BreaksGroup
        '
        Me.BreaksGroup.Controls.Add(Me.cmdSource)
        Me.BreaksGroup.Controls.Add(Me.txtSource)
        Me.BreaksGroup.Location = New System.Drawing.Point(6, 148)
        Me.BreaksGroup.Name = "fraBreaks"
        Me.BreaksGroup.Size = New System.Drawing.Size(273, 46)
        Me.BreaksGroup.TabIndex = 32
        Me.BreaksGroup.TabStop = False
        Me.BreaksGroup.Text = "Classify (optional)"
        Me.BreaksGroup.Visible = False
        '
        'cmdSource
        '
        Me.cmdSource.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSource.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSource.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSource.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSource.Image = CType(resources.GetObject("cmdSource.Image"), System.Drawing.Image)
        Me.cmdSource.Location = New System.Drawing.Point(238, 18)
        Me.cmdSource.Name = "cmdSource"
        Me.cmdSource.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSource.Size = New System.Drawing.Size(25, 21)
        Me.cmdSource.TabIndex = 33
        Me.cmdSource.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdSource.UseVisualStyleBackColor = False
        '
        'txtSource
        '
        Me.txtSource.AcceptsReturn = True
        Me.txtSource.BackColor = System.Drawing.SystemColors.Window
        Me.txtSource.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSource.Enabled = False
        Me.txtSource.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSource.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSource.Location = New System.Drawing.Point(12, 18)
        Me.txtSource.MaxLength = 0
        Me.txtSource.Name = "txtSource"
        Me.txtSource.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSource.Size = New System.Drawing.Size(220, 20)
        Me.txtSource.TabIndex = 32
        '
        'SlopeUnitsGroup
        '
        Me.SlopeUnitsGroup.Controls.Add(Me.PercentOption)
        Me.SlopeUnitsGroup.Controls.Add(Me.DegreesOption)
        Me.SlopeUnitsGroup.Location = New System.Drawing.Point(6, 103)
        Me.SlopeUnitsGroup.Name = "fraSlope"
        Me.SlopeUnitsGroup.Size = New System.Drawing.Size(273, 39)
        Me.SlopeUnitsGroup.TabIndex = 23
        Me.SlopeUnitsGroup.TabStop = False
        Me.SlopeUnitsGroup.Text = "Slope Type"
        Me.SlopeUnitsGroup.Visible = False
        '
        'PercentOption
        '
        Me.PercentOption.AutoSize = True
        Me.PercentOption.Location = New System.Drawing.Point(177, 16)
        Me.PercentOption.Name = "opPercent"
        Me.PercentOption.Size = New System.Drawing.Size(86, 17)
        Me.PercentOption.TabIndex = 1
        Me.PercentOption.Text = "Percent Rise"
        Me.PercentOption.UseVisualStyleBackColor = True
        '
        'DegreesOption
        '
        Me.DegreesOption.AutoSize = True
        Me.DegreesOption.Checked = True
        Me.DegreesOption.Location = New System.Drawing.Point(65, 16)
        Me.DegreesOption.Name = "opDegrees"
        Me.DegreesOption.Size = New System.Drawing.Size(65, 17)
        Me.DegreesOption.TabIndex = 0
        Me.DegreesOption.TabStop = True
        Me.DegreesOption.Text = "Degrees"
        Me.DegreesOption.UseVisualStyleBackColor = True
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 77)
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
        Me.txtResult.Location = New System.Drawing.Point(18, 77)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(220, 20)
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
        Me.cmbLay.Location = New System.Drawing.Point(118, 22)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(161, 22)
        Me.cmbLay.TabIndex = 17
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(15, 57)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Output Location"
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
        Me.labS0.Size = New System.Drawing.Size(220, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Surface Layer"
        '
        'frmTINSlopeAspect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "frmTINSlopeAspect"
        Me.Text = "Slope and Aspect"
        Me.MainWizard.ResumeLayout(False)
        Me.FirstPage.ResumeLayout(False)
        Me.FirstPage.PerformLayout()
        Me.BreaksGroup.ResumeLayout(False)
        Me.BreaksGroup.PerformLayout()
        Me.SlopeUnitsGroup.ResumeLayout(False)
        Me.SlopeUnitsGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
	Friend WithEvents MainWizard As NorlaTro.Wizard
	Friend WithEvents FirstPage As NorlaTro.WizardPage
	Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
	Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Friend WithEvents SlopeUnitsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents PercentOption As System.Windows.Forms.RadioButton
    Friend WithEvents DegreesOption As System.Windows.Forms.RadioButton
    Friend WithEvents BreaksGroup As System.Windows.Forms.GroupBox
    Public WithEvents cmdSource As System.Windows.Forms.Button
    Public WithEvents txtSource As System.Windows.Forms.TextBox
#End Region
End Class
