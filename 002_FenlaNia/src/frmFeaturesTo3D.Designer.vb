<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFeaturesTo3D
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFeaturesTo3D))
    Me.MainWizard = New NorlaTro.Wizard()
    Me.DetailsPage = New NorlaTro.WizardPage()
    Me.UnitsLabel = New System.Windows.Forms.Label()
    Me.SampleTextBox = New System.Windows.Forms.TextBox()
    Me.SampleLabel = New System.Windows.Forms.Label()
    Me.VerticesCheckBox = New System.Windows.Forms.CheckBox()
    Me.cmbTINLay = New System.Windows.Forms.ComboBox()
    Me.labTIN = New System.Windows.Forms.Label()
    Me.cmdResultShape = New System.Windows.Forms.Button()
    Me.txtResult = New System.Windows.Forms.TextBox()
    Me.cmbLay = New System.Windows.Forms.ComboBox()
    Me.labS1 = New System.Windows.Forms.Label()
    Me.labS0 = New System.Windows.Forms.Label()
    Me.MainWizard.SuspendLayout()
    Me.DetailsPage.SuspendLayout()
    Me.SuspendLayout()
    '
    'MainWizard
    '
    Me.MainWizard.Controls.Add(Me.DetailsPage)
    Me.MainWizard.HelpTitle = "Features to 3D Feature Class"
    Me.MainWizard.Location = New System.Drawing.Point(12, 12)
    Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
    Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
    Me.MainWizard.Name = "Wizard1"
    Me.MainWizard.Pages.Add(Me.DetailsPage)
    Me.MainWizard.Size = New System.Drawing.Size(460, 290)
    Me.MainWizard.StartItemIndex = 0
    Me.MainWizard.TabIndex = 0
    '
    'DetailsPage
    '
    Me.DetailsPage.BackEnabled = True
    Me.DetailsPage.Controls.Add(Me.UnitsLabel)
    Me.DetailsPage.Controls.Add(Me.SampleTextBox)
    Me.DetailsPage.Controls.Add(Me.SampleLabel)
    Me.DetailsPage.Controls.Add(Me.VerticesCheckBox)
    Me.DetailsPage.Controls.Add(Me.cmbTINLay)
    Me.DetailsPage.Controls.Add(Me.labTIN)
    Me.DetailsPage.Controls.Add(Me.cmdResultShape)
    Me.DetailsPage.Controls.Add(Me.txtResult)
    Me.DetailsPage.Controls.Add(Me.cmbLay)
    Me.DetailsPage.Controls.Add(Me.labS1)
    Me.DetailsPage.Controls.Add(Me.labS0)
    Me.DetailsPage.FinishEnabled = False
    Me.DetailsPage.HelpText = "The All Features To 3D dialog allows you to choose a feature class, TIN, and fea" & _
        "ture class to create a 3D feature class based on a 3D TIN."
    Me.DetailsPage.Location = New System.Drawing.Point(0, 50)
    Me.DetailsPage.Name = "WizardPage1"
    Me.DetailsPage.NextEnabled = False
    Me.DetailsPage.Size = New System.Drawing.Size(285, 200)
    Me.DetailsPage.TabIndex = 21
    Me.DetailsPage.TabStop = False
    '
    'UnitsLabel
    '
    Me.UnitsLabel.AutoSize = True
    Me.UnitsLabel.Location = New System.Drawing.Point(202, 175)
    Me.UnitsLabel.Name = "lblUnits"
    Me.UnitsLabel.Size = New System.Drawing.Size(33, 13)
    Me.UnitsLabel.TabIndex = 29
    Me.UnitsLabel.Text = "Meter"
    Me.UnitsLabel.Visible = False
    '
    'SampleTextBox
    '
    Me.SampleTextBox.Location = New System.Drawing.Point(113, 172)
    Me.SampleTextBox.Name = "txtSample"
    Me.SampleTextBox.Size = New System.Drawing.Size(68, 20)
    Me.SampleTextBox.TabIndex = 24
    Me.SampleTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    Me.SampleTextBox.Visible = False
    '
    'SampleLabel
    '
    Me.SampleLabel.AutoSize = True
    Me.SampleLabel.Location = New System.Drawing.Point(17, 175)
    Me.SampleLabel.Name = "labSample"
    Me.SampleLabel.Size = New System.Drawing.Size(90, 13)
    Me.SampleLabel.TabIndex = 23
    Me.SampleLabel.Text = "Sampling distance"
    Me.SampleLabel.Visible = False
    '
    'VerticesCheckBox
    '
    Me.VerticesCheckBox.AutoSize = True
    Me.VerticesCheckBox.Location = New System.Drawing.Point(18, 148)
    Me.VerticesCheckBox.Name = "chkVertices"
    Me.VerticesCheckBox.Size = New System.Drawing.Size(148, 17)
    Me.VerticesCheckBox.TabIndex = 22
    Me.VerticesCheckBox.Text = "Use feature's own vertices"
    Me.VerticesCheckBox.UseVisualStyleBackColor = True
    Me.VerticesCheckBox.Visible = False
    '
    'cmbTINLay
    '
    Me.cmbTINLay.BackColor = System.Drawing.SystemColors.Window
    Me.cmbTINLay.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmbTINLay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbTINLay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmbTINLay.ForeColor = System.Drawing.SystemColors.WindowText
    Me.cmbTINLay.Location = New System.Drawing.Point(141, 109)
    Me.cmbTINLay.Name = "cmbTINLay"
    Me.cmbTINLay.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmbTINLay.Size = New System.Drawing.Size(138, 22)
    Me.cmbTINLay.TabIndex = 21
    Me.cmbTINLay.Visible = False
    '
    'labTIN
    '
    Me.labTIN.BackColor = System.Drawing.SystemColors.Control
    Me.labTIN.Cursor = System.Windows.Forms.Cursors.Default
    Me.labTIN.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.labTIN.ForeColor = System.Drawing.SystemColors.ControlText
    Me.labTIN.Location = New System.Drawing.Point(6, 112)
    Me.labTIN.Name = "labTIN"
    Me.labTIN.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.labTIN.Size = New System.Drawing.Size(127, 20)
    Me.labTIN.TabIndex = 20
    Me.labTIN.Text = "TIN dataset / raster layer"
    Me.labTIN.Visible = False
    '
    'cmdResultShape
    '
    Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
    Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
    Me.cmdResultShape.Location = New System.Drawing.Point(244, 75)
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
    Me.txtResult.Location = New System.Drawing.Point(18, 75)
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
    Me.cmbLay.Location = New System.Drawing.Point(141, 22)
    Me.cmbLay.Name = "cmbLay"
    Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmbLay.Size = New System.Drawing.Size(138, 22)
    Me.cmbLay.TabIndex = 17
    '
    'labS1
    '
    Me.labS1.BackColor = System.Drawing.SystemColors.Control
    Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
    Me.labS1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
    Me.labS1.Location = New System.Drawing.Point(6, 55)
    Me.labS1.Name = "labS1"
    Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.labS1.Size = New System.Drawing.Size(254, 17)
    Me.labS1.TabIndex = 16
    Me.labS1.Text = "Result feature shape:"
    Me.labS1.Visible = False
    '
    'labS0
    '
    Me.labS0.BackColor = System.Drawing.SystemColors.Control
    Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
    Me.labS0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
    Me.labS0.Location = New System.Drawing.Point(6, 25)
    Me.labS0.Name = "labS0"
    Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.labS0.Size = New System.Drawing.Size(129, 22)
    Me.labS0.TabIndex = 15
    Me.labS0.Text = "Input feature class:"
    '
    'frmFeaturesTo3D
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(484, 308)
    Me.Controls.Add(Me.MainWizard)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.KeyPreview = True
    Me.Name = "frmFeaturesTo3D"
    Me.Text = "Features to 3D Feature Class"
    Me.MainWizard.ResumeLayout(False)
    Me.DetailsPage.ResumeLayout(False)
    Me.DetailsPage.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents MainWizard As NorlaTro.Wizard
  Friend WithEvents DetailsPage As NorlaTro.WizardPage
  Public WithEvents cmdResultShape As System.Windows.Forms.Button
  Public WithEvents txtResult As System.Windows.Forms.TextBox
  Public WithEvents cmbLay As System.Windows.Forms.ComboBox
  Public WithEvents labS1 As System.Windows.Forms.Label
  Public WithEvents labS0 As System.Windows.Forms.Label
  Public WithEvents cmbTINLay As System.Windows.Forms.ComboBox
  Public WithEvents labTIN As System.Windows.Forms.Label
  Friend WithEvents SampleTextBox As System.Windows.Forms.TextBox
  Friend WithEvents SampleLabel As System.Windows.Forms.Label
  Friend WithEvents VerticesCheckBox As System.Windows.Forms.CheckBox
  Friend WithEvents UnitsLabel As System.Windows.Forms.Label

End Class
