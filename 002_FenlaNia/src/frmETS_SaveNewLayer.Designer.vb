<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETS_SaveNewLayer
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmETS_SaveNewLayer))
        Me.SaveButton = New System.Windows.Forms.Button
        Me.DismissButton = New System.Windows.Forms.Button
        Me.SurfaceLabel = New System.Windows.Forms.Label
        Me.SurfaceComboBox = New System.Windows.Forms.ComboBox
        Me.PointsGrid = New System.Windows.Forms.DataGridView
        Me.ColumnX = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ColumnY = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ColumnStation = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ColumnHeight = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.OptionsGroup = New System.Windows.Forms.GroupBox
        Me.PolylineZOption = New System.Windows.Forms.RadioButton
        Me.PointZOption = New System.Windows.Forms.RadioButton
        Me.OutputGroup = New System.Windows.Forms.GroupBox
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmdResultShape = New System.Windows.Forms.Button
        CType(Me.PointsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.OptionsGroup.SuspendLayout()
        Me.OutputGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'SaveButton
        '
        Me.SaveButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SaveButton.Location = New System.Drawing.Point(198, 383)
        Me.SaveButton.Name = "btnSave"
        Me.SaveButton.Size = New System.Drawing.Size(60, 23)
        Me.SaveButton.TabIndex = 2
        Me.SaveButton.Text = "Save"
        '
        'DismissButton
        '
        Me.DismissButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DismissButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.DismissButton.Location = New System.Drawing.Point(264, 383)
        Me.DismissButton.Name = "btnCancel"
        Me.DismissButton.Size = New System.Drawing.Size(60, 23)
        Me.DismissButton.TabIndex = 3
        Me.DismissButton.Text = "Cancel"
        '
        'SurfaceLabel
        '
        Me.SurfaceLabel.AutoSize = True
        Me.SurfaceLabel.Location = New System.Drawing.Point(12, 15)
        Me.SurfaceLabel.Name = "labSurface"
        Me.SurfaceLabel.Size = New System.Drawing.Size(87, 13)
        Me.SurfaceLabel.TabIndex = 9
        Me.SurfaceLabel.Text = "Select Surface:"
        '
        'SurfaceComboBox
        '
        Me.SurfaceComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SurfaceComboBox.FormattingEnabled = True
        Me.SurfaceComboBox.Location = New System.Drawing.Point(105, 12)
        Me.SurfaceComboBox.Name = "cmbSurface"
        Me.SurfaceComboBox.Size = New System.Drawing.Size(146, 21)
        Me.SurfaceComboBox.TabIndex = 12
        '
        'PointsGrid
        '
        Me.PointsGrid.AllowUserToAddRows = False
        Me.PointsGrid.AllowUserToDeleteRows = False
        Me.PointsGrid.AllowUserToResizeRows = False
        Me.PointsGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PointsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PointsGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnX, Me.ColumnY, Me.ColumnStation, Me.ColumnHeight})
        Me.PointsGrid.Location = New System.Drawing.Point(15, 42)
        Me.PointsGrid.Name = "dgvSurface"
        Me.PointsGrid.RowHeadersVisible = False
        Me.PointsGrid.Size = New System.Drawing.Size(309, 251)
        Me.PointsGrid.TabIndex = 13
        '
        'ColumnX
        '
        Me.ColumnX.HeaderText = "X"
        Me.ColumnX.Name = "colX"
        Me.ColumnX.Width = 80
        '
        'ColumnY
        '
        Me.ColumnY.HeaderText = "Y"
        Me.ColumnY.Name = "colY"
        Me.ColumnY.Width = 80
        '
        'ColumnStation
        '
        Me.ColumnStation.HeaderText = "Station"
        Me.ColumnStation.Name = "colStation"
        Me.ColumnStation.Width = 60
        '
        'ColumnHeight
        '
        Me.ColumnHeight.HeaderText = "Height"
        Me.ColumnHeight.Name = "colHeight"
        Me.ColumnHeight.Width = 60
        '
        'OptionsGroup
        '
        Me.OptionsGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OptionsGroup.Controls.Add(Me.PolylineZOption)
        Me.OptionsGroup.Controls.Add(Me.PointZOption)
        Me.OptionsGroup.Location = New System.Drawing.Point(15, 300)
        Me.OptionsGroup.Name = "grpOptions"
        Me.OptionsGroup.Size = New System.Drawing.Size(309, 50)
        Me.OptionsGroup.TabIndex = 14
        Me.OptionsGroup.TabStop = False
        Me.OptionsGroup.Text = "Geometry"
        '
        'PolylineZOption
        '
        Me.PolylineZOption.AutoSize = True
        Me.PolylineZOption.Location = New System.Drawing.Point(169, 22)
        Me.PolylineZOption.Name = "optPolylineZ"
        Me.PolylineZOption.Size = New System.Drawing.Size(68, 17)
        Me.PolylineZOption.TabIndex = 1
        Me.PolylineZOption.TabStop = True
        Me.PolylineZOption.Text = "Polyline"
        Me.PolylineZOption.UseVisualStyleBackColor = True
        '
        'PointZOption
        '
        Me.PointZOption.AutoSize = True
        Me.PointZOption.Location = New System.Drawing.Point(34, 22)
        Me.PointZOption.Name = "optPointZ"
        Me.PointZOption.Size = New System.Drawing.Size(56, 17)
        Me.PointZOption.TabIndex = 0
        Me.PointZOption.TabStop = True
        Me.PointZOption.Text = "Points"
        Me.PointZOption.UseVisualStyleBackColor = True
        '
        'OutputGroup
        '
        Me.OutputGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OutputGroup.Controls.Add(Me.txtResult)
        Me.OutputGroup.Controls.Add(Me.cmdResultShape)
        Me.OutputGroup.Location = New System.Drawing.Point(15, 356)
        Me.OutputGroup.Name = "grpOutput"
        Me.OutputGroup.Size = New System.Drawing.Size(177, 50)
        Me.OutputGroup.TabIndex = 15
        Me.OutputGroup.TabStop = False
        Me.OutputGroup.Text = "Output Shapefile"
        '
        'txtResult
        '
        Me.txtResult.AcceptsReturn = True
        Me.txtResult.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtResult.BackColor = System.Drawing.SystemColors.Window
        Me.txtResult.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtResult.Enabled = False
        Me.txtResult.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(6, 19)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(134, 20)
        Me.txtResult.TabIndex = 21
        '
        'cmdResultShape
        '
        Me.cmdResultShape.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(146, 19)
        Me.cmdResultShape.Name = "cmdResultShape"
        Me.cmdResultShape.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdResultShape.Size = New System.Drawing.Size(25, 21)
        Me.cmdResultShape.TabIndex = 20
        Me.cmdResultShape.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdResultShape.UseVisualStyleBackColor = False
        '
        'frmETS_SaveNewLayer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.DismissButton
        Me.ClientSize = New System.Drawing.Size(336, 418)
        Me.Controls.Add(Me.OutputGroup)
        Me.Controls.Add(Me.OptionsGroup)
        Me.Controls.Add(Me.PointsGrid)
        Me.Controls.Add(Me.SurfaceComboBox)
        Me.Controls.Add(Me.SurfaceLabel)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.DismissButton)
        Me.MinimumSize = New System.Drawing.Size(300, 300)
        Me.Name = "frmETS_SaveNewLayer"
        Me.Text = "Save Surface Profile"
        CType(Me.PointsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.OptionsGroup.ResumeLayout(False)
        Me.OptionsGroup.PerformLayout()
        Me.OutputGroup.ResumeLayout(False)
        Me.OutputGroup.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SaveButton As System.Windows.Forms.Button
    Friend WithEvents DismissButton As System.Windows.Forms.Button
    Friend WithEvents SurfaceLabel As System.Windows.Forms.Label
    Friend WithEvents SurfaceComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents PointsGrid As System.Windows.Forms.DataGridView
    Friend WithEvents ColumnX As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnY As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnStation As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnHeight As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OptionsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents PolylineZOption As System.Windows.Forms.RadioButton
    Friend WithEvents PointZOption As System.Windows.Forms.RadioButton
    Friend WithEvents OutputGroup As System.Windows.Forms.GroupBox
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
End Class
