<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETS_VolumeForPolygons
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmETS_VolumeForPolygons))
        Me.MainWizard = New NorlaTro.Wizard
        Me.FirstPage = New NorlaTro.WizardPage
        Me.cmbLevelFields = New System.Windows.Forms.ComboBox
        Me.LevelTextBox = New System.Windows.Forms.TextBox
        Me.LevelLabel = New System.Windows.Forms.Label
        Me.VerticesCheckBox = New System.Windows.Forms.CheckBox
        Me.TinLayerComboBox = New System.Windows.Forms.ComboBox
        Me.TinLabel = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.LayerComboBox = New System.Windows.Forms.ComboBox
        Me.Step1Label = New System.Windows.Forms.Label
        Me.Step0Label = New System.Windows.Forms.Label
        Me.MainWizard.SuspendLayout()
        Me.FirstPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.FirstPage)
        Me.MainWizard.HelpTitle = "Computing volume in polygons"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "MainWizard"
        Me.MainWizard.Pages.Add(Me.FirstPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'FirstPage
        '
        Me.FirstPage.BackEnabled = True
        Me.FirstPage.Controls.Add(Me.cmbLevelFields)
        Me.FirstPage.Controls.Add(Me.LevelTextBox)
        Me.FirstPage.Controls.Add(Me.LevelLabel)
        Me.FirstPage.Controls.Add(Me.VerticesCheckBox)
        Me.FirstPage.Controls.Add(Me.TinLayerComboBox)
        Me.FirstPage.Controls.Add(Me.TinLabel)
        Me.FirstPage.Controls.Add(Me.cmdResultShape)
        Me.FirstPage.Controls.Add(Me.txtResult)
        Me.FirstPage.Controls.Add(Me.LayerComboBox)
        Me.FirstPage.Controls.Add(Me.Step1Label)
        Me.FirstPage.Controls.Add(Me.Step0Label)
        Me.FirstPage.FinishEnabled = False
        Me.FirstPage.HelpText = "General information about the tool"
        Me.FirstPage.Location = New System.Drawing.Point(0, 50)
        Me.FirstPage.Name = "FirstPage"
        Me.FirstPage.NextEnabled = False
        Me.FirstPage.Size = New System.Drawing.Size(285, 200)
        Me.FirstPage.TabIndex = 21
        Me.FirstPage.TabStop = False
        '
        'cmbLevelFields
        '
        Me.cmbLevelFields.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLevelFields.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLevelFields.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLevelFields.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLevelFields.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLevelFields.Location = New System.Drawing.Point(182, 146)
        Me.cmbLevelFields.Name = "cmbLevelFields"
        Me.cmbLevelFields.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLevelFields.Size = New System.Drawing.Size(97, 22)
        Me.cmbLevelFields.TabIndex = 25
        Me.cmbLevelFields.Visible = False
        '
        'LevelTextBox
        '
        Me.LevelTextBox.Location = New System.Drawing.Point(182, 172)
        Me.LevelTextBox.Name = "LevelTextBox"
        Me.LevelTextBox.Size = New System.Drawing.Size(97, 20)
        Me.LevelTextBox.TabIndex = 24
        Me.LevelTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.LevelTextBox.Visible = False
        '
        'LevelLabel
        '
        Me.LevelLabel.AutoSize = True
        Me.LevelLabel.Location = New System.Drawing.Point(17, 175)
        Me.LevelLabel.Name = "LevelLabel"
        Me.LevelLabel.Size = New System.Drawing.Size(127, 13)
        Me.LevelLabel.TabIndex = 23
        Me.LevelLabel.Text = "Base elevation (z value)"
        Me.LevelLabel.Visible = False
        '
        'VerticesCheckBox
        '
        Me.VerticesCheckBox.AutoSize = True
        Me.VerticesCheckBox.Checked = True
        Me.VerticesCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.VerticesCheckBox.Location = New System.Drawing.Point(18, 148)
        Me.VerticesCheckBox.Name = "VerticesCheckBox"
        Me.VerticesCheckBox.Size = New System.Drawing.Size(111, 17)
        Me.VerticesCheckBox.TabIndex = 22
        Me.VerticesCheckBox.Text = "The level is a field"
        Me.VerticesCheckBox.UseVisualStyleBackColor = True
        Me.VerticesCheckBox.Visible = False
        '
        'TinLayerComboBox
        '
        Me.TinLayerComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.TinLayerComboBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.TinLayerComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TinLayerComboBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TinLayerComboBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TinLayerComboBox.Location = New System.Drawing.Point(141, 109)
        Me.TinLayerComboBox.Name = "TinLayerComboBox"
        Me.TinLayerComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TinLayerComboBox.Size = New System.Drawing.Size(138, 22)
        Me.TinLayerComboBox.TabIndex = 21
        Me.TinLayerComboBox.Visible = False
        '
        'TinLabel
        '
        Me.TinLabel.BackColor = System.Drawing.SystemColors.Control
        Me.TinLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.TinLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TinLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TinLabel.Location = New System.Drawing.Point(15, 112)
        Me.TinLabel.Name = "TinLabel"
        Me.TinLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TinLabel.Size = New System.Drawing.Size(127, 20)
        Me.TinLabel.TabIndex = 20
        Me.TinLabel.Text = "Surface layer:"
        Me.TinLabel.Visible = False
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
        'LayerComboBox
        '
        Me.LayerComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.LayerComboBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LayerComboBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerComboBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LayerComboBox.Location = New System.Drawing.Point(141, 22)
        Me.LayerComboBox.Name = "LayerComboBox"
        Me.LayerComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerComboBox.Size = New System.Drawing.Size(138, 22)
        Me.LayerComboBox.TabIndex = 17
        '
        'Step1Label
        '
        Me.Step1Label.BackColor = System.Drawing.SystemColors.Control
        Me.Step1Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.Step1Label.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Step1Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Step1Label.Location = New System.Drawing.Point(15, 55)
        Me.Step1Label.Name = "Step1Label"
        Me.Step1Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Step1Label.Size = New System.Drawing.Size(254, 17)
        Me.Step1Label.TabIndex = 16
        Me.Step1Label.Text = "Output polygon layer:"
        Me.Step1Label.Visible = False
        '
        'Step0Label
        '
        Me.Step0Label.BackColor = System.Drawing.SystemColors.Control
        Me.Step0Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.Step0Label.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Step0Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Step0Label.Location = New System.Drawing.Point(15, 22)
        Me.Step0Label.Name = "Step0Label"
        Me.Step0Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Step0Label.Size = New System.Drawing.Size(127, 20)
        Me.Step0Label.TabIndex = 15
        Me.Step0Label.Text = "Polygon layer:"
        '
        'frmETS_VolumeForPolygons
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "frmETS_VolumeForPolygons"
        Me.Text = "Computing volume in polygons"
        Me.MainWizard.ResumeLayout(False)
        Me.FirstPage.ResumeLayout(False)
        Me.FirstPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents FirstPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents LayerComboBox As System.Windows.Forms.ComboBox
    Public WithEvents Step1Label As System.Windows.Forms.Label
    Public WithEvents Step0Label As System.Windows.Forms.Label
    Public WithEvents TinLayerComboBox As System.Windows.Forms.ComboBox
    Public WithEvents TinLabel As System.Windows.Forms.Label
    Friend WithEvents LevelTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LevelLabel As System.Windows.Forms.Label
    Friend WithEvents VerticesCheckBox As System.Windows.Forms.CheckBox
    Public WithEvents cmbLevelFields As System.Windows.Forms.ComboBox
End Class
