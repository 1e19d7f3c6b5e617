' Stand-in for the ObjectListView library (namespace BrightIdeasSoftware), which is not served on
' NuGet. This file: ObjectListView and TreeListView, a list of model objects on the WinForms
' ListView in Details view (rows built from the objects, cell editing, drag and drop between rows,
' check states and tool tips through the getters). Only the members FenlaNia's forms call.
Imports System.Drawing
Imports System.Windows.Forms

Namespace BrightIdeasSoftware

    Public Class ObjectListView
        Inherits ListView

        ''' <summary>
        ''' No key starts an edit in this stub, so F2Only never edits. ObjectListView, by contrast,
        ''' starts an edit on F2 in every mode but None.
        ''' </summary>
        Public Enum CellEditActivateMode
            None
            SingleClick
            DoubleClick
            F2Only
        End Enum

        Private _objects As New List(Of Object)
        Private _editor As TextBox
        Private _editItem As OLVListItem
        Private _editColumn As OLVColumn
        Private _dropSink As IDropSink

        Public Event ModelCanDrop As EventHandler(Of ModelDropEventArgs)
        Public Event ModelDropped As EventHandler(Of ModelDropEventArgs)
        Public Event CellClick As EventHandler(Of CellClickEventArgs)
        Public Event CellRightClick As EventHandler(Of CellRightClickEventArgs)
        Public Event CellEditStarting As EventHandler(Of CellEditEventArgs)
        Public Event FormatRow As EventHandler(Of FormatRowEventArgs)
        Public Event FormatCell As EventHandler(Of FormatCellEventArgs)

        Public Sub New()
            View = System.Windows.Forms.View.Details
            FullRowSelect = True
        End Sub

        Public ReadOnly Property AllColumns As New List(Of OLVColumn)
        Public Property CellEditActivation As CellEditActivateMode
        ''' <summary>
        ''' Both flags are only kept here, and neither creates a SimpleDragSource or SimpleDropSink.
        ''' ObjectListView does create them when the flags are True. In this stub, dragging needs
        ''' DragSource set and dropping needs DropSink set.
        ''' </summary>
        Public Property IsSimpleDragSource As Boolean
        Public Property IsSimpleDropSink As Boolean
        Public Property DragSource As IDragSource
        Public Property ModelFilter As IModelFilter
        Public Property UseFiltering As Boolean
        Public Property UseCellFormatEvents As Boolean
        ''' <summary>
        ''' The value is kept only, and rows keep the native height. ObjectListView applies a
        ''' positive value as the row height.
        ''' </summary>
        Public Property RowHeight As Integer = -1
        Public Property ShowImagesOnSubItems As Boolean
        ''' <summary>
        ''' Header clicks sort nothing in this stub and draw no sort indicator, whereas
        ''' ObjectListView sorts the rows by the clicked column. A right click on the header also
        ''' opens no column menu.
        ''' </summary>
        Public Property ShowSortIndicators As Boolean
        Public Property SelectColumnsOnRightClick As Boolean
        Public Property UseTranslucentSelection As Boolean
        Public Property TriStateCheckBoxes As Boolean
        Public Property CellToolTipGetter As CellToolTipGetterDelegate
        Public Property CheckStateGetter As CheckStateGetterDelegate
        Public Property CheckStatePutter As CheckStatePutterDelegate

        ''' <summary>Rows are always drawn by the native list here; the flag is kept only.</summary>
        Public Shadows Property OwnerDraw As Boolean

        ''' <summary>Rows are always built from the objects here; the flag is kept only.</summary>
        Public Shadows Property VirtualMode As Boolean

        Public Property DropSink As IDropSink
            Get
                Return _dropSink
            End Get
            Set(ByVal value As IDropSink)
                _dropSink = value
                AllowDrop = value IsNot Nothing
            End Set
        End Property

        Public Property SelectedIndex As Integer
            Get
                If SelectedIndices.Count = 0 Then Return -1
                Return SelectedIndices(0)
            End Get
            Set(ByVal value As Integer)
                SelectedItems.Clear()
                If value >= 0 AndAlso value < Items.Count Then
                    Items(value).Selected = True
                    Items(value).Focused = True
                End If
            End Set
        End Property

        ''' <summary>The model objects given by SetObjects, unfiltered.</summary>
        Public ReadOnly Property Objects As IList
            Get
                Return _objects
            End Get
        End Property

        Public Sub SetObjects(ByVal collection As IEnumerable)
            _objects = New List(Of Object)
            If collection IsNot Nothing Then
                For Each o As Object In collection
                    _objects.Add(o)
                Next
            End If
            BuildList()
        End Sub

        ''' <summary>Rebuilds every row from the objects, keeping the selection by model.</summary>
        Public Overridable Sub BuildList()
            Dim selected As Object = Nothing
            If SelectedIndex >= 0 Then selected = CType(Items(SelectedIndex), OLVListItem).RowObject
            BeginUpdate()
            Items.Clear()
            For Each o As Object In RowModels()
                If UseFiltering AndAlso ModelFilter IsNot Nothing AndAlso Not ModelFilter.Filter(o) Then Continue For
                Dim item As New OLVListItem(o)
                FillItem(item)
                Items.Add(item)
                If o Is selected Then item.Selected = True
            Next
            EndUpdate()
        End Sub

        ''' <summary>The models in row order; a tree adds the children under their parents.</summary>
        Protected Overridable Function RowModels() As IList(Of Object)
            Return _objects
        End Function

        Protected Overridable Function IndentOf(ByVal model As Object) As Integer
            Return 0
        End Function

        Protected Sub FillItem(ByVal item As OLVListItem)
            Dim model As Object = item.RowObject
            item.SubItems.Clear()
            item.IndentCount = IndentOf(model)
            For i As Integer = 0 To Columns.Count - 1
                Dim col As OLVColumn = TryCast(Columns(i), OLVColumn)
                Dim text As String = If(col Is Nothing, String.Empty, col.GetStringValue(model))
                If i = 0 Then
                    item.Text = text
                Else
                    item.SubItems.Add(text)
                End If
            Next
            ' Only the first column gets an image, whatever ShowImagesOnSubItems says.
            ' ObjectListView can draw images in other columns when that flag is set.
            If Columns.Count > 0 Then SetItemImage(item, TryCast(Columns(0), OLVColumn))
            If CheckBoxes AndAlso CheckStateGetter IsNot Nothing Then
                _settingChecks = True
                item.Checked = (CheckStateGetter(model) = CheckState.Checked)
                _settingChecks = False
            End If
            ' The getter is asked once per row, for the first column, and its text becomes the
            ' whole row's tool tip. ObjectListView instead asks per cell when the mouse rests on
            ' it.
            If CellToolTipGetter IsNot Nothing AndAlso Columns.Count > 0 Then
                item.ToolTipText = CellToolTipGetter(TryCast(Columns(0), OLVColumn), model)
            End If
            item.UseItemStyleForSubItems = Not UseCellFormatEvents
            RaiseEvent FormatRow(Me, New FormatRowEventArgs With {.Item = item, .Model = model})
            If UseCellFormatEvents Then
                For i As Integer = 0 To item.SubItems.Count - 1
                    RaiseEvent FormatCell(Me, New FormatCellEventArgs With {.Item = item, .Model = model, .ColumnIndex = i,
                        .Column = TryCast(Columns(i), OLVColumn), .SubItem = item.SubItems(i)})
                Next
            End If
        End Sub

        Private Sub SetItemImage(ByVal item As OLVListItem, ByVal col As OLVColumn)
            If col Is Nothing Then Exit Sub
            Dim img As Object = col.GetImage(item.RowObject)
            If TypeOf img Is Image Then
                If SmallImageList Is Nothing Then SmallImageList = New ImageList With {.ColorDepth = ColorDepth.Depth32Bit}
                Dim key As String = "olv" & System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(img).ToString()
                If Not SmallImageList.Images.ContainsKey(key) Then SmallImageList.Images.Add(key, CType(img, Image))
                item.ImageKey = key
            ElseIf TypeOf img Is Integer Then
                item.ImageIndex = CInt(img)
            ElseIf TypeOf img Is String Then
                item.ImageKey = CStr(img)
            End If
        End Sub

        Public Overridable Sub RefreshObject(ByVal model As Object)
            For Each item As ListViewItem In Items
                Dim oi As OLVListItem = TryCast(item, OLVListItem)
                If oi IsNot Nothing AndAlso oi.RowObject Is model Then FillItem(oi)
            Next
        End Sub

        Public Sub RefreshObjects(ByVal models As IList)
            For Each m As Object In models
                RefreshObject(m)
            Next
        End Sub

        Public Sub RefreshItem(ByVal item As OLVListItem)
            If item IsNot Nothing Then FillItem(item)
        End Sub

#Region "Check boxes"
        Private _settingChecks As Boolean

        Protected Overrides Sub OnItemCheck(ByVal ice As ItemCheckEventArgs)
            If Not _settingChecks AndAlso CheckStatePutter IsNot Nothing Then
                Dim item As OLVListItem = TryCast(Items(ice.Index), OLVListItem)
                If item IsNot Nothing Then
                    Dim st As CheckState = CheckStatePutter(item.RowObject, ice.NewValue)
                    ' An Indeterminate answer from the putter becomes Unchecked, whatever
                    ' TriStateCheckBoxes says. ObjectListView can show the third state.
                    ice.NewValue = If(st = CheckState.Checked, CheckState.Checked, CheckState.Unchecked)
                End If
            End If
            MyBase.OnItemCheck(ice)
        End Sub
#End Region

#Region "Mouse: cell click, right click and editing"
        Private Function CellAt(ByVal pt As Point, ByVal e As CellEventArgs) As Boolean
            Dim info As ListViewHitTestInfo = HitTest(pt)
            e.Item = TryCast(info.Item, OLVListItem)
            If e.Item Is Nothing Then Return False
            e.Model = e.Item.RowObject
            If info.SubItem IsNot Nothing Then e.ColumnIndex = e.Item.SubItems.IndexOf(info.SubItem)
            If e.ColumnIndex < 0 Then e.ColumnIndex = 0
            If e.ColumnIndex < Columns.Count Then e.Column = TryCast(Columns(e.ColumnIndex), OLVColumn)
            Return True
        End Function

        Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            If e.Button = MouseButtons.Right Then
                Dim args As New CellRightClickEventArgs With {.ClickCount = 1}
                CellAt(e.Location, args)
                RaiseEvent CellRightClick(Me, args)
                If args.MenuStrip IsNot Nothing Then args.MenuStrip.Show(Me, e.Location)
                Exit Sub
            End If
            Dim click As New CellClickEventArgs With {.ClickCount = 1}
            Dim onCell As Boolean = CellAt(e.Location, click)
            RaiseEvent CellClick(Me, click)
            If onCell AndAlso CellEditActivation = CellEditActivateMode.SingleClick Then StartEdit(click)
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            If e.Button <> MouseButtons.Left Then Exit Sub
            Dim click As New CellClickEventArgs With {.ClickCount = 2}
            Dim onCell As Boolean = CellAt(e.Location, click)
            RaiseEvent CellClick(Me, click)
            If onCell AndAlso CellEditActivation = CellEditActivateMode.DoubleClick Then StartEdit(click)
        End Sub

        ''' <summary>
        ''' Asks CellEditStarting; unless a handler cancels, edits the cell's text in a box over the
        ''' cell and writes it back to the member the column names.
        ''' </summary>
        Private Sub StartEdit(ByVal cell As CellEventArgs)
            If cell.Column Is Nothing OrElse Not cell.Column.IsEditable Then Exit Sub
            Dim bounds As Rectangle = cell.Item.SubItems(cell.ColumnIndex).Bounds
            Dim args As New CellEditEventArgs With {.Column = cell.Column, .ListViewItem = cell.Item, .CellBounds = bounds, .RowObject = cell.Model}
            RaiseEvent CellEditStarting(Me, args)
            If args.Cancel OrElse String.IsNullOrEmpty(cell.Column.AspectName) Then Exit Sub
            _editItem = cell.Item
            _editColumn = cell.Column
            ' Every editable cell gets a plain TextBox. ObjectListView picks an editor by the
            ' value's type, with other controls for Boolean, number or date values.
            _editor = New TextBox With {.Bounds = bounds, .Text = cell.Column.GetStringValue(cell.Model)}
            AddHandler _editor.KeyDown, AddressOf EditorKeyDown
            AddHandler _editor.Leave, AddressOf EditorLeave
            Controls.Add(_editor)
            _editor.Focus()
        End Sub

        Private Sub EditorKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            If e.KeyCode = Keys.Enter Then
                FinishEdit(True)
            ElseIf e.KeyCode = Keys.Escape Then
                FinishEdit(False)
            End If
        End Sub

        Private Sub EditorLeave(ByVal sender As Object, ByVal e As EventArgs)
            FinishEdit(True)
        End Sub

        Private Sub FinishEdit(ByVal commit As Boolean)
            If _editor Is Nothing Then Exit Sub
            Dim box As TextBox = _editor
            _editor = Nothing
            If commit Then
                Try
                    _editColumn.PutValue(_editItem.RowObject, box.Text)
                Catch ex As FormatException
                End Try
                FillItem(_editItem)
            End If
            Controls.Remove(box)
            box.Dispose()
        End Sub
#End Region

#Region "Drag and drop"
        Private Class DragModels
            Public ReadOnly Source As ObjectListView
            Public ReadOnly Models As IList
            Public Sub New(ByVal source As ObjectListView, ByVal models As IList)
                Me.Source = source
                Me.Models = models
            End Sub
        End Class

        Protected Overrides Sub OnItemDrag(ByVal e As ItemDragEventArgs)
            MyBase.OnItemDrag(e)
            If DragSource Is Nothing Then Exit Sub
            Dim models As New ArrayList
            For Each item As ListViewItem In SelectedItems
                Dim oi As OLVListItem = TryCast(item, OLVListItem)
                If oi IsNot Nothing Then models.Add(oi.RowObject)
            Next
            If models.Count = 0 AndAlso TypeOf e.Item Is OLVListItem Then models.Add(CType(e.Item, OLVListItem).RowObject)
            If models.Count > 0 Then DoDragDrop(New DragModels(Me, models), DragDropEffects.Move Or DragDropEffects.Copy)
        End Sub

        ''' <summary>Where a drop at a screen point lands, as the drop sink allows; Nothing if nowhere.</summary>
        Private Function DropArgs(ByVal drgevent As DragEventArgs) As ModelDropEventArgs
            Dim sink As SimpleDropSink = TryCast(_dropSink, SimpleDropSink)
            Dim dragged As DragModels = TryCast(drgevent.Data.GetData(GetType(DragModels)), DragModels)
            If sink Is Nothing OrElse dragged Is Nothing Then Return Nothing
            Dim pt As Point = PointToClient(New Point(drgevent.X, drgevent.Y))
            Dim args As New ModelDropEventArgs With {.SourceModels = dragged.Models}
            Dim item As OLVListItem = TryCast(GetItemAt(pt.X, pt.Y), OLVListItem)
            If item Is Nothing Then
                If Not sink.CanDropOnBackground Then Return Nothing
                args.DropTargetLocation = DropTargetLocation.Background
                Return args
            End If
            Dim b As Rectangle = item.Bounds
            Dim third As Integer = Math.Max(1, b.Height \ 3)
            ' CanDropOnSubItem is never read, so no drop reports SubItem, unlike SimpleDropSink,
            ' which can.
            If sink.CanDropBetween AndAlso (pt.Y < b.Top + third OrElse Not sink.CanDropOnItem) AndAlso pt.Y < b.Top + b.Height \ 2 Then
                args.DropTargetLocation = DropTargetLocation.AboveItem
            ElseIf sink.CanDropBetween AndAlso (pt.Y >= b.Bottom - third OrElse Not sink.CanDropOnItem) Then
                args.DropTargetLocation = DropTargetLocation.BelowItem
            ElseIf sink.CanDropOnItem Then
                args.DropTargetLocation = DropTargetLocation.Item
            Else
                Return Nothing
            End If
            args.DropTargetItem = item
            args.DropTargetIndex = item.Index
            args.TargetModel = item.RowObject
            Return args
        End Function

        Protected Overrides Sub OnDragOver(ByVal drgevent As DragEventArgs)
            MyBase.OnDragOver(drgevent)
            Dim args As ModelDropEventArgs = DropArgs(drgevent)
            If args Is Nothing Then
                drgevent.Effect = DragDropEffects.None
                Exit Sub
            End If
            RaiseEvent ModelCanDrop(Me, args)
            drgevent.Effect = args.Effect
        End Sub

        Protected Overrides Sub OnDragDrop(ByVal drgevent As DragEventArgs)
            MyBase.OnDragDrop(drgevent)
            Dim args As ModelDropEventArgs = DropArgs(drgevent)
            If args Is Nothing Then Exit Sub
            RaiseEvent ModelCanDrop(Me, args)
            If args.Effect = DragDropEffects.None Then Exit Sub
            RaiseEvent ModelDropped(Me, args)
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' An ObjectListView of roots and their children (ChildrenGetter, asked only where
    ''' CanExpandGetter allows), every branch shown expanded and indented under its parent.
    ''' </summary>
    Public Class TreeListView
        Inherits ObjectListView

        Private ReadOnly _parents As New Dictionary(Of Object, Object)(New RefComparer)
        Private ReadOnly _depth As New Dictionary(Of Object, Integer)(New RefComparer)

        Public Property CanExpandGetter As CanExpandGetterDelegate
        Public Property ChildrenGetter As ChildrenGetterDelegate
        Public Property TreeColumnRenderer As TreeRenderer = New TreeRenderer

        ''' <summary>
        ''' No lines are drawn in this stub, so the flag is kept only. The TreeListView renderer
        ''' draws lines joining parents and children when it is set.
        ''' </summary>
        Public Class TreeRenderer
            Public Property IsShowLines As Boolean = True
        End Class

        Public Property Roots As IEnumerable
            Get
                Return Objects
            End Get
            Set(ByVal value As IEnumerable)
                SetObjects(value)
            End Set
        End Property

        ''' <summary>The parent of a child row's model; Nothing for a root or an unknown model.</summary>
        Public Function GetParent(ByVal model As Object) As Object
            Dim parent As Object = Nothing
            If model IsNot Nothing AndAlso _parents.TryGetValue(model, parent) Then Return parent
            Return Nothing
        End Function

        Protected Overrides Function RowModels() As IList(Of Object)
            _parents.Clear()
            _depth.Clear()
            Dim rows As New List(Of Object)
            For Each root As Object In Objects
                AddBranch(rows, root, Nothing, 0)
            Next
            Return rows
        End Function

        ''' <summary>
        ''' Every branch is walked at each rebuild. TreeListView branches, by contrast, start
        ''' collapsed, and their children are asked for only when a branch is expanded.
        ''' </summary>
        Private Sub AddBranch(ByVal rows As List(Of Object), ByVal model As Object, ByVal parent As Object, ByVal depth As Integer)
            If model Is Nothing OrElse _depth.ContainsKey(model) Then Exit Sub
            rows.Add(model)
            _depth(model) = depth
            If parent IsNot Nothing Then _parents(model) = parent
            If ChildrenGetter Is Nothing Then Exit Sub
            If CanExpandGetter IsNot Nothing AndAlso Not CanExpandGetter(model) Then Exit Sub
            Dim children As IEnumerable = ChildrenGetter(model)
            If children Is Nothing Then Exit Sub
            For Each child As Object In children
                AddBranch(rows, child, model, depth + 1)
            Next
        End Sub

        ''' <summary>Rebuilds the rows, so that the model's branch asks ChildrenGetter again.</summary>
        Public Overrides Sub RefreshObject(ByVal model As Object)
            BuildList()
        End Sub

        Protected Overrides Function IndentOf(ByVal model As Object) As Integer
            Dim d As Integer
            If model IsNot Nothing AndAlso _depth.TryGetValue(model, d) Then Return d
            Return 0
        End Function

        Private Class RefComparer
            Implements IEqualityComparer(Of Object)
            Public Overloads Function Equals(ByVal x As Object, ByVal y As Object) As Boolean Implements IEqualityComparer(Of Object).Equals
                Return x Is y
            End Function
            Public Overloads Function GetHashCode(ByVal obj As Object) As Integer Implements IEqualityComparer(Of Object).GetHashCode
                Return System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(obj)
            End Function
        End Class
    End Class

End Namespace
