Imports FenlaNia
Namespace Global.App
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WizardForm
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

    Friend WithEvents RequestButton As System.Windows.Forms.Button
    Friend WithEvents ImageColumn As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents LogButton As System.Windows.Forms.Button
    Friend WithEvents HelpBrowser As System.Windows.Forms.WebBrowser
    Public WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents WizardsPanel As System.Windows.Forms.Panel
    Friend WithEvents PointsButton As System.Windows.Forms.Button
    Friend WithEvents ConvertButton As System.Windows.Forms.Button
    Friend WithEvents PolygonsButton As System.Windows.Forms.Button
    Friend WithEvents PolylinesButton As System.Windows.Forms.Button
    Friend WithEvents WizardsGrid As System.Windows.Forms.DataGridView
    Friend WithEvents GoGroup As System.Windows.Forms.GroupBox
    Friend WithEvents GoButton As System.Windows.Forms.Button
    Friend WithEvents HelpGroup As System.Windows.Forms.GroupBox
    Friend WithEvents AboutButton As System.Windows.Forms.Button
    Friend WithEvents RegisterButton As System.Windows.Forms.Button
    Friend WithEvents HelpPanel As System.Windows.Forms.Panel
    Friend WithEvents Chars3DButton As System.Windows.Forms.Button
    Friend WithEvents MiscButton As System.Windows.Forms.Button
    Friend WithEvents LinrefButton As System.Windows.Forms.Button
    Friend WithEvents BasicButton As System.Windows.Forms.Button
    Friend WithEvents GeoprocButton As System.Windows.Forms.Button
    Friend WithEvents SurfaceButton As System.Windows.Forms.Button
    Friend WithEvents WizNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents WizRunColumn As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents ExpandButton As System.Windows.Forms.Button
    Friend WithEvents SettingsButton As System.Windows.Forms.Button
End Class
End Namespace
