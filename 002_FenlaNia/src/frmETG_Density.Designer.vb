<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETG_Density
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmETG_Density))
        Me.MainWizard = New NorlaTro.Wizard
        Me.FormatPage = New NorlaTro.WizardPage
        Me.cmbFormat = New System.Windows.Forms.ComboBox
        Me.labS4 = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.CellPage = New NorlaTro.WizardPage
        Me.OutputUnit = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.CutoffUnits = New System.Windows.Forms.Label
        Me.Cutoff = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.CellSizeUnits = New System.Windows.Forms.Label
        Me.CellSize = New System.Windows.Forms.TextBox
        Me.FieldList = New System.Windows.Forms.ComboBox
        Me.labS3 = New System.Windows.Forms.Label
        Me.labS2 = New System.Windows.Forms.Label
        Me.MainWizard.SuspendLayout()
        Me.FormatPage.SuspendLayout()
        Me.CellPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.FormatPage)
        Me.MainWizard.Controls.Add(Me.CellPage)
        Me.MainWizard.HelpTitle = "Density Control Toolset"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "MainWizard"
        Me.MainWizard.Pages.Add(Me.FormatPage)
        Me.MainWizard.Pages.Add(Me.CellPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'FormatPage
        '
        Me.FormatPage.BackEnabled = True
        Me.FormatPage.Controls.Add(Me.cmbFormat)
        Me.FormatPage.Controls.Add(Me.labS4)
        Me.FormatPage.Controls.Add(Me.cmdResultShape)
        Me.FormatPage.Controls.Add(Me.txtResult)
        Me.FormatPage.Controls.Add(Me.cmbLay)
        Me.FormatPage.Controls.Add(Me.labS1)
        Me.FormatPage.Controls.Add(Me.labS0)
        Me.FormatPage.FinishEnabled = False
        Me.FormatPage.HelpText = "..."
        Me.FormatPage.Location = New System.Drawing.Point(0, 50)
        Me.FormatPage.Name = "FormatPage"
        Me.FormatPage.NextEnabled = False
        Me.FormatPage.Size = New System.Drawing.Size(285, 200)
        Me.FormatPage.TabIndex = 21
        Me.FormatPage.TabStop = False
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
        Me.labS4.Text = "6) Choose raster dataset format:"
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
        Me.labS1.Text = "6) Define output dataset:"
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
        Me.labS0.Text = "5) Choose Input Layer"
        '
        'CellPage
        '
        Me.CellPage.BackEnabled = True
        Me.CellPage.Controls.Add(Me.OutputUnit)
        Me.CellPage.Controls.Add(Me.Label1)
        Me.CellPage.Controls.Add(Me.CutoffUnits)
        Me.CellPage.Controls.Add(Me.Cutoff)
        Me.CellPage.Controls.Add(Me.Label2)
        Me.CellPage.Controls.Add(Me.CellSizeUnits)
        Me.CellPage.Controls.Add(Me.CellSize)
        Me.CellPage.Controls.Add(Me.FieldList)
        Me.CellPage.Controls.Add(Me.labS3)
        Me.CellPage.Controls.Add(Me.labS2)
        Me.CellPage.FinishEnabled = False
        Me.CellPage.HelpText = "..."
        Me.CellPage.Location = New System.Drawing.Point(0, 50)
        Me.CellPage.Name = "CellPage"
        Me.CellPage.NextEnabled = False
        Me.CellPage.Size = New System.Drawing.Size(285, 200)
        Me.CellPage.TabIndex = 22
        Me.CellPage.TabStop = False
        '
        'OutputUnit
        '
        Me.OutputUnit.FormattingEnabled = True
        Me.OutputUnit.Location = New System.Drawing.Point(20, 149)
        Me.OutputUnit.Name = "OutputUnit"
        Me.OutputUnit.Size = New System.Drawing.Size(223, 21)
        Me.OutputUnit.TabIndex = 33
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(15, 128)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(124, 18)
        Me.Label1.TabIndex = 32
        Me.Label1.Text = "6) Define Output Units:"
        '
        'CutoffUnits
        '
        Me.CutoffUnits.AutoSize = True
        Me.CutoffUnits.Location = New System.Drawing.Point(217, 57)
        Me.CutoffUnits.Name = "CutoffUnits"
        Me.CutoffUnits.Size = New System.Drawing.Size(33, 13)
        Me.CutoffUnits.TabIndex = 31
        Me.CutoffUnits.Text = "Units"
        '
        'Cutoff
        '
        Me.Cutoff.Location = New System.Drawing.Point(145, 54)
        Me.Cutoff.Name = "Cutoff"
        Me.Cutoff.Size = New System.Drawing.Size(66, 20)
        Me.Cutoff.TabIndex = 30
        Me.Cutoff.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(15, 57)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(124, 17)
        Me.Label2.TabIndex = 29
        Me.Label2.Text = "4) Choose a Cell-Size:"
        '
        'CellSizeUnits
        '
        Me.CellSizeUnits.AutoSize = True
        Me.CellSizeUnits.Location = New System.Drawing.Point(217, 22)
        Me.CellSizeUnits.Name = "CellSizeUnits"
        Me.CellSizeUnits.Size = New System.Drawing.Size(33, 13)
        Me.CellSizeUnits.TabIndex = 28
        Me.CellSizeUnits.Text = "Units"
        '
        'CellSize
        '
        Me.CellSize.Location = New System.Drawing.Point(145, 19)
        Me.CellSize.Name = "CellSize"
        Me.CellSize.Size = New System.Drawing.Size(66, 20)
        Me.CellSize.TabIndex = 26
        Me.CellSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'FieldList
        '
        Me.FieldList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FieldList.FormattingEnabled = True
        Me.FieldList.Location = New System.Drawing.Point(145, 89)
        Me.FieldList.Name = "FieldList"
        Me.FieldList.Size = New System.Drawing.Size(98, 21)
        Me.FieldList.TabIndex = 27
        '
        'labS3
        '
        Me.labS3.BackColor = System.Drawing.SystemColors.Control
        Me.labS3.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS3.Location = New System.Drawing.Point(15, 92)
        Me.labS3.Name = "labS3"
        Me.labS3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS3.Size = New System.Drawing.Size(124, 18)
        Me.labS3.TabIndex = 20
        Me.labS3.Text = "5) Get Count Field:"
        '
        'labS2
        '
        Me.labS2.BackColor = System.Drawing.SystemColors.Control
        Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS2.Location = New System.Drawing.Point(15, 22)
        Me.labS2.Name = "labS2"
        Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS2.Size = New System.Drawing.Size(103, 16)
        Me.labS2.TabIndex = 18
        Me.labS2.Text = "3) Set Search Radius:"
        '
        'frmETG_Density
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "frmETG_Density"
        Me.Text = "Density Control Toolset"
        Me.MainWizard.ResumeLayout(False)
        Me.FormatPage.ResumeLayout(False)
        Me.FormatPage.PerformLayout()
        Me.CellPage.ResumeLayout(False)
        Me.CellPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents FormatPage As NorlaTro.WizardPage
    Friend WithEvents CellPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents labS2 As System.Windows.Forms.Label
    Public WithEvents labS3 As System.Windows.Forms.Label
    Friend WithEvents FieldList As System.Windows.Forms.ComboBox
    Friend WithEvents CellSizeUnits As System.Windows.Forms.Label
    Friend WithEvents CellSize As System.Windows.Forms.TextBox
    Public WithEvents cmbFormat As System.Windows.Forms.ComboBox
    Public WithEvents labS4 As System.Windows.Forms.Label
    Friend WithEvents CutoffUnits As System.Windows.Forms.Label
    Friend WithEvents Cutoff As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents OutputUnit As System.Windows.Forms.ComboBox
    Public WithEvents Label1 As System.Windows.Forms.Label
End Class
