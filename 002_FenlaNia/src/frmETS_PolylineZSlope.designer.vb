<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETS_PolylineZSlope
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmETS_PolylineZSlope))
        Me.MainWizard = New NorlaTro.Wizard()
        Me.LayerPage = New NorlaTro.WizardPage()
        Me.lblAng = New System.Windows.Forms.Label()
        Me.lblLin = New System.Windows.Forms.Label()
        Me.LinearTextBox = New System.Windows.Forms.TextBox()
        Me.AngleTextBox = New System.Windows.Forms.TextBox()
        Me.NoDataTextBox = New System.Windows.Forms.TextBox()
        Me.labS2 = New System.Windows.Forms.Label()
        Me.labS1 = New System.Windows.Forms.Label()
        Me.cmdResultShape = New System.Windows.Forms.Button()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.cmbLay = New System.Windows.Forms.ComboBox()
        Me.labS3 = New System.Windows.Forms.Label()
        Me.labS0 = New System.Windows.Forms.Label()
        Me.SlopePage = New NorlaTro.WizardPage()
        Me.cmdV = New System.Windows.Forms.Button()
        Me.txtV = New System.Windows.Forms.TextBox()
        Me.labV = New System.Windows.Forms.Label()
        Me.VCheckBox = New System.Windows.Forms.CheckBox()
        Me.SlopeGroup = New System.Windows.Forms.GroupBox()
        Me.DegreesRadio = New System.Windows.Forms.RadioButton()
        Me.PercentRadio = New System.Windows.Forms.RadioButton()
        Me.FirstColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SecondColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ThirdColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MainWizard.SuspendLayout()
        Me.LayerPage.SuspendLayout()
        Me.SlopePage.SuspendLayout()
        Me.SlopeGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.LayerPage)
        Me.MainWizard.Controls.Add(Me.SlopePage)
        Me.MainWizard.HelpTitle = ChrW(1044) + ChrW(1086) + ChrW(1087) + ChrW(1086) + ChrW(1084) + ChrW(1096) + ChrW(1080) + ChrW(1085) + ChrW(1072)
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "Wizard1"
        Me.MainWizard.Pages.Add(Me.LayerPage)
        Me.MainWizard.Pages.Add(Me.SlopePage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'LayerPage
        '
        Me.LayerPage.BackEnabled = True
        Me.LayerPage.Controls.Add(Me.lblAng)
        Me.LayerPage.Controls.Add(Me.lblLin)
        Me.LayerPage.Controls.Add(Me.LinearTextBox)
        Me.LayerPage.Controls.Add(Me.AngleTextBox)
        Me.LayerPage.Controls.Add(Me.NoDataTextBox)
        Me.LayerPage.Controls.Add(Me.labS2)
        Me.LayerPage.Controls.Add(Me.labS1)
        Me.LayerPage.Controls.Add(Me.cmdResultShape)
        Me.LayerPage.Controls.Add(Me.txtResult)
        Me.LayerPage.Controls.Add(Me.cmbLay)
        Me.LayerPage.Controls.Add(Me.labS3)
        Me.LayerPage.Controls.Add(Me.labS0)
        Me.LayerPage.FinishEnabled = True
        Me.LayerPage.HelpText = resources.GetString("WizardPage1.HelpText")
        Me.LayerPage.Location = New System.Drawing.Point(0, 50)
        Me.LayerPage.Name = "WizardPage1"
        Me.LayerPage.NextEnabled = False
        Me.LayerPage.Size = New System.Drawing.Size(285, 200)
        Me.LayerPage.TabIndex = 21
        Me.LayerPage.TabStop = False
        '
        'lblAng
        '
        Me.lblAng.BackColor = System.Drawing.SystemColors.Control
        Me.lblAng.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAng.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAng.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAng.Location = New System.Drawing.Point(145, 122)
        Me.lblAng.Name = "lblAng"
        Me.lblAng.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAng.Size = New System.Drawing.Size(99, 17)
        Me.lblAng.TabIndex = 39
        Me.lblAng.Text = ChrW(1054) + ChrW(1089) + ChrW(1077) + ChrW(1095) + ChrW(1082) + ChrW(1072)
        Me.lblAng.Visible = False
        '
        'lblLin
        '
        Me.lblLin.BackColor = System.Drawing.SystemColors.Control
        Me.lblLin.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLin.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLin.Location = New System.Drawing.Point(15, 122)
        Me.lblLin.Name = "lblLin"
        Me.lblLin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLin.Size = New System.Drawing.Size(91, 17)
        Me.lblLin.TabIndex = 38
        Me.lblLin.Text = ChrW(1051) + ChrW(1080) + ChrW(1085) + ChrW(1077) + ChrW(1081) + ChrW(1085) + ChrW(1072)
        Me.lblLin.Visible = False
        '
        'LinearTextBox
        '
        Me.LinearTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.LinearTextBox.Location = New System.Drawing.Point(110, 119)
        Me.LinearTextBox.Name = "txtLin"
        Me.LinearTextBox.Size = New System.Drawing.Size(30, 20)
        Me.LinearTextBox.TabIndex = 37
        Me.LinearTextBox.Text = "70"
        Me.LinearTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.LinearTextBox.Visible = False
        '
        'AngleTextBox
        '
        Me.AngleTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.AngleTextBox.Location = New System.Drawing.Point(245, 119)
        Me.AngleTextBox.Name = "txtAng"
        Me.AngleTextBox.Size = New System.Drawing.Size(30, 20)
        Me.AngleTextBox.TabIndex = 36
        Me.AngleTextBox.Text = "70"
        Me.AngleTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.AngleTextBox.Visible = False
        '
        'NoDataTextBox
        '
        Me.NoDataTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.NoDataTextBox.Location = New System.Drawing.Point(170, 158)
        Me.NoDataTextBox.Name = "txtNodata"
        Me.NoDataTextBox.Size = New System.Drawing.Size(105, 20)
        Me.NoDataTextBox.TabIndex = 35
        Me.NoDataTextBox.Text = "-100000000"
        Me.NoDataTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NoDataTextBox.Visible = False
        '
        'labS2
        '
        Me.labS2.BackColor = System.Drawing.SystemColors.Control
        Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS2.Location = New System.Drawing.Point(15, 161)
        Me.labS2.Name = "labS2"
        Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS2.Size = New System.Drawing.Size(149, 17)
        Me.labS2.TabIndex = 29
        Me.labS2.Text = ChrW(1047) + ChrW(1072) + ChrW(1075) + ChrW(1083) + ChrW(1072) + ChrW(1074) + ChrW(1083) + ChrW(1077) + ChrW(1085) + ChrW(1080) + ChrW(1077) + " (NoData)"
        Me.labS2.Visible = False
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(15, 102)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(213, 17)
        Me.labS1.TabIndex = 28
        Me.labS1.Text = ChrW(1059) + ChrW(1087) + ChrW(1088) + ChrW(1077) + ChrW(1076) + ChrW(1077) + ChrW(1083) + ChrW(1080) + ChrW(1090) + ChrW(1077) + " " + ChrW(1087) + ChrW(1088) + ChrW(1072) + ChrW(1074) + ChrW(1080) + ChrW(1083) + ChrW(1072) + ": "
        Me.labS1.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(250, 70)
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
        Me.txtResult.Location = New System.Drawing.Point(15, 71)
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
        Me.cmbLay.Location = New System.Drawing.Point(158, 16)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(117, 22)
        Me.cmbLay.TabIndex = 25
        '
        'labS3
        '
        Me.labS3.BackColor = System.Drawing.SystemColors.Control
        Me.labS3.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS3.Location = New System.Drawing.Point(15, 50)
        Me.labS3.Name = "labS3"
        Me.labS3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS3.Size = New System.Drawing.Size(254, 17)
        Me.labS3.TabIndex = 24
        Me.labS3.Text = ChrW(1056) + ChrW(1077) + ChrW(1079) + ChrW(1091) + ChrW(1083) + ChrW(1090) + ChrW(1072) + ChrW(1090) + ChrW(1085) + ChrW(1086) + " " + ChrW(1093) + ChrW(1088) + ChrW(1072) + ChrW(1085) + ChrW(1080) + ChrW(1083) + ChrW(1080) + ChrW(1097) + ChrW(1077) + ":"
        Me.labS3.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(15, 19)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(125, 20)
        Me.labS0.TabIndex = 23
        Me.labS0.Text = ChrW(1056) + ChrW(1072) + ChrW(1089) + ChrW(1090) + ChrW(1077) + ChrW(1088) + ChrW(1085) + ChrW(1072) + ChrW(1103) + " " + ChrW(1087) + ChrW(1086) + ChrW(1074) + ChrW(1088) + ChrW(1093) + ChrW(1085) + ChrW(1086) + ChrW(1089) + ChrW(1090) + ": "
        '
        'SlopePage
        '
        Me.SlopePage.BackEnabled = True
        Me.SlopePage.Controls.Add(Me.cmdV)
        Me.SlopePage.Controls.Add(Me.txtV)
        Me.SlopePage.Controls.Add(Me.labV)
        Me.SlopePage.Controls.Add(Me.VCheckBox)
        Me.SlopePage.Controls.Add(Me.SlopeGroup)
        Me.SlopePage.FinishEnabled = False
        Me.SlopePage.HelpText = ChrW(1053) + ChrW(1072) + ChrW(1078) + ChrW(1084) + ChrW(1080) + ChrW(1090) + ChrW(1077) + ChrW(1077) + ChrW(1077) + ", " + ChrW(1077) + ChrW(1089) + ChrW(1083) + ChrW(1080) + ChrW(1077) + ChrW(1085) + ChrW(1077) + ChrW(1086) + ChrW(1073) + ChrW(1093) + ChrW(1086) + ChrW(1076) + ChrW(1080) + ChrW(1084) + ChrW(1086) + ", " + ChrW(1074) + ChrW(1099) + ChrW(1073) + ChrW(1077) + ChrW(1088) + ChrW(1080) + ChrW(1090) + ChrW(1077) + " " + ChrW(1074) + ChrW(1072) + ChrW(1088) + ChrW(1080) + ChrW(1072) + ChrW(1085) + ChrW(1090) + " " + ChrW(1088) + ChrW(1072) + ChrW(1089) + ChrW(1095) + ChrW(1077) + ChrW(1090)
        Me.SlopePage.Location = New System.Drawing.Point(0, 50)
        Me.SlopePage.Name = "WizardPage2"
        Me.SlopePage.NextEnabled = False
        Me.SlopePage.Size = New System.Drawing.Size(285, 200)
        Me.SlopePage.TabIndex = 22
        Me.SlopePage.TabStop = False
        '
        'cmdV
        '
        Me.cmdV.BackColor = System.Drawing.SystemColors.Control
        Me.cmdV.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdV.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdV.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdV.Image = CType(resources.GetObject("cmdV.Image"), System.Drawing.Image)
        Me.cmdV.Location = New System.Drawing.Point(246, 137)
        Me.cmdV.Name = "cmdV"
        Me.cmdV.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdV.Size = New System.Drawing.Size(25, 21)
        Me.cmdV.TabIndex = 41
        Me.cmdV.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdV.UseVisualStyleBackColor = False
        Me.cmdV.Visible = False
        '
        'txtV
        '
        Me.txtV.AcceptsReturn = True
        Me.txtV.BackColor = System.Drawing.SystemColors.Window
        Me.txtV.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtV.Enabled = False
        Me.txtV.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtV.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtV.Location = New System.Drawing.Point(11, 138)
        Me.txtV.MaxLength = 0
        Me.txtV.Name = "txtV"
        Me.txtV.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtV.Size = New System.Drawing.Size(229, 20)
        Me.txtV.TabIndex = 40
        Me.txtV.Visible = False
        '
        'labV
        '
        Me.labV.BackColor = System.Drawing.SystemColors.Control
        Me.labV.Cursor = System.Windows.Forms.Cursors.Default
        Me.labV.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labV.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labV.Location = New System.Drawing.Point(11, 117)
        Me.labV.Name = "labV"
        Me.labV.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labV.Size = New System.Drawing.Size(254, 17)
        Me.labV.TabIndex = 39
        Me.labV.Text = ChrW(1057) + ChrW(1083) + ChrW(1086) + ChrW(1081) + ChrW(1085) + ChrW(1086) + ChrW(1089) + ChrW(1090) + ChrW(1100) + ":"
        Me.labV.Visible = False
        '
        'VCheckBox
        '
        Me.VCheckBox.AutoSize = True
        Me.VCheckBox.Location = New System.Drawing.Point(11, 91)
        Me.VCheckBox.Name = "chkV"
        Me.VCheckBox.Size = New System.Drawing.Size(173, 17)
        Me.VCheckBox.TabIndex = 38
        Me.VCheckBox.Text = ChrW(1044) + ChrW(1086) + ChrW(1073) + ChrW(1072) + ChrW(1074) + ChrW(1080) + ChrW(1090) + ChrW(1100) + " " + ChrW(1089) + ChrW(1083) + ChrW(1086) + ChrW(1081) + ChrW(1085) + ChrW(1086) + ChrW(1089) + ChrW(1090) + ChrW(1100)
        Me.VCheckBox.UseVisualStyleBackColor = True
        '
        'SlopeGroup
        '
        Me.SlopeGroup.Controls.Add(Me.DegreesRadio)
        Me.SlopeGroup.Controls.Add(Me.PercentRadio)
        Me.SlopeGroup.Location = New System.Drawing.Point(10, 19)
        Me.SlopeGroup.Name = "fraSlope"
        Me.SlopeGroup.Size = New System.Drawing.Size(269, 56)
        Me.SlopeGroup.TabIndex = 37
        Me.SlopeGroup.TabStop = False
        Me.SlopeGroup.Text = ChrW(1059) + ChrW(1075) + ChrW(1086) + ChrW(1083)
        '
        'DegreesRadio
        '
        Me.DegreesRadio.AutoSize = True
        Me.DegreesRadio.Location = New System.Drawing.Point(160, 26)
        Me.DegreesRadio.Name = "opDegrees"
        Me.DegreesRadio.Size = New System.Drawing.Size(65, 17)
        Me.DegreesRadio.TabIndex = 1
        Me.DegreesRadio.Text = ChrW(1043) + ChrW(1088) + ChrW(1072) + ChrW(1076) + ChrW(1091) + ChrW(1089) + ChrW(1099)
        Me.DegreesRadio.UseVisualStyleBackColor = True
        '
        'PercentRadio
        '
        Me.PercentRadio.AutoSize = True
        Me.PercentRadio.Checked = True
        Me.PercentRadio.Location = New System.Drawing.Point(20, 26)
        Me.PercentRadio.Name = "opPercent"
        Me.PercentRadio.Size = New System.Drawing.Size(62, 17)
        Me.PercentRadio.TabIndex = 0
        Me.PercentRadio.TabStop = True
        Me.PercentRadio.Text = ChrW(1054) + ChrW(1088) + ChrW(1090) + ChrW(1086) + ChrW(1084) + ChrW(1077) + ChrW(1090) + ChrW(1088) + ChrW(1099)
        Me.PercentRadio.UseVisualStyleBackColor = True
        '
        'FirstColumn
        '
        Me.FirstColumn.HeaderText = ChrW(1051) + ChrW(1077) + ChrW(1074) + ChrW(1086) + ChrW(1077) + " " + ChrW(1079) + ChrW(1085) + ChrW(1072) + ChrW(1095) + ChrW(1077) + ChrW(1085) + ChrW(1080) + ChrW(1077)
        Me.FirstColumn.Name = "FieldValue"
        Me.FirstColumn.ReadOnly = True
        Me.FirstColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.FirstColumn.Width = 80
        '
        'SecondColumn
        '
        Me.SecondColumn.HeaderText = ChrW(1055) + ChrW(1088) + ChrW(1072) + ChrW(1074) + ChrW(1099) + ChrW(1077) + " " + ChrW(1079) + ChrW(1085) + ChrW(1072) + ChrW(1095) + ChrW(1077) + ChrW(1085) + ChrW(1080) + ChrW(1103)
        Me.SecondColumn.Name = "FuzzyValue"
        Me.SecondColumn.ReadOnly = True
        Me.SecondColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SecondColumn.Width = 150
        '
        'ThirdColumn
        '
        Me.ThirdColumn.HeaderText = ChrW(1055) + ChrW(1086) + ChrW(1076) + ChrW(1089) + ChrW(1090) + ChrW(1072) + ChrW(1085) + ChrW(1086) + ChrW(1074) + ChrW(1086) + ChrW(1095) + ChrW(1085) + ChrW(1086) + ChrW(1077)
        Me.ThirdColumn.Name = "Identifier"
        Me.ThirdColumn.ReadOnly = True
        Me.ThirdColumn.Visible = False
        Me.ThirdColumn.Width = 80
        '
        'frmETS_PolylineZSlope
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "frmETS_PolylineZSlope"
        Me.Text = ChrW(1056) + ChrW(1072) + ChrW(1079) + ChrW(1076) + ChrW(1077) + ChrW(1083) + ChrW(1077) + ChrW(1085) + ChrW(1080) + ChrW(1077) + " " + ChrW(1083) + ChrW(1080) + ChrW(1085) + ChrW(1077) + ChrW(1081) + ChrW(1085) + ChrW(1099) + ChrW(1093) + " " + ChrW(1086) + ChrW(1073) + ChrW(1098) + ChrW(1077) + ChrW(1082) + ChrW(1090) + ChrW(1086) + ChrW(1074) + " " + ChrW(1087) + ChrW(1086) + " " + ChrW(1091) + ChrW(1075) + ChrW(1083) + ChrW(1091)
        Me.MainWizard.ResumeLayout(False)
        Me.LayerPage.ResumeLayout(False)
        Me.LayerPage.PerformLayout()
        Me.SlopePage.ResumeLayout(False)
        Me.SlopePage.PerformLayout()
        Me.SlopeGroup.ResumeLayout(False)
        Me.SlopeGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents LayerPage As NorlaTro.WizardPage
    Friend WithEvents FirstColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SecondColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ThirdColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS2 As System.Windows.Forms.Label
    Public WithEvents lblAng As System.Windows.Forms.Label
    Public WithEvents lblLin As System.Windows.Forms.Label
    Friend WithEvents LinearTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AngleTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NoDataTextBox As System.Windows.Forms.TextBox
    Public WithEvents labS3 As System.Windows.Forms.Label
    Friend WithEvents SlopePage As NorlaTro.WizardPage
    Friend WithEvents SlopeGroup As System.Windows.Forms.GroupBox
    Friend WithEvents DegreesRadio As System.Windows.Forms.RadioButton
    Friend WithEvents PercentRadio As System.Windows.Forms.RadioButton
    Public WithEvents cmdV As System.Windows.Forms.Button
    Public WithEvents txtV As System.Windows.Forms.TextBox
    Public WithEvents labV As System.Windows.Forms.Label
    Friend WithEvents VCheckBox As System.Windows.Forms.CheckBox
End Class
