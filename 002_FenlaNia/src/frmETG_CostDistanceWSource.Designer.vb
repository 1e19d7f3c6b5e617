<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETG_CostDistanceWSource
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmETG_CostDistanceWSource))
        Me.MainWizard = New NorlaTro.Wizard
        Me.FirstPage = New NorlaTro.WizardPage
        Me.cmbFormat = New System.Windows.Forms.ComboBox
        Me.labS4 = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.SecondPage = New NorlaTro.WizardPage
        Me.CostLabel = New System.Windows.Forms.Label
        Me.CutoffUnitsLabel = New System.Windows.Forms.Label
        Me.CutoffTextBox = New System.Windows.Forms.TextBox
        Me.PriorityComboBox = New System.Windows.Forms.ComboBox
        Me.labL4 = New System.Windows.Forms.Label
        Me.labL3 = New System.Windows.Forms.Label
        Me.labL2 = New System.Windows.Forms.Label
        Me.CellSizeUnitsLabel = New System.Windows.Forms.Label
        Me.CellSizeTextBox = New System.Windows.Forms.TextBox
        Me.ElfComboBox = New System.Windows.Forms.ComboBox
        Me.labL1 = New System.Windows.Forms.Label
        Me.labL0 = New System.Windows.Forms.Label
        Me.MainWizard.SuspendLayout()
        Me.FirstPage.SuspendLayout()
        Me.SecondPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.FirstPage)
        Me.MainWizard.Controls.Add(Me.SecondPage)
        Me.MainWizard.HelpTitle = "Cost distance/Cost allocation with source(s)"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "MainWizard"
        Me.MainWizard.Pages.Add(Me.FirstPage)
        Me.MainWizard.Pages.Add(Me.SecondPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'FirstPage
        '
        Me.FirstPage.BackEnabled = True
        Me.FirstPage.Controls.Add(Me.cmbFormat)
        Me.FirstPage.Controls.Add(Me.labS4)
        Me.FirstPage.Controls.Add(Me.cmdResultShape)
        Me.FirstPage.Controls.Add(Me.txtResult)
        Me.FirstPage.Controls.Add(Me.cmbLay)
        Me.FirstPage.Controls.Add(Me.labS1)
        Me.FirstPage.Controls.Add(Me.labS0)
        Me.FirstPage.FinishEnabled = False
        Me.FirstPage.HelpText = Global.FenlaNia.My.Resources.CustomResources.Wizard_HelpAlgemeen
        Me.FirstPage.Location = New System.Drawing.Point(0, 50)
        Me.FirstPage.Name = "FirstPage"
        Me.FirstPage.NextEnabled = False
        Me.FirstPage.Size = New System.Drawing.Size(285, 200)
        Me.FirstPage.TabIndex = 21
        Me.FirstPage.TabStop = False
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
        Me.labS4.Text = "Select format of input raster"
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
        Me.labS1.Text = "Specify output name (.tif)"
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
        Me.labS0.Text = "Select source points"
        '
        'SecondPage
        '
        Me.SecondPage.BackEnabled = True
        Me.SecondPage.Controls.Add(Me.CostLabel)
        Me.SecondPage.Controls.Add(Me.CutoffUnitsLabel)
        Me.SecondPage.Controls.Add(Me.CutoffTextBox)
        Me.SecondPage.Controls.Add(Me.PriorityComboBox)
        Me.SecondPage.Controls.Add(Me.labL4)
        Me.SecondPage.Controls.Add(Me.labL3)
        Me.SecondPage.Controls.Add(Me.labL2)
        Me.SecondPage.Controls.Add(Me.CellSizeUnitsLabel)
        Me.SecondPage.Controls.Add(Me.CellSizeTextBox)
        Me.SecondPage.Controls.Add(Me.ElfComboBox)
        Me.SecondPage.Controls.Add(Me.labL1)
        Me.SecondPage.Controls.Add(Me.labL0)
        Me.SecondPage.FinishEnabled = False
        Me.SecondPage.HelpText = Global.FenlaNia.My.Resources.CustomResources.Wizard_HelpAlgemeen
        Me.SecondPage.Location = New System.Drawing.Point(0, 50)
        Me.SecondPage.Name = "SecondPage"
        Me.SecondPage.NextEnabled = False
        Me.SecondPage.Size = New System.Drawing.Size(285, 200)
        Me.SecondPage.TabIndex = 22
        Me.SecondPage.TabStop = False
        '
        'CostLabel
        '
        Me.CostLabel.AutoSize = True
        Me.CostLabel.Location = New System.Drawing.Point(246, 127)
        Me.CostLabel.Name = "CostLabel"
        Me.CostLabel.Size = New System.Drawing.Size(39, 13)
        Me.CostLabel.TabIndex = 35
        Me.CostLabel.Text = "meters"
        '
        'CutoffUnitsLabel
        '
        Me.CutoffUnitsLabel.AutoSize = True
        Me.CutoffUnitsLabel.Location = New System.Drawing.Point(203, 127)
        Me.CutoffUnitsLabel.Name = "CutoffUnitsLabel"
        Me.CutoffUnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.CutoffUnitsLabel.TabIndex = 34
        Me.CutoffUnitsLabel.Text = "units"
        '
        'CutoffTextBox
        '
        Me.CutoffTextBox.Location = New System.Drawing.Point(131, 124)
        Me.CutoffTextBox.Name = "CutoffTextBox"
        Me.CutoffTextBox.Size = New System.Drawing.Size(66, 20)
        Me.CutoffTextBox.TabIndex = 33
        Me.CutoffTextBox.Text = "0"
        Me.CutoffTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PriorityComboBox
        '
        Me.PriorityComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PriorityComboBox.FormattingEnabled = True
        Me.PriorityComboBox.Location = New System.Drawing.Point(131, 54)
        Me.PriorityComboBox.Name = "PriorityComboBox"
        Me.PriorityComboBox.Size = New System.Drawing.Size(98, 21)
        Me.PriorityComboBox.TabIndex = 32
        '
        'labL4
        '
        Me.labL4.BackColor = System.Drawing.SystemColors.Control
        Me.labL4.Cursor = System.Windows.Forms.Cursors.Default
        Me.labL4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labL4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labL4.Location = New System.Drawing.Point(15, 149)
        Me.labL4.Name = "labL4"
        Me.labL4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labL4.Size = New System.Drawing.Size(207, 18)
        Me.labL4.TabIndex = 31
        Me.labL4.Text = "Allowed values range 0 - 1e+009"
        ' 
        'labL3
        '
        Me.labL3.BackColor = System.Drawing.SystemColors.Control
        Me.labL3.Cursor = System.Windows.Forms.Cursors.Default
        Me.labL3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labL3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labL3.Location = New System.Drawing.Point(15, 131)
        Me.labL3.Name = "labL3"
        Me.labL3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labL3.Size = New System.Drawing.Size(103, 18)
        Me.labL3.TabIndex = 30
        Me.labL3.Text = "Maximum distance"
        '
        'labL2
        '
        Me.labL2.BackColor = System.Drawing.SystemColors.Control
        Me.labL2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labL2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labL2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labL2.Location = New System.Drawing.Point(15, 94)
        Me.labL2.Name = "labL2"
        Me.labL2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labL2.Size = New System.Drawing.Size(103, 18)
        Me.labL2.TabIndex = 29
        Me.labL2.Text = "Cell size"
        '
        'CellSizeUnitsLabel
        '
        Me.CellSizeUnitsLabel.AutoSize = True
        Me.CellSizeUnitsLabel.Location = New System.Drawing.Point(203, 90)
        Me.CellSizeUnitsLabel.Name = "CellSizeUnitsLabel"
        Me.CellSizeUnitsLabel.Size = New System.Drawing.Size(33, 13)
        Me.CellSizeUnitsLabel.TabIndex = 28
        Me.CellSizeUnitsLabel.Text = "units"
        '
        'CellSizeTextBox
        '
        Me.CellSizeTextBox.Location = New System.Drawing.Point(131, 87)
        Me.CellSizeTextBox.Name = "CellSizeTextBox"
        Me.CellSizeTextBox.Size = New System.Drawing.Size(66, 20)
        Me.CellSizeTextBox.TabIndex = 26
        Me.CellSizeTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ElfComboBox
        '
        Me.ElfComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ElfComboBox.FormattingEnabled = True
        Me.ElfComboBox.Location = New System.Drawing.Point(131, 19)
        Me.ElfComboBox.Name = "ElfComboBox"
        Me.ElfComboBox.Size = New System.Drawing.Size(98, 21)
        Me.ElfComboBox.TabIndex = 27
        '
        'labL1
        '
        Me.labL1.BackColor = System.Drawing.SystemColors.Control
        Me.labL1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labL1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labL1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labL1.Location = New System.Drawing.Point(15, 57)
        Me.labL1.Name = "labL1"
        Me.labL1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labL1.Size = New System.Drawing.Size(124, 18)
        Me.labL1.TabIndex = 20
        Me.labL1.Text = "Priority field"
        '
        'labL0
        '
        Me.labL0.BackColor = System.Drawing.SystemColors.Control
        Me.labL0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labL0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labL0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labL0.Location = New System.Drawing.Point(15, 22)
        Me.labL0.Name = "labL0"
        Me.labL0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labL0.Size = New System.Drawing.Size(103, 16)
        Me.labL0.TabIndex = 18
        Me.labL0.Text = "Source field"
        '
        'frmETG_CostDistanceWSource
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "frmETG_CostDistanceWSource"
        Me.Text = "Cost distance/Cost allocation with source(s)"
        Me.MainWizard.ResumeLayout(False)
        Me.FirstPage.ResumeLayout(False)
        Me.FirstPage.PerformLayout()
        Me.SecondPage.ResumeLayout(False)
        Me.SecondPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents FirstPage As NorlaTro.WizardPage
    Friend WithEvents SecondPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents labL0 As System.Windows.Forms.Label
    Public WithEvents labL1 As System.Windows.Forms.Label
    Friend WithEvents ElfComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents CellSizeUnitsLabel As System.Windows.Forms.Label
    Friend WithEvents CellSizeTextBox As System.Windows.Forms.TextBox
    Public WithEvents cmbFormat As System.Windows.Forms.ComboBox
    Public WithEvents labS4 As System.Windows.Forms.Label
    Public WithEvents labL4 As System.Windows.Forms.Label
    Public WithEvents labL3 As System.Windows.Forms.Label
    Public WithEvents labL2 As System.Windows.Forms.Label
    Friend WithEvents PriorityComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents CostLabel As System.Windows.Forms.Label
    Friend WithEvents CutoffUnitsLabel As System.Windows.Forms.Label
    Friend WithEvents CutoffTextBox As System.Windows.Forms.TextBox
End Class
