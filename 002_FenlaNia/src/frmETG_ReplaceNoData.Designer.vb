<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETG_ReplaceNoData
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmETG_ReplaceNoData))
        Me.MainWizard = New NorlaTro.Wizard
        Me.ParameterPage = New NorlaTro.WizardPage
        Me.cmbReplaceRaster = New System.Windows.Forms.ComboBox
        Me.txtValue = New System.Windows.Forms.TextBox
        Me.StatusLabel5 = New System.Windows.Forms.Label
        Me.StatusLabel6 = New System.Windows.Forms.Label
        Me.cmbFormat = New System.Windows.Forms.ComboBox
        Me.StatusLabel4 = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.LayerComboBox = New System.Windows.Forms.ComboBox
        Me.StatusLabel1 = New System.Windows.Forms.Label
        Me.StatusLabel0 = New System.Windows.Forms.Label
        Me.MainWizard.SuspendLayout()
        Me.ParameterPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.ParameterPage)
        Me.MainWizard.HelpTitle = "ReplaceNoData"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "MainWizard"
        Me.MainWizard.Pages.Add(Me.ParameterPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'ParameterPage
        '
        Me.ParameterPage.BackEnabled = True
        Me.ParameterPage.Controls.Add(Me.cmbReplaceRaster)
        Me.ParameterPage.Controls.Add(Me.txtValue)
        Me.ParameterPage.Controls.Add(Me.StatusLabel5)
        Me.ParameterPage.Controls.Add(Me.StatusLabel6)
        Me.ParameterPage.Controls.Add(Me.cmbFormat)
        Me.ParameterPage.Controls.Add(Me.StatusLabel4)
        Me.ParameterPage.Controls.Add(Me.cmdResultShape)
        Me.ParameterPage.Controls.Add(Me.txtResult)
        Me.ParameterPage.Controls.Add(Me.LayerComboBox)
        Me.ParameterPage.Controls.Add(Me.StatusLabel1)
        Me.ParameterPage.Controls.Add(Me.StatusLabel0)
        Me.ParameterPage.FinishEnabled = False
        Me.ParameterPage.HelpText = "What does this wizard do?"
        Me.ParameterPage.Location = New System.Drawing.Point(0, 50)
        Me.ParameterPage.Name = "ParameterPage"
        Me.ParameterPage.NextEnabled = False
        Me.ParameterPage.Size = New System.Drawing.Size(285, 200)
        Me.ParameterPage.TabIndex = 21
        Me.ParameterPage.TabStop = False
        '
        'cmbReplaceRaster
        '
        Me.cmbReplaceRaster.BackColor = System.Drawing.SystemColors.Window
        Me.cmbReplaceRaster.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbReplaceRaster.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbReplaceRaster.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbReplaceRaster.Location = New System.Drawing.Point(174, 172)
        Me.cmbReplaceRaster.Name = "cmbReplaceRaster"
        Me.cmbReplaceRaster.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbReplaceRaster.Size = New System.Drawing.Size(104, 22)
        Me.cmbReplaceRaster.TabIndex = 26
        Me.cmbReplaceRaster.Visible = False
        '
        'txtValue
        '
        Me.txtValue.AcceptsReturn = True
        Me.txtValue.BackColor = System.Drawing.SystemColors.Window
        Me.txtValue.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtValue.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtValue.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtValue.Location = New System.Drawing.Point(192, 137)
        Me.txtValue.MaxLength = 0
        Me.txtValue.Name = "txtValue"
        Me.txtValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtValue.Size = New System.Drawing.Size(86, 20)
        Me.txtValue.TabIndex = 25
        Me.txtValue.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtValue.Visible = False
        '
        'StatusLabel5
        '
        Me.StatusLabel5.BackColor = System.Drawing.SystemColors.Control
        Me.StatusLabel5.Cursor = System.Windows.Forms.Cursors.Default
        Me.StatusLabel5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusLabel5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StatusLabel5.Location = New System.Drawing.Point(6, 137)
        Me.StatusLabel5.Name = "StatusLabel5"
        Me.StatusLabel5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StatusLabel5.Size = New System.Drawing.Size(171, 20)
        Me.StatusLabel5.TabIndex = 24
        Me.StatusLabel5.Text = "Replace no Data value with"
        Me.StatusLabel5.Visible = False
        '
        'StatusLabel6
        '
        Me.StatusLabel6.BackColor = System.Drawing.SystemColors.Control
        Me.StatusLabel6.Cursor = System.Windows.Forms.Cursors.Default
        Me.StatusLabel6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusLabel6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StatusLabel6.Location = New System.Drawing.Point(6, 175)
        Me.StatusLabel6.Name = "StatusLabel6"
        Me.StatusLabel6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StatusLabel6.Size = New System.Drawing.Size(162, 19)
        Me.StatusLabel6.TabIndex = 22
        Me.StatusLabel6.Text = "using values based on raster:"
        Me.StatusLabel6.Visible = False
        '
        'cmbFormat
        '
        Me.cmbFormat.BackColor = System.Drawing.SystemColors.Window
        Me.cmbFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbFormat.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbFormat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbFormat.Location = New System.Drawing.Point(192, 95)
        Me.cmbFormat.Name = "cmbFormat"
        Me.cmbFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbFormat.Size = New System.Drawing.Size(86, 22)
        Me.cmbFormat.TabIndex = 21
        Me.cmbFormat.Visible = False
        '
        'StatusLabel4
        '
        Me.StatusLabel4.BackColor = System.Drawing.SystemColors.Control
        Me.StatusLabel4.Cursor = System.Windows.Forms.Cursors.Default
        Me.StatusLabel4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusLabel4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StatusLabel4.Location = New System.Drawing.Point(6, 98)
        Me.StatusLabel4.Name = "StatusLabel4"
        Me.StatusLabel4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StatusLabel4.Size = New System.Drawing.Size(162, 19)
        Me.StatusLabel4.TabIndex = 20
        Me.StatusLabel4.Text = "Raster format:"
        Me.StatusLabel4.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(253, 61)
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
        Me.txtResult.Location = New System.Drawing.Point(18, 62)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(223, 20)
        Me.txtResult.TabIndex = 18
        Me.txtResult.Visible = False
        '
        'LayerComboBox
        '
        Me.LayerComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.LayerComboBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.LayerComboBox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayerComboBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LayerComboBox.Location = New System.Drawing.Point(144, 13)
        Me.LayerComboBox.Name = "LayerComboBox"
        Me.LayerComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LayerComboBox.Size = New System.Drawing.Size(134, 22)
        Me.LayerComboBox.TabIndex = 17
        '
        'StatusLabel1
        '
        Me.StatusLabel1.BackColor = System.Drawing.SystemColors.Control
        Me.StatusLabel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.StatusLabel1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusLabel1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StatusLabel1.Location = New System.Drawing.Point(6, 42)
        Me.StatusLabel1.Name = "StatusLabel1"
        Me.StatusLabel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StatusLabel1.Size = New System.Drawing.Size(254, 17)
        Me.StatusLabel1.TabIndex = 16
        Me.StatusLabel1.Text = "2.New raster dataset"
        Me.StatusLabel1.Visible = False
        '
        'StatusLabel0
        '
        Me.StatusLabel0.BackColor = System.Drawing.SystemColors.Control
        Me.StatusLabel0.Cursor = System.Windows.Forms.Cursors.Default
        Me.StatusLabel0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusLabel0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StatusLabel0.Location = New System.Drawing.Point(6, 16)
        Me.StatusLabel0.Name = "StatusLabel0"
        Me.StatusLabel0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StatusLabel0.Size = New System.Drawing.Size(123, 19)
        Me.StatusLabel0.TabIndex = 15
        Me.StatusLabel0.Text = "1. Select raster layer:"
        '
        'frmReplaceNoData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "frmReplaceNoData"
        Me.Text = "ReplaceNoData"
        Me.MainWizard.ResumeLayout(False)
        Me.ParameterPage.ResumeLayout(False)
        Me.ParameterPage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents ParameterPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents LayerComboBox As System.Windows.Forms.ComboBox
    Public WithEvents StatusLabel1 As System.Windows.Forms.Label
    Public WithEvents StatusLabel0 As System.Windows.Forms.Label
    Public WithEvents cmbFormat As System.Windows.Forms.ComboBox
    Public WithEvents StatusLabel4 As System.Windows.Forms.Label
    Public WithEvents txtValue As System.Windows.Forms.TextBox
    Public WithEvents StatusLabel5 As System.Windows.Forms.Label
    Public WithEvents StatusLabel6 As System.Windows.Forms.Label
    Public WithEvents cmbReplaceRaster As System.Windows.Forms.ComboBox
End Class
