' Stand-in for the ObjectListView library (namespace BrightIdeasSoftware), which is not served on
' NuGet. This file: the columns, items, delegates, drag and drop helpers, decorations and event
' arguments that the forms of FenlaNia use. Written from those callers only.
Imports System.Drawing
Imports System.Windows.Forms

Namespace BrightIdeasSoftware

    Public Delegate Function ImageGetterDelegate(ByVal rowObject As Object) As Object
    Public Delegate Function CellToolTipGetterDelegate(ByVal column As OLVColumn, ByVal modelObject As Object) As String
    Public Delegate Function CheckStateGetterDelegate(ByVal rowObject As Object) As CheckState
    Public Delegate Function CheckStatePutterDelegate(ByVal rowObject As Object, ByVal newValue As CheckState) As CheckState
    Public Delegate Function CanExpandGetterDelegate(ByVal model As Object) As Boolean
    Public Delegate Function ChildrenGetterDelegate(ByVal model As Object) As IEnumerable

    ''' <summary>Decides which model objects a list shows when UseFiltering is on.</summary>
    Public Interface IModelFilter
        Function Filter(ByVal modelObject As Object) As Boolean
    End Interface

    ''' <summary>A column that reads its text from a named member of each model object.</summary>
    Public Class OLVColumn
        Inherits ColumnHeader

        Public Property AspectName As String
        Public Property ImageAspectName As String
        Public Property IsEditable As Boolean = True
        Public Property MinimumWidth As Integer = -1
        Public Property MaximumWidth As Integer = -1
        Public Property FillsFreeSpace As Boolean
        Public Property ImageGetter As ImageGetterDelegate

        ''' <summary>The value of the member AspectName names (a property or field, any case).</summary>
        Public Function GetValue(ByVal rowObject As Object) As Object
            Return ReadMember(rowObject, AspectName)
        End Function

        Public Sub PutValue(ByVal rowObject As Object, ByVal value As Object)
            If rowObject Is Nothing OrElse String.IsNullOrEmpty(AspectName) Then Exit Sub
            Dim flags = Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase
            Dim p = rowObject.GetType().GetProperty(AspectName, flags)
            If p IsNot Nothing AndAlso p.CanWrite Then
                p.SetValue(rowObject, Convert.ChangeType(value, p.PropertyType), Nothing)
                Exit Sub
            End If
            Dim f = rowObject.GetType().GetField(AspectName, flags)
            If f IsNot Nothing Then f.SetValue(rowObject, Convert.ChangeType(value, f.FieldType))
        End Sub

        Public Function GetStringValue(ByVal rowObject As Object) As String
            Dim v As Object = GetValue(rowObject)
            If v Is Nothing Then Return String.Empty
            Return v.ToString()
        End Function

        ''' <summary>An Image, an image list index or key, from ImageGetter or ImageAspectName.</summary>
        Public Function GetImage(ByVal rowObject As Object) As Object
            If ImageGetter IsNot Nothing Then Return ImageGetter(rowObject)
            Return ReadMember(rowObject, ImageAspectName)
        End Function

        Friend Shared Function ReadMember(ByVal rowObject As Object, ByVal name As String) As Object
            If rowObject Is Nothing OrElse String.IsNullOrEmpty(name) Then Return Nothing
            Dim flags = Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase
            Dim p = rowObject.GetType().GetProperty(name, flags)
            If p IsNot Nothing Then Return p.GetValue(rowObject, Nothing)
            Dim f = rowObject.GetType().GetField(name, flags)
            If f IsNot Nothing Then Return f.GetValue(rowObject)
            Return Nothing
        End Function
    End Class

    ''' <summary>A row of an ObjectListView: the model object it shows.</summary>
    Public Class OLVListItem
        Inherits ListViewItem

        Public Property RowObject As Object
        Public Property Decoration As IDecoration
        Public ReadOnly Property Decorations As New List(Of IDecoration)

        Public Sub New(ByVal model As Object)
            RowObject = model
        End Sub
    End Class

    Public Interface IDecoration
    End Interface

    ''' <summary>A border drawn around a row.</summary>
    Public Class RowBorderDecoration
        Implements IDecoration
        Public Property BorderPen As Pen
        Public Property FillBrush As Brush
        Public Property BoundsPadding As Size
        Public Property CornerRounding As Single
    End Class

    ''' <summary>An image drawn on a row at the given alignment.</summary>
    Public Class ImageDecoration
        Implements IDecoration
        Public Property Image As Image
        Public Property Alignment As ContentAlignment

        Public Sub New(ByVal image As Image, ByVal alignment As ContentAlignment)
            Me.Image = image
            Me.Alignment = alignment
        End Sub
    End Class

    Public Enum DropTargetLocation
        None
        Background
        Item
        BetweenItems
        AboveItem
        BelowItem
        SubItem
    End Enum

    Public Interface IDragSource
    End Interface

    ''' <summary>Lets the selected rows' model objects be dragged.</summary>
    Public Class SimpleDragSource
        Implements IDragSource
    End Class

    Public Interface IDropSink
    End Interface

    ''' <summary>Accepts drops where its flags allow and asks the list's ModelCanDrop handlers.</summary>
    Public Class SimpleDropSink
        Implements IDropSink
        Public Property CanDropBetween As Boolean
        Public Property CanDropOnItem As Boolean = True
        Public Property CanDropOnSubItem As Boolean
        Public Property CanDropOnBackground As Boolean
        Public Property FeedbackColor As Color
    End Class

    Public Class OlvDropEventArgs
        Inherits EventArgs
        Public Property DropTargetItem As OLVListItem
        Public Property DropTargetIndex As Integer = -1
        Public Property DropTargetLocation As DropTargetLocation
        Public Property Effect As DragDropEffects = DragDropEffects.None
    End Class

    Public Class ModelDropEventArgs
        Inherits OlvDropEventArgs
        Public Property SourceModels As IList
        Public Property TargetModel As Object
    End Class

    Public Class CellEventArgs
        Inherits EventArgs
        Public Property Item As OLVListItem
        Public Property Column As OLVColumn
        Public Property ColumnIndex As Integer = -1
        Public Property ClickCount As Integer
        Public Property Model As Object
    End Class

    Public Class CellClickEventArgs
        Inherits CellEventArgs
    End Class

    Public Class CellRightClickEventArgs
        Inherits CellEventArgs
        ''' <summary>A menu the handler sets; the list shows it at the mouse.</summary>
        Public Property MenuStrip As ContextMenuStrip
    End Class

    Public Class CellEditEventArgs
        Inherits EventArgs
        Public Property Cancel As Boolean
        Public Property Column As OLVColumn
        Public Property ListViewItem As OLVListItem
        Public Property CellBounds As Rectangle
        Public Property RowObject As Object
    End Class

    Public Class FormatRowEventArgs
        Inherits EventArgs
        Public Property Item As OLVListItem
        Public Property Model As Object
    End Class

    Public Class FormatCellEventArgs
        Inherits FormatRowEventArgs
        Public Property ColumnIndex As Integer
        Public Property Column As OLVColumn
        Public Property SubItem As ListViewItem.ListViewSubItem
    End Class

End Namespace
