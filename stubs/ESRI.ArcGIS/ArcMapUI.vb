' Plain stand-in for ArcGIS Desktop (ArcObjects), namespace ESRI.ArcGIS.ArcMapUI: the map
' application, its map document (focus map, page layout, active view) and the application class
' the host example builds. Only the members FenlaNia calls; drawing does nothing.

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework

Namespace ESRI.ArcGIS.ArcMapUI

    ''' <summary>The map application. It is reached as an IApplication too, so it carries its
    ''' members.</summary>
    Public Interface IMxApplication
        Inherits IApplication
    End Interface

    ''' <summary>A map document: the focus map, the page layout and the view shown.</summary>
    Public Interface IMxDocument
        Inherits IDocument
        Property FocusMap() As IMap
        ReadOnly Property PageLayout() As IPageLayout
        Property ActiveView() As IActiveView
        Sub UpdateContents()
    End Interface

    ''' <summary>A map document in memory: one focus map (a Map) and a page layout; the data view is
    ''' the active view.</summary>
    Public Class MxDocument
        Implements IMxDocument

        Private m_map As IMap = New Map()
        Private ReadOnly m_layout As New PageLayout()
        Private m_view As IActiveView

        Public Sub New()
            m_layout.ShownMap = m_map
        End Sub

        Public Property FocusMap() As IMap Implements IMxDocument.FocusMap
            Get
                Return m_map
            End Get
            Set(ByVal value As IMap)
                m_map = value
                m_layout.ShownMap = value
                m_view = Nothing
            End Set
        End Property
        Public ReadOnly Property PageLayout() As IPageLayout Implements IMxDocument.PageLayout
            Get
                Return m_layout
            End Get
        End Property
        Public Property ActiveView() As IActiveView Implements IMxDocument.ActiveView
            Get
                If m_view Is Nothing Then Return CType(m_map, IActiveView)
                Return m_view
            End Get
            Set(ByVal value As IActiveView)
                m_view = value
            End Set
        End Property
        ''' <summary>The table of contents is not drawn here.</summary>
        Public Sub UpdateContents() Implements IMxDocument.UpdateContents
        End Sub
    End Class

    ''' <summary>The map application in memory: a document and a main window handle (none here).</summary>
    Public Class MxApplication
        Implements IMxApplication

        Private ReadOnly m_doc As New MxDocument()

        Public ReadOnly Property Document() As IDocument Implements IApplication.Document
            Get
                Return m_doc
            End Get
        End Property
        Public ReadOnly Property hWnd() As Integer Implements IApplication.hWnd
            Get
                Return 0
            End Get
        End Property
        Private ReadOnly m_editor As New ESRI.ArcGIS.Editor.Editor()
        ''' <summary>The one extension loaded here is the editor, named by its ProgId or CLSID.</summary>
        Public Function FindExtensionByCLSID(ByVal extensionCLSID As ESRI.ArcGIS.esriSystem.UID) As IExtension Implements IApplication.FindExtensionByCLSID
            If extensionCLSID Is Nothing Then Return Nothing
            Select Case CStr(extensionCLSID.Value)
                Case "esriEditor.Editor", "{F8842F20-BB23-11D0-802B-0000F8037368}"
                    Return m_editor
            End Select
            Return Nothing
        End Function
    End Class

    ''' <summary>The attribute query dialog: asks a where clause for a layer; on OK its QueryFilter
    ''' holds it. Here the dialog is a small window with the clause's text box.</summary>
    Public Class QueryAttributes
        Public Property Application() As IApplication
        Public Property Layer() As ILayer
        Public Property SelectFeaturesInLayerOnOK() As Boolean
        Public Property QueryFilter() As ESRI.ArcGIS.Geodatabase.IQueryFilter

        ''' <summary>Shows the dialog; True when the user closes it with OK.</summary>
        Public Function DoModal(ByVal hWnd As Integer) As Boolean
            Using dlg As New System.Windows.Forms.Form()
                Dim txt As New System.Windows.Forms.TextBox()
                Dim ok As New System.Windows.Forms.Button()
                Dim cancel As New System.Windows.Forms.Button()
                dlg.Text = "Select By Attributes" & If(Layer Is Nothing, "", ": " & Layer.Name)
                dlg.ClientSize = New System.Drawing.Size(360, 80)
                txt.SetBounds(8, 8, 344, 20)
                If QueryFilter IsNot Nothing Then txt.Text = QueryFilter.WhereClause
                ok.Text = "OK"
                ok.DialogResult = System.Windows.Forms.DialogResult.OK
                ok.SetBounds(196, 46, 75, 25)
                cancel.Text = "Cancel"
                cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
                cancel.SetBounds(277, 46, 75, 25)
                dlg.AcceptButton = ok
                dlg.CancelButton = cancel
                dlg.Controls.AddRange(New System.Windows.Forms.Control() {txt, ok, cancel})
                If dlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return False
                Dim filter As New ESRI.ArcGIS.Geodatabase.QueryFilter()
                filter.WhereClause = txt.Text
                QueryFilter = filter
                Return True
            End Using
        End Function
    End Class

End Namespace
