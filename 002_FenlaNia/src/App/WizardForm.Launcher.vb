Imports System.Reflection
Imports FenlaNia

Namespace Global.App
Partial Friend Class WizardForm

    ''' <summary>
    ''' One wizard of the launcher: its category, its name, the dialog class that runs it and the
    ''' mode key that dialog is created with. The key is written as "=text" (that text), "#id" (the
    ''' hidden text StringTable.sw(id)), "@Name" (the program's constant of that name) or empty (the
    ''' dialog takes no key).
    ''' </summary>
    Private Class WizardEntry
        ''' <summary>
        ''' Must equal a CategoryNames entry exactly, because switchToCategory compares it with the
        ''' clicked button's Text, which comes from that array.
        ''' </summary>
        Public Category As String
        Public Name As String
        ''' <summary>
        ''' The class name without a namespace: openWizard prefixes "FenlaNia." to find it in this
        ''' assembly. addToDataGrid also builds the help page name from it (DialogClass &amp;
        ''' ".htm").
        ''' </summary>
        Public DialogClass As String
        Public Key As String
        Public Sub New(ByVal category As String, ByVal name As String, ByVal dialogClass As String, ByVal key As String)
            Me.Category = category
            Me.Name = name
            Me.DialogClass = dialogClass
            Me.Key = key
        End Sub
    End Class

    ''' <summary>
    ''' Order matters: category button i gets CategoryNames(i) as its text and i + 1 as its Tag, and
    ''' addToDataGrid picks categories by index here. No entry uses index 8 or 9, so Miscellaneous
    ''' and Linear Referencing open as empty lists.
    ''' </summary>
    Private Shared ReadOnly CategoryNames() As String = {"Basic Operations", "Geoprocessing", "Surface", "Points",
        "Convert", "Polygons", "Polylines", "3D Characteristics", "Miscellaneous", "Linear Referencing"}

    ''' <summary>
    ''' Filled once by addToDataGrid. switchToCategory shows a filtered view of it, and each grid
    ''' row's Tag points back to its entry.
    ''' </summary>
    Private ReadOnly wizards As New List(Of WizardEntry)
    ''' <summary>
    ''' Same order as CategoryNames. Button i carries Tag i + 1, so the 1-based index that
    ''' activateButton and activeIndex use maps back to the array as index - 1.
    ''' </summary>
    Private categoryButtons() As Button

    ''' <summary>The right column (category buttons over the wizard list, Go and the help buttons)
    ''' and, on the left, the help browser.</summary>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        RequestButton = New Button() : LogButton = New Button() : AboutButton = New Button()
        RegisterButton = New Button() : SettingsButton = New Button() : ExpandButton = New Button()
        GoButton = New Button()
        HelpBrowser = New WebBrowser()
        LogoPictureBox = New PictureBox()
        WizardsPanel = New Panel()
        HelpPanel = New Panel()
        GoGroup = New GroupBox()
        HelpGroup = New GroupBox()
        WizardsGrid = New DataGridView()
        ImageColumn = New DataGridViewImageColumn()
        WizNameColumn = New DataGridViewTextBoxColumn()
        WizRunColumn = New DataGridViewImageColumn()
        BasicButton = New Button() : GeoprocButton = New Button() : SurfaceButton = New Button()
        PointsButton = New Button() : ConvertButton = New Button() : PolygonsButton = New Button()
        PolylinesButton = New Button() : Chars3DButton = New Button() : MiscButton = New Button()
        LinrefButton = New Button()
        categoryButtons = New Button() {BasicButton, GeoprocButton, SurfaceButton, PointsButton, ConvertButton,
            PolygonsButton, PolylinesButton, Chars3DButton, MiscButton, LinrefButton}
        SuspendLayout()

        ' The wizard list
        ImageColumn.Width = 24
        ImageColumn.HeaderText = String.Empty
        WizNameColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        WizNameColumn.HeaderText = "Wizard"
        WizNameColumn.ReadOnly = True
        WizRunColumn.Width = 24
        WizRunColumn.HeaderText = String.Empty
        WizardsGrid.Columns.AddRange(New DataGridViewColumn() {ImageColumn, WizNameColumn, WizRunColumn})
        WizardsGrid.AllowUserToAddRows = False
        WizardsGrid.AllowUserToDeleteRows = False
        WizardsGrid.AllowUserToResizeRows = False
        WizardsGrid.RowHeadersVisible = False
        WizardsGrid.ColumnHeadersVisible = False
        WizardsGrid.MultiSelect = False
        WizardsGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        WizardsGrid.BackgroundColor = SystemColors.Window
        WizardsGrid.BorderStyle = BorderStyle.None
        WizardsGrid.Dock = DockStyle.Fill

        ' Category buttons, one above the other; activateButton docks them around the list
        For i As Integer = 0 To categoryButtons.Length - 1
            Dim b As Button = categoryButtons(i)
            b.Text = CategoryNames(i)
            b.Tag = i + 1
            b.Height = 22
            b.FlatStyle = FlatStyle.Flat
            b.TextAlign = ContentAlignment.MiddleLeft
            b.BackgroundImageLayout = ImageLayout.Stretch
            b.BackgroundImage = big3
            b.Dock = DockStyle.Top
        Next
        WizardsPanel.Dock = DockStyle.Fill
        WizardsPanel.Controls.Add(WizardsGrid)
        For i As Integer = categoryButtons.Length - 1 To 0 Step -1
            WizardsPanel.Controls.Add(categoryButtons(i))
        Next

        ' Go
        GoButton.Text = "Go"
        GoButton.Dock = DockStyle.Fill
        GoGroup.Height = 48
        GoGroup.Dock = DockStyle.Bottom
        GoGroup.Controls.Add(GoButton)

        ' About, Register, Request, Log, Settings and the left panel's button
        Dim helpButtons() As Button = {AboutButton, RegisterButton, RequestButton, LogButton, SettingsButton}
        AboutButton.Text = "About"
        LogButton.Text = "Log"
        SettingsButton.Text = "Settings"
        HelpGroup.Height = 112
        HelpGroup.Dock = DockStyle.Bottom
        For i As Integer = 0 To helpButtons.Length - 1
            helpButtons(i).SetBounds(8 + (i Mod 2) * 98, 16 + (i \ 2) * 30, 94, 26)
            HelpGroup.Controls.Add(helpButtons(i))
        Next
        ExpandButton.SetBounds(106 + 62, 16 + 2 * 30, 26, 26)
        HelpGroup.Controls.Add(ExpandButton)

        LogoPictureBox.Height = 48
        LogoPictureBox.Dock = DockStyle.Top
        LogoPictureBox.SizeMode = PictureBoxSizeMode.CenterImage
        LogoPictureBox.Image = ImageResources.ets2

        ' Right column and left help panel
        Dim rightColumn As New Panel()
        rightColumn.Width = 215
        rightColumn.Dock = DockStyle.Right
        rightColumn.Controls.Add(WizardsPanel)
        rightColumn.Controls.Add(GoGroup)
        rightColumn.Controls.Add(HelpGroup)
        rightColumn.Controls.Add(LogoPictureBox)
        HelpBrowser.Dock = DockStyle.Fill
        HelpPanel.Dock = DockStyle.Fill
        HelpPanel.Controls.Add(HelpBrowser)
        Controls.Add(HelpPanel)
        Controls.Add(rightColumn)

        Text = "Wizards"
        StartPosition = FormStartPosition.Manual
        MinimumSize = New Size(215, 450)
        ClientSize = New Size(640, 520)
        ResumeLayout(False)
    End Sub

    ''' <summary>The wizards of the jobs' dialogs, by category, and their help pages (tbFiles).</summary>
    Private Sub addToDataGrid()
        ' Each call both lists the wizard and registers its help page under the wizard's name.
        ' Wizards sharing a dialog share a page: Constant Raster and Random Raster both point to
        ' frmETG_ConstantRandom.htm.
        Dim add = Sub(category As String, name As String, dialogClass As String, key As String)
                      wizards.Add(New WizardEntry(category, name, dialogClass, key))
                      tbFiles(name) = dialogClass & ".htm"
                  End Sub
        ' c is CategoryNames itself, so c(0) is "Basic Operations" and c(7) is "3D
        ' Characteristics".
        Dim c() As String = CategoryNames
        ' "=GC" reaches the dialog's one-argument constructor as the literal text "GC".
        add(c(0), "Constant Raster", "frmETG_ConstantRandom", "=GC")
        add(c(0), "Random Raster", "frmETG_ConstantRandom", "=GR")
        ' An empty key makes openWizard use the dialog's parameterless constructor.
        add(c(0), "Change Raster Type", "frmETG_ChangeRasterType", "")
        add(c(0), "Replace NoData", "frmETG_ReplaceNoData", "")
        add(c(0), "Raster Calculator", "frmETG_RasterCalc", "")
        add(c(1), "Clip Raster with Envelope", "frmETG_ClipRasterEnvelope", "")
        add(c(1), "Clip Raster with Polygons", "frmETG_ClipEraseRaster", "=Clip")
        add(c(1), "Erase Raster with Polygons", "frmETG_ClipEraseRaster", "=Erase")
        ' ModeKey looks for a static field named conETG_Smooth in any type of this assembly and
        ' passes its value. If none exists, the wizard is reported as not in this build.
        add(c(1), "Smooth Raster", "frmETG_Smooth", "@conETG_Smooth")
        add(c(1), "Clean Boundaries", "frmETG_Smooth", "@conETG_Generalize")
        add(c(1), "Zonal Statistics", "frmZonalStatistics", "")
        add(c(2), "Raster Slope", "frmETG_SlopeAspectHill", "=TOPO_SLOPE")
        add(c(2), "Raster Aspect", "frmETG_SlopeAspectHill", "=TOPO_ASPECT")
        add(c(2), "Raster Hillshade", "frmETG_SlopeAspectHill", "=TOPO_HILL")
        add(c(2), "Raster Cut/Fill", "frmETG_RasterVolumePg", "")
        add(c(2), "Raster Volume", "frmETG_RasterVolume", "")
        add(c(2), "Viewshed", "frmETG_Viewshed", "")
        ' frmInterpolateContours serves two categories; its key ("TIN" here, "linpt3d" under
        ' Polylines) tells the two uses apart.
        add(c(2), "Contours from TIN", "frmInterpolateContours", "=TIN")
        add(c(2), "Build TIN", "frmBuildTINWizard", "")
        add(c(2), "Analyze TIN", "frmAnalizeTINWizard", "")
        ' A "#" key passes StringTable.sw(33904), which sw builds as "[33904]".
        add(c(2), "Slope from TIN", "frmTINSlopeAspect", "#33904")
        add(c(2), "Aspect from TIN", "frmTINSlopeAspect", "#108640")
        add(c(2), "TIN Volume", "frmTinVolume", "")
        add(c(2), "Visibility", "frmETS_Visibility", "")
        add(c(3), "IDW", "frmETG_IDW", "")
        add(c(3), "Density", "frmETG_Density", "")
        add(c(3), "Euclidean Distance", "frmETG_RasterDistance", "#109115")
        add(c(3), "Euclidean Direction", "frmETG_RasterDistance", "#109012")
        add(c(3), "Voronoi", "frmETG_RasterDistance", "#109035")
        add(c(3), "Cost Distance from Sources", "frmETG_CostDistanceWSource", "@ET_TagCostDistanceSource")
        add(c(3), "Cost Allocation from Sources", "frmETG_CostDistanceWSource", "@ET_TagCostAllocationSource")
        add(c(3), "Weighted Voronoi", "frmETG_CostDistanceWSource", "@ET_TagWeightedVoronoiDiagram")
        add(c(3), "Cost Distance from Raster", "frmETG_CostDistanceWRaster", "=ET_CostDistanceSurface")
        add(c(3), "Cost Allocation from Raster", "frmETG_CostDistanceWRaster", "=ET_ApportionCostSurface")
        add(c(4), "Features to Raster", "frmETG_FeaturesToRaster", "")
        add(c(4), "Contours to Raster", "frmETG_ContoursToRaster", "")
        add(c(4), "Features to 3D", "frmFeaturesTo3D", "")
        add(c(4), "Esri TIN to PolygonZ", "frmESRITINToPolygonZWizard", "")
        add(c(4), "Esri TIN to Raster", "frmETG_EsriTINToRaster", "")
        add(c(4), "Multipatch to Polygon", "frmMultipatchToFromPolygon", "=mptpol")
        add(c(4), "Polygon to Multipatch", "frmMultipatchToFromPolygon", "=tinpatch")
        add(c(5), "Volume of Polygons", "frmETS_VolumeForPolygons", "#108836")
        add(c(5), "Cut/Fill of Polygons", "frmETS_VolumeForPolygons", "#108884")
        add(c(6), "Clean Contour Gaps", "frmCleanContoursWizard", "")
        add(c(6), "Clean PolylineZ Spikes", "frmCleanSpikes", "")
        add(c(6), "Split PolylineZ by Slope", "frmETS_PolylineZSlope", "")
        add(c(6), "Interpolate Contours", "frmInterpolateContours", "=linpt3d")
        add(c(7), "PolylineZ Characteristics", "frmZCharsWizard", "")
        add(c(7), "Polygon 3D Characteristics", "frmMultipatchToFromPolygon", "=tinpatchchrs")
        add(c(7), "TIN Edges", "frmTIN2EdgesNodes", "#108372")
        add(c(7), "TIN Nodes", "frmTIN2EdgesNodes", "#108408")
        add(c(7), "TIN Peaks and Sinks", "frmTIN2EdgesNodes", "#108788")
        add(c(7), "Offset Zs", "frmMultiplyOffsetZs", "#109602")
        add(c(7), "Multiply Zs", "frmMultiplyOffsetZs", "#109615")
    End Sub

    ''' <summary>Shows button index (1 to 10) as the open category: it and the buttons above it
    ''' stand over the wizard list, the rest under it.</summary>
    Private Sub activateButton(ByVal index As Integer)
        ' For example, index 3 (Surface) docks Basic Operations, Geoprocessing and Surface at the
        ' top and Points through Linear Referencing at the bottom. Only Surface gets big1.
        For i As Integer = 0 To categoryButtons.Length - 1
            Dim b As Button = categoryButtons(i)
            b.Dock = If(i < index, DockStyle.Top, DockStyle.Bottom)
            b.BackgroundImage = If(i = index - 1, big1, big3)
        Next
        ' Docking follows the reverse order of the controls, so the buttons are re-added in order.
        WizardsPanel.SuspendLayout()
        ' SendToBack puts a control at the back of the z-order, and the back docks first. Sending
        ' index - 1 down to 0 leaves button 0 backmost, so it takes the top edge with the others
        ' under it in order.
        For i As Integer = index - 1 To 0 Step -1
            categoryButtons(i).SendToBack()
        Next
        ' These are sent after the top group, so they dock first among the bottom edge. The last
        ' button ends backmost and sits at the very bottom, with the chosen category's successor
        ' just under the list.
        For i As Integer = index To categoryButtons.Length - 1
            categoryButtons(i).SendToBack()
        Next
        ' A Fill control must dock last to take only the space left between the two button stacks,
        ' so the grid goes to the front.
        WizardsGrid.BringToFront()
        WizardsPanel.ResumeLayout()
    End Sub

    ''' <summary>Fills the wizard list with the wizards of the category.</summary>
    Private Sub switchToCategory(ByVal category As String)
        ' Rows are rebuilt on every category switch, so a row's Tag is the only link back to its
        ' WizardEntry.
        WizardsGrid.Rows.Clear()
        Dim blank As Image = ImageResources.Ok16
        Dim run As Image = ImageResources.imgMoveNext
        For Each w As WizardEntry In wizards
            If w.Category <> category Then Continue For
            ' Rows.Add returns the new row's index, used to tag that same row.
            Dim r As Integer = WizardsGrid.Rows.Add(blank, w.Name, run)
            WizardsGrid.Rows(r).Tag = w
        Next
        Text = "Wizards - " & category
    End Sub

    ''' <summary>The mode key of a wizard as its dialog expects it; Nothing when the key names a
    ''' constant that is not in this build.</summary>
    Private Shared Function ModeKey(ByVal key As String) As String
        ' "=GC" gives "GC", "#33904" gives sw(33904), and "@conETG_Smooth" gives that field's
        ' value. Any key without one of these prefixes (in practice the empty key) gives
        ' String.Empty.
        If key.StartsWith("=") Then Return key.Substring(1)
        If key.StartsWith("#") Then Return StringTable.sw(CInt(key.Substring(1)))
        If key.StartsWith("@") Then
            ' Types are searched in GetTypes order and the first match wins. Public and non-public
            ' static fields both count, and a Const is found too because it is a static literal
            ' field.
            For Each t As Type In GetType(WizardForm).Assembly.GetTypes()
                Dim f As FieldInfo = t.GetField(key.Substring(1), BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static)
                If f IsNot Nothing Then Return CStr(f.GetValue(Nothing))
            Next
            ' Nothing rather than empty, so openWizard can tell a missing constant apart from a
            ' dialog that takes no key.
            Return Nothing
        End If
        Return String.Empty
    End Function

    ''' <summary>Opens the wizard of a row: its dialog, created with its mode key. The dialog is
    ''' found by its class name, so a dialog that is not in this build is reported instead.</summary>
    Private Sub openWizard(ByVal row As DataGridViewRow)
        ' currentRow can give Nothing when the grid is empty or has no current row.
        If row Is Nothing Then Return
        Dim w As WizardEntry = TryCast(row.Tag, WizardEntry)
        If w Is Nothing Then Return
        ' Searched in this assembly only; Assembly.GetType returns Nothing when the class is
        ' absent, and that case shares the message below with a missing constant.
        Dim dialogType As Type = GetType(WizardForm).Assembly.GetType("FenlaNia." & w.DialogClass)
        Dim key As String = ModeKey(w.Key)
        If dialogType Is Nothing OrElse key Is Nothing Then
            MsgBox(w.Name & ": " & w.DialogClass & " is not in this build.", MsgBoxStyle.Information, Text)
            Return
        End If
        Dim dialog As Form
        ' The raw key is tested, not the resolved one. A key of "=" therefore still calls the
        ' one-argument constructor, with an empty string.
        If w.Key = String.Empty Then
            ' Activator matches constructors by argument count and type, so the dialog needs a
            ' public constructor of the matching shape.
            dialog = CType(Activator.CreateInstance(dialogType), Form)
        Else
            dialog = CType(Activator.CreateInstance(dialogType, New Object() {key}), Form)
        End If
        ' A dialog may dispose itself while it is being constructed, and Show on a disposed form
        ' throws. Show is modeless, so several wizards can be open at once.
        If Not dialog.IsDisposed Then dialog.Show()
    End Sub

    ''' <summary>
    ''' A selected row wins; otherwise the grid's current cell row is used, which can remain set
    ''' after ClearSelection.
    ''' </summary>
    Private Function currentRow() As DataGridViewRow
        If WizardsGrid.SelectedRows.Count > 0 Then Return WizardsGrid.SelectedRows(0)
        Return WizardsGrid.CurrentRow
    End Function

    ''' <summary>
    ''' Clears the selection the grid made while filling, so no wizard looks chosen when the window
    ''' opens.
    ''' </summary>
    Private Sub WizardForm_Shown(ByVal sender As Object, ByVal e As EventArgs)
        WizardsGrid.ClearSelection()
    End Sub

    Private Sub CategoryButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim b As Button = CType(sender, Button)
        ' Tag is the 1-based position, stored for the mouse handlers that decide which button
        ' keeps big1.
        activeIndex = CInt(b.Tag)
        activeCategory = b.Text
        ' The buttons are rearranged before the list is refilled; both read the index and text
        ' stored just above.
        activateButton(activeIndex)
        switchToCategory(activeCategory)
        WizardsGrid.ClearSelection()
    End Sub

    Private Sub CategoryButton_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
        Dim b As Button = CType(sender, Button)
        ' The open category keeps big1 while hovered; other buttons show big2.
        If CInt(b.Tag) <> activeIndex Then b.BackgroundImage = big2
    End Sub

    Private Sub CategoryButton_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
        Dim b As Button = CType(sender, Button)
        ' Restores big1 or big3 according to whether this button is the open category.
        b.BackgroundImage = If(CInt(b.Tag) = activeIndex, big1, big3)
    End Sub

    Private Sub WizardsGrid_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        ' Enter opens the wizard of currentRow, just as Go does.
        If e.KeyCode = Keys.Enter Then
            e.Handled = True
            openWizard(currentRow())
        End If
    End Sub

    Private Sub WizardsGrid_CellBeginEdit(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs)
        ' Every cell edit is refused, including in the two image columns, which
        ' WizNameColumn.ReadOnly does not cover.
        e.Cancel = True
    End Sub

    ''' <summary>The row under the mouse is the one initLab names; its name is shown as a tip.</summary>
    Private Sub WizardsGrid_CellMouseEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        ' A RowIndex of -1 is the header row.
        If e.RowIndex < 0 Then Return
        initLab = e.RowIndex
        ' The hand cursor appears only over the run column, the one column where a single click
        ' opens a wizard (CellMouseClick).
        WizardsGrid.Cursor = If(e.ColumnIndex = WizRunColumn.Index, Cursors.Hand, Cursors.Default)
    End Sub

    Private Sub WizardsGrid_CellMouseLeave(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        ' -1 means no row is under the mouse.
        initLab = -1
        WizardsGrid.Cursor = Cursors.Default
    End Sub

    Private Sub WizardsGrid_CellMouseDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs)
        ' A double-click opens a wizard from any cell; a single click opens one only in the run
        ' column.
        If e.RowIndex >= 0 Then openWizard(WizardsGrid.Rows(e.RowIndex))
    End Sub

    Private Sub WizardsGrid_CellMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs)
        If e.RowIndex >= 0 AndAlso e.ColumnIndex = WizRunColumn.Index Then openWizard(WizardsGrid.Rows(e.RowIndex))
    End Sub

    ''' <summary>The help browser shows the help page of the wizard entered.</summary>
    Private Sub WizardsGrid_CellEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        ' Help pages load only while the left panel is open. The address is baseService followed
        ' by the registered file, for example frmETG_IDW.htm for IDW.
        If e.RowIndex < 0 OrElse Not expandLeft Then Return
        Dim w As WizardEntry = TryCast(WizardsGrid.Rows(e.RowIndex).Tag, WizardEntry)
        If w IsNot Nothing AndAlso tbFiles.ContainsKey(w.Name) Then HelpBrowser.Navigate("file:///" & baseService & tbFiles(w.Name))
    End Sub

    Private Sub GoButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        openWizard(currentRow())
    End Sub

    Private Sub AboutButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Each button builds a new command object for every click and runs its OnClick.
        Dim cmd As New ETSAbout()
        cmd.OnClick()
    End Sub

    Private Sub RegisterButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim cmd As New ETSRegister()
        cmd.OnClick()
    End Sub

    Private Sub RequestButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim cmd As New ETSRequest()
        cmd.OnClick()
    End Sub

    Private Sub LogButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim cmd As New ETSLog()
        cmd.OnClick()
    End Sub

    Private Sub SettingsButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim cmd As New ETSSettings()
        cmd.OnClick()
    End Sub

    ''' <summary>Opens or closes the help panel on the left.</summary>
    Private Sub ExpandButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Expanding lifts MaximumSize first, because the 215-wide limit set on collapse would
        ' otherwise clamp the new Width. The width is the saved wizWidth but at least 430: a saved
        ' 300 opens at 430.
        expandLeft = Not expandLeft
        If expandLeft Then
            MaximumSize = Size.Empty
            MinimumSize = New Size(215, 450)
            Width = Math.Max(AppConfig.Settings.wizWidth, 430)
            ExpandButton.Image = ImageResources.arrows_close
        Else
            ' The width is saved before shrinking, so the next expand returns to it. A window
            ' collapsed while narrow stores 215, which the next expand raises to 430.
            AppConfig.Settings.wizWidth = Width
            MaximumSize = New Size(215, 1500)
            MinimumSize = New Size(215, 450)
            Width = 215
            ExpandButton.Image = ImageResources.arrows_open
        End If
    End Sub

End Class
End Namespace
