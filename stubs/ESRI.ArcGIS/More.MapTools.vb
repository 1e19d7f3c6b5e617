' Plain stand-in for ArcGIS Desktop (ArcObjects): additions for FenlaNia's map tools.
' The events of the map's graphics, view, map and document, the editor's events, and the rubber-band
' feedbacks a tool draws while the user sketches (here they keep the points given to them). Only the
' members FenlaNia calls.

Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Carto

    Public Delegate Sub IGraphicsContainerEvents_AddElementEventHandler(ByVal Element As IElement)
    Public Delegate Sub IGraphicsContainerEvents_ElementDeletedEventHandler(ByVal Element As IElement)
    Public Delegate Sub IGraphicsContainerEvents_ElementUpdatedEventHandler(ByVal Element As IElement)

    ''' <summary>What happens to the graphics of a container: added, deleted, changed.</summary>
    Public Interface IGraphicsContainerEvents_Event
        Event AddElement As IGraphicsContainerEvents_AddElementEventHandler
        Event ElementDeleted As IGraphicsContainerEvents_ElementDeletedEventHandler
        Event ElementUpdated As IGraphicsContainerEvents_ElementUpdatedEventHandler
    End Interface

    Partial Public Class GraphicsList
        Implements IGraphicsContainerEvents_Event
        Public Event AddElementEvent As IGraphicsContainerEvents_AddElementEventHandler Implements IGraphicsContainerEvents_Event.AddElement
        Public Event ElementDeleted As IGraphicsContainerEvents_ElementDeletedEventHandler Implements IGraphicsContainerEvents_Event.ElementDeleted
        Public Event ElementUpdated As IGraphicsContainerEvents_ElementUpdatedEventHandler Implements IGraphicsContainerEvents_Event.ElementUpdated
        Protected Sub RaiseAdded(ByVal e As IElement)
            RaiseEvent AddElementEvent(e)
        End Sub
        Protected Sub RaiseDeleted(ByVal e As IElement)
            RaiseEvent ElementDeleted(e)
        End Sub
    End Class

    ''' <summary>The map's own graphics layer (the map is its graphics container).</summary>
    Partial Public Interface IMap
        ReadOnly Property BasicGraphicsLayer() As Object
    End Interface

    ''' <summary>The map tells of layers added and deleted (as its view does) and of layers renamed
    ''' through RenameLayer.</summary>
    Partial Public Class Map
        Implements IActiveViewEvents_Event, IMapEvents_Event
        Public Event ItemAdded As IActiveViewEvents_ItemAddedEventHandler Implements IActiveViewEvents_Event.ItemAdded
        Public Event ItemDeleted As IActiveViewEvents_ItemDeletedEventHandler Implements IActiveViewEvents_Event.ItemDeleted
        Public Event ItemReordered As IActiveViewEvents_ItemReorderedEventHandler Implements IActiveViewEvents_Event.ItemReordered
        Public Event LayerNameChanged As IMapEvents_LayerNameChangedEventHandler Implements IMapEvents_Event.LayerNameChanged
        Private Sub RaiseItemAdded(ByVal Item As Object)
            RaiseEvent ItemAdded(Item)
        End Sub
        Private Sub RaiseItemDeleted(ByVal Item As Object)
            RaiseEvent ItemDeleted(Item)
        End Sub
        ''' <summary>Renames a layer as the table of contents does, telling the map's listeners.</summary>
        Public Sub RenameLayer(ByVal Layer As ILayer, ByVal newName As String)
            Layer.Name = newName
            RaiseEvent LayerNameChanged(Layer)
        End Sub
        Private ReadOnly Property Map_BasicGraphicsLayer() As Object Implements IMap.BasicGraphicsLayer
            Get
                Return Me
            End Get
        End Property
    End Class

    Public Delegate Sub IActiveViewEvents_ItemAddedEventHandler(ByVal Item As Object)
    Public Delegate Sub IActiveViewEvents_ItemDeletedEventHandler(ByVal Item As Object)
    Public Delegate Sub IActiveViewEvents_ItemReorderedEventHandler(ByVal Item As Object, ByVal toIndex As Integer)

    ''' <summary>Layers added to, deleted from and moved in the view.</summary>
    Public Interface IActiveViewEvents_Event
        Event ItemAdded As IActiveViewEvents_ItemAddedEventHandler
        Event ItemDeleted As IActiveViewEvents_ItemDeletedEventHandler
        Event ItemReordered As IActiveViewEvents_ItemReorderedEventHandler
    End Interface

    Public Delegate Sub IMapEvents_LayerNameChangedEventHandler(ByVal Layer As Object)

    ''' <summary>A layer of the map renamed.</summary>
    Public Interface IMapEvents_Event
        Event LayerNameChanged As IMapEvents_LayerNameChangedEventHandler
    End Interface

End Namespace

Namespace ESRI.ArcGIS.ArcMapUI

    Public Delegate Sub IDocumentEvents_NewDocumentEventHandler()
    Public Delegate Sub IDocumentEvents_OpenDocumentEventHandler()

    ''' <summary>A document opened or made new.</summary>
    Public Interface IDocumentEvents_Event
        Event NewDocument As IDocumentEvents_NewDocumentEventHandler
        Event OpenDocument As IDocumentEvents_OpenDocumentEventHandler
    End Interface

End Namespace

Namespace ESRI.ArcGIS.Editor

    Public Delegate Sub IEditEvents_OnCurrentLayerChangedEventHandler()
    Public Delegate Sub IEditEvents_OnStartEditingEventHandler()
    Public Delegate Sub IEditEvents_OnStopEditingEventHandler(ByVal save As Boolean)

    ''' <summary>The stand-in editor never opens an edit session, so these are never raised. It is
    ''' the application's editor extension.</summary>
    Partial Public Class Editor
        Implements ESRI.ArcGIS.Framework.IExtension
        Public Event OnCurrentLayerChanged As IEditEvents_OnCurrentLayerChangedEventHandler
        Public Event OnStartEditing As IEditEvents_OnStartEditingEventHandler
        Public Event OnStopEditing As IEditEvents_OnStopEditingEventHandler
    End Class

End Namespace

Namespace ESRI.ArcGIS.Display

    ''' <summary>A rubber band following the mouse while the user sketches.</summary>
    Public Interface IDisplayFeedback
        Property Display() As IScreenDisplay
        Sub MoveTo(ByVal Point As IPoint)
        Sub Refresh(ByVal hDC As Integer)
    End Interface

    Public Interface INewLineFeedback
        Inherits IDisplayFeedback
        Sub Start(ByVal Point As IPoint)
        Sub AddPoint(ByVal Point As IPoint)
        Function [Stop]() As IPolyline
    End Interface

    Public Interface INewPolygonFeedback
        Inherits IDisplayFeedback
        Sub Start(ByVal Point As IPoint)
        Sub AddPoint(ByVal Point As IPoint)
        Function [Stop]() As IPolygon
    End Interface

    ''' <summary>Keeps the points the sketch was given; nothing is drawn. MoveTo only moves the
    ''' rubber band's loose end, which is not part of the sketch.</summary>
    Public MustInherit Class SketchFeedback
        Implements IDisplayFeedback
        Protected ReadOnly m_points As New List(Of IPoint)
        Public Property Display As IScreenDisplay Implements IDisplayFeedback.Display
        Public Sub MoveTo(ByVal Point As IPoint) Implements IDisplayFeedback.MoveTo
        End Sub
        Public Sub Refresh(ByVal hDC As Integer) Implements IDisplayFeedback.Refresh
        End Sub
        Protected Sub Begin(ByVal Point As IPoint)
            m_points.Clear()
            m_points.Add(Point)
        End Sub
        Protected Sub Add(ByVal Point As IPoint)
            m_points.Add(Point)
        End Sub
        Protected Function Finish(ByVal g As PartsGeometry) As PartsGeometry
            For Each p As IPoint In m_points
                g.AddPoint(p)
            Next
            m_points.Clear()
            Return g
        End Function
    End Class

    Public Class NewLineFeedback
        Inherits SketchFeedback
        Implements INewLineFeedback
        Public Sub Start(ByVal Point As IPoint) Implements INewLineFeedback.Start
            Begin(Point)
        End Sub
        Public Sub AddPoint(ByVal Point As IPoint) Implements INewLineFeedback.AddPoint
            Add(Point)
        End Sub
        ''' <summary>The sketched line; Nothing when fewer than two points were given.</summary>
        Public Function [Stop]() As IPolyline Implements INewLineFeedback.Stop
            If m_points.Count < 2 Then m_points.Clear() : Return Nothing
            Return CType(Finish(New Polyline), IPolyline)
        End Function
    End Class

    Public Class NewPolygonFeedback
        Inherits SketchFeedback
        Implements INewPolygonFeedback
        Public Sub Start(ByVal Point As IPoint) Implements INewPolygonFeedback.Start
            Begin(Point)
        End Sub
        Public Sub AddPoint(ByVal Point As IPoint) Implements INewPolygonFeedback.AddPoint
            Add(Point)
        End Sub
        ''' <summary>The sketched ring, closed; Nothing when fewer than three points were given.</summary>
        Public Function [Stop]() As IPolygon Implements INewPolygonFeedback.Stop
            If m_points.Count < 3 Then m_points.Clear() : Return Nothing
            Dim pg As Polygon = CType(Finish(New Polygon), Polygon)
            pg.Close()
            Return pg
        End Function
    End Class

End Namespace

Namespace ESRI.ArcGIS.Geometry

    ''' <summary>The outline of a polygon as a polyline.</summary>
    Public Interface ITopologicalOperator2
        ReadOnly Property Boundary() As IGeometry
    End Interface

    Partial Public Class Polygon
        Implements ITopologicalOperator2
        ''' <summary>The rings, each a path of the polyline.</summary>
        Public ReadOnly Property Boundary As IGeometry Implements ITopologicalOperator2.Boundary
            Get
                Dim pl As New Polyline
                For Each part In Parts
                    pl.Parts.Add(part.Select(Function(p) CType(CType(p, ESRI.ArcGIS.esriSystem.IClone).Clone(), IPoint)).ToList())
                Next
                pl.SpatialReference = SpatialReference
                Return pl
            End Get
        End Property
    End Class

End Namespace

Namespace ESRI.ArcGIS.Display

    Public Enum esriScreenCache
        esriAllScreenCaches = -2
        esriNoScreenCache = -1
    End Enum

    ''' <summary>The part of the screen to redraw; nothing is drawn here, so it only keeps the shapes.</summary>
    Public Interface IInvalidArea
        Property Display() As IScreenDisplay
        Sub Add(ByVal geometry As Object)
        Sub Invalidate(ByVal screenCache As Short)
    End Interface

    Public Class InvalidArea
        Implements IInvalidArea
        Private ReadOnly m_shapes As New List(Of Object)
        Public Property Display As IScreenDisplay Implements IInvalidArea.Display
        Public Sub Add(ByVal geometry As Object) Implements IInvalidArea.Add
            m_shapes.Add(geometry)
        End Sub
        Public Sub Invalidate(ByVal screenCache As Short) Implements IInvalidArea.Invalidate
            m_shapes.Clear()
        End Sub
    End Class

End Namespace

Namespace ESRI.ArcGIS.Framework

    ''' <summary>The application's mouse cursor: 2 is the hourglass (wait) cursor.</summary>
    Public Interface IMouseCursor
        Sub SetCursor(ByVal cursorID As Object)
    End Interface

    Public Class MouseCursor
        Implements IMouseCursor
        Public Sub SetCursor(ByVal cursorID As Object) Implements IMouseCursor.SetCursor
            System.Windows.Forms.Cursor.Current = If(CInt(cursorID) = 2, System.Windows.Forms.Cursors.WaitCursor, System.Windows.Forms.Cursors.Default)
        End Sub
    End Class

    Public Class MouseCursorClass
        Inherits MouseCursor
    End Class

End Namespace

Namespace ESRI.ArcGIS.Carto

    ''' <summary>An element's properties with the value its maker hangs on it.</summary>
    Public Interface IElementProperties2
        Inherits IElementProperties
    End Interface

End Namespace

Namespace ESRI.ArcGIS.Geometry

    ''' <summary>A polyline's end points can be set: on an empty line the first set starts it, the
    ''' second adds the other end; otherwise the end point is moved.</summary>
    Partial Public Interface IPolyline
        Shadows Property FromPoint() As IPoint
        Shadows Property ToPoint() As IPoint
    End Interface

    Partial Public Class Polyline
        Private Property Line_FromPoint As IPoint Implements IPolyline.FromPoint
            Get
                Return FromPoint
            End Get
            Set(ByVal value As IPoint)
                Dim p As IPoint = CType(CType(value, ESRI.ArcGIS.esriSystem.IClone).Clone(), IPoint)
                If Parts.Count = 0 OrElse Parts(0).Count = 0 Then
                    AddPoint(p)
                Else
                    Parts(0)(0) = p
                End If
            End Set
        End Property
        Private Property Line_ToPoint As IPoint Implements IPolyline.ToPoint
            Get
                Return ToPoint
            End Get
            Set(ByVal value As IPoint)
                Dim p As IPoint = CType(CType(value, ESRI.ArcGIS.esriSystem.IClone).Clone(), IPoint)
                If PointCount < 2 Then
                    AddPoint(p)
                Else
                    Dim last As List(Of IPoint) = Parts(Parts.Count - 1)
                    last(last.Count - 1) = p
                End If
            End Set
        End Property
    End Class

End Namespace

Namespace ESRI.ArcGIS.Display

    ''' <summary>The screen display keeps the points the pointer is dragged through, in map units,
    ''' for a rubber band tracking it (the host puts a drag's points here as the user makes it).</summary>
    Partial Public Class ScreenDisplay
        Public ReadOnly Property PointerTrack As New Queue(Of IPoint)
    End Class

    ''' <summary>Tracks a new shape with the pointer, returning it when the button is released.</summary>
    Public Interface IRubberBand
        Function TrackNew(ByVal ScreenDisplay As IScreenDisplay, ByVal symbol As Object) As IGeometry
    End Interface

    ''' <summary>A line from where the pointer was pressed to where it was released: the first and last
    ''' points of the display's pointer track; Nothing when the pointer did not move.</summary>
    Public Class RubberLine
        Implements IRubberBand
        Public Function TrackNew(ByVal ScreenDisplay As IScreenDisplay, ByVal symbol As Object) As IGeometry Implements IRubberBand.TrackNew
            Dim track As Queue(Of IPoint) = CType(ScreenDisplay, ScreenDisplay).PointerTrack
            If track.Count < 2 Then track.Clear() : Return Nothing
            Dim pl As New Polyline
            pl.AddPoint(track.Peek())
            pl.AddPoint(track.Last())
            track.Clear()
            Return pl
        End Function
    End Class

End Namespace

Namespace ESRI.ArcGIS.ArcMapUI

    ''' <summary>How near a click must be to a feature or graphic to hit it, in map units.</summary>
    Partial Public Interface IMxDocument
        ReadOnly Property SearchTolerance() As Double
    End Interface

    ''' <summary>The search tolerance is 3 pixels, as ArcMap's default; one pixel is one map unit on
    ''' the stand-in's display.</summary>
    Partial Public Class MxDocument
        Public ReadOnly Property SearchTolerance As Double Implements IMxDocument.SearchTolerance
            Get
                Return 3
            End Get
        End Property
    End Class

End Namespace

Namespace ESRI.ArcGIS.Carto

    ''' <summary>The selected graphics of a container.</summary>
    Public Interface IGraphicsContainerSelect
        Sub SelectElement(ByVal Element As IElement)
        Sub UnselectAllElements()
        ReadOnly Property ElementSelectionCount() As Integer
    End Interface

    Partial Public Class GraphicsList
        Implements IGraphicsContainerSelect
        Private ReadOnly m_selected As New List(Of IElement)
        Public Sub SelectElement(ByVal Element As IElement) Implements IGraphicsContainerSelect.SelectElement
            If Not m_selected.Contains(Element) Then m_selected.Add(Element)
        End Sub
        Public Sub UnselectAllElements() Implements IGraphicsContainerSelect.UnselectAllElements
            m_selected.Clear()
        End Sub
        Public ReadOnly Property ElementSelectionCount As Integer Implements IGraphicsContainerSelect.ElementSelectionCount
            Get
                Return m_selected.Count
            End Get
        End Property
    End Class

End Namespace

Namespace ESRI.ArcGIS.Geometry

    Public Interface ITopologicalOperator3
        Inherits ITopologicalOperator2
    End Interface

    Partial Public Class Polygon
        Implements ITopologicalOperator3
    End Class

End Namespace
