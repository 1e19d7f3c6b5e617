<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmESRITINToPolygonZWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmESRITINToPolygonZWizard))
        Me.MainWizard = New NorlaTro.Wizard
        Me.FirstPage = New NorlaTro.WizardPage
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.PromptLabel1 = New System.Windows.Forms.Label
        Me.PromptLabel0 = New System.Windows.Forms.Label
        Me.SecondPage = New NorlaTro.WizardPage
        Me.MeasureGroup = New System.Windows.Forms.GroupBox
        Me.HillCheckBox = New System.Windows.Forms.CheckBox
        Me.AreaCheckBox = New System.Windows.Forms.CheckBox
        Me.AspectCheckBox = New System.Windows.Forms.CheckBox
        Me.SlopeCheckBox = New System.Windows.Forms.CheckBox
        Me.ElevationCheckBox = New System.Windows.Forms.CheckBox
        Me.HillGroup = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.AltitudeBox = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.AzimuthBox = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.MainWizard.SuspendLayout()
        Me.FirstPage.SuspendLayout()
        Me.SecondPage.SuspendLayout()
        Me.MeasureGroup.SuspendLayout()
        Me.HillGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.FirstPage)
        Me.MainWizard.Controls.Add(Me.SecondPage)
        Me.MainWizard.HelpTitle = "3D analyst tools for triangulated irregular network"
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
        Me.FirstPage.Controls.Add(Me.cmdResultShape)
        Me.FirstPage.Controls.Add(Me.txtResult)
        Me.FirstPage.Controls.Add(Me.cmbLay)
        Me.FirstPage.Controls.Add(Me.PromptLabel1)
        Me.FirstPage.Controls.Add(Me.PromptLabel0)
        Me.FirstPage.FinishEnabled = False
        Me.FirstPage.HelpText = "3D analyst tools for triangulated irregular network"
        Me.FirstPage.Location = New System.Drawing.Point(0, 50)
        Me.FirstPage.Name = "WizardPage1"
        Me.FirstPage.NextEnabled = False
        Me.FirstPage.Size = New System.Drawing.Size(285, 200)
        Me.FirstPage.TabIndex = 21
        Me.FirstPage.TabStop = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 140)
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
        Me.txtResult.Location = New System.Drawing.Point(15, 140)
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
        Me.cmbLay.Location = New System.Drawing.Point(15, 60)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(254, 22)
        Me.cmbLay.TabIndex = 17
        '
        'PromptLabel1
        '
        Me.PromptLabel1.BackColor = System.Drawing.SystemColors.Control
        Me.PromptLabel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.PromptLabel1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PromptLabel1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PromptLabel1.Location = New System.Drawing.Point(15, 105)
        Me.PromptLabel1.Name = "labS1"
        Me.PromptLabel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PromptLabel1.Size = New System.Drawing.Size(254, 17)
        Me.PromptLabel1.TabIndex = 16
        Me.PromptLabel1.Text = "Select the location and name for the output TIN."
        Me.PromptLabel1.Visible = False
        '
        'PromptLabel0
        '
        Me.PromptLabel0.BackColor = System.Drawing.SystemColors.Control
        Me.PromptLabel0.Cursor = System.Windows.Forms.Cursors.Default
        Me.PromptLabel0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PromptLabel0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PromptLabel0.Location = New System.Drawing.Point(15, 25)
        Me.PromptLabel0.Name = "labS0"
        Me.PromptLabel0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PromptLabel0.Size = New System.Drawing.Size(209, 17)
        Me.PromptLabel0.TabIndex = 15
        Me.PromptLabel0.Text = "Select the input TIN from the list below:"
        '
        'SecondPage
        '
        Me.SecondPage.BackEnabled = True
        Me.SecondPage.Controls.Add(Me.MeasureGroup)
        Me.SecondPage.Controls.Add(Me.HillGroup)
        Me.SecondPage.FinishEnabled = True
        Me.SecondPage.HelpText = "3D analyst tools for triangulated irregular network"
        Me.SecondPage.Location = New System.Drawing.Point(0, 50)
        Me.SecondPage.Name = "WizardPage2"
        Me.SecondPage.NextEnabled = False
        Me.SecondPage.Size = New System.Drawing.Size(285, 200)
        Me.SecondPage.TabIndex = 23
        Me.SecondPage.TabStop = False
        '
        'MeasureGroup
        '
        Me.MeasureGroup.Controls.Add(Me.HillCheckBox)
        Me.MeasureGroup.Controls.Add(Me.AreaCheckBox)
        Me.MeasureGroup.Controls.Add(Me.AspectCheckBox)
        Me.MeasureGroup.Controls.Add(Me.SlopeCheckBox)
        Me.MeasureGroup.Controls.Add(Me.ElevationCheckBox)
        Me.MeasureGroup.Location = New System.Drawing.Point(6, 16)
        Me.MeasureGroup.Name = "GroupBox1"
        Me.MeasureGroup.Size = New System.Drawing.Size(273, 81)
        Me.MeasureGroup.TabIndex = 33
        Me.MeasureGroup.TabStop = False
        Me.MeasureGroup.Text = "Output attributes"
        '
        'HillCheckBox
        '
        Me.HillCheckBox.AutoSize = True
        Me.HillCheckBox.Location = New System.Drawing.Point(15, 58)
        Me.HillCheckBox.Name = "chkHill"
        Me.HillCheckBox.Size = New System.Drawing.Size(69, 17)
        Me.HillCheckBox.TabIndex = 4
        Me.HillCheckBox.Text = "Hillshade"
        Me.HillCheckBox.UseVisualStyleBackColor = True
        '
        'AreaCheckBox
        '
        Me.AreaCheckBox.AutoSize = True
        Me.AreaCheckBox.Location = New System.Drawing.Point(119, 58)
        Me.AreaCheckBox.Name = "chkArea"
        Me.AreaCheckBox.Size = New System.Drawing.Size(88, 17)
        Me.AreaCheckBox.TabIndex = 3
        Me.AreaCheckBox.Text = "Surface Area"
        Me.AreaCheckBox.UseVisualStyleBackColor = True
        '
        'AspectCheckBox
        '
        Me.AspectCheckBox.AutoSize = True
        Me.AspectCheckBox.Location = New System.Drawing.Point(202, 29)
        Me.AspectCheckBox.Name = "chkAspect"
        Me.AspectCheckBox.Size = New System.Drawing.Size(59, 17)
        Me.AspectCheckBox.TabIndex = 2
        Me.AspectCheckBox.Text = "Aspect"
        Me.AspectCheckBox.UseVisualStyleBackColor = True
        '
        'SlopeCheckBox
        '
        Me.SlopeCheckBox.AutoSize = True
        Me.SlopeCheckBox.Location = New System.Drawing.Point(119, 29)
        Me.SlopeCheckBox.Name = "chkSlope"
        Me.SlopeCheckBox.Size = New System.Drawing.Size(53, 17)
        Me.SlopeCheckBox.TabIndex = 1
        Me.SlopeCheckBox.Text = "Slope"
        Me.SlopeCheckBox.UseVisualStyleBackColor = True
        '
        'ElevationCheckBox
        '
        Me.ElevationCheckBox.AutoSize = True
        Me.ElevationCheckBox.Location = New System.Drawing.Point(15, 29)
        Me.ElevationCheckBox.Name = "chkElevation"
        Me.ElevationCheckBox.Size = New System.Drawing.Size(100, 17)
        Me.ElevationCheckBox.TabIndex = 0
        Me.ElevationCheckBox.Text = "Elevation range"
        Me.ElevationCheckBox.UseVisualStyleBackColor = True
        '
        'HillGroup
        '
        Me.HillGroup.Controls.Add(Me.Label4)
        Me.HillGroup.Controls.Add(Me.Label2)
        Me.HillGroup.Controls.Add(Me.AltitudeBox)
        Me.HillGroup.Controls.Add(Me.Label1)
        Me.HillGroup.Controls.Add(Me.AzimuthBox)
        Me.HillGroup.Controls.Add(Me.Label3)
        Me.HillGroup.Location = New System.Drawing.Point(6, 103)
        Me.HillGroup.Name = "fraHill"
        Me.HillGroup.Size = New System.Drawing.Size(273, 91)
        Me.HillGroup.TabIndex = 32
        Me.HillGroup.TabStop = False
        Me.HillGroup.Text = "Parameters for Hillshade"
        Me.HillGroup.Visible = False
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(208, 61)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(53, 20)
        Me.Label4.TabIndex = 38
        Me.Label4.Text = "degrees"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(208, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(53, 20)
        Me.Label2.TabIndex = 37
        Me.Label2.Text = "degrees"
        '
        'AltitudeBox
        '
        Me.AltitudeBox.AcceptsReturn = True
        Me.AltitudeBox.Location = New System.Drawing.Point(119, 61)
        Me.AltitudeBox.Name = "txtAltitude"
        Me.AltitudeBox.Size = New System.Drawing.Size(83, 20)
        Me.AltitudeBox.TabIndex = 36
        Me.AltitudeBox.Text = "45"
        Me.AltitudeBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(12, 61)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(101, 20)
        Me.Label1.TabIndex = 35
        Me.Label1.Text = "Altitude (0 - 90):"
        '
        'AzimuthBox
        '
        Me.AzimuthBox.Location = New System.Drawing.Point(119, 22)
        Me.AzimuthBox.Name = "txtAzimuth"
        Me.AzimuthBox.Size = New System.Drawing.Size(83, 20)
        Me.AzimuthBox.TabIndex = 33
        Me.AzimuthBox.Text = "315"
        Me.AzimuthBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(12, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(101, 20)
        Me.Label3.TabIndex = 32
        Me.Label3.Text = "Azimuth (0 - 360):"
        '
        'frmESRITINToPolygonZWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "frmESRITINToPolygonZWizard"
        Me.Text = "frmESRITINToPolygonZWizard"
        Me.MainWizard.ResumeLayout(False)
        Me.FirstPage.ResumeLayout(False)
        Me.FirstPage.PerformLayout()
        Me.SecondPage.ResumeLayout(False)
        Me.MeasureGroup.ResumeLayout(False)
        Me.MeasureGroup.PerformLayout()
        Me.HillGroup.ResumeLayout(False)
        Me.HillGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As NorlaTro.Wizard
    Friend WithEvents FirstPage As NorlaTro.WizardPage
    Friend WithEvents SecondPage As NorlaTro.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents PromptLabel1 As System.Windows.Forms.Label
    Public WithEvents PromptLabel0 As System.Windows.Forms.Label
    Friend WithEvents HillGroup As System.Windows.Forms.GroupBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents AltitudeBox As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents AzimuthBox As System.Windows.Forms.TextBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents MeasureGroup As System.Windows.Forms.GroupBox
    Friend WithEvents HillCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents AreaCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents AspectCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SlopeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ElevationCheckBox As System.Windows.Forms.CheckBox
    Public WithEvents Label4 As System.Windows.Forms.Label
End Class
