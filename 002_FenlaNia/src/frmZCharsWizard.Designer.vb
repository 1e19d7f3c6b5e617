<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmZCharsWizard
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
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents MainPage As NorlaTro.WizardPage
    Friend WithEvents FirstColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SecondColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ThirdColumn As System.Windows.Forms.DataGridViewTextBoxColumn

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmZCharsWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.MainPage = New NorlaTro.WizardPage
        Me.lblAng = New System.Windows.Forms.Label
        Me.lblLin = New System.Windows.Forms.Label
        Me.LinearValueBox = New System.Windows.Forms.TextBox
        Me.AngleValueBox = New System.Windows.Forms.TextBox
        Me.NoDataBox = New System.Windows.Forms.TextBox
        Me.NewShapeOption = New System.Windows.Forms.RadioButton
        Me.SameShapeOption = New System.Windows.Forms.RadioButton
        Me.labS2 = New System.Windows.Forms.Label
        Me.labS1 = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS3 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.FirstColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.SecondColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ThirdColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.MainWizard.SuspendLayout()
        Me.MainPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.MainPage)
        Me.MainWizard.HelpTitle = "Z-Characteristics Layer Wizard"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "FirstWizard"
        Me.MainWizard.Pages.Add(Me.MainPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'MainPage
        '
        Me.MainPage.BackEnabled = True
        Me.MainPage.Controls.Add(Me.lblAng)
        Me.MainPage.Controls.Add(Me.lblLin)
        Me.MainPage.Controls.Add(Me.LinearValueBox)
        Me.MainPage.Controls.Add(Me.AngleValueBox)
        Me.MainPage.Controls.Add(Me.NoDataBox)
        Me.MainPage.Controls.Add(Me.NewShapeOption)
        Me.MainPage.Controls.Add(Me.SameShapeOption)
        Me.MainPage.Controls.Add(Me.labS2)
        Me.MainPage.Controls.Add(Me.labS1)
        Me.MainPage.Controls.Add(Me.cmdResultShape)
        Me.MainPage.Controls.Add(Me.txtResult)
        Me.MainPage.Controls.Add(Me.cmbLay)
        Me.MainPage.Controls.Add(Me.labS3)
        Me.MainPage.Controls.Add(Me.labS0)
        Me.MainPage.FinishEnabled = True
        Me.MainPage.HelpText = "Z-Characteristics Layer Wizard - Creates two lines layers containing the Maximum an" & _
            "d Minimum z-values for separate sets of two points that make each line of the inp" & _
            "ut line layer."
        Me.MainPage.Location = New System.Drawing.Point(0, 50)
        Me.MainPage.Name = "FirstPage"
        Me.MainPage.NextEnabled = False
        Me.MainPage.Size = New System.Drawing.Size(285, 200)
        Me.MainPage.TabIndex = 21
        Me.MainPage.TabStop = False
        '
        'lblAng
        '
        Me.lblAng.BackColor = System.Drawing.SystemColors.Control
        Me.lblAng.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAng.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAng.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAng.Location = New System.Drawing.Point(145, 80)
        Me.lblAng.Name = "lblAng"
        Me.lblAng.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAng.Size = New System.Drawing.Size(99, 17)
        Me.lblAng.TabIndex = 39
        Me.lblAng.Text = "Happy Birthday!"
        Me.lblAng.Visible = False
        '
        'lblLin
        '
        Me.lblLin.BackColor = System.Drawing.SystemColors.Control
        Me.lblLin.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLin.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLin.Location = New System.Drawing.Point(15, 80)
        Me.lblLin.Name = "lblLin"
        Me.lblLin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLin.Size = New System.Drawing.Size(91, 17)
        Me.lblLin.TabIndex = 38
        Me.lblLin.Text = "Happy Birthday!"
        Me.lblLin.Visible = False
        '
        'LinearValueBox
        '
        Me.LinearValueBox.BackColor = System.Drawing.SystemColors.Window
        Me.LinearValueBox.Location = New System.Drawing.Point(110, 77)
        Me.LinearValueBox.Name = "fzrom"
        Me.LinearValueBox.Size = New System.Drawing.Size(30, 20)
        Me.LinearValueBox.TabIndex = 37
        Me.LinearValueBox.Text = "0"
        Me.LinearValueBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.LinearValueBox.Visible = False
        '
        'AngleValueBox
        '
        Me.AngleValueBox.BackColor = System.Drawing.SystemColors.Window
        Me.AngleValueBox.Location = New System.Drawing.Point(245, 77)
        Me.AngleValueBox.Name = "fzto"
        Me.AngleValueBox.Size = New System.Drawing.Size(30, 20)
        Me.AngleValueBox.TabIndex = 36
        Me.AngleValueBox.Text = "0"
        Me.AngleValueBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.AngleValueBox.Visible = False
        '
        'NoDataBox
        '
        Me.NoDataBox.BackColor = System.Drawing.SystemColors.Window
        Me.NoDataBox.Location = New System.Drawing.Point(170, 102)
        Me.NoDataBox.Name = "fdata"
        Me.NoDataBox.Size = New System.Drawing.Size(105, 20)
        Me.NoDataBox.TabIndex = 35
        Me.NoDataBox.Text = "-999999000"
        Me.NoDataBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NoDataBox.Visible = False
        '
        'NewShapeOption
        '
        Me.NewShapeOption.AutoSize = True
        Me.NewShapeOption.Location = New System.Drawing.Point(102, 151)
        Me.NewShapeOption.Name = "opNew"
        Me.NewShapeOption.Size = New System.Drawing.Size(167, 17)
        Me.NewShapeOption.TabIndex = 31
        Me.NewShapeOption.Text = "Save as a new layer"
        Me.NewShapeOption.UseVisualStyleBackColor = True
        Me.NewShapeOption.Visible = False
        '
        'SameShapeOption
        '
        Me.SameShapeOption.AutoSize = True
        Me.SameShapeOption.Checked = True
        Me.SameShapeOption.Location = New System.Drawing.Point(18, 151)
        Me.SameShapeOption.Name = "opSame"
        Me.SameShapeOption.Size = New System.Drawing.Size(77, 17)
        Me.SameShapeOption.TabIndex = 30
        Me.SameShapeOption.TabStop = True
        Me.SameShapeOption.Text = "In the map"
        Me.SameShapeOption.UseVisualStyleBackColor = True
        Me.SameShapeOption.Visible = False
        '
        'labS2
        '
        Me.labS2.BackColor = System.Drawing.SystemColors.Control
        Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS2.Location = New System.Drawing.Point(15, 105)
        Me.labS2.Name = "labSel5"
        Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS2.Size = New System.Drawing.Size(149, 17)
        Me.labS2.TabIndex = 29
        Me.labS2.Text = "Flag value for No Data"
        Me.labS2.Visible = False
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(15, 60)
        Me.labS1.Name = "labSel3"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(213, 17)
        Me.labS1.TabIndex = 28
        Me.labS1.Text = "Vertices"
        Me.labS1.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(250, 173)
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
        Me.txtResult.Location = New System.Drawing.Point(15, 174)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "ResultPolygons"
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
        Me.cmbLay.Location = New System.Drawing.Point(15, 30)
        Me.cmbLay.Name = "combo1"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(260, 22)
        Me.cmbLay.TabIndex = 25
        '
        'labS3
        '
        Me.labS3.BackColor = System.Drawing.SystemColors.Control
        Me.labS3.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS3.Location = New System.Drawing.Point(15, 130)
        Me.labS3.Name = "labLookIn"
        Me.labS3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS3.Size = New System.Drawing.Size(254, 17)
        Me.labS3.TabIndex = 24
        Me.labS3.Text = "Result will be written as a NEW layer or into the map?"
        Me.labS3.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(15, 15)
        Me.labS0.Name = "labSel1"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(213, 17)
        Me.labS0.TabIndex = 23
        Me.labS0.Text = "Select Z-Value Characteristics layer"
        '
        'FirstColumn
        '
        Me.FirstColumn.HeaderText = "Layer Name"
        Me.FirstColumn.Name = "Layer Name"
        Me.FirstColumn.ReadOnly = True
        Me.FirstColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.FirstColumn.Width = 80
        '
        'SecondColumn
        '
        Me.SecondColumn.HeaderText = "Number of Z-Values"
        Me.SecondColumn.Name = "Number of Z-Values"
        Me.SecondColumn.ReadOnly = True
        Me.SecondColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SecondColumn.Width = 150
        '
        'ThirdColumn
        '
        Me.ThirdColumn.HeaderText = "Layer Address"
        Me.ThirdColumn.Name = "Layer Address"
        Me.ThirdColumn.ReadOnly = True
        Me.ThirdColumn.Visible = False
        Me.ThirdColumn.Width = 80
        '
        'frmZCharsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "frmSLOPE"
        Me.Text = "Z-Characteristics of a Line Layer Wizard"
        Me.MainWizard.ResumeLayout(False)
        Me.MainPage.ResumeLayout(False)
        Me.MainPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS2 As System.Windows.Forms.Label
    Friend WithEvents NewShapeOption As System.Windows.Forms.RadioButton
    Friend WithEvents SameShapeOption As System.Windows.Forms.RadioButton
    Public WithEvents lblAng As System.Windows.Forms.Label
    Public WithEvents lblLin As System.Windows.Forms.Label
    Friend WithEvents LinearValueBox As System.Windows.Forms.TextBox
    Friend WithEvents AngleValueBox As System.Windows.Forms.TextBox
    Friend WithEvents NoDataBox As System.Windows.Forms.TextBox
    Public WithEvents labS3 As System.Windows.Forms.Label
#End Region
End Class
