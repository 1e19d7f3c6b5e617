<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETS_OpenProject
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmETS_OpenProject))
        Me.SaveButton = New System.Windows.Forms.Button
        Me.CancelBtn = New System.Windows.Forms.Button
        Me.labFile = New System.Windows.Forms.Label
        Me.FileNameTextBox = New System.Windows.Forms.TextBox
        Me.LayerListView = New BrightIdeasSoftware.ObjectListView
        Me.LayerColumn = New BrightIdeasSoftware.OLVColumn
        Me.LayerTypeColumn = New BrightIdeasSoftware.OLVColumn
        Me.ListImages = New System.Windows.Forms.ImageList(Me.components)
        Me.FileOpenDialog = New System.Windows.Forms.OpenFileDialog
        Me.MessageLabel = New System.Windows.Forms.Label
        Me.ProjTypeLabel = New System.Windows.Forms.Label
        Me.cmdResultShape = New System.Windows.Forms.Button
        CType(Me.LayerListView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SaveButton
        '
        Me.SaveButton.Location = New System.Drawing.Point(143, 221)
        Me.SaveButton.Name = "cmdSave"
        Me.SaveButton.Size = New System.Drawing.Size(60, 23)
        Me.SaveButton.TabIndex = 2
        Me.SaveButton.Text = "&Ok"
        '
        'CancelBtn
        '
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Location = New System.Drawing.Point(209, 221)
        Me.CancelBtn.Name = "cmdCancel"
        Me.CancelBtn.Size = New System.Drawing.Size(60, 23)
        Me.CancelBtn.TabIndex = 3
        Me.CancelBtn.Text = "&Cancel"
        '
        'labFile
        '
        Me.labFile.AutoSize = True
        Me.labFile.BackColor = System.Drawing.SystemColors.Control
        Me.labFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.labFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labFile.Location = New System.Drawing.Point(12, 18)
        Me.labFile.Name = "labFile"
        Me.labFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labFile.Size = New System.Drawing.Size(55, 13)
        Me.labFile.TabIndex = 16
        Me.labFile.Text = "Project File:"
        '
        'FileNameTextBox
        '
        Me.FileNameTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.FileNameTextBox.Location = New System.Drawing.Point(73, 15)
        Me.FileNameTextBox.Name = "txtFileName"
        Me.FileNameTextBox.ReadOnly = True
        Me.FileNameTextBox.Size = New System.Drawing.Size(167, 20)
        Me.FileNameTextBox.TabIndex = 17
        '
        'LayerListView
        '
        Me.LayerListView.AllColumns.Add(Me.LayerColumn)
        Me.LayerListView.AllColumns.Add(Me.LayerTypeColumn)
        Me.LayerListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.LayerColumn, Me.LayerTypeColumn})
        Me.LayerListView.FullRowSelect = True
        Me.LayerListView.Location = New System.Drawing.Point(15, 83)
        Me.LayerListView.MultiSelect = False
        Me.LayerListView.Name = "listViewLayers"
        Me.LayerListView.ShowGroups = False
        Me.LayerListView.Size = New System.Drawing.Size(256, 132)
        Me.LayerListView.SmallImageList = Me.ListImages
        Me.LayerListView.TabIndex = 18
        Me.LayerListView.UseCompatibleStateImageBehavior = False
        Me.LayerListView.View = System.Windows.Forms.View.Details
        '
        'LayerColumn
        '
        Me.LayerColumn.AspectName = "pName"
        Me.LayerColumn.IsEditable = False
        Me.LayerColumn.MaximumWidth = 150
        Me.LayerColumn.MinimumWidth = 50
        Me.LayerColumn.Text = "Layer"
        Me.LayerColumn.Width = 150
        '
        'LayerTypeColumn
        '
        Me.LayerTypeColumn.AspectName = "pType"
        Me.LayerTypeColumn.FillsFreeSpace = True
        Me.LayerTypeColumn.IsEditable = False
        Me.LayerTypeColumn.Width = 100
        '
        'ListImages
        '
        Me.ListImages.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ListImages.ImageSize = New System.Drawing.Size(16, 16)
        Me.ListImages.TransparentColor = System.Drawing.Color.Transparent
        '
        'FileOpenDialog
        '
        Me.FileOpenDialog.Filter = "Xml files (*.xml)|*.xml"
        '
        'MessageLabel
        '
        Me.MessageLabel.Location = New System.Drawing.Point(12, 55)
        Me.MessageLabel.Name = "labMessage"
        Me.MessageLabel.Size = New System.Drawing.Size(256, 25)
        Me.MessageLabel.TabIndex = 21
        Me.MessageLabel.Text = "Click Save to merge catalog recrds and Cancel to close this window."
        '
        'ProjTypeLabel
        '
        Me.ProjTypeLabel.Location = New System.Drawing.Point(12, 39)
        Me.ProjTypeLabel.Name = "labProjType"
        Me.ProjTypeLabel.Size = New System.Drawing.Size(256, 16)
        Me.ProjTypeLabel.TabIndex = 22
        Me.ProjTypeLabel.Text = "New Project"
        Me.ProjTypeLabel.Visible = False
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(246, 15)
        Me.cmdResultShape.Name = "cmdResultShape"
        Me.cmdResultShape.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdResultShape.Size = New System.Drawing.Size(25, 21)
        Me.cmdResultShape.TabIndex = 20
        Me.cmdResultShape.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdResultShape.UseVisualStyleBackColor = False
        '
        'frmETS_OpenProject
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBtn
        Me.ClientSize = New System.Drawing.Size(281, 258)
        Me.Controls.Add(Me.ProjTypeLabel)
        Me.Controls.Add(Me.MessageLabel)
        Me.Controls.Add(Me.cmdResultShape)
        Me.Controls.Add(Me.LayerListView)
        Me.Controls.Add(Me.FileNameTextBox)
        Me.Controls.Add(Me.labFile)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.CancelBtn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(360, 290)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(260, 290)
        Me.Name = "frmETS_OpenProject"
        Me.Text = "Save Geodatabase Object Catalog"
        CType(Me.LayerListView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SaveButton As System.Windows.Forms.Button
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Public WithEvents labFile As System.Windows.Forms.Label
    Friend WithEvents FileNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LayerListView As BrightIdeasSoftware.ObjectListView
    Friend WithEvents LayerColumn As BrightIdeasSoftware.OLVColumn
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Friend WithEvents FileOpenDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents MessageLabel As System.Windows.Forms.Label
    Friend WithEvents ProjTypeLabel As System.Windows.Forms.Label
    Friend WithEvents LayerTypeColumn As BrightIdeasSoftware.OLVColumn
    Friend WithEvents ListImages As System.Windows.Forms.ImageList
End Class
