Imports App

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAnalizeTINWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAnalizeTINWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.LayerPage = New NorlaTro.WizardPage
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.OptionsPage = New NorlaTro.WizardPage
        Me.FactorsGroup = New System.Windows.Forms.GroupBox
        Me.HillCheckBox = New System.Windows.Forms.CheckBox
        Me.AreaCheckBox = New System.Windows.Forms.CheckBox
        Me.AspectCheckBox = New System.Windows.Forms.CheckBox
        Me.SlopeCheckBox = New System.Windows.Forms.CheckBox
        Me.ElevationCheckBox = New System.Windows.Forms.CheckBox
        Me.HillGroup = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.AltitudeTextBox = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.AzimuthTextBox = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.MainWizard.SuspendLayout()
        Me.LayerPage.SuspendLayout()
        Me.OptionsPage.SuspendLayout()
        Me.FactorsGroup.SuspendLayout()
        Me.HillGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.LayerPage)
        Me.MainWizard.Controls.Add(Me.OptionsPage)
        Me.MainWizard.HelpTitle = StringTable.GetStr(126349)
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = StringTable.GetStr(84640)
        Dim tmp As Int32 = Me.MainWizard.Pages.Add(Me.LayerPage)
        Me.MainWizard.Pages.Add(Me.OptionsPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'LayerPage
        '
        Me.LayerPage.BackEnabled = True
        Me.LayerPage.Controls.Add(Me.cmdResultShape)
        Me.LayerPage.Controls.Add(Me.txtResult)
        Me.LayerPage.Controls.Add(Me.cmbLay)
        Me.LayerPage.Controls.Add(Me.labS1)
        Me.LayerPage.Controls.Add(Me.labS0)
        Me.LayerPage.FinishEnabled = True
        Me.LayerPage.HelpText = StringTable.GetStr(117388)
        Me.LayerPage.Location = New System.Drawing.Point(0, 50)
        Me.LayerPage.Name = StringTable.GetStr(49853)
        Me.LayerPage.NextEnabled = False
        Me.LayerPage.Size = New System.Drawing.Size(285, 200)
        Me.LayerPage.TabIndex = 21
        Me.LayerPage.TabStop = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font(StringTable.GetStr(41436), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject(StringTable.GetStr(57196)), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 140)
        Me.cmdResultShape.Name = StringTable.GetStr(57237)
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
        Me.txtResult.Font = New System.Drawing.Font(StringTable.GetStr(41436), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(15, 140)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = StringTable.GetStr(76696)
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(223, 20)
        Me.txtResult.TabIndex = 18
        Me.txtResult.Visible = False
        '
        'cmbLay
        '
        Me.cmbLay.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLay.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLay.Font = New System.Drawing.Font(StringTable.GetStr(41436), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay.Location = New System.Drawing.Point(15, 60)
        Me.cmbLay.Name = StringTable.GetStr(50077)
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(254, 22)
        Me.cmbLay.TabIndex = 17
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font(StringTable.GetStr(41436), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(15, 105)
        Me.labS1.Name = StringTable.GetStr(50090)
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = StringTable.GetStr(117453)
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font(StringTable.GetStr(41436), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(15, 25)
        Me.labS0.Name = StringTable.GetStr(50154)
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(209, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = StringTable.GetStr(126374)
        '
        'OptionsPage
        '
        Me.OptionsPage.BackEnabled = True
        Me.OptionsPage.Controls.Add(Me.FactorsGroup)
        Me.OptionsPage.Controls.Add(Me.HillGroup)
        Me.OptionsPage.FinishEnabled = True
        Me.OptionsPage.HelpText = StringTable.GetStr(117388)
        Me.OptionsPage.Location = New System.Drawing.Point(0, 50)
        Me.OptionsPage.Name = StringTable.GetStr(50196)
        Me.OptionsPage.NextEnabled = False
        Me.OptionsPage.Size = New System.Drawing.Size(285, 200)
        Me.OptionsPage.TabIndex = 23
        Me.OptionsPage.TabStop = False
        '
        'FactorsGroup
        '
        Me.FactorsGroup.Controls.Add(Me.HillCheckBox)
        Me.FactorsGroup.Controls.Add(Me.AreaCheckBox)
        Me.FactorsGroup.Controls.Add(Me.AspectCheckBox)
        Me.FactorsGroup.Controls.Add(Me.SlopeCheckBox)
        Me.FactorsGroup.Controls.Add(Me.ElevationCheckBox)
        Me.FactorsGroup.Location = New System.Drawing.Point(6, 16)
        Me.FactorsGroup.Name = StringTable.GetStr(104346)
        Me.FactorsGroup.Size = New System.Drawing.Size(273, 81)
        Me.FactorsGroup.TabIndex = 33
        Me.FactorsGroup.TabStop = False
        Me.FactorsGroup.Text = StringTable.GetStr(117597)
        '
        'HillCheckBox
        '
        Me.HillCheckBox.AutoSize = True
        Me.HillCheckBox.Location = New System.Drawing.Point(15, 58)
        Me.HillCheckBox.Name = StringTable.GetStr(117648)
        Me.HillCheckBox.Size = New System.Drawing.Size(69, 17)
        Me.HillCheckBox.TabIndex = 4
        Me.HillCheckBox.Text = StringTable.GetStr(117663)
        Me.HillCheckBox.UseVisualStyleBackColor = True
        '
        'AreaCheckBox
        '
        Me.AreaCheckBox.AutoSize = True
        Me.AreaCheckBox.Location = New System.Drawing.Point(119, 58)
        Me.AreaCheckBox.Name = StringTable.GetStr(117682)
        Me.AreaCheckBox.Size = New System.Drawing.Size(88, 17)
        Me.AreaCheckBox.TabIndex = 3
        Me.AreaCheckBox.Text = StringTable.GetStr(117697)
        Me.AreaCheckBox.UseVisualStyleBackColor = True
        '
        'AspectCheckBox
        '
        Me.AspectCheckBox.AutoSize = True
        Me.AspectCheckBox.Location = New System.Drawing.Point(202, 29)
        Me.AspectCheckBox.Name = StringTable.GetStr(117722)
        Me.AspectCheckBox.Size = New System.Drawing.Size(59, 17)
        Me.AspectCheckBox.TabIndex = 2
        Me.AspectCheckBox.Text = StringTable.GetStr(108640)
        Me.AspectCheckBox.UseVisualStyleBackColor = True
        '
        'SlopeCheckBox
        '
        Me.SlopeCheckBox.AutoSize = True
        Me.SlopeCheckBox.Location = New System.Drawing.Point(119, 29)
        Me.SlopeCheckBox.Name = StringTable.GetStr(117741)
        Me.SlopeCheckBox.Size = New System.Drawing.Size(53, 17)
        Me.SlopeCheckBox.TabIndex = 1
        Me.SlopeCheckBox.Text = StringTable.GetStr(33904)
        Me.SlopeCheckBox.UseVisualStyleBackColor = True
        '
        'ElevationCheckBox
        '
        Me.ElevationCheckBox.AutoSize = True
        Me.ElevationCheckBox.Location = New System.Drawing.Point(15, 29)
        Me.ElevationCheckBox.Name = StringTable.GetStr(117758)
        Me.ElevationCheckBox.Size = New System.Drawing.Size(100, 17)
        Me.ElevationCheckBox.TabIndex = 0
        Me.ElevationCheckBox.Text = StringTable.GetStr(117783)
        Me.ElevationCheckBox.UseVisualStyleBackColor = True
        '
        'HillGroup
        '
        Me.HillGroup.Controls.Add(Me.Label4)
        Me.HillGroup.Controls.Add(Me.Label2)
        Me.HillGroup.Controls.Add(Me.AltitudeTextBox)
        Me.HillGroup.Controls.Add(Me.Label1)
        Me.HillGroup.Controls.Add(Me.AzimuthTextBox)
        Me.HillGroup.Controls.Add(Me.Label3)
        Me.HillGroup.Location = New System.Drawing.Point(6, 103)
        Me.HillGroup.Name = StringTable.GetStr(117812)
        Me.HillGroup.Size = New System.Drawing.Size(273, 91)
        Me.HillGroup.TabIndex = 32
        Me.HillGroup.TabStop = False
        Me.HillGroup.Text = StringTable.GetStr(117827)
        Me.HillGroup.Visible = False
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font(StringTable.GetStr(41436), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(208, 61)
        Me.Label4.Name = StringTable.GetStr(77374)
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(53, 20)
        Me.Label4.TabIndex = 38
        Me.Label4.Text = StringTable.GetStr(33045)
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font(StringTable.GetStr(41436), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(208, 22)
        Me.Label2.Name = StringTable.GetStr(55872)
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(53, 20)
        Me.Label2.TabIndex = 37
        Me.Label2.Text = StringTable.GetStr(33045)
        '
        'AltitudeTextBox
        '
        Me.AltitudeTextBox.AcceptsReturn = True
        Me.AltitudeTextBox.Location = New System.Drawing.Point(119, 61)
        Me.AltitudeTextBox.Name = StringTable.GetStr(117896)
        Me.AltitudeTextBox.Size = New System.Drawing.Size(83, 20)
        Me.AltitudeTextBox.TabIndex = 36
        Me.AltitudeTextBox.Text = StringTable.GetStr(117919)
        Me.AltitudeTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font(StringTable.GetStr(41436), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(12, 61)
        Me.Label1.Name = StringTable.GetStr(77286)
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(101, 20)
        Me.Label1.TabIndex = 35
        Me.Label1.Text = StringTable.GetStr(117924)
        '
        'AzimuthTextBox
        '
        Me.AzimuthTextBox.Location = New System.Drawing.Point(119, 22)
        Me.AzimuthTextBox.Name = StringTable.GetStr(117965)
        Me.AzimuthTextBox.Size = New System.Drawing.Size(83, 20)
        Me.AzimuthTextBox.TabIndex = 33
        Me.AzimuthTextBox.Text = StringTable.GetStr(117986)
        Me.AzimuthTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font(StringTable.GetStr(41436), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(12, 22)
        Me.Label3.Name = StringTable.GetStr(55838)
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(101, 20)
        Me.Label3.TabIndex = 32
        Me.Label3.Text = StringTable.GetStr(117993)
        '
        'frmAnalizeTINWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = StringTable.GetStr(126429)
        Me.Text = StringTable.GetStr(32560)
        Me.MainWizard.ResumeLayout(False)
        Me.LayerPage.ResumeLayout(False)
        Me.LayerPage.PerformLayout()
        Me.OptionsPage.ResumeLayout(False)
        Me.FactorsGroup.ResumeLayout(False)
        Me.FactorsGroup.PerformLayout()
        Me.HillGroup.ResumeLayout(False)
        Me.HillGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents LayerPage As NorlaTro.WizardPage
    Friend WithEvents OptionsPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Friend WithEvents HillGroup As System.Windows.Forms.GroupBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents AltitudeTextBox As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents AzimuthTextBox As System.Windows.Forms.TextBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents FactorsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents HillCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents AreaCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents AspectCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SlopeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ElevationCheckBox As System.Windows.Forms.CheckBox
    Public WithEvents Label4 As System.Windows.Forms.Label

End Class
