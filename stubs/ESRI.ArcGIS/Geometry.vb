' Plain stand-in for ArcGIS Desktop (ArcObjects), namespace ESRI.ArcGIS.Geometry: points, envelopes,
' polylines, polygons, multipoints and multipatches held in memory as lists of parts of points (Z
' kept), and spatial references by name or WKT only (no reprojection). Only the members FenlaNia calls.

Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Geometry

    Public Enum esriGeometryType
        esriGeometryNull = 0
        esriGeometryPoint = 1
        esriGeometryMultipoint = 2
        esriGeometryPolyline = 3
        esriGeometryPolygon = 4
        esriGeometryEnvelope = 5
        esriGeometryPath = 6
        esriGeometryAny = 7
        esriGeometryMultiPatch = 9
        esriGeometryRing = 11
        esriGeometryLine = 13
        esriGeometryBag = 17
    End Enum

    Public Interface IGeometry
        ReadOnly Property GeometryType() As esriGeometryType
        ReadOnly Property Envelope() As IEnvelope
        ReadOnly Property IsEmpty() As Boolean
        Property SpatialReference() As ISpatialReference
        Sub SetEmpty()
        Sub Project(ByVal newReferenceSystem As ISpatialReference)
    End Interface

    Public Interface IZAware
        Property ZAware() As Boolean
    End Interface

    Public Interface IPoint
        Inherits IGeometry
        Property X() As Double
        Property Y() As Double
        Property Z() As Double
        Property M() As Double
        Sub PutCoords(ByVal X As Double, ByVal Y As Double)
    End Interface

    Public Interface IEnvelope
        Inherits IGeometry
        Property XMin() As Double
        Property YMin() As Double
        Property XMax() As Double
        Property YMax() As Double
        Property ZMin() As Double
        Property ZMax() As Double
        Property Width() As Double
        Property Height() As Double
        Sub PutCoords(ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double)
        Sub Union(ByVal other As IEnvelope)
        Sub Expand(ByVal dx As Double, ByVal dy As Double, ByVal asRatio As Boolean)
    End Interface

    Public Interface IPointCollection
        ReadOnly Property PointCount() As Integer
        ReadOnly Property Point(ByVal i As Integer) As IPoint
        Sub AddPoint(ByVal inPoint As IPoint, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing)
    End Interface

    Public Interface IGeometryCollection
        ReadOnly Property GeometryCount() As Integer
        ReadOnly Property Geometry(ByVal index As Integer) As IGeometry
    End Interface

    Public Interface ICurve
        Inherits IGeometry
        ReadOnly Property Length() As Double
        ReadOnly Property FromPoint() As IPoint
        ReadOnly Property ToPoint() As IPoint
    End Interface

    Public Interface IPolyline
        Inherits ICurve
    End Interface

    Public Interface IPolygon
        Inherits ICurve
        Sub Close()
    End Interface

    Public Interface IArea
        ReadOnly Property Area() As Double
    End Interface

    Public Class Point
        Implements IPoint, IZAware, IClone
        Public Property X As Double Implements IPoint.X
        Public Property Y As Double Implements IPoint.Y
        Public Property Z As Double = Double.NaN Implements IPoint.Z
        Public Property M As Double = Double.NaN Implements IPoint.M
        Private m_empty As Boolean = True
        Public Sub PutCoords(X As Double, Y As Double) Implements IPoint.PutCoords
            Me.X = X : Me.Y = Y : m_empty = False
        End Sub
        Public ReadOnly Property GeometryType As esriGeometryType Implements IGeometry.GeometryType
            Get
                Return esriGeometryType.esriGeometryPoint
            End Get
        End Property
        Public ReadOnly Property Envelope As IEnvelope Implements IGeometry.Envelope
            Get
                Dim e As New Envelope
                e.PutCoords(X, Y, X, Y)
                Return e
            End Get
        End Property
        Public ReadOnly Property IsEmpty As Boolean Implements IGeometry.IsEmpty
            Get
                Return m_empty AndAlso X = 0 AndAlso Y = 0
            End Get
        End Property
        Public Property SpatialReference As ISpatialReference Implements IGeometry.SpatialReference
        Public Sub SetEmpty() Implements IGeometry.SetEmpty
            X = 0 : Y = 0 : Z = Double.NaN : m_empty = True
        End Sub
        ''' <summary>
        ''' Only replaces the spatial reference and leaves X and Y as they are, while ArcObjects'
        ''' Project converts the coordinates into the new system.
        ''' </summary>
        Public Sub Project(newReferenceSystem As ISpatialReference) Implements IGeometry.Project
            SpatialReference = newReferenceSystem
        End Sub
        Public Property ZAware As Boolean Implements IZAware.ZAware
        Public Function Clone() As IClone Implements IClone.Clone
            Return CType(MemberwiseClone(), IClone)
        End Function
    End Class

    Public Class PointClass
        Inherits Point
    End Class

    Public Class Envelope
        Implements IEnvelope, IZAware, IClone
        Private m_empty As Boolean = True
        Public Property XMin As Double Implements IEnvelope.XMin
        Public Property YMin As Double Implements IEnvelope.YMin
        Public Property XMax As Double Implements IEnvelope.XMax
        Public Property YMax As Double Implements IEnvelope.YMax
        Public Property ZMin As Double Implements IEnvelope.ZMin
        Public Property ZMax As Double Implements IEnvelope.ZMax
        ''' <summary>Setting it keeps the left side and moves the right one.</summary>
        Public Property Width As Double Implements IEnvelope.Width
            Get
                Return XMax - XMin
            End Get
            Set(value As Double)
                XMax = XMin + value
            End Set
        End Property
        ''' <summary>Setting it keeps the lower side and moves the upper one.</summary>
        Public Property Height As Double Implements IEnvelope.Height
            Get
                Return YMax - YMin
            End Get
            Set(value As Double)
                YMax = YMin + value
            End Set
        End Property
        Public Sub PutCoords(XMin As Double, YMin As Double, XMax As Double, YMax As Double) Implements IEnvelope.PutCoords
            Me.XMin = Math.Min(XMin, XMax) : Me.XMax = Math.Max(XMin, XMax)
            Me.YMin = Math.Min(YMin, YMax) : Me.YMax = Math.Max(YMin, YMax)
            m_empty = False
        End Sub
        Public Sub Union(other As IEnvelope) Implements IEnvelope.Union
            If other Is Nothing OrElse other.IsEmpty Then Return
            If m_empty Then
                PutCoords(other.XMin, other.YMin, other.XMax, other.YMax)
            Else
                PutCoords(Math.Min(XMin, other.XMin), Math.Min(YMin, other.YMin), Math.Max(XMax, other.XMax), Math.Max(YMax, other.YMax))
            End If
        End Sub
        Public Sub Expand(dx As Double, dy As Double, asRatio As Boolean) Implements IEnvelope.Expand
            If asRatio Then
                Dim w As Double = Width * (dx - 1) / 2, h As Double = Height * (dy - 1) / 2
                PutCoords(XMin - w, YMin - h, XMax + w, YMax + h)
            Else
                PutCoords(XMin - dx, YMin - dy, XMax + dx, YMax + dy)
            End If
        End Sub
        Public ReadOnly Property GeometryType As esriGeometryType Implements IGeometry.GeometryType
            Get
                Return esriGeometryType.esriGeometryEnvelope
            End Get
        End Property
        Public ReadOnly Property Envelope As IEnvelope Implements IGeometry.Envelope
            Get
                Return Me
            End Get
        End Property
        Public ReadOnly Property IsEmpty As Boolean Implements IGeometry.IsEmpty
            Get
                Return m_empty
            End Get
        End Property
        Public Property SpatialReference As ISpatialReference Implements IGeometry.SpatialReference
        Public Sub SetEmpty() Implements IGeometry.SetEmpty
            m_empty = True
            XMin = 0 : XMax = 0 : YMin = 0 : YMax = 0
        End Sub
        ''' <summary>
        ''' As with Point.Project, the bounds are kept and only the reference changes, unlike
        ''' ArcObjects, which reprojects them.
        ''' </summary>
        Public Sub Project(newReferenceSystem As ISpatialReference) Implements IGeometry.Project
            SpatialReference = newReferenceSystem
        End Sub
        Public Property ZAware As Boolean Implements IZAware.ZAware
        Public Function Clone() As IClone Implements IClone.Clone
            Return CType(MemberwiseClone(), IClone)
        End Function
    End Class

    ''' <summary>The common part of polylines, polygons, multipoints and multipatches: parts of points.</summary>
    Public MustInherit Class PartsGeometry
        Implements IGeometry, IPointCollection, IGeometryCollection, IZAware, IClone
        ''' <summary>The parts (paths, rings, patches), each a list of points.</summary>
        Public Parts As New List(Of List(Of IPoint))
        Public MustOverride ReadOnly Property GeometryType As esriGeometryType Implements IGeometry.GeometryType
        Public ReadOnly Property Envelope As IEnvelope Implements IGeometry.Envelope
            Get
                Dim e As New Envelope
                Dim first As Boolean = True
                For Each part In Parts
                    For Each p In part
                        If first Then
                            e.PutCoords(p.X, p.Y, p.X, p.Y) : e.ZMin = p.Z : e.ZMax = p.Z : first = False
                        Else
                            e.PutCoords(Math.Min(e.XMin, p.X), Math.Min(e.YMin, p.Y), Math.Max(e.XMax, p.X), Math.Max(e.YMax, p.Y))
                            If Not Double.IsNaN(p.Z) Then e.ZMin = Math.Min(e.ZMin, p.Z) : e.ZMax = Math.Max(e.ZMax, p.Z)
                        End If
                    Next
                Next
                Return e
            End Get
        End Property
        Public ReadOnly Property IsEmpty As Boolean Implements IGeometry.IsEmpty
            Get
                Return PointCount = 0
            End Get
        End Property
        Public Property SpatialReference As ISpatialReference Implements IGeometry.SpatialReference
        Public Sub SetEmpty() Implements IGeometry.SetEmpty
            Parts.Clear()
        End Sub
        ''' <summary>
        ''' Only the reference changes and no point in Parts is moved, unlike ArcObjects, which
        ''' reprojects every vertex.
        ''' </summary>
        Public Sub Project(newReferenceSystem As ISpatialReference) Implements IGeometry.Project
            SpatialReference = newReferenceSystem
        End Sub
        Public ReadOnly Property PointCount As Integer Implements IPointCollection.PointCount
            Get
                Return Parts.Sum(Function(p) p.Count)
            End Get
        End Property
        Public ReadOnly Property Point(i As Integer) As IPoint Implements IPointCollection.Point
            Get
                For Each part In Parts
                    If i < part.Count Then Return CType(CType(part(i), IClone).Clone(), IPoint)
                    i -= part.Count
                Next
                Throw New ArgumentOutOfRangeException(NameOf(i))
            End Get
        End Property
        ''' <summary>
        ''' The before and after arguments are ignored: the point is always cloned onto the end of
        ''' the last part (a new part only when there is none), whereas ArcObjects inserts it before
        ''' or after the given index.
        ''' </summary>
        Public Sub AddPoint(inPoint As IPoint, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements IPointCollection.AddPoint
            If Parts.Count = 0 Then Parts.Add(New List(Of IPoint))
            Parts(Parts.Count - 1).Add(CType(CType(inPoint, IClone).Clone(), IPoint))
        End Sub
        Public ReadOnly Property GeometryCount As Integer Implements IGeometryCollection.GeometryCount
            Get
                Return Parts.Count
            End Get
        End Property
        ''' <summary>
        ''' For a geometry that is not a Polygon, the part comes back as a one-part Polyline rather
        ''' than the path ArcObjects gives. The part's point list is shared, not copied, so changing
        ''' it through the result changes this geometry too.
        ''' </summary>
        Public ReadOnly Property Geometry(index As Integer) As IGeometry Implements IGeometryCollection.Geometry
            Get
                Dim g As Polyline = If(TypeOf Me Is Polygon, New Ring(), New Polyline())
                g.Parts.Add(Parts(index))
                Return g
            End Get
        End Property
        Public Property ZAware As Boolean Implements IZAware.ZAware
        Public Function Clone() As IClone Implements IClone.Clone
            Dim c As PartsGeometry = CType(MemberwiseClone(), PartsGeometry)
            c.Parts = Parts.Select(Function(part) part.Select(Function(p) CType(CType(p, IClone).Clone(), IPoint)).ToList()).ToList()
            Return c
        End Function
        ''' <summary>Length of all parts in the XY plane.</summary>
        Protected Function PartsLength() As Double
            Dim total As Double = 0
            For Each part In Parts
                For i As Integer = 1 To part.Count - 1
                    total += Math.Sqrt((part(i).X - part(i - 1).X) ^ 2 + (part(i).Y - part(i - 1).Y) ^ 2)
                Next
            Next
            Return total
        End Function
    End Class

    Public Class Polyline
        Inherits PartsGeometry
        Implements IPolyline
        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPolyline
            End Get
        End Property
        Public ReadOnly Property Length As Double Implements ICurve.Length
            Get
                Return PartsLength()
            End Get
        End Property
        Public ReadOnly Property FromPoint As IPoint Implements ICurve.FromPoint
            Get
                Return Parts(0)(0)
            End Get
        End Property
        Public ReadOnly Property ToPoint As IPoint Implements ICurve.ToPoint
            Get
                Dim last = Parts(Parts.Count - 1)
                Return last(last.Count - 1)
            End Get
        End Property
    End Class

    Public Class PolylineClass
        Inherits Polyline
    End Class

    Public Class Polygon
        Inherits PartsGeometry
        Implements IPolygon, IArea
        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPolygon
            End Get
        End Property
        ''' <summary>
        ''' Sums the segments as stored, so a ring not yet closed by Close lacks its closing
        ''' segment, while ArcObjects counts each ring's full perimeter.
        ''' </summary>
        Public ReadOnly Property Length As Double Implements ICurve.Length
            Get
                Return PartsLength()
            End Get
        End Property
        Public ReadOnly Property FromPoint As IPoint Implements ICurve.FromPoint
            Get
                Return Parts(0)(0)
            End Get
        End Property
        Public ReadOnly Property ToPoint As IPoint Implements ICurve.ToPoint
            Get
                Return Parts(0)(0)
            End Get
        End Property
        Public Sub Close() Implements IPolygon.Close
            For Each part In Parts
                If part.Count > 0 AndAlso (part(0).X <> part(part.Count - 1).X OrElse part(0).Y <> part(part.Count - 1).Y) Then
                    part.Add(CType(CType(part(0), IClone).Clone(), IPoint))
                End If
            Next
        End Sub
        ''' <summary>Signed shoelace sum of the rings: clockwise outer rings count positive, as ESRI's.</summary>
        Public ReadOnly Property Area As Double Implements IArea.Area
            Get
                Dim total As Double = 0
                For Each part In Parts
                    Dim s As Double = 0
                    For i As Integer = 0 To part.Count - 1
                        Dim a = part(i), b = part((i + 1) Mod part.Count)
                        s += a.X * b.Y - b.X * a.Y
                    Next
                    total -= s / 2
                Next
                Return total
            End Get
        End Property
    End Class

    Public Class Multipoint
        Inherits PartsGeometry
        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryMultipoint
            End Get
        End Property
    End Class

    Public Class MultiPatch
        Inherits PartsGeometry
        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryMultiPatch
            End Get
        End Property
    End Class

End Namespace
