Imports App

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMultiplyOffsetZs
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMultiplyOffsetZs))
        Me.Wizard1 = New NorlaTro.Wizard
        Me.WizardPage1 = New NorlaTro.WizardPage
        Me.OffsetTextBox = New System.Windows.Forms.TextBox
        Me.labOffset = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.Wizard1.SuspendLayout()
        Me.WizardPage1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Wizard1
        '
        Me.Wizard1.Controls.Add(Me.WizardPage1)
        Me.Wizard1.HelpTitle = StringTable.g_sLanguage(119734)
        Me.Wizard1.Location = New System.Drawing.Point(12, 12)
        Me.Wizard1.MaximumSize = New System.Drawing.Size(460, 290)
        Me.Wizard1.MinimumSize = New System.Drawing.Size(460, 290)
        Me.Wizard1.Name = StringTable.g_sLanguage(84640)
        Me.Wizard1.Pages.Add(Me.WizardPage1)
        Me.Wizard1.Size = New System.Drawing.Size(460, 290)
        Me.Wizard1.StartItemIndex = 0
        Me.Wizard1.TabIndex = 0
        '
        'WizardPage1
        '
        Me.WizardPage1.BackEnabled = True
        Me.WizardPage1.Controls.Add(Me.OffsetTextBox)
        Me.WizardPage1.Controls.Add(Me.labOffset)
        Me.WizardPage1.Controls.Add(Me.cmdResultShape)
        Me.WizardPage1.Controls.Add(Me.txtResult)
        Me.WizardPage1.Controls.Add(Me.cmbLay)
        Me.WizardPage1.Controls.Add(Me.labS1)
        Me.WizardPage1.Controls.Add(Me.labS0)
        Me.WizardPage1.FinishEnabled = False
        Me.WizardPage1.HelpText = StringTable.g_sLanguage(119773)
        Me.WizardPage1.Location = New System.Drawing.Point(0, 50)
        Me.WizardPage1.Name = StringTable.g_sLanguage(49853)
        Me.WizardPage1.NextEnabled = False
        Me.WizardPage1.Size = New System.Drawing.Size(285, 200)
        Me.WizardPage1.TabIndex = 21
        Me.WizardPage1.TabStop = False
        '
        'OffsetTextBox
        '
        Me.OffsetTextBox.Location = New System.Drawing.Point(91, 144)
        Me.OffsetTextBox.Name = StringTable.g_sLanguage(128660)
        Me.OffsetTextBox.Size = New System.Drawing.Size(97, 20)
        Me.OffsetTextBox.TabIndex = 21
        Me.OffsetTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.OffsetTextBox.Visible = False
        '
        'labOffset
        '
        Me.labOffset.BackColor = System.Drawing.SystemColors.Control
        Me.labOffset.Cursor = System.Windows.Forms.Cursors.Default
        Me.labOffset.Font = New System.Drawing.Font(StringTable.g_sLanguage(41436), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labOffset.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labOffset.Location = New System.Drawing.Point(15, 147)
        Me.labOffset.Name = StringTable.g_sLanguage(128679)
        Me.labOffset.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labOffset.Size = New System.Drawing.Size(70, 17)
        Me.labOffset.TabIndex = 20
        Me.labOffset.Text = StringTable.g_sLanguage(128698)
        Me.labOffset.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font(StringTable.g_sLanguage(41436), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject(StringTable.g_sLanguage(57196)), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 102)
        Me.cmdResultShape.Name = StringTable.g_sLanguage(57237)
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
        Me.txtResult.Font = New System.Drawing.Font(StringTable.g_sLanguage(41436), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(18, 102)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = StringTable.g_sLanguage(76696)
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
        Me.cmbLay.Font = New System.Drawing.Font(StringTable.g_sLanguage(41436), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay.Location = New System.Drawing.Point(18, 45)
        Me.cmbLay.Name = StringTable.g_sLanguage(50077)
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(251, 22)
        Me.cmbLay.TabIndex = 17
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font(StringTable.g_sLanguage(41436), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(15, 82)
        Me.labS1.Name = StringTable.g_sLanguage(50090)
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = StringTable.g_sLanguage(117453)
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font(StringTable.g_sLanguage(41436), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(15, 25)
        Me.labS0.Name = StringTable.g_sLanguage(50154)
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(220, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = StringTable.g_sLanguage(118637)
        '
        'frmMultiplyOffsetZs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.Wizard1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = StringTable.g_sLanguage(128727)
        Me.Text = StringTable.g_sLanguage(120164)
        Me.Wizard1.ResumeLayout(False)
        Me.WizardPage1.ResumeLayout(False)
        Me.WizardPage1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Wizard1 As NorlaTro.Wizard
    Friend WithEvents WizardPage1 As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Friend WithEvents OffsetTextBox As System.Windows.Forms.TextBox
    Public WithEvents labOffset As System.Windows.Forms.Label
End Class
