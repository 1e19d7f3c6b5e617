<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETG_CostDistanceWRaster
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmETG_CostDistanceWRaster))
        Me.MainWizard = New NorlaTro.Wizard
        Me.PageOne = New NorlaTro.WizardPage
        Me.cmbFormat = New System.Windows.Forms.ComboBox
        Me.labS4 = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.PageTwo = New NorlaTro.WizardPage
        Me._labCost = New System.Windows.Forms.Label
        Me._labUnits = New System.Windows.Forms.Label
        Me._txtCutoff = New System.Windows.Forms.TextBox
        Me.labL4 = New System.Windows.Forms.Label
        Me.labL3 = New System.Windows.Forms.Label
        Me._cmbElf = New System.Windows.Forms.ComboBox
        Me.labL0 = New System.Windows.Forms.Label
        Me.cmbRasterLay = New System.Windows.Forms.ComboBox
        Me.labS2 = New System.Windows.Forms.Label
        Me.MainWizard.SuspendLayout()
        Me.PageOne.SuspendLayout()
        Me.PageTwo.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.PageOne)
        Me.MainWizard.Controls.Add(Me.PageTwo)
        Me.MainWizard.HelpTitle = "Cost Distance Surface"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "Wizard1"
        Me.MainWizard.Pages.Add(Me.PageOne)
        Me.MainWizard.Pages.Add(Me.PageTwo)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'PageOne
        '
        Me.PageOne.BackEnabled = True
        Me.PageOne.Controls.Add(Me.cmbRasterLay)
        Me.PageOne.Controls.Add(Me.labS2)
        Me.PageOne.Controls.Add(Me.cmbFormat)
        Me.PageOne.Controls.Add(Me.labS4)
        Me.PageOne.Controls.Add(Me.cmdResultShape)
        Me.PageOne.Controls.Add(Me.txtResult)
        Me.PageOne.Controls.Add(Me.cmbLay)
        Me.PageOne.Controls.Add(Me.labS1)
        Me.PageOne.Controls.Add(Me.labS0)
        Me.PageOne.FinishEnabled = False
        Me.PageOne.HelpText = "..."
        Me.PageOne.Location = New System.Drawing.Point(0, 50)
        Me.PageOne.Name = "WizardPage1"
        Me.PageOne.NextEnabled = False
        Me.PageOne.Size = New System.Drawing.Size(285, 200)
        Me.PageOne.TabIndex = 21
        Me.PageOne.TabStop = False
        '
        'cmbFormat
        '
        Me.cmbFormat.BackColor = System.Drawing.SystemColors.Window
        Me.cmbFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbFormat.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbFormat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbFormat.Location = New System.Drawing.Point(168, 161)
        Me.cmbFormat.Name = "cmbFormat"
        Me.cmbFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbFormat.Size = New System.Drawing.Size(111, 22)
        Me.cmbFormat.TabIndex = 21
        Me.cmbFormat.Visible = False
        '
        'labS4
        '
        Me.labS4.BackColor = System.Drawing.SystemColors.Control
        Me.labS4.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS4.Location = New System.Drawing.Point(12, 164)
        Me.labS4.Name = "labS4"
        Me.labS4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS4.Size = New System.Drawing.Size(157, 17)
        Me.labS4.TabIndex = 20
        Me.labS4.Text = "Select output raster format:"
        Me.labS4.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 120)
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
        Me.txtResult.Location = New System.Drawing.Point(15, 121)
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
        Me.cmbLay.Location = New System.Drawing.Point(147, 22)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(132, 22)
        Me.cmbLay.TabIndex = 17
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(12, 101)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Enter name of output cost distance raster:"
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(12, 25)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(127, 19)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Select feature layer"
        '
        'PageTwo
        '
        Me.PageTwo.BackEnabled = True
        Me.PageTwo.Controls.Add(Me._labCost)
        Me.PageTwo.Controls.Add(Me._labUnits)
        Me.PageTwo.Controls.Add(Me._txtCutoff)
        Me.PageTwo.Controls.Add(Me.labL4)
        Me.PageTwo.Controls.Add(Me.labL3)
        Me.PageTwo.Controls.Add(Me._cmbElf)
        Me.PageTwo.Controls.Add(Me.labL0)
        Me.PageTwo.FinishEnabled = False
        Me.PageTwo.HelpText = "..."
        Me.PageTwo.Location = New System.Drawing.Point(0, 50)
        Me.PageTwo.Name = "WizardPage2"
        Me.PageTwo.NextEnabled = False
        Me.PageTwo.Size = New System.Drawing.Size(285, 200)
        Me.PageTwo.TabIndex = 22
        Me.PageTwo.TabStop = False
        '
        '_labCost
        '
        Me._labCost.AutoSize = True
        Me._labCost.Location = New System.Drawing.Point(246, 61)
        Me._labCost.Name = "Label3"
        Me._labCost.Size = New System.Drawing.Size(39, 13)
        Me._labCost.TabIndex = 35
        Me._labCost.Text = "Units"
        '
        '_labUnits
        '
        Me._labUnits.AutoSize = True
        Me._labUnits.Location = New System.Drawing.Point(203, 61)
        Me._labUnits.Name = "Label2"
        Me._labUnits.Size = New System.Drawing.Size(33, 13)
        Me._labUnits.TabIndex = 34
        Me._labUnits.Text = "Cost"
        '
        '_txtCutoff
        '
        Me._txtCutoff.Location = New System.Drawing.Point(131, 58)
        Me._txtCutoff.Name = "txtCutoff"
        Me._txtCutoff.Size = New System.Drawing.Size(66, 20)
        Me._txtCutoff.TabIndex = 33
        Me._txtCutoff.Text = "0"
        Me._txtCutoff.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'labL4
        '
        Me.labL4.BackColor = System.Drawing.SystemColors.Control
        Me.labL4.Cursor = System.Windows.Forms.Cursors.Default
        Me.labL4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labL4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labL4.Location = New System.Drawing.Point(15, 83)
        Me.labL4.Name = "labL4"
        Me.labL4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labL4.Size = New System.Drawing.Size(207, 18)
        Me.labL4.TabIndex = 31
        Me.labL4.Text = "Maximum cost for cost allocation analysis:"
        '
        'labL3
        '
        Me.labL3.BackColor = System.Drawing.SystemColors.Control
        Me.labL3.Cursor = System.Windows.Forms.Cursors.Default
        Me.labL3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labL3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labL3.Location = New System.Drawing.Point(15, 61)
        Me.labL3.Name = "labL3"
        Me.labL3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labL3.Size = New System.Drawing.Size(103, 18)
        Me.labL3.TabIndex = 30
        Me.labL3.Text = "Maximum cost:"
        '
        '_cmbElf
        '
        Me._cmbElf.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._cmbElf.FormattingEnabled = True
        Me._cmbElf.Location = New System.Drawing.Point(131, 19)
        Me._cmbElf.Name = "cmbElf"
        Me._cmbElf.Size = New System.Drawing.Size(98, 21)
        Me._cmbElf.TabIndex = 27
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
        Me.labL0.Text = "Cost distance field:"
        '
        'cmbRasterLay
        '
        Me.cmbRasterLay.BackColor = System.Drawing.SystemColors.Window
        Me.cmbRasterLay.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbRasterLay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRasterLay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbRasterLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbRasterLay.Location = New System.Drawing.Point(147, 61)
        Me.cmbRasterLay.Name = "cmbRasterLay"
        Me.cmbRasterLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbRasterLay.Size = New System.Drawing.Size(132, 22)
        Me.cmbRasterLay.TabIndex = 25
        Me.cmbRasterLay.Visible = False
        '
        'labS2
        '
        Me.labS2.BackColor = System.Drawing.SystemColors.Control
        Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS2.Location = New System.Drawing.Point(12, 64)
        Me.labS2.Name = "labS2"
        Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS2.Size = New System.Drawing.Size(127, 20)
        Me.labS2.TabIndex = 24
        Me.labS2.Text = "Select raster layer: "
        Me.labS2.Visible = False
        '
        'frmETG_CostDistanceWRaster
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "frmETG_CostDistanceWRaster"
        Me.Text = "Cost Distance Surface"
        Me.MainWizard.ResumeLayout(False)
        Me.PageOne.ResumeLayout(False)
        Me.PageOne.PerformLayout()
        Me.PageTwo.ResumeLayout(False)
        Me.PageTwo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents PageOne As NorlaTro.WizardPage
    Friend WithEvents PageTwo As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents labL0 As System.Windows.Forms.Label
    Friend WithEvents _cmbElf As System.Windows.Forms.ComboBox
    Public WithEvents cmbFormat As System.Windows.Forms.ComboBox
    Public WithEvents labS4 As System.Windows.Forms.Label
    Public WithEvents labL4 As System.Windows.Forms.Label
    Public WithEvents labL3 As System.Windows.Forms.Label
    Friend WithEvents _labCost As System.Windows.Forms.Label
    Friend WithEvents _labUnits As System.Windows.Forms.Label
    Friend WithEvents _txtCutoff As System.Windows.Forms.TextBox
    Public WithEvents cmbRasterLay As System.Windows.Forms.ComboBox
    Public WithEvents labS2 As System.Windows.Forms.Label
End Class
