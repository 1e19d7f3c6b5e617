<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETS_SaveData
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
        Me.ExportButton = New System.Windows.Forms.Button
        Me.CancelActionButton = New System.Windows.Forms.Button
        Me.SurfaceLabel = New System.Windows.Forms.Label
        Me.SurfaceComboBox = New System.Windows.Forms.ComboBox
        Me.SurfaceGrid = New System.Windows.Forms.DataGridView
        Me.ColumnX = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ColumnY = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ColumnStation = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.SaveDialog = New System.Windows.Forms.SaveFileDialog
        CType(Me.SurfaceGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ExportButton
        '
        Me.ExportButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExportButton.Location = New System.Drawing.Point(199, 304)
        Me.ExportButton.Name = "btnExport"
        Me.ExportButton.Size = New System.Drawing.Size(60, 23)
        Me.ExportButton.TabIndex = 2
        Me.ExportButton.Text = "Export"
        '
        'CancelActionButton
        '
        Me.CancelActionButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelActionButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelActionButton.Location = New System.Drawing.Point(265, 304)
        Me.CancelActionButton.Name = "btnCancel"
        Me.CancelActionButton.Size = New System.Drawing.Size(60, 23)
        Me.CancelActionButton.TabIndex = 3
        Me.CancelActionButton.Text = "Cancel"
        '
        'SurfaceLabel
        '
        Me.SurfaceLabel.AutoSize = True
        Me.SurfaceLabel.Location = New System.Drawing.Point(12, 15)
        Me.SurfaceLabel.Name = "labSurface"
        Me.SurfaceLabel.Size = New System.Drawing.Size(87, 13)
        Me.SurfaceLabel.TabIndex = 9
        Me.SurfaceLabel.Text = "Granica spoznanja"
        '
        'SurfaceComboBox
        '
        Me.SurfaceComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SurfaceComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SurfaceComboBox.FormattingEnabled = True
        Me.SurfaceComboBox.Location = New System.Drawing.Point(105, 12)
        Me.SurfaceComboBox.Name = "cmbSurface"
        Me.SurfaceComboBox.Size = New System.Drawing.Size(219, 21)
        Me.SurfaceComboBox.TabIndex = 12
        '
        'SurfaceGrid
        '
        Me.SurfaceGrid.AllowUserToAddRows = False
        Me.SurfaceGrid.AllowUserToDeleteRows = False
        Me.SurfaceGrid.AllowUserToResizeRows = False
        Me.SurfaceGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SurfaceGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SurfaceGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnX, Me.ColumnY, Me.ColumnStation})
        Me.SurfaceGrid.Location = New System.Drawing.Point(15, 42)
        Me.SurfaceGrid.Name = "dgvSurface"
        Me.SurfaceGrid.RowHeadersVisible = False
        Me.SurfaceGrid.Size = New System.Drawing.Size(310, 250)
        Me.SurfaceGrid.TabIndex = 13
        '
        'ColumnX
        '
        Me.ColumnX.HeaderText = "X"
        Me.ColumnX.Name = "colX"
        Me.ColumnX.Width = 87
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
        'SaveDialog
        '
        Me.SaveDialog.Filter = "CSV data files (comma separated)|*.csv"
        '
        'frmETS_SaveData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelActionButton
        Me.ClientSize = New System.Drawing.Size(336, 338)
        Me.Controls.Add(Me.SurfaceGrid)
        Me.Controls.Add(Me.SurfaceComboBox)
        Me.Controls.Add(Me.SurfaceLabel)
        Me.Controls.Add(Me.ExportButton)
        Me.Controls.Add(Me.CancelActionButton)
        Me.MinimumSize = New System.Drawing.Size(300, 300)
        Me.Name = "frmETS_SaveData"
        Me.Text = "Save as CSV"
        CType(Me.SurfaceGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ExportButton As System.Windows.Forms.Button
    Friend WithEvents CancelActionButton As System.Windows.Forms.Button
    Friend WithEvents SurfaceLabel As System.Windows.Forms.Label
    Friend WithEvents SurfaceComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SurfaceGrid As System.Windows.Forms.DataGridView
    Friend WithEvents ColumnX As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnY As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnStation As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SaveDialog As System.Windows.Forms.SaveFileDialog
End Class
