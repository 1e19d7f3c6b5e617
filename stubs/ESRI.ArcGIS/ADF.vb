' Plain stand-in for ArcGIS Desktop (ArcObjects), namespaces ESRI.ArcGIS.ADF.BaseClasses and
' ESRI.ArcGIS.ADF.CATIDs: the base classes FenlaNia's commands, tools, toolbar and menu derive from,
' and the component categories they register in. Registration writes nothing (no registry here).

Imports ESRI.ArcGIS.SystemUI

Namespace ESRI.ArcGIS.ADF.BaseClasses

    ''' <summary>A command: texts and state kept in the m_ fields its subclass sets.</summary>
    Public MustInherit Class BaseCommand
        Implements ICommand

        Protected m_category As String
        Protected m_caption As String
        Protected m_message As String
        Protected m_toolTip As String
        Protected m_name As String
        Protected m_enabled As Boolean = True
        Protected m_helpFile As String
        Protected m_helpID As Integer
        Protected m_bitmap As System.Drawing.Bitmap

        Public MustOverride Sub OnCreate(ByVal hook As Object) Implements ICommand.OnCreate
        Public Overridable Sub OnClick() Implements ICommand.OnClick
        End Sub

        Public Overridable ReadOnly Property Enabled() As Boolean Implements ICommand.Enabled
            Get
                Return m_enabled
            End Get
        End Property
        Public Overridable ReadOnly Property Name() As String Implements ICommand.Name
            Get
                Return m_name
            End Get
        End Property
        Public Overridable ReadOnly Property Caption() As String Implements ICommand.Caption
            Get
                Return m_caption
            End Get
        End Property
    End Class

    ''' <summary>A map tool: a command that also gets the mouse and keys; all handlers do nothing
    ''' unless the subclass overrides them.</summary>
    Public MustInherit Class BaseTool
        Inherits BaseCommand
        Implements ITool

        Protected m_cursor As System.Windows.Forms.Cursor

        Public Overridable Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements ITool.OnMouseDown
        End Sub
        Public Overridable Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements ITool.OnMouseMove
        End Sub
        Public Overridable Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements ITool.OnMouseUp
        End Sub
        Public Overridable Sub OnDblClick() Implements ITool.OnDblClick
        End Sub
        Public Overridable Sub OnKeyDown(ByVal keyCode As Integer, ByVal Shift As Integer) Implements ITool.OnKeyDown
        End Sub
        Public Overridable Sub Refresh(ByVal hDC As Integer) Implements ITool.Refresh
        End Sub
        Public Overridable Function Deactivate() As Boolean Implements ITool.Deactivate
            Return True
        End Function
    End Class

    ''' <summary>The items of a toolbar or menu, in the order added; BeginGroup starts a group with the
    ''' next item.</summary>
    Public MustInherit Class BaseCommandBar
        Private ReadOnly m_items As New List(Of String)
        Private ReadOnly m_groups As New List(Of Boolean)
        Private m_beginGroup As Boolean

        Public MustOverride ReadOnly Property Caption() As String
        Public MustOverride ReadOnly Property Name() As String

        Protected Sub AddItem(ByVal id As String)
            m_items.Add(id)
            m_groups.Add(m_beginGroup)
            m_beginGroup = False
        End Sub
        Protected Sub BeginGroup()
            m_beginGroup = True
        End Sub

        Public ReadOnly Property ItemCount() As Integer
            Get
                Return m_items.Count
            End Get
        End Property
        Public Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As IItemDef)
            itemDef.ID = m_items(pos)
            itemDef.Group = m_groups(pos)
        End Sub
    End Class

    Public MustInherit Class BaseToolbar
        Inherits BaseCommandBar
        Implements IToolBarDef

        Private ReadOnly Property Def_ItemCount() As Integer Implements IToolBarDef.ItemCount
            Get
                Return ItemCount
            End Get
        End Property
        Private Sub Def_GetItemInfo(ByVal pos As Integer, ByVal itemDef As IItemDef) Implements IToolBarDef.GetItemInfo
            GetItemInfo(pos, itemDef)
        End Sub
        Private ReadOnly Property Def_Name() As String Implements IToolBarDef.Name
            Get
                Return Name
            End Get
        End Property
        Private ReadOnly Property Def_Caption() As String Implements IToolBarDef.Caption
            Get
                Return Caption
            End Get
        End Property
    End Class

    Public MustInherit Class BaseMenu
        Inherits BaseCommandBar
        Implements IMenuDef

        Private ReadOnly Property Def_ItemCount() As Integer Implements IMenuDef.ItemCount
            Get
                Return ItemCount
            End Get
        End Property
        Private Sub Def_GetItemInfo(ByVal pos As Integer, ByVal itemDef As IItemDef) Implements IMenuDef.GetItemInfo
            GetItemInfo(pos, itemDef)
        End Sub
        Private ReadOnly Property Def_Name() As String Implements IMenuDef.Name
            Get
                Return Name
            End Get
        End Property
        Private ReadOnly Property Def_Caption() As String Implements IMenuDef.Caption
            Get
                Return Caption
            End Get
        End Property
    End Class

End Namespace

Namespace ESRI.ArcGIS.ADF.CATIDs

    ''' <summary>A component category: ArcGIS lists the classes registered in it. Here registration is
    ''' a no-op, as there is no registry to write.</summary>
    Public MustInherit Class ComponentCategory
        Public Shared Sub Register(ByVal regKey As String)
        End Sub
        Public Shared Sub Unregister(ByVal regKey As String)
        End Sub
    End Class

    ''' <summary>ArcMap commands and tools.</summary>
    Public NotInheritable Class MxCommands
        Inherits ComponentCategory
    End Class

    ''' <summary>ArcMap toolbars and menus.</summary>
    Public NotInheritable Class MxCommandBars
        Inherits ComponentCategory
    End Class

    ''' <summary>Geoprocessing function factories.</summary>
    Public NotInheritable Class GPFunctionFactories
        Inherits ComponentCategory
    End Class

End Namespace
