' Edits one profile's display options: the list of graph definitions, the label symbology, the
' buffer, the surface, stacking and the graph type. The constructor finds the profile and its
' symbology by ProfileName in pPlugin.cControl and copies each definition into defList, which the
' grid edits in place. The graph type string decides which grid columns are visible, both when the
' form opens and on every GraphTypeCombo change. Cell edits go through ColorPicker or a floating
' SelectListBox, and pGraphicDef and symbolCol carry the target from CellEditStarting to the list
' box's Click. Apply writes the controls back into the symbology and profile, rebuilds the point
' list and then calls pPlugin.updateProfileSymbol.
Imports App

Public Class frmETS_PointPointOptions
    Dim pPlugin As frmETS_Profile
    Dim ProfileName As String
    Dim pProfileSym As ZalsaZo.profileSymbology
    ''' <summary>
    ''' Working list of definitions shown in DefinitionListView. Reordering, colour edits and
    ''' list-box picks all change this list, and the stored profile only sees them when
    ''' updatePointSymbol copies it back.
    ''' </summary>
    Dim defList As New List(Of ZalsaZo.graphDefinition)
    ''' <summary>
    ''' Definition whose cell opened SelectListBox. CellEditStarting sets it and cellLabel_select
    ''' writes the picked value into it.
    ''' </summary>
    Dim pGraphicDef As ZalsaZo.graphDefinition
    ''' <summary>
    ''' Column index of the cell that opened SelectListBox. cellLabel_select compares it with the
    ''' Symbol, LineType and Size column indices to pick which property to set.
    ''' </summary>
    Private symbolCol As Integer
    ''' <summary>
    ''' Current graph type string. It is read from the profile, replaced by GraphTypeCombo's text in
    ''' changeGraphType, and stored back into the profile's Type on Apply.
    ''' </summary>
    Dim objType As String

    ''' <summary>
    ''' If any step throws, the exception is logged and the form keeps whatever the earlier steps
    ''' had already filled in.
    ''' </summary>
    Public Sub New(ByRef mainForm As frmETS_Profile, ByVal profName As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        pPlugin = mainForm
        Try
            ProfileName = profName
            ' The symbology object is kept in pProfileSym. initPointProperties reads its label
            ' settings and updatePointSymbol writes them back into it.
            pProfileSym = pPlugin.cControl.ColSymbology.Item(ProfileName)
            Dim pProfile As ZalsaZo.pPoint = pPlugin.cControl.ColProfiles.Item(ProfileName)
            objType = pProfile.Type
            'get a copy of the points in the profile
            Dim pDef As ZalsaZo.graphDefinition
            For Each pDef In pProfile.definitionList
                ' defList receives clones rather than the profile's own entries. Only
                ' updatePointSymbol writes back, by clearing the profile's list and adding clones
                ' of defList.
                defList.Add(pDef.Clone)
            Next
            'get the buffer
            BufferBox.Text = pProfile.Buffer.ToString
            'determine the type to adjust the visuals
            Select Case objType
                ' Each graph type shows only some columns: a width of 0 with minimum and maximum
                ' also 0 hides a column. A type matching none of the three leaves the designer
                ' widths and StackedCheck as they are.
                Case StringTable.readString(41281)
                    DataPointsGroup.Text = StringTable.readString(54515)
                    SymbolColumn.MinimumWidth = 60
                    SymbolColumn.MaximumWidth = 60
                    SymbolColumn.Width = 60
                    LineTypeColumn.MinimumWidth = 0
                    LineTypeColumn.MaximumWidth = 0
                    LineTypeColumn.Width = 0
                    LineColorColumn.MinimumWidth = 35
                    LineColorColumn.MaximumWidth = 35
                    LineColorColumn.Width = 35
                    StackedCheck.Visible = False
                    StackedCheck.Checked = False
                Case StringTable.readString(41292)
                    DataPointsGroup.Text = StringTable.readString(62591)
                    SymbolColumn.MinimumWidth = 0
                    SymbolColumn.MaximumWidth = 0
                    SymbolColumn.Width = 0
                    LineTypeColumn.MinimumWidth = 50
                    LineTypeColumn.MaximumWidth = 50
                    LineTypeColumn.Width = 50
                    LineColorColumn.MinimumWidth = 0
                    LineColorColumn.MaximumWidth = 0
                    LineColorColumn.Width = 0
                    StackedCheck.Visible = True
                    StackedCheck.Checked = pProfile.bStacked
                Case StringTable.readString(41301)
                    DataPointsGroup.Text = StringTable.readString(62630)
                    SymbolColumn.MinimumWidth = 0
                    SymbolColumn.MaximumWidth = 0
                    SymbolColumn.Width = 0
                    LineTypeColumn.MinimumWidth = 0
                    LineTypeColumn.MaximumWidth = 0
                    LineTypeColumn.Width = 0
                    LineColorColumn.MinimumWidth = 35
                    LineColorColumn.MaximumWidth = 35
                    LineColorColumn.Width = 35
                    StackedCheck.Visible = True
                    StackedCheck.Checked = pProfile.bStacked
            End Select
            ' Only layers whose pType equals the string read for id 41447 are offered as surfaces.
            For Each pClass As ZalsaZo.layerDef In pPlugin.cControl.colNames
                If pClass.pType = StringTable.readString(41447) Then
                    SurfaceCombo.Items.Add(pClass.pName)
                End If
            Next
            ' The stored surface goes into SurfaceCombo.Text. updatePointSymbol compares this text
            ' with the profile's Surface to decide whether heights must be recomputed.
            SurfaceCombo.Text = pProfile.Surface
            'add the properties to the select box
            initPointProperties(pProfileSym)
            ' Setting the text runs changeGraphType after everything above is filled. That stamps
            ' the type and a new image on each definition and replaces the column widths set
            ' earlier with changeGraphType's own.
            GraphTypeCombo.Text = pProfile.Type

        Catch ex As Exception
            Dim outstring As String = StringTable.readString(28451) & ex.Message & SpatialFunctions.ET_GetVerString()
            Dim sourcestring As String = Me.Name & StringTable.readString(62777)
            LogFile.ET_WriteLogEntry(outstring, sourcestring, False)
        End Try
    End Sub
    ''' <summary>
    ''' Copies the label settings of the given symbology into the controls, binds defList to the
    ''' grid through setDefList, and reloads the three graph type choices.
    ''' </summary>
    Public Sub initPointProperties(ByRef pProfileSym As ZalsaZo.profileSymbology)
        Try
            LayerNameBox.Text = pProfileSym.Name
            setDefList(defList)
            LabelFontButton.Font = pProfileSym.symbol.labelFont
            LabelFontButton.ForeColor = pProfileSym.symbol.labelColor
            LabelBackCheck.Checked = pProfileSym.symbol.labelBackDisplay
            LabelBackButton.BackColor = pProfileSym.symbol.labelBackground
            LabelLineButton.BackColor = pProfileSym.symbol.labelBorder
            ' Any nonzero labelVisible checks the box, and updatePointSymbol writes back only 8 or
            ' 0. A stored 3 therefore becomes 8 after Apply.
            LabelsCheck.Checked = (pProfileSym.symbol.labelVisible <> 0)
            If (pProfileSym.symbol.labelFromName = True) Then
                NameOption.Checked = True
            Else : CategoryOption.Checked = True
            End If
            ' Positions 1 to 9 map to PositionOption1 to PositionOption9. A value outside that
            ' range leaves the radio buttons as the designer set them.
            Select Case pProfileSym.symbol.labelPosition
                Case 1
                    PositionOption1.Checked = True
                Case 2
                    PositionOption2.Checked = True
                Case 3
                    PositionOption3.Checked = True
                Case 4
                    PositionOption4.Checked = True
                Case 5
                    PositionOption5.Checked = True
                Case 6
                    PositionOption6.Checked = True
                Case 7
                    PositionOption7.Checked = True
                Case 8
                    PositionOption8.Checked = True
                Case 9
                    PositionOption9.Checked = True
            End Select
            ' Items are cleared first, so calling this again does not duplicate the three graph
            ' types.
            GraphTypeCombo.Items.Clear()
            Dim i As Integer = GraphTypeCombo.Items.Add(StringTable.readString(41281))
            i = GraphTypeCombo.Items.Add(StringTable.readString(41292))
            i = GraphTypeCombo.Items.Add(StringTable.readString(41301))
        Catch ex As Exception
            Dim outstring As String = StringTable.readString(28451) & ex.Message & SpatialFunctions.ET_GetVerString()
            Dim sourcestring As String = Me.Name & StringTable.readString(62550)
            LogFile.ET_WriteLogEntry(outstring, sourcestring, False)
        End Try
    End Sub
    ''' <summary>
    ''' The font dialog starts from the button's current font and colour. The button itself holds
    ''' the chosen font until updatePointSymbol reads it, and Cancel leaves it unchanged.
    ''' </summary>
    Private Sub showFontDialog(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelFontButton.Click
        Try
            'try to load the font
            FontPicker.Font = LabelFontButton.Font
            FontPicker.Color = LabelFontButton.ForeColor
            Dim result As DialogResult = FontPicker.ShowDialog()
            If (result = Windows.Forms.DialogResult.Cancel) Then

            Else
                LabelFontButton.Font = FontPicker.Font
                LabelFontButton.ForeColor = FontPicker.Color
            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The chosen background goes to both buttons, so LabelFontButton previews the text colour on
    ''' that background. updatePointSymbol reads only LabelBackButton.BackColor.
    ''' </summary>
    Private Sub showBackColorDialog(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelBackButton.Click
        Try
            ColorPicker.Color = LabelBackButton.BackColor
            Dim result As DialogResult = ColorPicker.ShowDialog
            If (result = Windows.Forms.DialogResult.Cancel) Then

            Else
                LabelBackButton.BackColor = ColorPicker.Color
                LabelFontButton.BackColor = ColorPicker.Color
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The border colour is kept only as LabelLineButton's BackColor until Apply.
    ''' </summary>
    Private Sub showBorderColorDialog(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelLineButton.Click
        Try
            ColorPicker.Color = LabelLineButton.BackColor
            Dim result As DialogResult = ColorPicker.ShowDialog
            If (result = Windows.Forms.DialogResult.Cancel) Then

            Else
                LabelLineButton.BackColor = ColorPicker.Color
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Fires on every text change and pick, including the text set in the constructor. Every definition gets
    ''' the new type and a rebuilt preview image, so the Symbol column matches the graph type.
    ''' </summary>
    Private Sub changeGraphType(ByVal sender As Object, ByVal e As EventArgs) Handles GraphTypeCombo.TextChanged, GraphTypeCombo.SelectedIndexChanged
        ' The profile is fetched only for bStacked. Each type change resets StackedCheck to the
        ' stored value, dropping any unapplied toggle.
        Dim tmpProfile As ZalsaZo.pPoint = pPlugin.cControl.ColProfiles.Item(ProfileName)
        objType = GraphTypeCombo.Text
        'update the stored definitionlist with the proper symbology
        For Each def As ZalsaZo.graphDefinition In defList
            ' pType is assigned before GetImage, so each rebuilt image is made after the type
            ' change.
            def.pType = objType
            Dim pImage As Bitmap = def.GetImage()
            def.pImage = pImage
        Next
        ' Unlike the constructor, the visible Symbol and LineType columns here can be resized
        ' between 40 and 60 pixels.
        Select Case objType
            Case StringTable.readString(41281)
                DataPointsGroup.Text = StringTable.readString(54515)
                SymbolColumn.MinimumWidth = 40
                SymbolColumn.MaximumWidth = 60
                SymbolColumn.Width = 50
                LineTypeColumn.MinimumWidth = 0
                LineTypeColumn.MaximumWidth = 0
                LineTypeColumn.Width = 0
                LineColorColumn.MinimumWidth = 40
                LineColorColumn.MaximumWidth = 40
                LineColorColumn.Width = 40
                StackedCheck.Visible = False
                StackedCheck.Checked = False
            Case StringTable.readString(41292)
                DataPointsGroup.Text = StringTable.readString(62591)
                SymbolColumn.MinimumWidth = 0
                SymbolColumn.MaximumWidth = 0
                SymbolColumn.Width = 0
                LineTypeColumn.MinimumWidth = 40
                LineTypeColumn.MaximumWidth = 60
                LineTypeColumn.Width = 50
                LineColorColumn.MinimumWidth = 0
                LineColorColumn.MaximumWidth = 0
                LineColorColumn.Width = 0
                StackedCheck.Visible = True
                StackedCheck.Checked = tmpProfile.bStacked
            Case StringTable.readString(41301)
                DataPointsGroup.Text = StringTable.readString(62630)
                SymbolColumn.MinimumWidth = 0
                SymbolColumn.MaximumWidth = 0
                SymbolColumn.Width = 0
                LineTypeColumn.MinimumWidth = 0
                LineTypeColumn.MaximumWidth = 0
                LineTypeColumn.Width = 0
                LineColorColumn.MinimumWidth = 40
                LineColorColumn.MaximumWidth = 40
                LineColorColumn.Width = 40
                StackedCheck.Visible = True
                StackedCheck.Checked = tmpProfile.bStacked
        End Select
        ' Rebinding makes the grid show the new images and the new column layout.
        DefinitionListView.SetObjects(defList)
    End Sub

    ''' <summary>
    ''' updatePointSymbol logs its own failures. The form stays open, so Apply can be pressed again
    ''' after more edits.
    ''' </summary>
    Private Sub applySymbology(ByVal sender As Object, ByVal e As EventArgs) Handles ApplyButton.Click
        Try
            updatePointSymbol()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only closes the form. Changes already applied remain in the profile, and edits made since
    ''' the last Apply are dropped with defList.
    ''' </summary>
    Private Sub closeForm(ByVal sender As Object, ByVal e As EventArgs) Handles CloseButton.Click
        Try
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Order matters: label symbology first, then the profile's definitions, buffer, stacking, type
    ''' and surface, then the point list rebuilt from those values, then the plugin is told to
    ''' redraw. computeDef tells the plugin whether the heights were recomputed.
    ''' </summary>
    Private Sub updatePointSymbol()
        Try
            pProfileSym.symbol.labelFont = LabelFontButton.Font
            pProfileSym.symbol.labelColor = LabelFontButton.ForeColor
            pProfileSym.symbol.labelBackDisplay = LabelBackCheck.Checked
            pProfileSym.symbol.labelBackground = LabelBackButton.BackColor
            pProfileSym.symbol.labelBorder = LabelLineButton.BackColor
            ' Visibility is stored as 8 when shown and 0 when hidden.
            If (LabelsCheck.Checked = True) Then
                pProfileSym.symbol.labelVisible = 8
            Else
                pProfileSym.symbol.labelVisible = 0
            End If
            pProfileSym.symbol.labelFromName = NameOption.Checked
            ' The first checked option wins. If none is checked, the previous labelPosition stays.
            If (PositionOption1.Checked = True) Then
                pProfileSym.symbol.labelPosition = 1
            ElseIf (PositionOption2.Checked = True) Then
                pProfileSym.symbol.labelPosition = 2
            ElseIf (PositionOption3.Checked = True) Then
                pProfileSym.symbol.labelPosition = 3
            ElseIf (PositionOption4.Checked = True) Then
                pProfileSym.symbol.labelPosition = 4
            ElseIf (PositionOption5.Checked = True) Then
                pProfileSym.symbol.labelPosition = 5
            ElseIf (PositionOption6.Checked = True) Then
                pProfileSym.symbol.labelPosition = 6
            ElseIf (PositionOption7.Checked = True) Then
                pProfileSym.symbol.labelPosition = 7
            ElseIf (PositionOption8.Checked = True) Then
                pProfileSym.symbol.labelPosition = 8
            ElseIf (PositionOption9.Checked = True) Then
                pProfileSym.symbol.labelPosition = 9
            End If

            'get the profile
            Dim tmpProfile As ZalsaZo.pPoint = pPlugin.cControl.ColProfiles.Item(ProfileName)

            'fill the object
            tmpProfile.definitionList.Clear()
            ' Clones are added, so later grid edits on this form do not reach the stored profile
            ' until the next Apply.
            For Each pDef As ZalsaZo.graphDefinition In defList
                tmpProfile.definitionList.Add(pDef.Clone)
            Next
            ' Buffer receives BufferBox's text, whose keystrokes checkNumeric filters.
            tmpProfile.Buffer = BufferBox.Text
            tmpProfile.bStacked = StackedCheck.Checked
            tmpProfile.Type = objType
            'if surfaces are changed, get the new data
            Dim computeDef As Boolean = False

            ' computeDef becomes True only when the surface text differs from the stored surface.
            If (tmpProfile.Surface <> SurfaceCombo.Text) Then
                tmpProfile.Surface = SurfaceCombo.Text
                computeDef = True
            End If
            ' The point list is rebuilt on every Apply, whether or not the surface changed, using
            ' the new buffer, type, stacking and definitions.
            Dim tmplist = SurfaceLayerHelpers.ET_fillPointProfile(pPlugin.pPolyline, tmpProfile.Name, tmpProfile.Surface, tmpProfile.NameField, tmpProfile.Buffer, tmpProfile.Type, tmpProfile.elevationType, tmpProfile.bStacked, tmpProfile.definitionList)
            tmpProfile.pointList = tmplist
            If (computeDef = True) Then
                ' Min starts above and max below any expected height, so the first valid point
                ' replaces both. Points where either height equals -1000000000 are skipped.
                ' Example: points (bHeight 10, pHeight 14) and (bHeight 12, pHeight 8) give min 8
                ' and max 14.
                Dim minElev As Double = 999999999.0
                Dim maxElev As Double = -999999999.0
                If (tmplist.Count > 0) Then
                    For Each pSP As ZalsaZo.sPoint In tmplist
                        If ((pSP.pHeight <> -1000000000.0) And (pSP.bHeight <> -1000000000.0)) Then
                            Dim cMin As Double = Math.Min(pSP.bHeight, pSP.pHeight)
                            Dim cMax As Double = Math.Max(pSP.bHeight, pSP.pHeight)
                            If (cMin < minElev) Then minElev = cMin
                            If (cMax > maxElev) Then maxElev = cMax

                        End If
                    Next
                    ' If every point was skipped, the start values remain and both heights are
                    ' stored as -1000000000, the same as when the list is empty.
                    If (minElev <> 999999999.0) Then
                        tmpProfile.MinHeight = minElev
                    Else
                        tmpProfile.MinHeight = -1000000000.0
                    End If
                    If (maxElev <> -999999999.0) Then
                        tmpProfile.MaxHeight = maxElev
                    Else : tmpProfile.MaxHeight = -1000000000.0
                    End If
                Else ' no result, reset to defaults
                    tmpProfile.MinHeight = -1000000000.0
                    tmpProfile.MaxHeight = -1000000000.0
                End If
            End If
            pPlugin.updateProfileSymbol(Me.ProfileName, computeDef)
        Catch ex As Exception
            Dim outstring As String = StringTable.readString(28451) & ex.Message & SpatialFunctions.ET_GetVerString()
            Dim sourcestring As String = Me.Name & StringTable.readString(54457)
            LogFile.ET_WriteLogEntry(outstring, sourcestring, False)
        End Try
    End Sub


    ''' <summary>
    ''' Only drops between rows are accepted, so rows can be reordered but not dropped onto each
    ''' other or onto empty space. The parameter shadows the field, but the constructor path passes
    ''' the field itself.
    ''' </summary>
    Private Sub setDefList(ByRef defList As List(Of ZalsaZo.graphDefinition))
        Try

            'set the objectlistview
            Dim sDrop As New BrightIdeasSoftware.SimpleDropSink()
            sDrop.CanDropBetween = True
            sDrop.CanDropOnItem = False
            sDrop.CanDropOnBackground = False
            DefinitionListView.DropSink = sDrop
            DefinitionListView.DragSource = New BrightIdeasSoftware.SimpleDragSource()
            DefinitionListView.SmallImageList = SymbolImages
            DefinitionListView.ModelFilter = New ZalsaZo.pointFilter
            DefinitionListView.SetObjects(defList)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Any cell click hides the floating list and discards a pending choice.
    ''' </summary>
    Private Sub clearCombo(ByVal sender As Object, ByVal e As EventArgs) Handles DefinitionListView.CellClick
        SelectListBox.Visible = False
    End Sub


    ''' <summary>
    ''' A move is allowed only over a row. A target that is not a graphDefinition makes the cast
    ''' throw, which is swallowed and leaves the effect unchanged.
    ''' </summary>
    Private Sub ModelCanDrop(ByVal sender As Object, ByVal e As BrightIdeasSoftware.ModelDropEventArgs) Handles DefinitionListView.ModelCanDrop
        Try
            Dim targetParameter As ZalsaZo.graphDefinition = CType(e.TargetModel, ZalsaZo.graphDefinition)
            If (targetParameter Is Nothing) Then
                e.Effect = DragDropEffects.None
            Else
                e.Effect = DragDropEffects.Move
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Moves only the first dragged item. Moving down, it inserts before removing, because the old
    ''' entry lies before the insert point and its index stays valid. Example: [A,B,C,D], drag A
    ''' below C (target 2): insert at 3 gives [A,B,C,A,D], and RemoveAt(0) gives [B,C,A,D].
    ''' </summary>
    Private Sub ModelDropped(ByVal sender As Object, ByVal e As BrightIdeasSoftware.ModelDropEventArgs) Handles DefinitionListView.ModelDropped
        Try
            If e.TargetModel Is Nothing Then Return

            Dim sourceParameter As ZalsaZo.graphDefinition = CType(e.SourceModels(0), ZalsaZo.graphDefinition)

            Dim index As Integer = defList.IndexOf(sourceParameter)

            Dim newPosition As Integer = e.DropTargetIndex

            If (newPosition <> index) Then

                If (index <= newPosition) Then
                    If (e.DropTargetLocation = BrightIdeasSoftware.DropTargetLocation.AboveItem) Then
                        ' Dropping just above the next row would leave the item where it is, so
                        ' nothing is done.
                        If (newPosition <> (index + 1)) Then
                            defList.Insert(newPosition, sourceParameter)
                            defList.RemoveAt(index)
                        End If
                    ElseIf (e.DropTargetLocation = BrightIdeasSoftware.DropTargetLocation.BelowItem) Then
                        defList.Insert(newPosition + 1, sourceParameter)
                        defList.RemoveAt(index)
                    End If

                Else
                    ' Moving up, it removes first because the target index lies before the old
                    ' entry. Example: D (index 3) above B (target 1): [A,B,C] after removal, then
                    ' Insert(1) gives [A,D,B,C].
                    defList.RemoveAt(index)
                    If (e.DropTargetLocation = BrightIdeasSoftware.DropTargetLocation.BelowItem) Then
                        defList.Insert(newPosition + 1, sourceParameter)
                    Else
                        defList.Insert(newPosition, sourceParameter)
                    End If

                End If
                DefinitionListView.SetObjects(defList)

            End If
        Catch ex As Exception
            Dim outstring As String = StringTable.readString(28451) & ex.Message & SpatialFunctions.ET_GetVerString()
            Dim sourcestring As String = Me.Name & StringTable.readString(62667)
            LogFile.ET_WriteLogEntry(outstring, sourcestring, False)
        End Try
    End Sub

    ''' <summary>
    ''' Every handled column sets e.Cancel, so the grid's built-in editor never opens. Colours use
    ''' ColorPicker, and symbol, line type and size use SelectListBox.
    ''' </summary>
    Private Sub CellEditStarting(ByVal sender As Object, ByVal e As BrightIdeasSoftware.CellEditEventArgs) Handles DefinitionListView.CellEditStarting
        Try
            SelectListBox.Visible = False

            Dim lit As BrightIdeasSoftware.OLVListItem = e.ListViewItem
            If (lit Is Nothing = False) Then
                Dim pDef As ZalsaZo.graphDefinition = lit.RowObject
                If (e.Column.Index = FillColorColumn.Index) Then
                    ' Cancel is set before the dialog, so the built-in editor stays closed even if
                    ' the dialog is cancelled.
                    e.Cancel = True
                    'get the original symbol value
                    ColorPicker.Color = pDef.pColor
                    Dim dialogResult As DialogResult = ColorPicker.ShowDialog()
                    If (dialogResult = Windows.Forms.DialogResult.Cancel) Then
                        Return
                    End If
                    ' The new colour is stored, the preview image rebuilt and the grid rebound, so
                    ' the row and cFormatCell show the change.
                    pDef.pColor = ColorPicker.Color
                    Dim tmpImage As Bitmap = pDef.GetImage()
                    pDef.pImage = tmpImage
                    DefinitionListView.SetObjects(defList)
                ElseIf (e.Column.Index = LineColorColumn.Index) Then
                    e.Cancel = True
                    'get the original symbol value
                    ColorPicker.Color = pDef.pColor2
                    Dim dialogResult As DialogResult = ColorPicker.ShowDialog()
                    If (dialogResult = Windows.Forms.DialogResult.Cancel) Then
                        Return
                    End If
                    pDef.pColor2 = ColorPicker.Color
                    Dim tmpImage As Bitmap = pDef.GetImage()
                    pDef.pImage = tmpImage
                    DefinitionListView.SetObjects(defList)
                ElseIf (e.Column.Index = SymbolColumn.Index) Then
                    e.Cancel = True
                    'get the original symbol value
                    SelectListBox.Items.Clear()
                    SelectListBox.Items.Add(StringTable.readString(42612))
                    SelectListBox.Items.Add(StringTable.readString(42865))
                    SelectListBox.Items.Add(StringTable.readString(42889))
                    SelectListBox.Items.Add(StringTable.readString(42911))
                    SelectListBox.Items.Add(StringTable.readString(42928))
                    SelectListBox.Items.Add(StringTable.readString(42880))
                    SelectListBox.Items.Add(StringTable.readString(42902))
                    SelectListBox.Items.Add(StringTable.readString(42953))
                    SelectListBox.Text = pDef.pSymbol
                    Dim X As Integer
                    Dim Y As Integer
                    ' The cell's bounds are relative to the list view, so the group's and list
                    ' view's offsets are added to place the list box over the cell.
                    X = DataPointsGroup.Left + DefinitionListView.Left + e.CellBounds.Left
                    Y = DataPointsGroup.Top + DefinitionListView.Top + e.CellBounds.Top
                    SelectListBox.Left = X
                    SelectListBox.Top = Y
                    SelectListBox.Width = SymbolColumn.Width
                    ' Height is 15 pixels per entry. The eight symbols give 120 pixels.
                    SelectListBox.Height = SelectListBox.Items.Count * 15
                    ' IndexOf returns -1 when the stored symbol is not among the entries, which
                    ' leaves nothing selected.
                    SelectListBox.SelectedIndex = SelectListBox.Items.IndexOf(pDef.pSymbol.ToString)
                    SelectListBox.Visible = True
                    SelectListBox.BringToFront()
                    ' Remembered so the list box's Click knows which definition and property to
                    ' update.
                    pGraphicDef = pDef
                    symbolCol = SymbolColumn.Index
                ElseIf (e.Column.Index = LineTypeColumn.Index) Then
                    e.Cancel = True
                    'get the original symbol value
                    SelectListBox.Items.Clear()
                    SelectListBox.Items.Add(StringTable.readString(42625))
                    SelectListBox.Items.Add(StringTable.readString(42636))
                    SelectListBox.Items.Add(StringTable.readString(42645))
                    SelectListBox.Items.Add(StringTable.readString(42652))
                    SelectListBox.Items.Add(StringTable.readString(42667))
                    SelectListBox.Text = pDef.lineType
                    Dim X As Integer
                    Dim Y As Integer
                    X = DataPointsGroup.Left + DefinitionListView.Left + e.CellBounds.Left
                    Y = DataPointsGroup.Top + DefinitionListView.Top + e.CellBounds.Top
                    SelectListBox.Left = X + 1
                    SelectListBox.Top = Y + 1
                    SelectListBox.Width = LineTypeColumn.Width
                    SelectListBox.Height = SelectListBox.Items.Count * 15
                    SelectListBox.SelectedIndex = SelectListBox.Items.IndexOf(pDef.lineType.ToString)
                    SelectListBox.Visible = True
                    SelectListBox.BringToFront()
                    pGraphicDef = pDef
                    symbolCol = LineTypeColumn.Index

                ElseIf (e.Column.Index = SizeColumn.Index) Then
                    e.Cancel = True
                    'get the original symbol value
                    SelectListBox.Items.Clear()
                    ' Sizes 0 to 10 give 11 entries, so the list box below is 165 pixels tall.
                    For i = 0 To 10
                        SelectListBox.Items.Add((i).ToString)
                    Next
                    SelectListBox.Text = pDef.pSymbol
                    Dim X As Integer
                    Dim Y As Integer
                    X = DataPointsGroup.Left + DefinitionListView.Left + e.CellBounds.Left
                    Y = DataPointsGroup.Top + DefinitionListView.Top + e.CellBounds.Top
                    SelectListBox.Left = X
                    SelectListBox.Top = Y
                    SelectListBox.Width = SizeColumn.Width
                    SelectListBox.Height = SelectListBox.Items.Count * 15
                    ' The current size is selected by matching pSize's text against the entries.
                    SelectListBox.SelectedIndex = SelectListBox.Items.IndexOf(pDef.pSize.ToString)
                    SelectListBox.Visible = True
                    SelectListBox.BringToFront()
                    pGraphicDef = pDef
                    symbolCol = SizeColumn.Index
                End If
            End If
        Catch ex As Exception
            Dim outstring As String = StringTable.readString(28451) & ex.Message & SpatialFunctions.ET_GetVerString()
            Dim sourcestring As String = Me.Name & StringTable.readString(62718)
            LogFile.ET_WriteLogEntry(outstring, sourcestring, False)
        End Try
    End Sub
    ''' <summary>
    ''' Colour columns are painted with the definition's colours as the cell background, so each
    ''' colour shows directly in the grid.
    ''' </summary>
    Private Sub cFormatCell(ByVal sender As Object, ByVal e As BrightIdeasSoftware.FormatCellEventArgs) Handles DefinitionListView.FormatCell
        Try
            Dim lRow As BrightIdeasSoftware.OLVListItem = e.Item
            If (lRow Is Nothing = False) Then
                Dim pRes As BrightIdeasSoftware.OLVListItem = e.Item
                Dim pdef As ZalsaZo.graphDefinition = pRes.RowObject
                If (e.ColumnIndex = FillColorColumn.Index) Then
                    Dim colorCell As Color = pdef.pColor
                    e.SubItem.BackColor = colorCell
                ElseIf (e.ColumnIndex = LineColorColumn.Index) Then
                    Dim colorCell As Color = pdef.pColor2
                    e.SubItem.BackColor = colorCell
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Hides the list, then writes the picked text into pGraphicDef's property chosen by symbolCol,
    ''' rebuilds its image and rebinds the grid.
    ''' </summary>
    Private Sub cellLabel_select(ByVal sender As Object, ByVal e As EventArgs) Handles SelectListBox.Click
        Try
            SelectListBox.Visible = False
            If (symbolCol = SymbolColumn.Index) Then
                pGraphicDef.pSymbol = SelectListBox.Text
                pGraphicDef.pImage = pGraphicDef.GetImage()
                DefinitionListView.SetObjects(defList)
            ElseIf (symbolCol = LineTypeColumn.Index) Then
                pGraphicDef.lineType = SelectListBox.Text
                pGraphicDef.pImage = pGraphicDef.GetImage()
                DefinitionListView.SetObjects(defList)
            ElseIf (symbolCol = SizeColumn.Index) Then
                ' The entries are "0" to "10", so CInt succeeds for any picked entry. An empty
                ' Text makes CInt throw, which is swallowed with the list already hidden.
                pGraphicDef.pSize = CInt(SelectListBox.Text)
                pGraphicDef.pImage = pGraphicDef.GetImage()
                DefinitionListView.SetObjects(defList)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' SpatialFunctions.FilterNumericKey decides which keys to reject. Setting Handled to True drops
    ''' the key.
    ''' </summary>
    Private Sub checkNumeric(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles BufferBox.KeyPress
        Try
            Dim pText As TextBox = sender
            e.Handled = SpatialFunctions.FilterNumericKey(pText, e.KeyChar, False)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' A column header click hides the floating list so it is not left over a cell whose row may
    ''' have moved.
    ''' </summary>
    Private Sub Sort(ByVal sender As Object, ByVal e As ColumnClickEventArgs) Handles DefinitionListView.ColumnClick
        SelectListBox.Visible = False
    End Sub
End Class
