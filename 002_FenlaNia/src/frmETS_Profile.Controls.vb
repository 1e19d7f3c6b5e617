' Builds the stratigraphic profile window's whole interface in one pass: a menu bar, three tool
' strips, a context menu, three file dialogs and a check-box tree list docked on the left. Every
' control field is created first, then layout is suspended, each control gets its properties and
' child items, the controls are added to the form, and layout is resumed and run once. Field names
' often disagree with both the visible Text and the Name string, so identify an item by the field
' that holds it and by its Text together. No event handlers are attached here; the fields stay
' Nothing until InitializeControls has run, so it must run before any other code touches them.
Partial Class frmETS_Profile
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeControls()
        ' The container collects components that are disposed along with it. It must exist before
        ' the context menu strip is created, because that strip takes it as its owner.
        Me._components = New System.ComponentModel.Container
        ' Looks resources up by string key under this form's type. It supplies the two button
        ' images that do not come from the shared ImageResources class, so a renamed key is not
        ' caught at compile time.
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmETS_Profile))
        ' Every control is created before any property is set, because the AddRange calls below
        ' place items into parents whose fields must already hold an instance. The order of these
        ' New statements does not set menu or toolbar order; that comes from the AddRange arrays.
        Me.MainMenuStrip = New System.Windows.Forms.MenuStrip
        Me.FileMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EditMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuSeparatorOne = New System.Windows.Forms.ToolStripSeparator
        Me.WindowMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ViewMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ViewMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuSeparatorTwo = New System.Windows.Forms.ToolStripSeparator
        Me.RedoMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PrintMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuSeparatorThree = New System.Windows.Forms.ToolStripSeparator
        Me.FileMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ExportMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.PrintMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.CloseMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ZoomMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.PrintPreviewMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RenameMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExportMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ImportMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RefreshMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SortMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FilterMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.GroupMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OptionsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        ' The Open and Save dialogs get the same filter, made of display-text and pattern pairs
        ' split by '|'. The list therefore offers '*.edt' first and 'All Files' second, and with
        ' FilterIndex left at 1 the .edt entry is preselected.
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
        ' Passing the container registers this strip as one of the form's components, so disposing
        ' the container disposes it too. No other control here is created that way.
        Me.ContextMenu = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.DeleteMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ScaleMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ZoomMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ResetZoomMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PreviewMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MainToolStrip = New System.Windows.Forms.ToolStrip
        Me.NewButton = New System.Windows.Forms.ToolStripButton
        Me.OpenButton = New System.Windows.Forms.ToolStripButton
        Me.SaveButton = New System.Windows.Forms.ToolStripButton
        Me.PrintButton = New System.Windows.Forms.ToolStripButton
        Me.ContextSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.ZoomInButton2 = New System.Windows.Forms.ToolStripButton
        Me.ZoomOutButton2 = New System.Windows.Forms.ToolStripButton
        Me.ToolbarSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.CopyButton = New System.Windows.Forms.ToolStripButton
        Me.RefreshButton = New System.Windows.Forms.ToolStripButton
        Me.ScaleTextBox = New System.Windows.Forms.ToolStripTextBox
        Me.PasteButton = New System.Windows.Forms.ToolStripButton
        Me.CutButton = New System.Windows.Forms.ToolStripButton
        Me.ToolbarSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.StatusLabel = New System.Windows.Forms.ToolStripLabel
        Me.SecondaryToolStrip = New System.Windows.Forms.ToolStrip
        Me.ActualSizeButton = New System.Windows.Forms.ToolStripButton
        Me.ZoomOutButton = New System.Windows.Forms.ToolStripButton
        Me.UndoButton = New System.Windows.Forms.ToolStripButton
        Me.ZoomInButton = New System.Windows.Forms.ToolStripButton
        Me.FitButton = New System.Windows.Forms.ToolStripButton
        Me.ExportButton = New System.Windows.Forms.ToolStripButton
        Me.TreeToolStrip = New System.Windows.Forms.ToolStrip
        Me.ExpandButton = New System.Windows.Forms.ToolStripButton
        Me.CollapseButton = New System.Windows.Forms.ToolStripButton
        Me.SelectAllButton = New System.Windows.Forms.ToolStripButton
        Me.ClearSelectionButton = New System.Windows.Forms.ToolStripButton
        Me.HelpButton = New System.Windows.Forms.ToolStripButton
        Me.ProfileToolButton = New System.Windows.Forms.ToolStripButton
        Me.CopyButton2 = New System.Windows.Forms.ToolStripButton
        ' ExportDialog only gets the Title 'Save Profile'. With no Filter set, it offers no
        ' file-type choice, unlike the Open and Save dialogs.
        Me.ExportDialog = New System.Windows.Forms.SaveFileDialog
        ' TreeListView and OLVColumn come from the ObjectListView library in the
        ' BrightIdeasSoftware namespace. The tree list is the only docked control on the form.
        Me.ProfileTreeList = New BrightIdeasSoftware.TreeListView
        Me.ProfileColumn = New BrightIdeasSoftware.OLVColumn
        ' AboutMenuItem is created last, yet it sits in the File drop-down just before 'Close
        ' All', because position comes from the AddRange array, not from creation order.
        Me.AboutMenuItem = New System.Windows.Forms.ToolStripMenuItem
        ' Layout is suspended on each strip and on the form, so the many property changes below do
        ' not each trigger a layout pass. Each call is paired with a ResumeLayout at the end, and
        ' an unpaired one would leave that control's layout suspended.
        Me.MainMenuStrip.SuspendLayout()
        Me.ContextMenu.SuspendLayout()
        Me.MainToolStrip.SuspendLayout()
        Me.SecondaryToolStrip.SuspendLayout()
        Me.TreeToolStrip.SuspendLayout()
        ' BeginInit lets the tree list take its column, check-box and virtual-mode settings as one
        ' batch. The matching EndInit must come after all of them and before the form resumes
        ' layout.
        CType(Me.ProfileTreeList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenuStrip
        '
        Me.MainMenuStrip.Dock = System.Windows.Forms.DockStyle.None
        ' Top-level order comes from this array: File, Window, Help, Refresh. Dock is None and
        ' Location is (200, 0), so the strip sits just right of the 200-pixel-wide tree list and
        ' keeps that absolute place when the form is resized.
        Me.MainMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileMenuItem, Me.ToolsMenuItem, Me.RenameMenuItem, Me.RefreshMenuItem})
        Me.MainMenuStrip.Location = New System.Drawing.Point(200, 0)
        ' Name strings such as 'MenuStrip1' are not the field names. Any lookup by Name, such as
        ' Controls.Find, must use these strings, while code in this class reaches the controls
        ' through the fields.
        Me.MainMenuStrip.Name = "MenuStrip1"
        Me.MainMenuStrip.Size = New System.Drawing.Size(284, 24)
        Me.MainMenuStrip.TabIndex = 1
        Me.MainMenuStrip.Text = "MenuStrip1"
        '
        'FileMenuItem
        '
        Me.FileMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditMenuItem, Me.MenuSeparatorOne, Me.WindowMenuItem, Me.ViewMenuItem2, Me.ViewMenuItem, Me.MenuSeparatorTwo, Me.RedoMenuItem, Me.PrintMenuItem, Me.MenuSeparatorThree, Me.FileMenuItem2, Me.ExportMenuItem2, Me.PrintMenuItem2, Me.AboutMenuItem, Me.CloseMenuItem})
        ' The File drop-down holds fourteen entries, three of them separators, in array order:
        ' open, separator, save text, add artifacts, save image, separator, print, print preview,
        ' separator, File..., Export..., Close, contour layer, Close All.
        Me.FileMenuItem.Name = "FileToolStripMenuItem"
        Me.FileMenuItem.Size = New System.Drawing.Size(35, 20)
        Me.FileMenuItem.Text = "File"
        '
        'EditMenuItem
        '
        Me.EditMenuItem.Name = "OpenLFileToolStripMenuItem"
        ' EditMenuItem is labelled '&Open Profile File...'. The '&' marks the mnemonic, so the O
        ' is underlined and pressing O with the File menu open picks this item.
        Me.EditMenuItem.Size = New System.Drawing.Size(259, 22)
        Me.EditMenuItem.Text = "&Open Profile File..."
        '
        'MenuSeparatorOne
        '
        Me.MenuSeparatorOne.Name = "ToolStripSeparator1"
        ' Separators are 6 pixels tall and 256 wide, three pixels narrower than the 259-pixel
        ' items beside them.
        Me.MenuSeparatorOne.Size = New System.Drawing.Size(256, 6)
        '
        'WindowMenuItem
        '
        Me.WindowMenuItem.Name = "SaveProfileToolStripMenuItem"
        Me.WindowMenuItem.Size = New System.Drawing.Size(259, 22)
        ' WindowMenuItem is the save-as-text entry, not a window command. Its mnemonic is the
        ' lower-case t in 'text', and mnemonics match without regard to case.
        Me.WindowMenuItem.Text = "Save Profile &text file..."
        '
        'ViewMenuItem2
        '
        Me.ViewMenuItem2.Name = "SaveProfileAsToolStripMenuItem"
        Me.ViewMenuItem2.Size = New System.Drawing.Size(259, 22)
        ' ViewMenuItem2 is the add-artifacts-to-shapefile entry with mnemonic A. ViewMenuItem
        ' below is the save-image entry with mnemonic S.
        Me.ViewMenuItem2.Text = "Add &Artifacts to ET shapefile..."
        '
        'ViewMenuItem
        '
        Me.ViewMenuItem.Name = "ExportDataToolStripMenuItem"
        Me.ViewMenuItem.Size = New System.Drawing.Size(259, 22)
        Me.ViewMenuItem.Text = "&Save Profile Image File..."
        '
        'MenuSeparatorTwo
        '
        Me.MenuSeparatorTwo.Name = "ToolStripSeparator2"
        Me.MenuSeparatorTwo.Size = New System.Drawing.Size(256, 6)
        '
        'RedoMenuItem
        '
        Me.RedoMenuItem.Name = "PrintToolStripMenuItem"
        Me.RedoMenuItem.Size = New System.Drawing.Size(259, 22)
        ' RedoMenuItem shows '&Print...'. PrintMenuItem below is print preview, with V as its
        ' mnemonic.
        Me.RedoMenuItem.Text = "&Print..."
        '
        'PrintMenuItem
        '
        Me.PrintMenuItem.Name = "PrintPreviewToolStripMenuItem"
        Me.PrintMenuItem.Size = New System.Drawing.Size(259, 22)
        Me.PrintMenuItem.Text = "Print Pre&view..."
        '
        'MenuSeparatorThree
        '
        Me.MenuSeparatorThree.Name = "ToolStripSeparator4"
        Me.MenuSeparatorThree.Size = New System.Drawing.Size(256, 6)
        '
        'FileMenuItem2
        '
        Me.FileMenuItem2.Name = "FileMenuItem2"
        Me.FileMenuItem2.Size = New System.Drawing.Size(259, 22)
        ' FileMenuItem2 and ExportMenuItem2 carry no '&', so neither shows an underlined mnemonic
        ' letter.
        Me.FileMenuItem2.Text = "File..."
        '
        'ExportMenuItem2
        '
        Me.ExportMenuItem2.Name = "ExportMenuItem2"
        Me.ExportMenuItem2.Size = New System.Drawing.Size(259, 22)
        Me.ExportMenuItem2.Text = "Export..."
        '
        'PrintMenuItem2
        '
        Me.PrintMenuItem2.Name = "CloseToolStripMenuItem"
        Me.PrintMenuItem2.Size = New System.Drawing.Size(259, 22)
        ' PrintMenuItem2 is the '&Close' entry and CloseMenuItem is 'Close &All'. Both start with
        ' C, so the second one takes A as its letter.
        Me.PrintMenuItem2.Text = "&Close"
        '
        'CloseMenuItem
        '
        Me.CloseMenuItem.Name = "CloseAllToolStripMenuItem"
        Me.CloseMenuItem.Size = New System.Drawing.Size(259, 22)
        Me.CloseMenuItem.Text = "Close &All"
        '
        'ToolsMenuItem
        '
        Me.ToolsMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ZoomMenuItem2, Me.PrintPreviewMenuItem, Me.HelpMenuItem})
        ' ToolsMenuItem is the top-level '&Window' menu. In order it holds Cascade, Tile Vertical
        ' and Tile Horizontal, stored in ZoomMenuItem2, PrintPreviewMenuItem and HelpMenuItem.
        Me.ToolsMenuItem.Name = "WindowToolStripMenuItem"
        Me.ToolsMenuItem.Size = New System.Drawing.Size(58, 20)
        Me.ToolsMenuItem.Text = "&Window"
        '
        'ZoomMenuItem2
        '
        Me.ZoomMenuItem2.Name = "CascadeToolStripMenuItem"
        Me.ZoomMenuItem2.Size = New System.Drawing.Size(184, 22)
        Me.ZoomMenuItem2.Text = "&Cascade"
        '
        'PrintPreviewMenuItem
        '
        Me.PrintPreviewMenuItem.Name = "TileVerticalToolStripMenuItem"
        Me.PrintPreviewMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.PrintPreviewMenuItem.Text = "Tile &Vertical"
        '
        'HelpMenuItem
        '
        Me.HelpMenuItem.Name = "TileHorizontalToolStripMenuItem"
        Me.HelpMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.HelpMenuItem.Text = "Tile &Horizontal"
        '
        'RenameMenuItem
        '
        Me.RenameMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExportMenuItem, Me.ImportMenuItem})
        ' RenameMenuItem is the top-level Help menu, holding the user's-manual entry
        ' (ExportMenuItem) and the support e-mail entry (ImportMenuItem). Like File, its text has
        ' no '&'; only Window and Refresh have top-level mnemonics.
        Me.RenameMenuItem.Name = "HelpToolStripMenuItem"
        Me.RenameMenuItem.Size = New System.Drawing.Size(42, 20)
        Me.RenameMenuItem.Text = "Help"
        '
        'ExportMenuItem
        '
        Me.ExportMenuItem.Name = "IToolStripMenuItem"
        Me.ExportMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.ExportMenuItem.Text = "User's Manual..."
        '
        'ImportMenuItem
        '
        Me.ImportMenuItem.Name = "SupportToolStripMenuItem"
        Me.ImportMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.ImportMenuItem.Text = "Email DorviTec Support..."
        '
        'RefreshMenuItem
        '
        Me.RefreshMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SortMenuItem, Me.FilterMenuItem, Me.GroupMenuItem, Me.OptionsMenuItem, Me.HelpMenuItem2})
        ' RefreshMenuItem is the top-level '&Refresh' menu, holding Sort, Filter, Group,
        ' Options... and a second Help item. Its Name string matches the field, unlike most
        ' entries above.
        Me.RefreshMenuItem.Name = "RefreshMenuItem"
        Me.RefreshMenuItem.Size = New System.Drawing.Size(49, 20)
        Me.RefreshMenuItem.Text = "&Refresh"
        '
        'SortMenuItem
        '
        Me.SortMenuItem.Name = "SortMenuItem"
        Me.SortMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.SortMenuItem.Text = "Sort"
        '
        'FilterMenuItem
        '
        Me.FilterMenuItem.Name = "FilterMenuItem"
        Me.FilterMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.FilterMenuItem.Text = "Filter"
        '
        'GroupMenuItem
        '
        Me.GroupMenuItem.Name = "GroupMenuItem"
        Me.GroupMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.GroupMenuItem.Text = "Group"
        '
        'OptionsMenuItem
        '
        Me.OptionsMenuItem.Name = "OptionsMenuItem"
        Me.OptionsMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.OptionsMenuItem.Text = "Options..."
        '
        'HelpMenuItem2
        '
        Me.HelpMenuItem2.Name = "HelpMenuItem2"
        Me.HelpMenuItem2.Size = New System.Drawing.Size(250, 22)
        ' HelpMenuItem2 is separate from the top-level Help menu (RenameMenuItem) and from
        ' HelpButton. The text 'Help' therefore appears at two levels of the menu bar.
        Me.HelpMenuItem2.Text = "Help"
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.Filter = "ETS Profile Data File (*.edt)|*.edt|All Files (*.*)|*.*"
        '
        'SaveFileDialog
        '
        Me.SaveFileDialog.Filter = "ETS Profile Data File (*.edt)|*.edt|All Files (*.*)|*.*"
        '
        'ContextMenu
        '
        Me.ContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeleteMenuItem, Me.ScaleMenuItem, Me.ZoomMenuItem, Me.ResetZoomMenuItem, Me.PreviewMenuItem})
        ' Five entries in order: copy to clipboard, CB to distance view, clean profile, fill
        ' artifacts, delete all artifacts. Size (185, 114) is five 22-pixel rows (110) plus 4
        ' pixels of padding; the strip sizes itself to its items when shown.
        Me.ContextMenu.Name = "ContextMenuStrip1"
        Me.ContextMenu.Size = New System.Drawing.Size(185, 114)
        '
        'DeleteMenuItem
        '
        Me.DeleteMenuItem.Name = "CopyToolStripMenuItem"
        Me.DeleteMenuItem.Size = New System.Drawing.Size(184, 22)
        ' DeleteMenuItem is the copy-to-clipboard entry; the delete entry is PreviewMenuItem.
        Me.DeleteMenuItem.Text = "Copy to Clipboard"
        '
        'ScaleMenuItem
        '
        Me.ScaleMenuItem.CheckOnClick = True
        ' CheckOnClick makes ScaleMenuItem a toggle that starts unchecked: the first click checks
        ' it, the second clears it, and Checked always holds the current state.
        Me.ScaleMenuItem.Name = "CBDistanceToolStripMenuItem"
        Me.ScaleMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.ScaleMenuItem.Text = "CB to Distance View"
        '
        'ZoomMenuItem
        '
        Me.ZoomMenuItem.Name = "CleanProfileToolStripMenuItem"
        Me.ZoomMenuItem.Size = New System.Drawing.Size(184, 22)
        ' ZoomMenuItem is 'Clean Profile'. It has no CheckOnClick, so it acts as a plain command.
        Me.ZoomMenuItem.Text = "Clean Profile"
        '
        'ResetZoomMenuItem
        '
        Me.ResetZoomMenuItem.Checked = True
        ' Fill Artifacts starts checked. Checked and CheckState are set to agree, since
        ' CheckState.Checked means Checked is True. CheckOnClick then flips it, so the first click
        ' leaves it unchecked and the second checks it again.
        Me.ResetZoomMenuItem.CheckOnClick = True
        Me.ResetZoomMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ResetZoomMenuItem.Name = "FillArtifactsToolStripMenuItem"
        Me.ResetZoomMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.ResetZoomMenuItem.Text = "Fill Artifacts"
        '
        'PreviewMenuItem
        '
        Me.PreviewMenuItem.Name = "DeleteAllGraphicsToolStripMenuItem"
        Me.PreviewMenuItem.Size = New System.Drawing.Size(184, 22)
        ' PreviewMenuItem is the 'Delete All Artifacts' command.
        Me.PreviewMenuItem.Text = "Delete All Artifacts"
        '
        'MainToolStrip
        '
        Me.MainToolStrip.Dock = System.Windows.Forms.DockStyle.None
        ' Fifteen items in order: zoom in, zoom out, pan, full extent, separator, fixed zoom in,
        ' fixed zoom out, separator, identify, measure, the hidden text box, label, remove label,
        ' separator and the status label. The strip starts at x = 392.
        Me.MainToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewButton, Me.OpenButton, Me.SaveButton, Me.PrintButton, Me.ContextSeparator, Me.ZoomInButton2, Me.ZoomOutButton2, Me.ToolbarSeparator2, Me.CopyButton, Me.RefreshButton, Me.ScaleTextBox, Me.PasteButton, Me.CutButton, Me.ToolbarSeparator, Me.StatusLabel})
        Me.MainToolStrip.Location = New System.Drawing.Point(392, 0)
        Me.MainToolStrip.Name = "ToolStrip1"
        Me.MainToolStrip.Size = New System.Drawing.Size(350, 25)
        Me.MainToolStrip.TabIndex = 18
        Me.MainToolStrip.Text = "ToolStrip1"
        '
        'NewButton
        '
        Me.NewButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        ' Images come from the shared ImageResources class, and magenta pixels are drawn
        ' transparent. DisplayStyle Image hides the Text on the button, but a ToolStripButton
        ' shows its Text as an automatic tooltip by default, so 'Zoom In' still appears on hover.
        Me.NewButton.Image = Global.App.ImageResources.ZoomInTool_B_16
        Me.NewButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NewButton.Name = "ZoomInToolStripButton"
        Me.NewButton.Size = New System.Drawing.Size(23, 22)
        Me.NewButton.Text = "Zoom In"
        '
        'OpenButton
        '
        Me.OpenButton.CheckOnClick = True
        ' CheckOnClick turns Zoom Out, Pan, Identify, Label and Remove Label into buttons that
        ' stay pressed; Zoom In, Full Extent, the fixed zooms and Measure do not have it. Each
        ' toggle flips only itself, so nothing here keeps a single tool active at a time.
        Me.OpenButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OpenButton.Image = Global.App.ImageResources.ZoomOutTool_B_16
        Me.OpenButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.OpenButton.Name = "ZoomOutToolStripButton"
        Me.OpenButton.Size = New System.Drawing.Size(23, 22)
        Me.OpenButton.Text = "Zoom Out"
        '
        'SaveButton
        '
        Me.SaveButton.CheckOnClick = True
        Me.SaveButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SaveButton.Image = Global.App.ImageResources.PanTool16
        Me.SaveButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SaveButton.Name = "PanToolStripButton"
        Me.SaveButton.Size = New System.Drawing.Size(23, 22)
        Me.SaveButton.Text = "Pan"
        '
        'PrintButton
        '
        Me.PrintButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrintButton.Image = Global.App.ImageResources.ZoomFullExtent16
        Me.PrintButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PrintButton.Name = "FullExtentToolStripButton"
        Me.PrintButton.Size = New System.Drawing.Size(23, 22)
        Me.PrintButton.Text = "Full Extent"
        '
        'ContextSeparator
        '
        Me.ContextSeparator.Name = "ToolStripSeparator5"
        ' Separators on a horizontal strip are 6 pixels wide and as tall as the 25-pixel strip.
        Me.ContextSeparator.Size = New System.Drawing.Size(6, 25)
        '
        'ZoomInButton2
        '
        Me.ZoomInButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ZoomInButton2.Image = Global.App.ImageResources.ZoomFixedZoomIn_B_16
        Me.ZoomInButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ZoomInButton2.Name = "ZoomInFixedToolStripButton"
        Me.ZoomInButton2.Size = New System.Drawing.Size(23, 22)
        Me.ZoomInButton2.Text = "Fixed Zoom In"
        ' Only this button sets ToolTipText explicitly, and it uses the same string as Text. The
        ' other buttons get the same hover text from Text automatically.
        Me.ZoomInButton2.ToolTipText = "Fixed Zoom In"
        '
        'ZoomOutButton2
        '
        Me.ZoomOutButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ZoomOutButton2.Image = Global.App.ImageResources.ZoomFixedZoomOut_B_16
        Me.ZoomOutButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ZoomOutButton2.Name = "ZoomOutFixedToolStripButton"
        Me.ZoomOutButton2.Size = New System.Drawing.Size(23, 22)
        Me.ZoomOutButton2.Text = "Fixed Zoom Out"
        '
        'ToolbarSeparator2
        '
        Me.ToolbarSeparator2.Name = "ToolStripSeparator7"
        Me.ToolbarSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'CopyButton
        '
        Me.CopyButton.CheckOnClick = True
        Me.CopyButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CopyButton.Image = Global.App.ImageResources.IdentifyTool16
        Me.CopyButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CopyButton.Name = "IdentifyToolStripButton"
        Me.CopyButton.Size = New System.Drawing.Size(23, 22)
        ' CopyButton is the identify tool, 'Information on this Point', and stays pressed like
        ' Pan.
        Me.CopyButton.Text = "Information on this Point"
        '
        'RefreshButton
        '
        Me.RefreshButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RefreshButton.Image = Global.App.ImageResources.MeasureTool16
        Me.RefreshButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RefreshButton.Name = "MeasureToolStripButton"
        Me.RefreshButton.Size = New System.Drawing.Size(23, 22)
        ' RefreshButton is the measure tool. Unlike the identify tool beside it, it has no
        ' CheckOnClick.
        Me.RefreshButton.Text = "Measure Point"
        '
        'ScaleTextBox
        '
        Me.ScaleTextBox.Name = "ToolStripTextBox1"
        Me.ScaleTextBox.Size = New System.Drawing.Size(60, 25)
        Me.ScaleTextBox.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Right
        ' ScaleTextBox starts hidden, so the strip lays out as if it were absent until Visible is
        ' set to True. Its text is right-aligned.
        Me.ScaleTextBox.Visible = False
        '
        'PasteButton
        '
        Me.PasteButton.CheckOnClick = True
        Me.PasteButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PasteButton.Image = Global.App.ImageResources.LabelPoint
        Me.PasteButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PasteButton.Name = "LabelToolStripButton"
        Me.PasteButton.Size = New System.Drawing.Size(23, 22)
        ' PasteButton and CutButton are the label and remove-label toggles, with the LabelPoint
        ' and RemoveLabel images.
        Me.PasteButton.Text = "Label Point"
        '
        'CutButton
        '
        Me.CutButton.CheckOnClick = True
        Me.CutButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CutButton.Image = Global.App.ImageResources.RemoveLabel
        Me.CutButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CutButton.Name = "NoLabelToolStripButton"
        Me.CutButton.Size = New System.Drawing.Size(23, 22)
        Me.CutButton.Text = "Delete Label from Point"
        '
        'ToolbarSeparator
        '
        Me.ToolbarSeparator.Name = "ToolStripSeparator8"
        Me.ToolbarSeparator.Size = New System.Drawing.Size(6, 25)
        '
        'StatusLabel
        '
        Me.StatusLabel.AutoSize = False
        ' FromArgb receives bytes 192, 255, 255 as red, green and blue at full opacity, which
        ' gives a pale cyan; the double CType only widens each Byte to Integer. With AutoSize
        ' False the label stays 90 by 22 pixels whatever its text, which starts as '0'.
        Me.StatusLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.StatusLabel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.StatusLabel.Name = "ToolStripLabel1"
        Me.StatusLabel.Size = New System.Drawing.Size(90, 22)
        Me.StatusLabel.Text = "0"
        '
        'SecondaryToolStrip
        '
        Me.SecondaryToolStrip.Dock = System.Windows.Forms.DockStyle.None
        ' Six buttons: rotate backwards, rotate forward, pause, stop 3D drawing, rotate frame, and
        ' ExportButton, whose text is also 'Rotate Frame'. The strip starts at x = 742, exactly
        ' where MainToolStrip ends (392 + 350).
        Me.SecondaryToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ActualSizeButton, Me.ZoomOutButton, Me.UndoButton, Me.ZoomInButton, Me.FitButton, Me.ExportButton})
        Me.SecondaryToolStrip.Location = New System.Drawing.Point(742, 0)
        Me.SecondaryToolStrip.Name = "ToolStrip2"
        Me.SecondaryToolStrip.Size = New System.Drawing.Size(150, 25)
        Me.SecondaryToolStrip.TabIndex = 19
        Me.SecondaryToolStrip.Text = "ToolStrip2"
        '
        'ActualSizeButton
        '
        Me.ActualSizeButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ActualSizeButton.Image = Global.App.ImageResources.RotB360
        Me.ActualSizeButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ActualSizeButton.Name = "RotateBackwardsToolStripButton"
        Me.ActualSizeButton.Size = New System.Drawing.Size(23, 22)
        Me.ActualSizeButton.Text = "Rotate Backwards"
        '
        'ZoomOutButton
        '
        Me.ZoomOutButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        ' Rotate Forward and Stop 3D Drawing take their images from this form's own resources,
        ' through the manager created at the top, under the keys
        ' 'RotateForwardToolStripButton.Image' and 'StopToolStripButton.Image'.
        Me.ZoomOutButton.Image = CType(resources.GetObject("RotateForwardToolStripButton.Image"), System.Drawing.Image)
        Me.ZoomOutButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ZoomOutButton.Name = "RotateForwardToolStripButton"
        Me.ZoomOutButton.Size = New System.Drawing.Size(23, 22)
        Me.ZoomOutButton.Text = "Rotate Forward"
        '
        'UndoButton
        '
        Me.UndoButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        ' UndoButton is a pause button: it uses the imgPause image, the text 'Pause' and the Name
        ' 'PlayToolStripButton'. SelectAllButton on the third strip has the same image and text.
        Me.UndoButton.Image = Global.App.ImageResources.imgPause
        Me.UndoButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.UndoButton.Name = "PlayToolStripButton"
        Me.UndoButton.Size = New System.Drawing.Size(23, 22)
        Me.UndoButton.Text = "Pause"
        '
        'ZoomInButton
        '
        Me.ZoomInButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ZoomInButton.Image = CType(resources.GetObject("StopToolStripButton.Image"), System.Drawing.Image)
        Me.ZoomInButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ZoomInButton.Name = "StopToolStripButton"
        Me.ZoomInButton.Size = New System.Drawing.Size(23, 22)
        Me.ZoomInButton.Text = "Stop 3D Drawing"
        '
        'FitButton
        '
        Me.FitButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.FitButton.Image = Global.App.ImageResources.RotF360
        Me.FitButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.FitButton.Name = "RotateFrameToolStripButton"
        Me.FitButton.Size = New System.Drawing.Size(23, 22)
        Me.FitButton.Text = "Rotate Frame"
        '
        'ExportButton
        '
        Me.ExportButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        ' ExportButton and CopyButton2 share the RecalcExtent image and the text 'Rotate Frame',
        ' so the two look the same on screen and in their tooltips.
        Me.ExportButton.Image = Global.App.ImageResources.RecalcExtent
        Me.ExportButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ExportButton.Name = "ExportButton"
        Me.ExportButton.Size = New System.Drawing.Size(23, 22)
        Me.ExportButton.Text = "Rotate Frame"
        '
        'TreeToolStrip
        '
        Me.TreeToolStrip.Dock = System.Windows.Forms.DockStyle.None
        ' Seven buttons: move to first, move back one, pause, move forward, move to last, stop,
        ' and rotate frame. The strip is placed at x = 770 and is 173 pixels wide.
        Me.TreeToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExpandButton, Me.CollapseButton, Me.SelectAllButton, Me.ClearSelectionButton, Me.HelpButton, Me.ProfileToolButton, Me.CopyButton2})
        Me.TreeToolStrip.Location = New System.Drawing.Point(770, 0)
        Me.TreeToolStrip.Name = "ToolStrip3"
        Me.TreeToolStrip.Size = New System.Drawing.Size(173, 25)
        Me.TreeToolStrip.TabIndex = 22
        Me.TreeToolStrip.Text = "ToolStrip2"
        '
        'ExpandButton
        '
        Me.ExpandButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        ' ExpandButton, CollapseButton, SelectAllButton, ClearSelectionButton and HelpButton are,
        ' by their texts, move to first, move back one, pause, move forward and move to last. None
        ' has CheckOnClick, so each acts as a one-shot command.
        Me.ExpandButton.Image = Global.App.ImageResources.imgMoveFirst
        Me.ExpandButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ExpandButton.Name = "MoveFirstToolStripButton"
        Me.ExpandButton.Size = New System.Drawing.Size(23, 22)
        Me.ExpandButton.Text = "Move to First Point"
        '
        'CollapseButton
        '
        Me.CollapseButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CollapseButton.Image = Global.App.ImageResources.imgMovePrevious
        Me.CollapseButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CollapseButton.Name = "MoveBackOneToolStripButton"
        Me.CollapseButton.Size = New System.Drawing.Size(23, 22)
        Me.CollapseButton.Text = "Move Back One"
        '
        'SelectAllButton
        '
        Me.SelectAllButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SelectAllButton.Image = Global.App.ImageResources.imgPause
        Me.SelectAllButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SelectAllButton.Name = "PlayBackwardsToolStripButton"
        Me.SelectAllButton.Size = New System.Drawing.Size(23, 22)
        Me.SelectAllButton.Text = "Pause"
        '
        'ClearSelectionButton
        '
        Me.ClearSelectionButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ClearSelectionButton.Image = Global.App.ImageResources.imgMoveNext
        Me.ClearSelectionButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ClearSelectionButton.Name = "MoveForwardOneToolStripButton"
        Me.ClearSelectionButton.Size = New System.Drawing.Size(23, 22)
        Me.ClearSelectionButton.Text = "Move Forward"
        '
        'HelpButton
        '
        Me.HelpButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HelpButton.Image = Global.App.ImageResources.imgMoveLast
        Me.HelpButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.HelpButton.Name = "MoveLastToolStripButton"
        Me.HelpButton.Size = New System.Drawing.Size(23, 22)
        Me.HelpButton.Text = "Move to Last Point"
        '
        'ProfileToolButton
        '
        Me.ProfileToolButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        ' ProfileToolButton is this strip's Stop button, with the imgStop image. It is separate
        ' from ZoomInButton, the 'Stop 3D Drawing' button on the secondary strip.
        Me.ProfileToolButton.Image = Global.App.ImageResources.imgStop
        Me.ProfileToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ProfileToolButton.Name = "StopToolStripButton1"
        Me.ProfileToolButton.Size = New System.Drawing.Size(23, 22)
        Me.ProfileToolButton.Text = "Stop"
        '
        'CopyButton2
        '
        Me.CopyButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CopyButton2.Image = Global.App.ImageResources.RecalcExtent
        Me.CopyButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CopyButton2.Name = "RotateBoxToolStripButton"
        Me.CopyButton2.Size = New System.Drawing.Size(23, 22)
        Me.CopyButton2.Text = "Rotate Frame"
        '
        'ExportDialog
        '
        Me.ExportDialog.Title = "Save Profile"
        '
        'ProfileTreeList
        '
        Me.ProfileTreeList.AllColumns.Add(Me.ProfileColumn)
        ' Each row gets a check box, and TriStateCheckBoxes lets it show checked, unchecked or
        ' indeterminate.
        Me.ProfileTreeList.CheckBoxes = True
        Me.ProfileTreeList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ProfileColumn})
        ' Docked Left at width 200, the list fills the full client height of 517 pixels. Every
        ' strip is placed to its right by absolute position.
        Me.ProfileTreeList.Dock = System.Windows.Forms.DockStyle.Left
        ' Arial at 9.75 points; the last argument is GDI character set 0.
        Me.ProfileTreeList.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProfileTreeList.FullRowSelect = True
        Me.ProfileTreeList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ProfileTreeList.Location = New System.Drawing.Point(0, 0)
        ' With MultiSelect False and FullRowSelect, exactly one whole row can be selected at a
        ' time.
        Me.ProfileTreeList.MultiSelect = False
        Me.ProfileTreeList.Name = "TreeList"
        ' OwnerDraw True hands row painting to the list's own drawing code rather than the native
        ' list view.
        Me.ProfileTreeList.OwnerDraw = True
        Me.ProfileTreeList.RowHeight = 25
        Me.ProfileTreeList.SelectColumnsOnRightClick = False
        Me.ProfileTreeList.ShowGroups = False
        Me.ProfileTreeList.ShowImagesOnSubItems = True
        Me.ProfileTreeList.ShowItemToolTips = True
        ' Header clicks are disabled and no sort indicators are shown, so the header never
        ' reorders the rows.
        Me.ProfileTreeList.ShowSortIndicators = False
        Me.ProfileTreeList.Size = New System.Drawing.Size(200, 517)
        Me.ProfileTreeList.TabIndex = 20
        Me.ProfileTreeList.TriStateCheckBoxes = True
        Me.ProfileTreeList.UseCompatibleStateImageBehavior = False
        Me.ProfileTreeList.UseTranslucentSelection = True
        Me.ProfileTreeList.View = System.Windows.Forms.View.Details
        ' The list runs in virtual mode, so rows are supplied as they are shown rather than held
        ' as ListViewItems.
        Me.ProfileTreeList.VirtualMode = True
        '
        'ProfileColumn
        '
        Me.ProfileColumn.AspectName = "pName"
        ' AspectName "pName" is looked up by name at run time on each model object, so
        ' renaming that member leaves the column blank without any compile error.
        Me.ProfileColumn.FillsFreeSpace = True
        ' IsEditable False blocks in-place editing of the cell. Width, MinimumWidth and
        ' MaximumWidth are all 196, so FillsFreeSpace cannot change the width: the column stays
        ' 196 pixels, 4 fewer than the 200-pixel list.
        Me.ProfileColumn.IsEditable = False
        Me.ProfileColumn.MaximumWidth = 196
        Me.ProfileColumn.MinimumWidth = 196
        Me.ProfileColumn.Text = "Survey Layers"
        Me.ProfileColumn.Width = 196
        '
        'AboutMenuItem
        '
        Me.AboutMenuItem.Name = "NoAccessToolStripMenuItem"
        ' These properties are set after the File drop-down already holds the item. That works
        ' because the collection keeps a reference to this same item object.
        Me.AboutMenuItem.Size = New System.Drawing.Size(259, 22)
        Me.AboutMenuItem.Text = "Create Artifact Contour &Layer..."
        '
        'frmETS_Profile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        ' Font-based scaling with a 6 by 13 design base. For example, where the default font
        ' measures 7.5 by 16, controls scale by 1.25 horizontally and about 1.23 vertically.
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        ' The back colour follows the system ActiveCaptionText colour, so it changes with the
        ' Windows colour scheme.
        Me.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        ' The client height of 517 matches the tree list's height at design size.
        Me.ClientSize = New System.Drawing.Size(1050, 517)
        ' The tree list is added first and the four strips after it. Since only the tree list is
        ' docked, this order decides which control draws on top where controls overlap, with the
        ' first added on top, not where they are placed.
        Me.Controls.Add(Me.ProfileTreeList)
        Me.Controls.Add(Me.MainMenuStrip)
        Me.Controls.Add(Me.MainToolStrip)
        Me.Controls.Add(Me.SecondaryToolStrip)
        Me.Controls.Add(Me.TreeToolStrip)
        Me.Name = "frmETS_Profile"
        Me.Text = "Stratigraphic Profile"
        ' Each strip resumes without an immediate pass (False) and is then laid out once by
        ' PerformLayout. The form's own ResumeLayout and PerformLayout come last, so its single
        ' pass sees finished children.
        Me.MainMenuStrip.ResumeLayout(False)
        Me.MainMenuStrip.PerformLayout()
        Me.ContextMenu.ResumeLayout(False)
        Me.MainToolStrip.ResumeLayout(False)
        Me.MainToolStrip.PerformLayout()
        Me.SecondaryToolStrip.ResumeLayout(False)
        Me.SecondaryToolStrip.PerformLayout()
        Me.TreeToolStrip.ResumeLayout(False)
        Me.TreeToolStrip.PerformLayout()
        ' Closes the batch opened by BeginInit, after every tree list and column property has been
        ' set and before the form resumes layout.
        CType(Me.ProfileTreeList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
