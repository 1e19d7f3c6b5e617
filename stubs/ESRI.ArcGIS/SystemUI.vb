' Plain stand-in for ArcGIS Desktop (ArcObjects), namespace ESRI.ArcGIS.SystemUI: the command, tool
' and tool-control interfaces that ArcMap calls on FenlaNia's commands; only the members used.

Namespace ESRI.ArcGIS.SystemUI

    ''' <summary>The kind of command bar an item is dropped on.</summary>
    Public Enum esriCmdBarType
        esriCmdBarTypeToolbar = 0
        esriCmdBarTypeMenu = 1
        esriCmdBarTypeShortcutMenu = 2
    End Enum

    ''' <summary>A button or menu item: ArcMap creates it with the application as hook, asks its texts and
    ''' state, and clicks it.</summary>
    Public Interface ICommand
        ReadOnly Property Enabled() As Boolean
        ReadOnly Property Name() As String
        ReadOnly Property Caption() As String
        Sub OnCreate(ByVal hook As Object)
        Sub OnClick()
    End Interface

    ''' <summary>A map tool: gets the mouse and keys while it is the current tool.</summary>
    Public Interface ITool
        Sub OnMouseDown(ByVal button As Integer, ByVal shift As Integer, ByVal x As Integer, ByVal y As Integer)
        Sub OnMouseMove(ByVal button As Integer, ByVal shift As Integer, ByVal x As Integer, ByVal y As Integer)
        Sub OnMouseUp(ByVal button As Integer, ByVal shift As Integer, ByVal x As Integer, ByVal y As Integer)
        Sub OnDblClick()
        Sub OnKeyDown(ByVal keyCode As Integer, ByVal shift As Integer)
        Sub Refresh(ByVal hdc As Integer)
        Function Deactivate() As Boolean
    End Interface

    ''' <summary>Told when a tool control gets the focus, so it can report that it is done.</summary>
    Public Interface ICompletionNotify
    End Interface

    ''' <summary>A command that puts its own window (hWnd) on a toolbar instead of a button.</summary>
    Public Interface IToolControl
        ReadOnly Property hWnd() As Integer
        Function OnDrop(ByVal barType As esriCmdBarType) As Boolean
        Sub OnFocus(ByVal complete As ICompletionNotify)
    End Interface

    ''' <summary>A toolbar or a menu: a caption and a list of items by ProgId.</summary>
    Public Interface IItemDef
        Property ID() As String
        Property Group() As Boolean
        Property SubType() As Integer
    End Interface

    Public Interface IToolBarDef
        ReadOnly Property ItemCount() As Integer
        Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As IItemDef)
        ReadOnly Property Name() As String
        ReadOnly Property Caption() As String
    End Interface

    Public Interface IMenuDef
        ReadOnly Property ItemCount() As Integer
        Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As IItemDef)
        ReadOnly Property Name() As String
        ReadOnly Property Caption() As String
    End Interface

End Namespace
