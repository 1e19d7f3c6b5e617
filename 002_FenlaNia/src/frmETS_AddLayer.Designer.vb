Imports App

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETS_AddLayer
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.AddWizard = New NorlaTro.Wizard
        Me.FirstPage = New NorlaTro.WizardPage
        Me.UnitsLabel = New System.Windows.Forms.Label
        Me.BufferTextBox = New System.Windows.Forms.TextBox
        Me.BufferLabel = New System.Windows.Forms.Label
        Me.FieldListCombo = New System.Windows.Forms.ComboBox
        Me.labS2 = New System.Windows.Forms.Label
        Me.cmbSurface = New System.Windows.Forms.ComboBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.SecondPage = New NorlaTro.WizardPage
        Me.StackedCheck = New System.Windows.Forms.CheckBox
        Me.labGraph = New System.Windows.Forms.Label
        Me.RecordTypeLabel = New System.Windows.Forms.Label
        Me.RecordTypeCombo = New System.Windows.Forms.ComboBox
        Me.DisplayTypeLabel = New System.Windows.Forms.Label
        Me.DisplayTypeCombo = New System.Windows.Forms.ComboBox
        Me.ThirdPage = New NorlaTro.WizardPage
        Me.DefinitionListView = New BrightIdeasSoftware.ObjectListView
        Me.FieldColumn = New BrightIdeasSoftware.OLVColumn
        Me.ImageColumn = New BrightIdeasSoftware.OLVColumn
        Me.LabelColumn = New BrightIdeasSoftware.OLVColumn
        Me.MenuList = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RemoveMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FieldsCombo = New System.Windows.Forms.ComboBox
        Me.FieldLabel = New System.Windows.Forms.Label
        Me.AddButton = New System.Windows.Forms.Button
        Me.DefinitionImages = New System.Windows.Forms.ImageList(Me.components)
        Me.AddWizard.SuspendLayout()
        Me.FirstPage.SuspendLayout()
        Me.SecondPage.SuspendLayout()
        Me.ThirdPage.SuspendLayout()
        CType(Me.DefinitionListView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuList.SuspendLayout()
        Me.SuspendLayout()
        '
        'AddWizard
        '
        Me.AddWizard.Controls.Add(Me.FirstPage)
        Me.AddWizard.Controls.Add(Me.SecondPage)
        Me.AddWizard.Controls.Add(Me.ThirdPage)
        Me.AddWizard.HelpTitle = StringTable.GetStringSYS(49799)
        Me.AddWizard.Location = New System.Drawing.Point(12, 12)
        Me.AddWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.AddWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.AddWizard.Name = StringTable.GetStringSYS(49834)
        Me.AddWizard.Pages.Add(Me.FirstPage)
        Me.AddWizard.Pages.Add(Me.SecondPage)
        Me.AddWizard.Pages.Add(Me.ThirdPage)
        Me.AddWizard.Size = New System.Drawing.Size(460, 290)
        Me.AddWizard.StartItemIndex = 0
        Me.AddWizard.TabIndex = 0
        '
        'FirstPage
        '
        Me.FirstPage.BackEnabled = True
        Me.FirstPage.Controls.Add(Me.UnitsLabel)
        Me.FirstPage.Controls.Add(Me.BufferTextBox)
        Me.FirstPage.Controls.Add(Me.BufferLabel)
        Me.FirstPage.Controls.Add(Me.FieldListCombo)
        Me.FirstPage.Controls.Add(Me.labS2)
        Me.FirstPage.Controls.Add(Me.cmbSurface)
        Me.FirstPage.Controls.Add(Me.cmbLay)
        Me.FirstPage.Controls.Add(Me.labS1)
        Me.FirstPage.Controls.Add(Me.labS0)
        Me.FirstPage.FinishEnabled = False
        Me.FirstPage.HelpText = StringTable.GetStringSYS(15384)
        Me.FirstPage.Location = New System.Drawing.Point(0, 50)
        Me.FirstPage.Name = StringTable.GetStringSYS(49853)
        Me.FirstPage.NextEnabled = False
        Me.FirstPage.Size = New System.Drawing.Size(285, 200)
        Me.FirstPage.TabIndex = 21
        Me.FirstPage.TabStop = False
        '
        'UnitsLabel
        '
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(230, 165)
        Me.UnitsLabel.Name = StringTable.GetStringSYS(49876)
        Me.UnitsLabel.Size = New System.Drawing.Size(39, 13)
        Me.UnitsLabel.TabIndex = 38
        Me.UnitsLabel.Text = StringTable.GetStringSYS(49893)
        Me.UnitsLabel.Visible = False
        '
        'BufferTextBox
        '
        Me.BufferTextBox.Location = New System.Drawing.Point(134, 162)
        Me.BufferTextBox.Name = StringTable.GetStringSYS(49906)
        Me.BufferTextBox.Size = New System.Drawing.Size(81, 20)
        Me.BufferTextBox.TabIndex = 37
        Me.BufferTextBox.Text = StringTable.GetStringSYS(30290)
        Me.BufferTextBox.Visible = False
        '
        'BufferLabel
        '
        Me.BufferLabel.AutoSize = True
        Me.BufferLabel.Location = New System.Drawing.Point(15, 165)
        Me.BufferLabel.Name = StringTable.GetStringSYS(49925)
        Me.BufferLabel.Size = New System.Drawing.Size(93, 13)
        Me.BufferLabel.TabIndex = 36
        Me.BufferLabel.Text = StringTable.GetStringSYS(49944)
        Me.BufferLabel.Visible = False
        '
        'FieldListCombo
        '
        Me.FieldListCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FieldListCombo.FormattingEnabled = True
        Me.FieldListCombo.Location = New System.Drawing.Point(15, 135)
        Me.FieldListCombo.Name = StringTable.GetStringSYS(49983)
        Me.FieldListCombo.Size = New System.Drawing.Size(254, 21)
        Me.FieldListCombo.TabIndex = 28
        Me.FieldListCombo.Visible = False
        '
        'labS2
        '
        Me.labS2.BackColor = System.Drawing.SystemColors.Control
        Me.labS2.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS2.Font = New System.Drawing.Font(StringTable.GetStringSYS(41436), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS2.Location = New System.Drawing.Point(15, 115)
        Me.labS2.Name = StringTable.GetStringSYS(50002)
        Me.labS2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS2.Size = New System.Drawing.Size(187, 17)
        Me.labS2.TabIndex = 22
        Me.labS2.Text = StringTable.GetStringSYS(50013)
        Me.labS2.Visible = False
        '
        'cmbSurface
        '
        Me.cmbSurface.BackColor = System.Drawing.SystemColors.Window
        Me.cmbSurface.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbSurface.Font = New System.Drawing.Font(StringTable.GetStringSYS(41436), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbSurface.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbSurface.Location = New System.Drawing.Point(15, 85)
        Me.cmbSurface.Name = StringTable.GetStringSYS(50056)
        Me.cmbSurface.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbSurface.Size = New System.Drawing.Size(254, 22)
        Me.cmbSurface.TabIndex = 21
        Me.cmbSurface.Visible = False
        '
        'cmbLay
        '
        Me.cmbLay.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLay.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLay.Font = New System.Drawing.Font(StringTable.GetStringSYS(41436), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay.Location = New System.Drawing.Point(15, 35)
        Me.cmbLay.Name = StringTable.GetStringSYS(50077)
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(254, 22)
        Me.cmbLay.TabIndex = 17
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font(StringTable.GetStringSYS(41436), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(15, 65)
        Me.labS1.Name = StringTable.GetStringSYS(50090)
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = StringTable.GetStringSYS(50101)
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font(StringTable.GetStringSYS(41436), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(15, 15)
        Me.labS0.Name = StringTable.GetStringSYS(50154)
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(177, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = StringTable.GetStringSYS(50165)
        '
        'SecondPage
        '
        Me.SecondPage.BackEnabled = True
        Me.SecondPage.Controls.Add(Me.StackedCheck)
        Me.SecondPage.Controls.Add(Me.labGraph)
        Me.SecondPage.Controls.Add(Me.RecordTypeLabel)
        Me.SecondPage.Controls.Add(Me.RecordTypeCombo)
        Me.SecondPage.Controls.Add(Me.DisplayTypeLabel)
        Me.SecondPage.Controls.Add(Me.DisplayTypeCombo)
        Me.SecondPage.FinishEnabled = False
        Me.SecondPage.HelpText = StringTable.GetStringSYS(15384)
        Me.SecondPage.Location = New System.Drawing.Point(0, 50)
        Me.SecondPage.Name = StringTable.GetStringSYS(50196)
        Me.SecondPage.NextEnabled = False
        Me.SecondPage.Size = New System.Drawing.Size(285, 200)
        Me.SecondPage.TabIndex = 22
        Me.SecondPage.TabStop = False
        '
        'StackedCheck
        '
        Me.StackedCheck.AutoSize = True
        Me.StackedCheck.Location = New System.Drawing.Point(134, 134)
        Me.StackedCheck.Name = StringTable.GetStringSYS(50219)
        Me.StackedCheck.Size = New System.Drawing.Size(96, 17)
        Me.StackedCheck.TabIndex = 36
        Me.StackedCheck.Text = StringTable.GetStringSYS(50240)
        Me.StackedCheck.UseVisualStyleBackColor = True
        Me.StackedCheck.Visible = False
        '
        'labGraph
        '
        Me.labGraph.BackColor = System.Drawing.SystemColors.Control
        Me.labGraph.Cursor = System.Windows.Forms.Cursors.Default
        Me.labGraph.Font = New System.Drawing.Font(StringTable.GetStringSYS(41436), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labGraph.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labGraph.Location = New System.Drawing.Point(15, 25)
        Me.labGraph.Name = StringTable.GetStringSYS(50267)
        Me.labGraph.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labGraph.Size = New System.Drawing.Size(177, 17)
        Me.labGraph.TabIndex = 32
        Me.labGraph.Text = StringTable.GetStringSYS(50284)
        '
        'RecordTypeLabel
        '
        Me.RecordTypeLabel.AutoSize = True
        Me.RecordTypeLabel.Location = New System.Drawing.Point(15, 95)
        Me.RecordTypeLabel.Name = StringTable.GetStringSYS(50333)
        Me.RecordTypeLabel.Size = New System.Drawing.Size(113, 13)
        Me.RecordTypeLabel.TabIndex = 31
        Me.RecordTypeLabel.Text = StringTable.GetStringSYS(50354)
        '
        'RecordTypeCombo
        '
        Me.RecordTypeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RecordTypeCombo.FormattingEnabled = True
        Me.RecordTypeCombo.Location = New System.Drawing.Point(134, 92)
        Me.RecordTypeCombo.Name = StringTable.GetStringSYS(50401)
        Me.RecordTypeCombo.Size = New System.Drawing.Size(120, 21)
        Me.RecordTypeCombo.TabIndex = 30
        '
        'DisplayTypeLabel
        '
        Me.DisplayTypeLabel.AutoSize = True
        Me.DisplayTypeLabel.Location = New System.Drawing.Point(15, 60)
        Me.DisplayTypeLabel.Name = StringTable.GetStringSYS(50428)
        Me.DisplayTypeLabel.Size = New System.Drawing.Size(62, 13)
        Me.DisplayTypeLabel.TabIndex = 29
        Me.DisplayTypeLabel.Text = StringTable.GetStringSYS(50457)
        '
        'DisplayTypeCombo
        '
        Me.DisplayTypeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DisplayTypeCombo.FormattingEnabled = True
        Me.DisplayTypeCombo.Location = New System.Drawing.Point(134, 57)
        Me.DisplayTypeCombo.Name = StringTable.GetStringSYS(50480)
        Me.DisplayTypeCombo.Size = New System.Drawing.Size(120, 21)
        Me.DisplayTypeCombo.TabIndex = 28
        '
        'ThirdPage
        '
        Me.ThirdPage.BackEnabled = True
        Me.ThirdPage.Controls.Add(Me.DefinitionListView)
        Me.ThirdPage.Controls.Add(Me.FieldsCombo)
        Me.ThirdPage.Controls.Add(Me.FieldLabel)
        Me.ThirdPage.Controls.Add(Me.AddButton)
        Me.ThirdPage.FinishEnabled = False
        Me.ThirdPage.HelpText = StringTable.GetStringSYS(50509)
        Me.ThirdPage.Location = New System.Drawing.Point(0, 50)
        Me.ThirdPage.Name = StringTable.GetStringSYS(50538)
        Me.ThirdPage.NextEnabled = False
        Me.ThirdPage.Size = New System.Drawing.Size(285, 200)
        Me.ThirdPage.TabIndex = 23
        Me.ThirdPage.TabStop = False
        '
        'DefinitionListView
        '
        Me.DefinitionListView.AllColumns.Add(Me.FieldColumn)
        Me.DefinitionListView.AllColumns.Add(Me.ImageColumn)
        Me.DefinitionListView.AllColumns.Add(Me.LabelColumn)
        Me.DefinitionListView.CellEditActivation = BrightIdeasSoftware.ObjectListView.CellEditActivateMode.SingleClick
        Me.DefinitionListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.FieldColumn, Me.ImageColumn, Me.LabelColumn})
        Me.DefinitionListView.ContextMenuStrip = Me.MenuList
        Me.DefinitionListView.FullRowSelect = True
        Me.DefinitionListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.DefinitionListView.IsSimpleDragSource = True
        Me.DefinitionListView.IsSimpleDropSink = True
        Me.DefinitionListView.Location = New System.Drawing.Point(6, 52)
        Me.DefinitionListView.MultiSelect = False
        Me.DefinitionListView.Name = StringTable.GetStringSYS(50561)
        Me.DefinitionListView.OwnerDraw = True
        Me.DefinitionListView.RowHeight = 20
        Me.DefinitionListView.ShowGroups = False
        Me.DefinitionListView.Size = New System.Drawing.Size(273, 142)
        Me.DefinitionListView.TabIndex = 6
        Me.DefinitionListView.UseCompatibleStateImageBehavior = False
        Me.DefinitionListView.View = System.Windows.Forms.View.Details
        '
        'FieldColumn
        '
        Me.FieldColumn.AspectName = StringTable.GetStringSYS(50584)
        Me.FieldColumn.ImageAspectName = ""
        Me.FieldColumn.IsEditable = False
        Me.FieldColumn.MaximumWidth = 100
        Me.FieldColumn.MinimumWidth = 80
        Me.FieldColumn.Text = StringTable.GetStringSYS(50597)
        Me.FieldColumn.Width = 90
        '
        'ImageColumn
        '
        Me.ImageColumn.AspectName = ""
        Me.ImageColumn.ImageAspectName = StringTable.GetStringSYS(50608)
        Me.ImageColumn.IsEditable = False
        Me.ImageColumn.MaximumWidth = 60
        Me.ImageColumn.MinimumWidth = 30
        Me.ImageColumn.Text = StringTable.GetStringSYS(50621)
        Me.ImageColumn.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'LabelColumn
        '
        Me.LabelColumn.AspectName = StringTable.GetStringSYS(50634)
        Me.LabelColumn.MinimumWidth = 60
        Me.LabelColumn.Text = StringTable.GetStringSYS(41719)
        Me.LabelColumn.Width = 117
        '
        'MenuList
        '
        Me.MenuList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RemoveMenuItem})
        Me.MenuList.Name = StringTable.GetStringSYS(50647)
        Me.MenuList.Size = New System.Drawing.Size(125, 26)
        '
        'RemoveMenuItem
        '
        Me.RemoveMenuItem.Name = StringTable.GetStringSYS(50664)
        Me.RemoveMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.RemoveMenuItem.Text = StringTable.GetStringSYS(50683)
        '
        'FieldsCombo
        '
        Me.FieldsCombo.FormattingEnabled = True
        Me.FieldsCombo.Location = New System.Drawing.Point(77, 24)
        Me.FieldsCombo.Name = StringTable.GetStringSYS(50696)
        Me.FieldsCombo.Size = New System.Drawing.Size(139, 21)
        Me.FieldsCombo.TabIndex = 5
        '
        'FieldLabel
        '
        Me.FieldLabel.AutoSize = True
        Me.FieldLabel.Location = New System.Drawing.Point(6, 28)
        Me.FieldLabel.Name = StringTable.GetStringSYS(50715)
        Me.FieldLabel.Size = New System.Drawing.Size(65, 13)
        Me.FieldLabel.TabIndex = 4
        Me.FieldLabel.Text = StringTable.GetStringSYS(50732)
        '
        'AddButton
        '
        Me.AddButton.Location = New System.Drawing.Point(222, 23)
        Me.AddButton.Name = StringTable.GetStringSYS(50759)
        Me.AddButton.Size = New System.Drawing.Size(57, 23)
        Me.AddButton.TabIndex = 2
        Me.AddButton.Text = StringTable.GetStringSYS(50772)
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'DefinitionImages
        '
        Me.DefinitionImages.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit
        Me.DefinitionImages.ImageSize = New System.Drawing.Size(30, 20)
        Me.DefinitionImages.TransparentColor = System.Drawing.Color.Transparent
        '
        'frmETS_AddLayer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.AddWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = StringTable.GetStringSYS(50779)
        Me.Text = StringTable.GetStringSYS(50810)
        Me.AddWizard.ResumeLayout(False)
        Me.FirstPage.ResumeLayout(False)
        Me.FirstPage.PerformLayout()
        Me.SecondPage.ResumeLayout(False)
        Me.SecondPage.PerformLayout()
        Me.ThirdPage.ResumeLayout(False)
        Me.ThirdPage.PerformLayout()
        CType(Me.DefinitionListView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuList.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents AddWizard As NorlaTro.Wizard
    Friend WithEvents FirstPage As NorlaTro.WizardPage
    Friend WithEvents SecondPage As NorlaTro.WizardPage
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Public WithEvents cmbSurface As System.Windows.Forms.ComboBox
    Friend WithEvents ThirdPage As NorlaTro.WizardPage
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents RecordTypeLabel As System.Windows.Forms.Label
    Friend WithEvents RecordTypeCombo As System.Windows.Forms.ComboBox
    Friend WithEvents DisplayTypeLabel As System.Windows.Forms.Label
    Friend WithEvents DisplayTypeCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FieldsCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FieldLabel As System.Windows.Forms.Label
    Friend WithEvents DefinitionListView As BrightIdeasSoftware.ObjectListView
    Friend WithEvents FieldColumn As BrightIdeasSoftware.OLVColumn
    Friend WithEvents ImageColumn As BrightIdeasSoftware.OLVColumn
    Friend WithEvents LabelColumn As BrightIdeasSoftware.OLVColumn
    Friend WithEvents DefinitionImages As System.Windows.Forms.ImageList
    Friend WithEvents MenuList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RemoveMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FieldListCombo As System.Windows.Forms.ComboBox
    Public WithEvents labS2 As System.Windows.Forms.Label
    Public WithEvents labGraph As System.Windows.Forms.Label
    Friend WithEvents StackedCheck As System.Windows.Forms.CheckBox
    Friend WithEvents UnitsLabel As System.Windows.Forms.Label
    Friend WithEvents BufferTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BufferLabel As System.Windows.Forms.Label
End Class
