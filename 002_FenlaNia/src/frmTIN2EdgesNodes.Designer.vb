<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTIN2EdgesNodes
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTIN2EdgesNodes))
        Me.MainWizard = New NorlaTro.Wizard()
        Me.ResultPage = New NorlaTro.WizardPage()
        Me.TypeLabel = New System.Windows.Forms.Label()
        Me.TypeComboBox = New System.Windows.Forms.ComboBox()
        Me.ZCheckBox = New System.Windows.Forms.CheckBox()
        Me.cmdResultShape = New System.Windows.Forms.Button()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.cmbLay = New System.Windows.Forms.ComboBox()
        Me.SecondaryLabel = New System.Windows.Forms.Label()
        Me.PrimaryLabel = New System.Windows.Forms.Label()
        Me.MainWizard.SuspendLayout()
        Me.ResultPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.ResultPage)
        Me.MainWizard.HelpTitle = "Select surface theme"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "MainWizard"
        Me.MainWizard.Pages.Add(Me.ResultPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'ResultPage
        '
        Me.ResultPage.BackEnabled = True
        Me.ResultPage.Controls.Add(Me.TypeLabel)
        Me.ResultPage.Controls.Add(Me.TypeComboBox)
        Me.ResultPage.Controls.Add(Me.ZCheckBox)
        Me.ResultPage.Controls.Add(Me.cmdResultShape)
        Me.ResultPage.Controls.Add(Me.txtResult)
        Me.ResultPage.Controls.Add(Me.cmbLay)
        Me.ResultPage.Controls.Add(Me.SecondaryLabel)
        Me.ResultPage.Controls.Add(Me.PrimaryLabel)
        Me.ResultPage.FinishEnabled = False
        Me.ResultPage.HelpText = "Select surface theme"
        Me.ResultPage.Location = New System.Drawing.Point(0, 50)
        Me.ResultPage.Name = "ResultPage"
        Me.ResultPage.NextEnabled = False
        Me.ResultPage.Size = New System.Drawing.Size(285, 200)
        Me.ResultPage.TabIndex = 21
        Me.ResultPage.TabStop = False
        '
        'TypeLabel
        '
        Me.TypeLabel.AutoSize = True
        Me.TypeLabel.Location = New System.Drawing.Point(16, 170)
        Me.TypeLabel.Name = "TypeLabel"
        Me.TypeLabel.Size = New System.Drawing.Size(92, 13)
        Me.TypeLabel.TabIndex = 22
        Me.TypeLabel.Text = "Node Retrieval for"
        Me.TypeLabel.Visible = False
        '
        'TypeComboBox
        '
        Me.TypeComboBox.FormattingEnabled = True
        Me.TypeComboBox.Location = New System.Drawing.Point(149, 167)
        Me.TypeComboBox.Name = "TypeComboBox"
        Me.TypeComboBox.Size = New System.Drawing.Size(120, 21)
        Me.TypeComboBox.TabIndex = 21
        Me.TypeComboBox.Visible = False
        '
        'ZCheckBox
        '
        Me.ZCheckBox.AutoSize = True
        Me.ZCheckBox.Location = New System.Drawing.Point(18, 139)
        Me.ZCheckBox.Name = "ZCheckBox"
        Me.ZCheckBox.Size = New System.Drawing.Size(160, 17)
        Me.ZCheckBox.TabIndex = 20
        Me.ZCheckBox.Text = "Do not add coincident nodes"
        Me.ZCheckBox.UseVisualStyleBackColor = True
        Me.ZCheckBox.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 102)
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
        Me.txtResult.Location = New System.Drawing.Point(18, 102)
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
        Me.cmbLay.Location = New System.Drawing.Point(18, 45)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(251, 22)
        Me.cmbLay.TabIndex = 17
        '
        'SecondaryLabel
        '
        Me.SecondaryLabel.BackColor = System.Drawing.SystemColors.Control
        Me.SecondaryLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.SecondaryLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SecondaryLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SecondaryLabel.Location = New System.Drawing.Point(15, 82)
        Me.SecondaryLabel.Name = "SecondaryLabel"
        Me.SecondaryLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SecondaryLabel.Size = New System.Drawing.Size(254, 17)
        Me.SecondaryLabel.TabIndex = 16
        Me.SecondaryLabel.Text = "Define name of result theme :"
        Me.SecondaryLabel.Visible = False
        '
        'PrimaryLabel
        '
        Me.PrimaryLabel.BackColor = System.Drawing.SystemColors.Control
        Me.PrimaryLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.PrimaryLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrimaryLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PrimaryLabel.Location = New System.Drawing.Point(15, 25)
        Me.PrimaryLabel.Name = "PrimaryLabel"
        Me.PrimaryLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PrimaryLabel.Size = New System.Drawing.Size(220, 17)
        Me.PrimaryLabel.TabIndex = 15
        Me.PrimaryLabel.Text = "Select surface theme :"
        '
        'frmTIN2EdgesNodes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "frmTIN2EdgesNodes"
        Me.Text = "TIN To Nodes/Edges"
        Me.MainWizard.ResumeLayout(False)
        Me.ResultPage.ResumeLayout(False)
        Me.ResultPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents ResultPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents SecondaryLabel As System.Windows.Forms.Label
    Public WithEvents PrimaryLabel As System.Windows.Forms.Label
    Friend WithEvents ZCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents TypeLabel As System.Windows.Forms.Label
    Friend WithEvents TypeComboBox As System.Windows.Forms.ComboBox
End Class
