' Handles events from the profile tree list, whose root rows are the layerDef entries of
' cControl.colNames and whose child rows sit beneath them. Dragging a root row reorders colNames.
' Checking a row sets visibility in cControl.ColSymbology. Double-clicking a root row opens its
' symbology options, and right-clicking one prepares the context menu. The menu and button
' handlers then read or write the ColSymbology and ColProfiles entries, keyed by the selected
' row's text. Every handler logs and swallows its own exceptions, so a failure never reaches the
' form.
Imports App

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.ArcMapUI

Imports System.Runtime.InteropServices
Imports System.Security.AccessControl
Imports System.Windows.Forms
Imports System.Drawing.Printing

Partial Public Class frmETS_Profile
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Moves the dragged root entry within cControl.colNames to where it was dropped, then rebinds
    ''' the tree and redraws cControl so the new column order shows in both.
    ''' </summary>
    Private Sub ReorderColumnOnDrop(ByVal e As Object, ByVal g As BrightIdeasSoftware.ModelDropEventArgs) Handles ProfileTreeList.ModelDropped
        Dim targetIx As Integer
        Try
            If g.TargetModel Is Nothing Then
                Return
            End If

            Dim item As BrightIdeasSoftware.OLVListItem
            ' Only root rows get a drag source in UpdateDragSource, so the first source model is
            ' cast straight to layerDef.
            Dim tCol As ZalsaZo.layerDef = CType(g.SourceModels(0), ZalsaZo.layerDef) 'get the column
            Dim index As Integer = cControl.colNames.IndexOf(tCol)
            item = CType(g, BrightIdeasSoftware.OlvDropEventArgs).DropTargetItem
            Dim x As Object = CType(item.RowObject, Object)
            ' A row with no parent is itself a root entry; a child row stands for its parent, so
            ' dropping on a child places the column relative to that child's root.
            Dim parent = ProfileTreeList.GetParent(x)
            If parent Is Nothing Then
                Dim tTo As ZalsaZo.layerDef = CType(x, ZalsaZo.layerDef) 'dropped on a column
                Dim i As Integer = 0
                ' The loop has no early exit, so the last entry with a matching pName wins; if
                ' none matches, targetIx keeps its default of 0.
                For Each c As ZalsaZo.layerDef In cControl.colNames
                    If tTo.pName = c.pName Then
                        targetIx = i
                    End If
                    i += 1
                Next
            Else
                Dim tTo As ZalsaZo.layerDef = CType(parent, ZalsaZo.layerDef) 'dropped on row
                Dim i As Integer = 0
                For Each c As ZalsaZo.layerDef In cControl.colNames
                    If tTo.pName = c.pName Then
                        targetIx = i
                    End If
                    i += 1
                Next
            End If
            ' Dropping an entry onto itself changes nothing, and the tree is not rebound.
            If targetIx <> index Then
                ' For a move upward, remove first and then insert. The removal is at or after
                ' targetIx, so targetIx still points at the target. For example, with [A,B,C,D],
                ' dragging D (3) onto B (1) gives [A,D,B,C].
                ' A drop below the target inserts after it instead.
                If targetIx <= index Then
                    cControl.colNames.RemoveAt(index)
                    ' With [A,B,C,D], dropping D below B removes D to give [A,B,C], raises
                    ' targetIx from 1 to 2, and inserts there to give [A,B,D,C].
                    If CType(g, BrightIdeasSoftware.OlvDropEventArgs).DropTargetLocation = BrightIdeasSoftware.DropTargetLocation.BelowItem Then targetIx += 1
                    cControl.colNames.Insert(targetIx, tCol)
                Else
                    ' For a move downward, the insert comes first. It lands after index, so index
                    ' still points at the source and RemoveAt drops the original copy.
                    Select Case CType(g, BrightIdeasSoftware.OlvDropEventArgs).DropTargetLocation
                        Case BrightIdeasSoftware.DropTargetLocation.AboveItem
                            ' Dropping above the entry directly after the source would leave the
                            ' order unchanged, so it is skipped. Otherwise, with [A,B,C,D],
                            ' dropping A above C inserts at 2 to give [A,B,A,C,D], and removing at
                            ' 0 leaves [B,A,C,D].
                            If targetIx <> index + 1 Then
                                cControl.colNames.Insert(targetIx, tCol)
                                cControl.colNames.RemoveAt(index)
                            End If
                        Case BrightIdeasSoftware.DropTargetLocation.BelowItem
                            ' With [A,B,C,D], dropping A below C inserts at 3 to give [A,B,C,A,D],
                            ' and removing at 0 leaves [B,C,A,D].
                            cControl.colNames.Insert(targetIx + 1, tCol)
                            cControl.colNames.RemoveAt(index)
                    End Select
                End If

                ProfileTreeList.SetObjects(cControl.colNames)
                ProfileTreeList.Refresh()
                cControl.Refresh()
            End If
        Catch ex As Exception
            ' Builds the log entry from string-table text, the exception message and the version
            ' string. The source is the form name plus an entry that differs for each handler in
            ' this class.
            LogFile.ET_WriteLogEntry(StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString(), Me.Name & StringTable.sw(71451), False)
        End Try
    End Sub
    ''' <summary>
    ''' Chosen at drag start: only root rows get a SimpleDragSource, and child rows get none, so
    ''' only whole column entries can be moved.
    ''' </summary>
    Private Sub UpdateDragSource(ByVal e As Object, ByVal g As System.Windows.Forms.ItemDragEventArgs) Handles ProfileTreeList.ItemDrag
        Try
            Dim it As Object = g.Item
            Dim ol As BrightIdeasSoftware.OLVListItem = TryCast(it, BrightIdeasSoftware.OLVListItem)
            If ol Is Nothing = False Then
                Dim item As BrightIdeasSoftware.OLVListItem
                item = CType(it, BrightIdeasSoftware.OLVListItem)
                Dim x As Object = CType(item.RowObject, Object)
                Dim parent = ProfileTreeList.GetParent(x)
                If parent Is Nothing Then
                    ProfileTreeList.DragSource = New BrightIdeasSoftware.SimpleDragSource
                Else
                    ProfileTreeList.DragSource = Nothing
                End If

            End If

        Catch ex As Exception
            LogFile.ET_WriteLogEntry(StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString(), Me.Name & StringTable.sw(71492), False)
        End Try
    End Sub
    ''' <summary>
    ''' Matches the row text against each symbology entry's Name. Every match, not just the first,
    ''' takes the row's checked state as its visible flag.
    ''' </summary>
    Private Sub ProfileItemChecked(ByVal e As Object, ByVal g As System.Windows.Forms.ItemCheckedEventArgs) Handles ProfileTreeList.ItemChecked
        Try
            Dim t As String
            t = g.Item.Text
            For Each item As ZalsaZo.profileSymbology In cControl.ColSymbology
                If item.Name = t Then
                    item.visible = g.Item.Checked
                End If
            Next
            Me.Refresh()
        Catch ex As Exception
            LogFile.ET_WriteLogEntry(StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString(), Me.Name & StringTable.sw(71525), False)
        End Try
    End Sub
    ''' <summary>
    ''' Only root rows that hold a layerDef react here. Rows whose parent is a layerDef, and rows of
    ''' any other type, return without opening anything.
    ''' </summary>
    Private Sub CellDoubleClicked(ByVal e As Object, ByVal g As BrightIdeasSoftware.CellClickEventArgs) Handles ProfileTreeList.CellClick
        Try
            ' And does not short-circuit, so both conditions are evaluated on every click. The
            ' handler acts only on a second click over an existing row.
            If g.ClickCount = 2 And g.Item Is Nothing = False Then
                Dim item As BrightIdeasSoftware.OLVListItem
                item = CType(g, BrightIdeasSoftware.CellEventArgs).Item

                Dim col As BrightIdeasSoftware.OLVListItem
                col = item
                If col Is Nothing Then
                    Exit Sub
                End If
                Dim x As Object = CType(item.RowObject, Object)
                Dim parent = ProfileTreeList.GetParent(x)
                Dim l As ZalsaZo.layerDef = TryCast(parent, ZalsaZo.layerDef)
                If l Is Nothing = False Then
                    Exit Sub
                End If
                Dim lc As ZalsaZo.layerDef = TryCast(CType(item.RowObject, Object), ZalsaZo.layerDef)
                If lc Is Nothing Then
                    Exit Sub
                End If

                Dim t As String = CType(lc, ZalsaZo.layerDef).pName

                OpenSymbologyOptions(t)
            End If
        Catch ex As Exception
            LogFile.ET_WriteLogEntry(StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString(), Me.Name & StringTable.sw(71564), False)
        End Try
    End Sub
    ''' <summary>
    ''' Right-clicking sets up the three menu items for the root entry under the cursor. Null rows
    ''' and child rows return before the menu is assigned.
    ''' </summary>
    Private Sub CellRightClicked(ByVal e As Object, ByVal g As BrightIdeasSoftware.CellRightClickEventArgs) Handles ProfileTreeList.CellRightClick
        Try
            Dim item As BrightIdeasSoftware.OLVListItem
            item = CType(g, BrightIdeasSoftware.CellEventArgs).Item
            Dim col As BrightIdeasSoftware.OLVListItem
            col = item
            If col Is Nothing Then
                Exit Sub
            End If
            Dim x As Object = CType(item.RowObject, Object)
            Dim parent = ProfileTreeList.GetParent(x)
            Dim l As ZalsaZo.layerDef = TryCast(parent, ZalsaZo.layerDef)
            If l Is Nothing = False Then
                Exit Sub
            End If


            Dim lc As ZalsaZo.layerDef = TryCast(CType(item.RowObject, Object), ZalsaZo.layerDef)
            If lc Is Nothing = False Then
                Dim t As String = CType(lc, ZalsaZo.layerDef).pName
                ' The profile and symbology collections are both looked up by the root entry's
                ' pName, so the two must share the same keys.
                Dim pf As Object = cControl.ColProfiles.Item(t)
                Dim pfi As ZalsaZo.Profile = TryCast(pf, ZalsaZo.Profile)
                ' The three menu items apply only to ZalsaZo.Profile entries. For every other
                ' entry type they are disabled.
                If pfi Is Nothing Then
                    ScaleMenuItem.Enabled = False
                    ZoomMenuItem.Enabled = False
                    ResetZoomMenuItem.Enabled = False
                Else
                    ScaleMenuItem.Enabled = True
                    ZoomMenuItem.Enabled = True
                    ResetZoomMenuItem.Enabled = True
                    ' These Checked states are what ToggleSymbolVisible and ToggleLabelPoints
                    ' later copy back into the symbology entry.
                    Dim profSym As ZalsaZo.profileSymbology = CType(cControl.ColSymbology.Item(t), ZalsaZo.profileSymbology)
                    ScaleMenuItem.Checked = profSym.symbol.visible
                    ResetZoomMenuItem.Checked = profSym.labelPoints
                End If
            End If
            ' This line is reached for any root row. For a row that is not a layerDef, the menu
            ' shows with whatever enabled states the previous right-click left.
            g.MenuStrip = ContextMenu

        Catch ex As Exception
            LogFile.ET_WriteLogEntry(StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString(), Me.Name & StringTable.sw(71599), False)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the options dialog that fits the selected row's profile type. The row text is used as
    ''' the key into both ColSymbology and ColProfiles.
    ''' </summary>
    Private Sub EditProfileOptions(ByVal e As Object, ByVal g As System.EventArgs) Handles jdnProfileOptions.Click
        Try
            Dim tTab As String
            Dim lv As System.Drawing.Point
            Dim s As ZalsaZo.profileSymbology
            Dim pInterP As ZalsaZo.pInter
            Dim pPointP As ZalsaZo.pPoint
            Dim oi As frmETS_InterPointOptions
            Dim oil As frmETS_InterLineOptions
            Dim opp As frmETS_PointPointOptions

            tTab = ProfileTreeList.Items.Item(ProfileTreeList.SelectedIndex).Text
            ' The dialog opens 20 pixels right of and 40 pixels below the form's corner, clamped
            ' to zero. A form at (-30, 10) gives (0, 50).
            lv = New System.Drawing.Point(Me.Location.X + 20, Me.Location.Y + 40)
            If lv.X < 0 Then lv.X = 0
            If lv.Y < 0 Then lv.Y = 0
            ' Nothing happens unless the symbology entry is a profileSymbology, since every dialog
            ' here is initialised from it.
            If TypeOf (cControl.ColSymbology.Item(tTab)) Is  _
                ZalsaZo.profileSymbology Then
                s = CType(cControl.ColSymbology.Item(tTab),  _
                    ZalsaZo.profileSymbology)

                If TypeOf (cControl.ColProfiles.Item(tTab)) Is  _
                    ZalsaZo.Profile Then
                    'profile
                    Using o As New frmETS_ProfileOptions(Me)
                    o.initProfileProperties(s)
                    o.Location = lv
                    If o.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        Me.Refresh()
                        Exit Sub
                    End If
                    End Using
                    Exit Sub
                Else
                    If TypeOf (cControl.ColProfiles.Item(tTab)) Is  _
                        ZalsaZo.pInter Then
                        pInterP = CType(cControl.ColProfiles.Item(tTab),  _
                        ZalsaZo.pInter)
                        ' pInter entries are told apart by their Type text. The two string-table
                        ' entries select the point or line dialog, and any other Type opens
                        ' nothing.
                        Select Case pInterP.Type
                            Case StringTable.sw(41281)
                                oi = New frmETS_InterPointOptions(Me)
                                oi.initInterPointProperties(s)
                                oi.Location = lv
                                ' The result is read before Dispose, and the form is redrawn only
                                ' on OK.
                                Dim oiResult As Windows.Forms.DialogResult = oi.ShowDialog()
                                oi.Dispose()
                                If oiResult <> Windows.Forms.DialogResult.OK Then
                                    Exit Sub
                                End If
                                Me.Refresh()
                            Case StringTable.sw(41308)
                                oil = New frmETS_InterLineOptions(Me)
                                oil.initInterLineProperties(s)
                                oil.Location = lv
                                If oil.ShowDialog() = Windows.Forms.DialogResult.OK Then
                                    Me.Refresh()
                                End If
                                oil.Dispose()
                        End Select
                        Exit Sub
                    Else
                        If TypeOf (cControl.ColProfiles.Item(tTab)) Is ZalsaZo.pPoint Then
                            'point
                            pPointP = CType(cControl.ColProfiles.Item(tTab),  _
                                ZalsaZo.pPoint)
                            ' The point dialog takes the row text rather than the symbology entry.
                            ' Its result does not trigger a redraw here, whichever button closes
                            ' it.
                            opp = New frmETS_PointPointOptions(Me, tTab)
                            opp.Location = lv
                            Dim oppResult As Windows.Forms.DialogResult = opp.ShowDialog()
                            opp.Dispose()
                            If oppResult = Windows.Forms.DialogResult.Cancel Then
                                Exit Sub
                            End If
                            Exit Sub
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            LogFile.ET_WriteLogEntry(StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString(), Me.Name & StringTable.sw(71644), False)
        End Try
    End Sub
    ''' <summary>
    ''' Copies the menu item's Checked state into the selected entry's symbol.visible. It then
    ''' redraws the row, the tree and cControl so the change shows in the profile view.
    ''' </summary>
    Private Sub ToggleSymbolVisible(ByVal e As Object, ByVal g As System.EventArgs) Handles ScaleMenuItem.Click
        Try
            Dim tTab As String
            Dim s As ZalsaZo.profileSymbology

            tTab = ProfileTreeList.Items.Item(ProfileTreeList.SelectedIndex).Text
            s = CType(cControl.ColSymbology.Item(tTab),  _
                ZalsaZo.profileSymbology)
            If ScaleMenuItem.Checked = True Then
                s.symbol.visible = True
            Else
                s.symbol.visible = False
            End If
            ProfileTreeList.RefreshItem(ProfileTreeList.Items.Item(ProfileTreeList.SelectedIndex))
            ProfileTreeList.Invalidate()
            cControl.Refresh()
        Catch ex As Exception
            LogFile.ET_WriteLogEntry(StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString(), Me.Name & StringTable.sw(71697), False)
        End Try
    End Sub
    ''' <summary>
    ''' Makes the selected row's text cControl's active profile.
    ''' </summary>
    Private Sub ActivateSelectedProfile(ByVal e As Object, ByVal g As System.EventArgs) Handles ZoomMenuItem.Click
        Try
            Dim index As Integer
            Dim tTab As String
            ' A SelectedIndex below zero means no row is selected, so nothing is changed.
            index = ProfileTreeList.SelectedIndex
            If index < 0 Then
                Exit Sub
            End If
            tTab = ProfileTreeList.Items.Item(ProfileTreeList.SelectedIndex).Text
            cControl.activeProfile = tTab 'set the active profile
            ProfileTreeList.RefreshItem(ProfileTreeList.Items.Item(ProfileTreeList.SelectedIndex))
            ProfileTreeList.Invalidate()
        Catch ex As Exception
            LogFile.ET_WriteLogEntry(StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString(), Me.Name & StringTable.sw(71744), False)
        End Try
    End Sub
    ''' <summary>
    ''' Copies the menu item's Checked state into the selected entry's labelPoints. Only the tree
    ''' row and list are redrawn here, not cControl.
    ''' </summary>
    Private Sub ToggleLabelPoints(ByVal e As Object, ByVal g As System.EventArgs) Handles ResetZoomMenuItem.Click
        Try
            Dim tTab As String
            Dim s As ZalsaZo.profileSymbology

            tTab = ProfileTreeList.Items.Item(ProfileTreeList.SelectedIndex).Text
            s = CType(cControl.ColSymbology.Item(tTab),  _
                ZalsaZo.profileSymbology)
            If ResetZoomMenuItem.Checked = True Then
                s.labelPoints = True
            Else
                s.labelPoints = False
            End If
            ProfileTreeList.RefreshItem(ProfileTreeList.Items.Item(ProfileTreeList.SelectedIndex))
            ProfileTreeList.Invalidate()

        Catch ex As Exception
            LogFile.ET_WriteLogEntry(StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString(), Me.Name & StringTable.sw(71793), False)
        End Try
    End Sub
    ''' <summary>
    ''' Passes the selected row's text to removeProfile with False.
    ''' </summary>
    Private Sub RemoveSelectedProfile(ByVal e As Object, ByVal g As System.EventArgs) Handles jdnRemove.Click
        Try
            Dim tTab As String
            Dim c As Boolean
            tTab = ProfileTreeList.Items.Item(ProfileTreeList.SelectedIndex).Text
            c = removeProfile(tTab, False)
            If c Then
                ' The roots are rebound only when removeProfile reports True, so the tree again
                ' mirrors cControl.colNames.
                ProfileTreeList.Roots = cControl.colNames
                ProfileTreeList.Invalidate()
            End If
        Catch ex As Exception
            LogFile.ET_WriteLogEntry(StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString(), Me.Name & StringTable.sw(71850), False)
        End Try
    End Sub
End Class
