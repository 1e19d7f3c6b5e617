<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETG_ClipRasterEnvelope
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmETG_ClipRasterEnvelope))
        Me.MainWizard = New NorlaTro.Wizard
        Me.FirstPage = New NorlaTro.WizardPage
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbFormat = New System.Windows.Forms.ComboBox
        Me.labS4 = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.SecondPage = New NorlaTro.WizardPage
        Me.YmaxTextBox = New System.Windows.Forms.TextBox
        Me.YminTextBox = New System.Windows.Forms.TextBox
        Me.XmaxTextBox = New System.Windows.Forms.TextBox
        Me.XminTextBox = New System.Windows.Forms.TextBox
        Me.YmaxLabel = New System.Windows.Forms.Label
        Me.YminLabel = New System.Windows.Forms.Label
        Me.XmaxLabel = New System.Windows.Forms.Label
        Me.XminLabel = New System.Windows.Forms.Label
        Me.cmbLayExtent = New System.Windows.Forms.ComboBox
        Me.labS0 = New System.Windows.Forms.Label
        Me.MainWizard.SuspendLayout()
        Me.FirstPage.SuspendLayout()
        Me.SecondPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.FirstPage)
        Me.MainWizard.Controls.Add(Me.SecondPage)
        Me.MainWizard.HelpTitle = "Clip Raster"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "Wizard1"
        Me.MainWizard.Pages.Add(Me.FirstPage)
        Me.MainWizard.Pages.Add(Me.SecondPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'FirstPage
        '
        Me.FirstPage.BackEnabled = True
        Me.FirstPage.Controls.Add(Me.cmbLay)
        Me.FirstPage.Controls.Add(Me.Label1)
        Me.FirstPage.Controls.Add(Me.cmbFormat)
        Me.FirstPage.Controls.Add(Me.labS4)
        Me.FirstPage.Controls.Add(Me.cmdResultShape)
        Me.FirstPage.Controls.Add(Me.txtResult)
        Me.FirstPage.Controls.Add(Me.labS1)
        Me.FirstPage.FinishEnabled = False
        Me.FirstPage.HelpText = "Enter user defined name for Result Layer"
        Me.FirstPage.Location = New System.Drawing.Point(0, 50)
        Me.FirstPage.Name = "WizardPage1"
        Me.FirstPage.NextEnabled = False
        Me.FirstPage.Size = New System.Drawing.Size(285, 200)
        Me.FirstPage.TabIndex = 21
        Me.FirstPage.TabStop = False
        '
        'cmbLay
        '
        Me.cmbLay.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLay.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay.Location = New System.Drawing.Point(15, 33)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(254, 22)
        Me.cmbLay.TabIndex = 23
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(15, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(177, 17)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "Input Layer"
        '
        'cmbFormat
        '
        Me.cmbFormat.BackColor = System.Drawing.SystemColors.Window
        Me.cmbFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbFormat.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbFormat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbFormat.Location = New System.Drawing.Point(18, 159)
        Me.cmbFormat.Name = "cmbFormat"
        Me.cmbFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbFormat.Size = New System.Drawing.Size(248, 22)
        Me.cmbFormat.TabIndex = 21
        '
        'labS4
        '
        Me.labS4.BackColor = System.Drawing.SystemColors.Control
        Me.labS4.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS4.Location = New System.Drawing.Point(15, 137)
        Me.labS4.Name = "labS4"
        Me.labS4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS4.Size = New System.Drawing.Size(163, 19)
        Me.labS4.TabIndex = 20
        Me.labS4.Text = "Format of Result Layer :"
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 98)
        Me.cmdResultShape.Name = "cmdResultShape"
        Me.cmdResultShape.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdResultShape.Size = New System.Drawing.Size(25, 21)
        Me.cmdResultShape.TabIndex = 19
        Me.cmdResultShape.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdResultShape.UseVisualStyleBackColor = False
        '
        'txtResult
        '
        Me.txtResult.AcceptsReturn = True
        Me.txtResult.BackColor = System.Drawing.SystemColors.Window
        Me.txtResult.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtResult.Enabled = False
        Me.txtResult.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(15, 99)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(223, 20)
        Me.txtResult.TabIndex = 18
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(12, 79)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Enter Name for Result Layer              :"
        '
        'SecondPage
        '
        Me.SecondPage.BackEnabled = True
        Me.SecondPage.Controls.Add(Me.YmaxTextBox)
        Me.SecondPage.Controls.Add(Me.YminTextBox)
        Me.SecondPage.Controls.Add(Me.XmaxTextBox)
        Me.SecondPage.Controls.Add(Me.XminTextBox)
        Me.SecondPage.Controls.Add(Me.YmaxLabel)
        Me.SecondPage.Controls.Add(Me.YminLabel)
        Me.SecondPage.Controls.Add(Me.XmaxLabel)
        Me.SecondPage.Controls.Add(Me.XminLabel)
        Me.SecondPage.Controls.Add(Me.cmbLayExtent)
        Me.SecondPage.Controls.Add(Me.labS0)
        Me.SecondPage.FinishEnabled = False
        Me.SecondPage.HelpText = "Select the Layer to use for Clipping and enter the user defined name for Result L" & _
            "ayer"
        Me.SecondPage.Location = New System.Drawing.Point(0, 50)
        Me.SecondPage.Name = "WizardPage2"
        Me.SecondPage.NextEnabled = False
        Me.SecondPage.Size = New System.Drawing.Size(285, 200)
        Me.SecondPage.TabIndex = 22
        Me.SecondPage.TabStop = False
        '
        'YmaxTextBox
        '
        Me.YmaxTextBox.Location = New System.Drawing.Point(102, 77)
        Me.YmaxTextBox.Name = "txtYmax"
        Me.YmaxTextBox.Size = New System.Drawing.Size(85, 20)
        Me.YmaxTextBox.TabIndex = 50
        Me.YmaxTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'YminTextBox
        '
        Me.YminTextBox.Location = New System.Drawing.Point(102, 154)
        Me.YminTextBox.Name = "txtYmin"
        Me.YminTextBox.Size = New System.Drawing.Size(85, 20)
        Me.YminTextBox.TabIndex = 49
        Me.YminTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'XmaxTextBox
        '
        Me.XmaxTextBox.Location = New System.Drawing.Point(153, 112)
        Me.XmaxTextBox.Name = "txtXmax"
        Me.XmaxTextBox.Size = New System.Drawing.Size(85, 20)
        Me.XmaxTextBox.TabIndex = 48
        Me.XmaxTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'XminTextBox
        '
        Me.XminTextBox.Location = New System.Drawing.Point(56, 112)
        Me.XminTextBox.Name = "txtXmin"
        Me.XminTextBox.Size = New System.Drawing.Size(85, 20)
        Me.XminTextBox.TabIndex = 47
        Me.XminTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'YmaxLabel
        '
        Me.YmaxLabel.AutoSize = True
        Me.YmaxLabel.Location = New System.Drawing.Point(59, 80)
        Me.YmaxLabel.Name = "lblYmax"
        Me.YmaxLabel.Size = New System.Drawing.Size(40, 13)
        Me.YmaxLabel.TabIndex = 46
        Me.YmaxLabel.Text = "Ymax :"
        '
        'YminLabel
        '
        Me.YminLabel.AutoSize = True
        Me.YminLabel.Location = New System.Drawing.Point(59, 157)
        Me.YminLabel.Name = "lblYmin"
        Me.YminLabel.Size = New System.Drawing.Size(37, 13)
        Me.YminLabel.TabIndex = 45
        Me.YminLabel.Text = "Ymin :"
        '
        'XmaxLabel
        '
        Me.XmaxLabel.AutoSize = True
        Me.XmaxLabel.Location = New System.Drawing.Point(244, 115)
        Me.XmaxLabel.Name = "lblXmax"
        Me.XmaxLabel.Size = New System.Drawing.Size(40, 13)
        Me.XmaxLabel.TabIndex = 44
        Me.XmaxLabel.Text = "Xmax :"
        '
        'XminLabel
        '
        Me.XminLabel.AutoSize = True
        Me.XminLabel.Location = New System.Drawing.Point(11, 115)
        Me.XminLabel.Name = "lblXmin"
        Me.XminLabel.Size = New System.Drawing.Size(37, 13)
        Me.XminLabel.TabIndex = 43
        Me.XminLabel.Text = "Xmin :"
        '
        'cmbLayExtent
        '
        Me.cmbLayExtent.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLayExtent.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLayExtent.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLayExtent.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLayExtent.Location = New System.Drawing.Point(165, 19)
        Me.cmbLayExtent.Name = "cmbLayExtent"
        Me.cmbLayExtent.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLayExtent.Size = New System.Drawing.Size(109, 22)
        Me.cmbLayExtent.TabIndex = 19
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(10, 22)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(177, 17)
        Me.labS0.TabIndex = 18
        Me.labS0.Text = "Layer used for Clipping   :"
        '
        'frmETG_ClipRasterEnvelope
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "frmETG_ClipRasterEnvelope"
        Me.Text = "Clip Raster"
        Me.MainWizard.ResumeLayout(False)
        Me.FirstPage.ResumeLayout(False)
        Me.FirstPage.PerformLayout()
        Me.SecondPage.ResumeLayout(False)
        Me.SecondPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents FirstPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents cmbFormat As System.Windows.Forms.ComboBox
    Public WithEvents labS4 As System.Windows.Forms.Label
    Friend WithEvents SecondPage As NorlaTro.WizardPage
    Public WithEvents cmbLayExtent As System.Windows.Forms.ComboBox
    Public WithEvents labS0 As System.Windows.Forms.Label
    Friend WithEvents YmaxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents YminTextBox As System.Windows.Forms.TextBox
    Friend WithEvents XmaxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents XminTextBox As System.Windows.Forms.TextBox
    Friend WithEvents YmaxLabel As System.Windows.Forms.Label
    Friend WithEvents YminLabel As System.Windows.Forms.Label
    Friend WithEvents XmaxLabel As System.Windows.Forms.Label
    Friend WithEvents XminLabel As System.Windows.Forms.Label
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents Label1 As System.Windows.Forms.Label
End Class
