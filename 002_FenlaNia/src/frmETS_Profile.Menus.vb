Partial Public Class frmETS_Profile
    Inherits System.Windows.Forms.Form

    ' The menu items and toolbar buttons the handlers of the other pieces name and no piece creates.
    ' Menu items are made here, in the menus of the main menu strip and the tree's context menu;
    ' the toolbar buttons are the ones InitializeControls already puts on the tool strips.
    Friend WithEvents ewp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ews As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents eys As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveImageButton As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents eym As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ezf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DataMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveDataButton As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatsButton As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents eyk As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents eyl As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProfileMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents eya As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents exr As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddLabelButton As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResetViewButton As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CrossSectionButton As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProfileOnViewButton As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProfileOnLayoutButton As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SettingsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsButton As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LosOptionsButton As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SampleDistanceButton As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents jdnProfileOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents jdnRemove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdZoomExtent As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdZoomIn As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdZoomOut1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents RotateLeftButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents RotateRightButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents RotateForwardButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents RotateBackwardButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents RotateStopButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents UpdateVisibilityButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ResetProfileButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents HeightExtentButton As System.Windows.Forms.ToolStripButton

    ''' <summary>
    ''' Returns a bare item with no handler of its own; handlers are joined when the result is
    ''' stored in a WithEvents field, which hooks up every Handles clause that names that field. The
    ''' Name given here is the key for lookups by name and often differs from the field, so ewp is
    ''' found as "OpenProjectMenuItem".
    ''' </summary>
    Private Shared Function NewItem(ByVal name As String, ByVal text As String) As System.Windows.Forms.ToolStripMenuItem
        Dim mi As New System.Windows.Forms.ToolStripMenuItem
        mi.Name = name
        mi.Text = text
        Return mi
    End Function

    ''' <summary>
    ''' Creates the menu items above and names the tool strip buttons by what their handlers do:
    ''' full extent and fixed zoom on the main strip, rotation and visibility extent on the sight
    ''' line strip, stop and height extent on the cross-section strip.
    ''' </summary>
    Private Sub InitializeProfileMenus()
        ' Each assignment to a WithEvents field attaches that field's Handles clauses. A handler
        ' therefore reacts to these items only after this method has run.
        Me.ewp = NewItem("OpenProjectMenuItem", "Open &Project...")
        Me.ews = NewItem("SaveProjectMenuItem", "&Save Project")
        Me.eys = NewItem("SaveProjectAsMenuItem", "Save Project &As...")
        Me.SaveImageButton = NewItem("SaveImageMenuItem", "Save Chart &Image...")
        Me.eym = NewItem("ExportProfileMenuItem", "&Export Profile Data...")
        Me.ezf = NewItem("ExportStatisticsMenuItem", "Export S&tatistics...")
        ' Both separators are built as new objects here. The trailing one divides this block from
        ' the items the File menu already holds.
        Dim fileItems() As System.Windows.Forms.ToolStripItem = {Me.ewp, Me.ews, Me.eys, New System.Windows.Forms.ToolStripSeparator, Me.SaveImageButton, Me.eym, Me.ezf, New System.Windows.Forms.ToolStripSeparator}
        ' Inserting at 0, 1, 2 and so on keeps the array's order at the top of the menu. Eight
        ' items go in, so an item that was first before moves to index 8.
        For i As Integer = 0 To fileItems.Length - 1
            Me.FileMenuItem.DropDownItems.Insert(i, fileItems(i))
        Next

        Me.DataMenuItem = NewItem("DataMenuItem", "&Data")
        ' The field and the Name disagree here. A search for this item by name must use
        ' "ViewProfileDataMenuItem", not SaveDataButton; the same holds for ResetViewButton, which
        ' is "DeleteLabelsMenuItem".
        Me.SaveDataButton = NewItem("ViewProfileDataMenuItem", "View Profile &Data...")
        Me.StatsButton = NewItem("ViewStatisticsMenuItem", "View Profile &Statistics...")
        Me.eyk = NewItem("SaveInCurrentLayerMenuItem", "Save in &Current Layer...")
        Me.eyl = NewItem("SaveInNewLayerMenuItem", "Save in &New Layer...")
        Me.DataMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveDataButton, Me.StatsButton, New System.Windows.Forms.ToolStripSeparator, Me.eyk, Me.eyl})

        Me.ProfileMenuItem = NewItem("ProfileMenuItem", "&Profile")
        Me.eya = NewItem("AddSurfaceMenuItem", "Add &Surface...")
        Me.exr = NewItem("AddLayerMenuItem", "Add &Layer...")
        Me.AddLabelButton = NewItem("AddLabelMenuItem", "Add Label at S&tation...")
        Me.ResetViewButton = NewItem("DeleteLabelsMenuItem", "&Delete All Labels")
        Me.CrossSectionButton = NewItem("CrossSectionsMenuItem", "&Cross Sections...")
        Me.ProfileOnViewButton = NewItem("ProfileOnViewMenuItem", "Draw Profile on &View...")
        Me.ProfileOnLayoutButton = NewItem("ProfileOnLayoutMenuItem", "Draw Profile on La&yout...")
        Me.ProfileMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.eya, Me.exr, New System.Windows.Forms.ToolStripSeparator, Me.AddLabelButton, Me.ResetViewButton, Me.CrossSectionButton, New System.Windows.Forms.ToolStripSeparator, Me.ProfileOnViewButton, Me.ProfileOnLayoutButton})

        Me.SettingsMenuItem = NewItem("SettingsMenuItem", "&Settings")
        Me.OptionsButton = NewItem("ProfileSettingsMenuItem", "&Chart Options...")
        Me.LosOptionsButton = NewItem("LosSettingsMenuItem", "&Line of Sight Options...")
        Me.SampleDistanceButton = NewItem("SampleDistanceMenuItem", "&Sample Distance...")
        Me.SettingsMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OptionsButton, Me.LosOptionsButton, Me.SampleDistanceButton})

        ' The three inserts must run in this order, each placing its menu right after the one
        ' before it and after whatever sits at index 0. If the strip had no items, inserting at
        ' index 1 would throw ArgumentOutOfRangeException.
        Me.MainMenuStrip.Items.Insert(1, Me.DataMenuItem)
        Me.MainMenuStrip.Items.Insert(2, Me.ProfileMenuItem)
        Me.MainMenuStrip.Items.Insert(3, Me.SettingsMenuItem)
        Me.MainMenuStrip.AutoSize = True

        Me.jdnProfileOptions = NewItem("ProfilePropertiesMenuItem", "&Properties...")
        Me.jdnRemove = NewItem("RemoveMenuItem", "&Remove")
        ' AddRange appends after the context menu's existing items, so the leading separator sets
        ' Properties and Remove apart from them.
        Me.ContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {New System.Windows.Forms.ToolStripSeparator, Me.jdnProfileOptions, Me.jdnRemove})

        ' No buttons are created here. Each field is pointed at a button that already exists, so
        ' both names refer to the same object. Enabling or hiding the button through either name
        ' changes the one button. A click runs the Handles clauses of both names.
        Me.cmdZoomExtent = Me.PrintButton
        Me.cmdZoomIn = Me.ZoomInButton2
        Me.cmdZoomOut1 = Me.ZoomOutButton2
        Me.RotateLeftButton = Me.ActualSizeButton
        Me.RotateForwardButton = Me.ZoomOutButton
        Me.RotateBackwardButton = Me.UndoButton
        Me.RotateStopButton = Me.ZoomInButton
        Me.RotateRightButton = Me.FitButton
        Me.UpdateVisibilityButton = Me.ExportButton
        Me.ResetProfileButton = Me.ProfileToolButton
        Me.HeightExtentButton = Me.CopyButton2
        ' Line-of-sight options start off. In the code shown, only setLOSEnabled turns them back
        ' on.
        Me.LosOptionsButton.Enabled = False
    End Sub

    ''' <summary>Line-of-sight mode: its options on; adding surfaces, layers and cross sections, which
    ''' only a surface profile has, off.</summary>
    Private Sub setLOSEnabled()
        ' This only flips Enabled flags. Nothing here turns the three surface items back on, so
        ' they stay disabled until some caller sets them again.
        Me.LosOptionsButton.Enabled = True
        Me.eya.Enabled = False
        Me.exr.Enabled = False
        Me.CrossSectionButton.Enabled = False
    End Sub

    ''' <summary>The tree's rows under a layer: one legend row (no type) per point definition of a
    ''' point layer, else one with the layer's own legend image.</summary>
    Private Function GetChildren(ByVal model As Object) As IEnumerable
        Dim rows As New List(Of ZalsaZo.layerDef)
        ' CType throws if the tree passes anything other than a layerDef.
        Dim lDef As ZalsaZo.layerDef = CType(model, ZalsaZo.layerDef)
        ' Child rows below are made with an empty type, so when the tree asks for their children
        ' this check returns an empty list and the nesting stops at one level. A layer whose name
        ' is not a key in ColProfiles also gets no children.
        If lDef.pType = String.Empty OrElse Not cControl.ColProfiles.Contains(lDef.pName) Then Return rows
        ' TryCast yields Nothing for any profile that is not a pPoint, such as a surface Profile,
        ' and that case falls to the single row below.
        Dim pt As ZalsaZo.pPoint = TryCast(cControl.ColProfiles(lDef.pName), ZalsaZo.pPoint)
        If pt IsNot Nothing AndAlso pt.definitionList.Count > 0 Then
            ' For example, a point layer with three definitions gives three rows, one per
            ' definition, each with that definition's label and image.
            For Each d As ZalsaZo.graphDefinition In pt.definitionList
                rows.Add(New ZalsaZo.layerDef(d.pLabel, String.Empty, d.pImage))
            Next
        Else
            ' This row also covers a pPoint whose definition list is empty, so such a layer still
            ' shows one child row.
            rows.Add(New ZalsaZo.layerDef(lDef.pName, String.Empty, lDef.pImage))
        End If
        Return rows
    End Function

    ''' <summary>The first cross section of the segment pLine: WindowInterop.MeasuredLength long,
    ''' square to it and centred on its start.</summary>
    Private Function UnitLine(ByVal pLine As ESRI.ArcGIS.Geometry.ILine) As ESRI.ArcGIS.Geometry.IPolyline
        ' CrossSectionAt takes a polyline, so the segment's two end points are copied into a new
        ' two-vertex polyline first. The IPointCollection view of that polyline is what lets
        ' AddPoint append them in order.
        Dim pSeg As New ESRI.ArcGIS.Geometry.Polyline
        Dim pc As ESRI.ArcGIS.Geometry.IPointCollection = pSeg
        pc.AddPoint(pLine.FromPoint)
        pc.AddPoint(pLine.ToPoint)
        ' The 0 places the section at the start of the segment. newProfile sets
        ' WindowInterop.MeasuredLength to 0 outside animation, so a call made after that passes a
        ' length of 0.
        Return App.SurfaceLayerHelpers.CrossSectionAt(pSeg, 0, App.WindowInterop.MeasuredLength)
    End Function

End Class
