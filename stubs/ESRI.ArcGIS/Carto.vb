' Plain stand-in for ArcGIS Desktop (ArcObjects), namespace ESRI.ArcGIS.Carto: the map (its layers
' and graphics in memory), the active view, the page layout, the graphics container and its
' elements. Only the members FenlaNia calls; drawing and refresh do nothing. The layer types live in
' Carto.Layers.vb.

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Carto

    Public Enum esriViewDrawPhase
        esriViewNone = 0
        esriViewBackground = 1
        esriViewGeography = 2
        esriViewGeoSelection = 4
        esriViewGraphics = 8
        esriViewGraphicSelection = 16
        esriViewForeground = 32
    End Enum

    ''' <summary>Layers handed out one at a time.</summary>
    Public Interface IEnumLayer
        Sub Reset()
        Function [Next]() As ILayer
    End Interface

    ''' <summary>A graphic on the map or the layout: its geometry.</summary>
    Public Interface IElement
        Property Geometry() As IGeometry
    End Interface

    ''' <summary>The name and type text of an element, and a value its maker hangs on it.</summary>
    Public Interface IElementProperties
        Property Name() As String
        Property Type() As String
        Property CustomProperty() As Object
    End Interface

    ''' <summary>Elements handed out one at a time.</summary>
    Public Interface IEnumElement
        Sub Reset()
        Function [Next]() As IElement
    End Interface

    ''' <summary>The graphics of a map or layout, in drawing order.</summary>
    Public Interface IGraphicsContainer
        Sub AddElement(ByVal Element As IElement, ByVal zorder As Integer)
        Sub DeleteElement(ByVal Element As IElement)
        Sub Reset()
        Function [Next]() As IElement
        Function LocateElements(ByVal Point As IPoint, ByVal Tolerance As Double) As IEnumElement
    End Interface

    ''' <summary>A view that draws: the map (data view) or the page layout.</summary>
    Public Interface IActiveView
        Property Extent() As IEnvelope
        ReadOnly Property ScreenDisplay() As ESRI.ArcGIS.Display.IScreenDisplay
        Sub Refresh()
        Sub PartialRefresh(ByVal phase As esriViewDrawPhase, ByVal data As Object, ByVal envelope As IEnvelope)
    End Interface

    ''' <summary>A map: its name, spatial reference and layers.</summary>
    Public Interface IMap
        Property SpatialReference() As ISpatialReference
        ReadOnly Property LayerCount() As Integer
        ReadOnly Property Layer(ByVal index As Integer) As ILayer
        ReadOnly Property Layers(Optional ByVal uid As ESRI.ArcGIS.esriSystem.UID = Nothing, Optional ByVal recursive As Boolean = False) As IEnumLayer
        Sub AddLayer(ByVal Layer As ILayer)
        Sub DeleteLayer(ByVal Layer As ILayer)
    End Interface

    ''' <summary>The page layout of a map document.</summary>
    Public Interface IPageLayout
    End Interface

    ''' <summary>Tables in a map that are not layers.</summary>
    Public Interface IStandaloneTable
    End Interface

    Public Interface IStandaloneTableCollection
        ReadOnly Property StandaloneTableCount() As Integer
        ReadOnly Property StandaloneTable(ByVal index As Integer) As IStandaloneTable
    End Interface

    ''' <summary>A list handed out one item at a time, as IEnumLayer and IEnumElement do.</summary>
    Friend Class ListEnum
        Implements IEnumLayer, IEnumElement
        Private ReadOnly m_items As IList
        Private m_pos As Integer
        Public Sub New(ByVal items As IList)
            m_items = items
        End Sub
        Public Sub Reset() Implements IEnumLayer.Reset, IEnumElement.Reset
            m_pos = 0
        End Sub
        Private Function NextItem() As Object
            If m_pos >= m_items.Count Then Return Nothing
            m_pos += 1
            Return m_items(m_pos - 1)
        End Function
        Private Function NextLayer() As ILayer Implements IEnumLayer.Next
            Return CType(NextItem(), ILayer)
        End Function
        Private Function NextElement() As IElement Implements IEnumElement.Next
            Return CType(NextItem(), IElement)
        End Function
    End Class

    ''' <summary>Elements in drawing order, with a read position for Reset/Next.</summary>
    Public Class GraphicsList
        Implements IGraphicsContainer
        Private ReadOnly m_elements As New List(Of IElement)
        Private m_pos As Integer

        ''' <summary>zorder 0 puts the element on top (at the end), as the callers use it.</summary>
        Public Sub AddElement(ByVal Element As IElement, ByVal zorder As Integer) Implements IGraphicsContainer.AddElement
            m_elements.Add(Element)
            RaiseAdded(Element)
        End Sub
        Public Sub DeleteElement(ByVal Element As IElement) Implements IGraphicsContainer.DeleteElement
            m_selected.Remove(Element)
            If m_elements.Remove(Element) Then RaiseDeleted(Element)
        End Sub
        Public Sub Reset() Implements IGraphicsContainer.Reset
            m_pos = 0
        End Sub
        Public Function [Next]() As IElement Implements IGraphicsContainer.Next
            If m_pos >= m_elements.Count Then Return Nothing
            m_pos += 1
            Return m_elements(m_pos - 1)
        End Function
        ''' <summary>The elements whose geometry's envelope lies within Tolerance of Point, or Nothing
        ''' when none does.</summary>
        Public Function LocateElements(ByVal Point As IPoint, ByVal Tolerance As Double) As IEnumElement Implements IGraphicsContainer.LocateElements
            Dim hits As New List(Of IElement)
            For Each e As IElement In m_elements
                If e.Geometry Is Nothing Then Continue For
                Dim env As IEnvelope = e.Geometry.Envelope
                If Point.X >= env.XMin - Tolerance AndAlso Point.X <= env.XMax + Tolerance AndAlso
                   Point.Y >= env.YMin - Tolerance AndAlso Point.Y <= env.YMax + Tolerance Then hits.Add(e)
            Next
            If hits.Count = 0 Then Return Nothing
            Return New ListEnum(hits)
        End Function
        Public ReadOnly Property Count() As Integer
            Get
                Return m_elements.Count
            End Get
        End Property
    End Class

    ''' <summary>A map in memory: layers in table-of-contents order (top first) and its graphics. It is
    ''' its own active view (the data view) and graphics container.</summary>
    Public Class Map
        Inherits GraphicsList
        Implements IMap, IActiveView, IStandaloneTableCollection

        Private ReadOnly m_layers As New List(Of ILayer)
        Private m_sref As ISpatialReference
        Private m_extent As IEnvelope
        Private ReadOnly m_display As New ESRI.ArcGIS.Display.ScreenDisplay()

        Public Property SpatialReference() As ISpatialReference Implements IMap.SpatialReference
            Get
                Return m_sref
            End Get
            Set(ByVal value As ISpatialReference)
                m_sref = value
            End Set
        End Property
        Public ReadOnly Property LayerCount() As Integer Implements IMap.LayerCount
            Get
                Return m_layers.Count
            End Get
        End Property
        Public ReadOnly Property Layer(ByVal index As Integer) As ILayer Implements IMap.Layer
            Get
                Return m_layers(index)
            End Get
        End Property
        ''' <summary>The layers that implement the interface whose IID is uid.Value (all layers when
        ''' uid is Nothing); recursive also walks into composite (group) layers.</summary>
        Public ReadOnly Property Layers(Optional ByVal uid As ESRI.ArcGIS.esriSystem.UID = Nothing, Optional ByVal recursive As Boolean = False) As IEnumLayer Implements IMap.Layers
            Get
                Dim found As New List(Of ILayer)
                Dim iid As Guid = Guid.Empty
                If uid IsNot Nothing AndAlso uid.Value IsNot Nothing Then iid = New Guid(CStr(uid.Value))
                CollectLayers(m_layers, iid, recursive, found)
                Return New ListEnum(found)
            End Get
        End Property
        Private Shared Sub CollectLayers(ByVal source As IEnumerable(Of ILayer), ByVal iid As Guid, ByVal recursive As Boolean, ByVal found As List(Of ILayer))
            For Each l As ILayer In source
                If iid = Guid.Empty OrElse HasInterface(l, iid) Then found.Add(l)
                Dim composite As ICompositeLayer = TryCast(l, ICompositeLayer)
                If recursive AndAlso composite IsNot Nothing Then
                    Dim inner As New List(Of ILayer)
                    For i As Integer = 0 To composite.Count - 1
                        inner.Add(composite.Layer(i))
                    Next
                    CollectLayers(inner, iid, recursive, found)
                End If
            Next
        End Sub
        Private Shared Function HasInterface(ByVal o As Object, ByVal iid As Guid) As Boolean
            For Each itf As Type In o.GetType().GetInterfaces()
                If itf.IsDefined(GetType(GuidAttribute), False) AndAlso itf.GUID = iid Then Return True
            Next
            Return False
        End Function
        ''' <summary>A new layer goes on top of the table of contents; the first one gives the map its
        ''' spatial reference when it has none.</summary>
        Public Sub AddLayer(ByVal Layer As ILayer) Implements IMap.AddLayer
            m_layers.Insert(0, Layer)
            If m_sref Is Nothing Then
                Dim geo As ESRI.ArcGIS.Geodatabase.IGeoDataset = TryCast(Layer, ESRI.ArcGIS.Geodatabase.IGeoDataset)
                If geo IsNot Nothing Then m_sref = geo.SpatialReference
            End If
            RaiseItemAdded(Layer)
        End Sub
        Public Sub DeleteLayer(ByVal Layer As ILayer) Implements IMap.DeleteLayer
            If m_layers.Remove(Layer) Then RaiseItemDeleted(Layer)
        End Sub

        Public Property Extent() As IEnvelope Implements IActiveView.Extent
            Get
                Return m_extent
            End Get
            Set(ByVal value As IEnvelope)
                m_extent = value
            End Set
        End Property
        Public ReadOnly Property ScreenDisplay() As ESRI.ArcGIS.Display.IScreenDisplay Implements IActiveView.ScreenDisplay
            Get
                Return m_display
            End Get
        End Property
        ''' <summary>Nothing is drawn on screen here.</summary>
        Public Sub Refresh() Implements IActiveView.Refresh
        End Sub
        Public Sub PartialRefresh(ByVal phase As esriViewDrawPhase, ByVal data As Object, ByVal envelope As IEnvelope) Implements IActiveView.PartialRefresh
        End Sub

        ''' <summary>The stand-in map holds no stand-alone tables.</summary>
        Public ReadOnly Property StandaloneTableCount() As Integer Implements IStandaloneTableCollection.StandaloneTableCount
            Get
                Return 0
            End Get
        End Property
        Public ReadOnly Property StandaloneTable(ByVal index As Integer) As IStandaloneTable Implements IStandaloneTableCollection.StandaloneTable
            Get
                Throw New ArgumentOutOfRangeException("index")
            End Get
        End Property
    End Class

    ''' <summary>The page layout in memory: its graphics; it is its own active view.</summary>
    Public Class PageLayout
        Inherits GraphicsList
        Implements IPageLayout, IActiveView

        Private m_extent As IEnvelope
        Private ReadOnly m_display As New ESRI.ArcGIS.Display.ScreenDisplay()
        Private m_map As IMap

        ''' <summary>The map whose frame the layout shows (the document sets it).</summary>
        Public Property ShownMap() As IMap
            Get
                Return m_map
            End Get
            Set(ByVal value As IMap)
                m_map = value
            End Set
        End Property
        Public Property Extent() As IEnvelope Implements IActiveView.Extent
            Get
                Return m_extent
            End Get
            Set(ByVal value As IEnvelope)
                m_extent = value
            End Set
        End Property
        Public ReadOnly Property ScreenDisplay() As ESRI.ArcGIS.Display.IScreenDisplay Implements IActiveView.ScreenDisplay
            Get
                Return m_display
            End Get
        End Property
        Public Sub Refresh() Implements IActiveView.Refresh
        End Sub
        Public Sub PartialRefresh(ByVal phase As esriViewDrawPhase, ByVal data As Object, ByVal envelope As IEnvelope) Implements IActiveView.PartialRefresh
        End Sub
    End Class

End Namespace
