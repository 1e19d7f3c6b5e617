' Part of the stand-in for the missing engine ETS30_100: plain computational kernels for TIN work,
' with no ArcObjects types. A TIN here is a list of triangles, each three P3 vertices; an ET TIN
' (one PolygonZ feature a triangle) and an Esri TIN (nodes and triangles) both reduce to it, so
' one kernel serves both. Triangulation, surface characteristics (area, slope, aspect, hillshade),
' edges, nodes, peaks and sinks, heights at points, draped lines and the TIN-to-grid conversion.

Imports System.Collections.Generic
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.Triangulate

''' <summary>A 3D point (or vertex) of the kernels.</summary>
Friend Structure P3
    Public X As Double
    Public Y As Double
    Public Z As Double

    Public Sub New(ByVal x As Double, ByVal y As Double, ByVal z As Double)
        Me.X = x
        Me.Y = y
        Me.Z = z
    End Sub

    ''' <summary>The XY key under which coincident vertices of a TIN are one node.</summary>
    Public ReadOnly Property Key As (Double, Double)
        Get
            Return (X, Y)
        End Get
    End Property
End Structure

''' <summary>Characteristics of a piece of surface (one triangle or many): areas, heights, and the
''' slope and aspect of its mean plane. Aspect is the downslope direction in degrees clockwise
''' from north, -1 where flat. Normal is the unit upward normal of the mean plane.</summary>
Friend Structure SurfaceChars
    Public Area2D As Double
    Public Area3D As Double
    Public MinZ As Double
    Public MaxZ As Double
    Public MeanZ As Double
    Public SlopeDegrees As Double
    Public Aspect As Double
    Public NormalX As Double
    Public NormalY As Double
    Public NormalZ As Double
End Structure

''' <summary>An edge of a TIN: its two end nodes and how many triangles hold it (1 on the
''' boundary, 2 inside).</summary>
Friend Structure TinEdge
    Public A As P3
    Public B As P3
    Public TriangleCount As Integer
End Structure

Friend Module TinKernels

    Private Const Eps As Double = 0.000000001

#Region "Triangulation"

    ''' <summary>Delaunay triangulation of the points (BuildETTin). Points repeating an XY already
    ''' taken are dropped (the first Z stays). Each triangle comes back clockwise, as ArcObjects
    ''' stores an outer ring. Fewer than three distinct, non-collinear points give no triangles.</summary>
    Public Function BuildTin(ByVal points As IEnumerable(Of P3)) As List(Of P3())
        Dim byKey As New Dictionary(Of (Double, Double), P3)
        Dim coords As New List(Of Coordinate)
        For Each p As P3 In points
            If Double.IsNaN(p.X) OrElse Double.IsNaN(p.Y) OrElse Double.IsNaN(p.Z) Then Continue For
            If byKey.ContainsKey(p.Key) Then Continue For
            byKey.Add(p.Key, p)
            coords.Add(New Coordinate(p.X, p.Y))
        Next
        Dim result As New List(Of P3())
        If coords.Count < 3 Then Return result

        Dim builder As New DelaunayTriangulationBuilder()
        builder.SetSites(coords)
        Dim tris As Geometry = builder.GetTriangles(New GeometryFactory())
        For i As Integer = 0 To tris.NumGeometries - 1
            Dim ring As Coordinate() = tris.GetGeometryN(i).Coordinates
            Dim t(2) As P3
            Dim ok As Boolean = True
            For k As Integer = 0 To 2
                Dim v As P3
                If Not byKey.TryGetValue((ring(k).X, ring(k).Y), v) Then ok = False : Exit For
                t(k) = v
            Next
            If Not ok OrElse SignedArea2D(t) = 0 Then Continue For
            result.Add(Clockwise(t))
        Next
        Return result
    End Function

    ''' <summary>The signed 2D area of a ring given without its closing point (positive when
    ''' counter-clockwise).</summary>
    Public Function SignedArea2D(ByVal ring As IList(Of P3)) As Double
        Dim s As Double = 0
        Dim n As Integer = ring.Count
        For i As Integer = 0 To n - 1
            Dim a As P3 = ring(i)
            Dim b As P3 = ring((i + 1) Mod n)
            s += a.X * b.Y - b.X * a.Y
        Next
        Return s / 2
    End Function

    ''' <summary>The triangle in clockwise order.</summary>
    Public Function Clockwise(ByVal t As P3()) As P3()
        If SignedArea2D(t) > 0 Then Return New P3() {t(0), t(2), t(1)}
        Return t
    End Function

    ''' <summary>The triangles of ET TIN polygons: each ring (closing point dropped) with three
    ''' vertices is one triangle; rings with more vertices are fanned into triangles.</summary>
    Public Function TrianglesFromRings(ByVal rings As IEnumerable(Of P3())) As List(Of P3())
        Dim result As New List(Of P3())
        For Each r As P3() In rings
            Dim n As Integer = r.Length
            If n > 1 AndAlso r(0).X = r(n - 1).X AndAlso r(0).Y = r(n - 1).Y Then n -= 1
            For k As Integer = 1 To n - 2
                result.Add(New P3() {r(0), r(k), r(k + 1)})
            Next
        Next
        Return result
    End Function

#End Region

#Region "Surface characteristics"

    ''' <summary>Characteristics of one triangle (AnalyzeETTin, SlopeFrom..., AspectFrom...,
    ''' EsriTIN2TIN). E.g. (0,0,0),(1,0,0),(0,1,1): slope 45, aspect 180, Area2D 0.5.</summary>
    Public Function TriangleChars(ByVal t As P3()) As SurfaceChars
        Return SurfaceCharsOf(New P3()() {t})
    End Function

    ''' <summary>Characteristics of many triangles taken together: areas summed, MeanZ weighted by
    ''' 2D area (the mean height over the footprint; the vertex mean where all are vertical),
    ''' slope and aspect of the mean plane (the sum of the triangles' area normals).</summary>
    Public Function SurfaceCharsOf(ByVal tris As IEnumerable(Of P3())) As SurfaceChars
        Dim c As New SurfaceChars
        c.MinZ = Double.PositiveInfinity
        c.MaxZ = Double.NegativeInfinity
        Dim nx, ny, nz, zArea, zSum As Double
        Dim zCount As Integer
        For Each t As P3() In tris
            Dim a As P3 = t(0), b As P3 = t(1), d As P3 = t(2)
            Dim cx As Double = (b.Y - a.Y) * (d.Z - a.Z) - (b.Z - a.Z) * (d.Y - a.Y)
            Dim cy As Double = (b.Z - a.Z) * (d.X - a.X) - (b.X - a.X) * (d.Z - a.Z)
            Dim cz As Double = (b.X - a.X) * (d.Y - a.Y) - (b.Y - a.Y) * (d.X - a.X)
            If cz < 0 Then cx = -cx : cy = -cy : cz = -cz
            If cz = 0 AndAlso (cy < 0 OrElse (cy = 0 AndAlso cx < 0)) Then cx = -cx : cy = -cy
            nx += cx : ny += cy : nz += cz
            c.Area3D += Math.Sqrt(cx * cx + cy * cy + cz * cz) / 2
            c.Area2D += cz / 2
            zArea += cz / 2 * (a.Z + b.Z + d.Z) / 3
            For Each v As P3 In New P3() {a, b, d}
                c.MinZ = Math.Min(c.MinZ, v.Z)
                c.MaxZ = Math.Max(c.MaxZ, v.Z)
                zSum += v.Z
                zCount += 1
            Next
        Next
        If zCount = 0 Then
            c.MinZ = Double.NaN : c.MaxZ = Double.NaN : c.MeanZ = Double.NaN
            c.SlopeDegrees = Double.NaN : c.Aspect = -1
            Return c
        End If
        c.MeanZ = If(c.Area2D > 0, zArea / c.Area2D, zSum / zCount)
        Dim len As Double = Math.Sqrt(nx * nx + ny * ny + nz * nz)
        If len = 0 Then
            c.SlopeDegrees = 0 : c.Aspect = -1 : c.NormalZ = 1
            Return c
        End If
        c.NormalX = nx / len : c.NormalY = ny / len : c.NormalZ = nz / len
        Dim h As Double = Math.Sqrt(nx * nx + ny * ny)
        c.SlopeDegrees = Math.Atan2(h, nz) * 180 / Math.PI
        c.Aspect = AspectFromNormal(nx, ny, len)
        Return c
    End Function

    ''' <summary>Downslope direction of a plane with upward normal (nx, ny, nz), degrees clockwise
    ''' from north; -1 when the plane is flat.</summary>
    Private Function AspectFromNormal(ByVal nx As Double, ByVal ny As Double, ByVal len As Double) As Double
        If Math.Sqrt(nx * nx + ny * ny) <= Eps * len Then Return -1
        Dim a As Double = Math.Atan2(nx, ny) * 180 / Math.PI
        If a < 0 Then a += 360
        If a >= 360 Then a -= 360
        Return a
    End Function

    ''' <summary>Slope in degrees as percent rise (100 * tan); 90 degrees gives infinity.</summary>
    Public Function SlopePercent(ByVal slopeDegrees As Double) As Double
        If slopeDegrees >= 90 Then Return Double.PositiveInfinity
        Return 100 * Math.Tan(slopeDegrees * Math.PI / 180)
    End Function

    ''' <summary>Hillshade 0..255 of a plane lit from azimuth (degrees clockwise from north) and
    ''' altitude (degrees above the horizon); 0 where the plane faces away from the light.</summary>
    Public Function Hillshade(ByVal slopeDegrees As Double, ByVal aspect As Double, ByVal azimuth As Double, ByVal altitude As Double) As Double
        Dim zen As Double = (90 - altitude) * Math.PI / 180
        Dim s As Double = slopeDegrees * Math.PI / 180
        Dim asp As Double = If(aspect < 0, 0, aspect) * Math.PI / 180
        Dim v As Double = Math.Cos(zen) * Math.Cos(s) + Math.Sin(zen) * Math.Sin(s) * Math.Cos(azimuth * Math.PI / 180 - asp)
        Return Math.Max(0, 255 * v)
    End Function

    ''' <summary>The class of a value among ascending upper bounds: the index of the first break
    ''' not below the value, or breaks.Count above the last (SlopeFrom..., SplitPolylinesZBySlope).</summary>
    Public Function ClassOf(ByVal value As Double, ByVal breaks As IList(Of Double)) As Integer
        For i As Integer = 0 To breaks.Count - 1
            If value <= breaks(i) Then Return i
        Next
        Return breaks.Count
    End Function

    ''' <summary>Aspect class: 0 flat, 1 to 8 for north, north-east, east ... north-west (each 45
    ''' degrees wide, north from 337.5 to 22.5).</summary>
    Public Function AspectClass(ByVal aspect As Double) As Integer
        If aspect < 0 Then Return 0
        Return CInt(Math.Floor(((aspect + 22.5) Mod 360) / 45)) + 1
    End Function

#End Region

#Region "Edges, nodes, peaks and sinks"

    ''' <summary>The distinct edges of the TIN (EdgesFrom...), each once, with the number of
    ''' triangles that hold it.</summary>
    Public Function Edges(ByVal tris As IEnumerable(Of P3())) As List(Of TinEdge)
        Dim index As New Dictionary(Of ((Double, Double), (Double, Double)), Integer)
        Dim result As New List(Of TinEdge)
        For Each t As P3() In tris
            For k As Integer = 0 To 2
                Dim a As P3 = t(k), b As P3 = t((k + 1) Mod 3)
                If a.Key.Equals(b.Key) Then Continue For
                Dim key = If(Less(a, b), (a.Key, b.Key), (b.Key, a.Key))
                Dim i As Integer
                If index.TryGetValue(key, i) Then
                    Dim e As TinEdge = result(i)
                    e.TriangleCount += 1
                    result(i) = e
                Else
                    index.Add(key, result.Count)
                    result.Add(New TinEdge With {.A = If(Less(a, b), a, b), .B = If(Less(a, b), b, a), .TriangleCount = 1})
                End If
            Next
        Next
        Return result
    End Function

    Private Function Less(ByVal a As P3, ByVal b As P3) As Boolean
        Return a.X < b.X OrElse (a.X = b.X AndAlso a.Y < b.Y)
    End Function

    ''' <summary>The distinct nodes of the TIN (NodesFrom...): vertices at one XY are one node (the
    ''' first Z met is kept).</summary>
    Public Function Nodes(ByVal tris As IEnumerable(Of P3())) As List(Of P3)
        Dim seen As New HashSet(Of (Double, Double))
        Dim result As New List(Of P3)
        For Each t As P3() In tris
            For Each v As P3 In t
                If seen.Add(v.Key) Then result.Add(v)
            Next
        Next
        Return result
    End Function

    ''' <summary>Every vertex of every triangle, coincident ones repeated (nodes without dropping
    ''' coincident nodes).</summary>
    Public Function AllVertices(ByVal tris As IEnumerable(Of P3())) As List(Of P3)
        Dim result As New List(Of P3)
        For Each t As P3() In tris
            result.AddRange(t)
        Next
        Return result
    End Function

    ''' <summary>Peaks (Kind 1: higher than every neighbour along an edge) and sinks (Kind -1: lower
    ''' than every neighbour). With flatAsPeak a node as high as its highest neighbour (and not
    ''' lower than any) counts as a peak too.</summary>
    Public Function PeaksAndSinks(ByVal tris As IEnumerable(Of P3()), ByVal flatAsPeak As Boolean) As List(Of (Node As P3, Kind As Integer))
        Dim nodeOf As New Dictionary(Of (Double, Double), P3)
        Dim neighbours As New Dictionary(Of (Double, Double), HashSet(Of (Double, Double)))
        Dim order As New List(Of (Double, Double))
        For Each t As P3() In tris
            For k As Integer = 0 To 2
                Dim a As P3 = t(k)
                If Not nodeOf.ContainsKey(a.Key) Then
                    nodeOf.Add(a.Key, a)
                    neighbours.Add(a.Key, New HashSet(Of (Double, Double)))
                    order.Add(a.Key)
                End If
            Next
            For k As Integer = 0 To 2
                Dim a As P3 = t(k), b As P3 = t((k + 1) Mod 3)
                If a.Key.Equals(b.Key) Then Continue For
                neighbours(a.Key).Add(b.Key)
                neighbours(b.Key).Add(a.Key)
            Next
        Next
        Dim result As New List(Of (Node As P3, Kind As Integer))
        For Each key As (Double, Double) In order
            Dim z As Double = nodeOf(key).Z
            If neighbours(key).Count = 0 Then Continue For
            Dim higher As Integer = 0, lower As Integer = 0, equal As Integer = 0
            For Each nk As (Double, Double) In neighbours(key)
                Dim nz As Double = nodeOf(nk).Z
                If z > nz Then
                    higher += 1
                ElseIf z < nz Then
                    lower += 1
                Else
                    equal += 1
                End If
            Next
            Dim n As Integer = neighbours(key).Count
            If higher = n OrElse (flatAsPeak AndAlso lower = 0) Then
                result.Add((nodeOf(key), 1))
            ElseIf lower = n Then
                result.Add((nodeOf(key), -1))
            End If
        Next
        Return result
    End Function

#End Region

#Region "Heights on the TIN"

    ''' <summary>Z of the plane of triangle t at (x, y) (linear interpolation); NaN for a triangle
    ''' with no 2D area.</summary>
    Public Function PlaneZ(ByVal t As IList(Of P3), ByVal x As Double, ByVal y As Double) As Double
        Dim a As P3 = t(0), b As P3 = t(1), c As P3 = t(2)
        Dim det As Double = (b.Y - c.Y) * (a.X - c.X) + (c.X - b.X) * (a.Y - c.Y)
        If det = 0 Then Return Double.NaN
        Dim l1 As Double = ((b.Y - c.Y) * (x - c.X) + (c.X - b.X) * (y - c.Y)) / det
        Dim l2 As Double = ((c.Y - a.Y) * (x - c.X) + (a.X - c.X) * (y - c.Y)) / det
        Return l1 * a.Z + l2 * b.Z + (1 - l1 - l2) * c.Z
    End Function

    ''' <summary>True when (x, y) lies in triangle t or on its boundary (within a small relative
    ''' tolerance).</summary>
    Public Function Contains(ByVal t As IList(Of P3), ByVal x As Double, ByVal y As Double) As Boolean
        Dim a As P3 = t(0), b As P3 = t(1), c As P3 = t(2)
        Dim det As Double = (b.Y - c.Y) * (a.X - c.X) + (c.X - b.X) * (a.Y - c.Y)
        If det = 0 Then Return False
        Dim l1 As Double = ((b.Y - c.Y) * (x - c.X) + (c.X - b.X) * (y - c.Y)) / det
        Dim l2 As Double = ((c.Y - a.Y) * (x - c.X) + (a.X - c.X) * (y - c.Y)) / det
        Dim l3 As Double = 1 - l1 - l2
        Return l1 >= -Eps AndAlso l2 >= -Eps AndAlso l3 >= -Eps
    End Function

    ''' <summary>Z of the TIN at each point (FeaturesTo3D... with a point class); NaN outside.</summary>
    Public Function ZAt(ByVal index As TinIndex, ByVal x As Double, ByVal y As Double) As Double
        Return index.ZAt(x, y)
    End Function

    ''' <summary>A line given Z from the TIN (FeaturesTo3D...). With ownVerticesOnly the line keeps
    ''' its vertices and each gets the TIN's Z; otherwise a vertex is added wherever the line
    ''' crosses a triangle edge, so the line follows the surface. Vertices outside the TIN get NaN.</summary>
    Public Function DrapeLine(ByVal index As TinIndex, ByVal pts As IList(Of P3), ByVal ownVerticesOnly As Boolean) As P3()
        Dim result As New List(Of P3)
        For i As Integer = 0 To pts.Count - 1
            If i > 0 AndAlso Not ownVerticesOnly Then
                For Each t As Double In index.EdgeCrossings(pts(i - 1), pts(i))
                    Dim x As Double = pts(i - 1).X + t * (pts(i).X - pts(i - 1).X)
                    Dim y As Double = pts(i - 1).Y + t * (pts(i).Y - pts(i - 1).Y)
                    result.Add(New P3(x, y, index.ZAt(x, y)))
                Next
            End If
            result.Add(New P3(pts(i).X, pts(i).Y, index.ZAt(pts(i).X, pts(i).Y)))
        Next
        Return result.ToArray()
    End Function

#End Region

#Region "TIN to grid"

    ''' <summary>The XY extent of the triangles: (xMin, yMin, xMax, yMax).</summary>
    Public Function Extent(ByVal tris As IEnumerable(Of P3())) As (XMin As Double, YMin As Double, XMax As Double, YMax As Double)
        Dim x0 As Double = Double.PositiveInfinity, y0 As Double = Double.PositiveInfinity
        Dim x1 As Double = Double.NegativeInfinity, y1 As Double = Double.NegativeInfinity
        For Each t As P3() In tris
            For Each v As P3 In t
                x0 = Math.Min(x0, v.X) : y0 = Math.Min(y0, v.Y)
                x1 = Math.Max(x1, v.X) : y1 = Math.Max(y1, v.Y)
            Next
        Next
        Return (x0, y0, x1, y1)
    End Function

    ''' <summary>Heights of the TIN at the cell centres of a grid (EsriTIN2Raster): cell (row, col)
    ''' has its centre at (xMin + (col + 0.5) * cellSize, yMax - (row + 0.5) * cellSize); row 0 is
    ''' the top. Cells whose centre is on no triangle hold noData.</summary>
    Public Function TinToGrid(ByVal tris As IEnumerable(Of P3()), ByVal xMin As Double, ByVal yMax As Double,
                              ByVal cellSize As Double, ByVal nCols As Integer, ByVal nRows As Integer,
                              ByVal noData As Double) As Double(,)
        Dim grid(nRows - 1, nCols - 1) As Double
        For r As Integer = 0 To nRows - 1
            For c As Integer = 0 To nCols - 1
                grid(r, c) = noData
            Next
        Next
        For Each t As P3() In tris
            Dim tx0 As Double = Math.Min(t(0).X, Math.Min(t(1).X, t(2).X))
            Dim tx1 As Double = Math.Max(t(0).X, Math.Max(t(1).X, t(2).X))
            Dim ty0 As Double = Math.Min(t(0).Y, Math.Min(t(1).Y, t(2).Y))
            Dim ty1 As Double = Math.Max(t(0).Y, Math.Max(t(1).Y, t(2).Y))
            Dim c0 As Integer = Math.Max(0, CInt(Math.Floor((tx0 - xMin) / cellSize - 0.5)))
            Dim c1 As Integer = Math.Min(nCols - 1, CInt(Math.Ceiling((tx1 - xMin) / cellSize - 0.5)))
            Dim r0 As Integer = Math.Max(0, CInt(Math.Floor((yMax - ty1) / cellSize - 0.5)))
            Dim r1 As Integer = Math.Min(nRows - 1, CInt(Math.Ceiling((yMax - ty0) / cellSize - 0.5)))
            For r As Integer = r0 To r1
                Dim y As Double = yMax - (r + 0.5) * cellSize
                For c As Integer = c0 To c1
                    Dim x As Double = xMin + (c + 0.5) * cellSize
                    If grid(r, c) = noData AndAlso Contains(t, x, y) Then grid(r, c) = PlaneZ(t, x, y)
                Next
            Next
        Next
        Return grid
    End Function

#End Region

End Module

''' <summary>A bucket grid over a TIN's triangles, to find the triangle under a point and the
''' triangle edges a segment crosses without scanning every triangle.</summary>
Friend NotInheritable Class TinIndex
    Public ReadOnly Triangles As List(Of P3())
    Private ReadOnly m_x0, m_y0, m_cell As Double
    Private ReadOnly m_nx, m_ny As Integer
    Private ReadOnly m_buckets As List(Of Integer)(,)

    Public Sub New(ByVal tris As IEnumerable(Of P3()))
        Triangles = New List(Of P3())(tris)
        Dim e = TinKernels.Extent(Triangles)
        If Triangles.Count = 0 Then e = (0, 0, 0, 0)
        m_x0 = e.XMin : m_y0 = e.YMin
        Dim w As Double = Math.Max(e.XMax - e.XMin, 0), h As Double = Math.Max(e.YMax - e.YMin, 0)
        Dim n As Integer = Math.Max(1, CInt(Math.Ceiling(Math.Sqrt(Math.Max(1, Triangles.Count)))))
        m_cell = Math.Max(Math.Max(w, h) / n, 0.000000001)
        m_nx = Math.Max(1, CInt(Math.Ceiling(w / m_cell)) + 1)
        m_ny = Math.Max(1, CInt(Math.Ceiling(h / m_cell)) + 1)
        ReDim m_buckets(m_nx - 1, m_ny - 1)
        For i As Integer = 0 To Triangles.Count - 1
            Dim t As P3() = Triangles(i)
            Dim ix0 = Cx(Math.Min(t(0).X, Math.Min(t(1).X, t(2).X))), ix1 = Cx(Math.Max(t(0).X, Math.Max(t(1).X, t(2).X)))
            Dim iy0 = Cy(Math.Min(t(0).Y, Math.Min(t(1).Y, t(2).Y))), iy1 = Cy(Math.Max(t(0).Y, Math.Max(t(1).Y, t(2).Y)))
            For ix As Integer = ix0 To ix1
                For iy As Integer = iy0 To iy1
                    If m_buckets(ix, iy) Is Nothing Then m_buckets(ix, iy) = New List(Of Integer)
                    m_buckets(ix, iy).Add(i)
                Next
            Next
        Next
    End Sub

    Private Function Cx(ByVal x As Double) As Integer
        Return Math.Min(m_nx - 1, Math.Max(0, CInt(Math.Floor((x - m_x0) / m_cell))))
    End Function

    Private Function Cy(ByVal y As Double) As Integer
        Return Math.Min(m_ny - 1, Math.Max(0, CInt(Math.Floor((y - m_y0) / m_cell))))
    End Function

    ''' <summary>Index of a triangle holding (x, y), or -1.</summary>
    Public Function FindTriangle(ByVal x As Double, ByVal y As Double) As Integer
        If Triangles.Count = 0 OrElse Double.IsNaN(x) OrElse Double.IsNaN(y) Then Return -1
        Dim b As List(Of Integer) = m_buckets(Cx(x), Cy(y))
        If b Is Nothing Then Return -1
        For Each i As Integer In b
            If TinKernels.Contains(Triangles(i), x, y) Then Return i
        Next
        Return -1
    End Function

    ''' <summary>Z of the TIN at (x, y) by linear interpolation in its triangle; NaN outside.</summary>
    Public Function ZAt(ByVal x As Double, ByVal y As Double) As Double
        Dim i As Integer = FindTriangle(x, y)
        If i < 0 Then Return Double.NaN
        Return TinKernels.PlaneZ(Triangles(i), x, y)
    End Function

    ''' <summary>Indexes of the triangles whose buckets meet the box.</summary>
    Public Function Candidates(ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double) As HashSet(Of Integer)
        Dim result As New HashSet(Of Integer)
        If Triangles.Count = 0 Then Return result
        For ix As Integer = Cx(x0) To Cx(x1)
            For iy As Integer = Cy(y0) To Cy(y1)
                If m_buckets(ix, iy) IsNot Nothing Then result.UnionWith(m_buckets(ix, iy))
            Next
        Next
        Return result
    End Function

    ''' <summary>Parameters t in (0, 1), ascending and distinct, where segment a-b crosses an edge
    ''' of a triangle.</summary>
    Public Function EdgeCrossings(ByVal a As P3, ByVal b As P3) As List(Of Double)
        Dim ts As New List(Of Double)
        Dim dx As Double = b.X - a.X, dy As Double = b.Y - a.Y
        For Each i As Integer In Candidates(Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), Math.Max(a.X, b.X), Math.Max(a.Y, b.Y))
            Dim t As P3() = Triangles(i)
            For k As Integer = 0 To 2
                Dim p As P3 = t(k), q As P3 = t((k + 1) Mod 3)
                Dim ex As Double = q.X - p.X, ey As Double = q.Y - p.Y
                Dim den As Double = dx * ey - dy * ex
                If den = 0 Then Continue For
                Dim s As Double = ((p.X - a.X) * ey - (p.Y - a.Y) * ex) / den
                Dim u As Double = ((p.X - a.X) * dy - (p.Y - a.Y) * dx) / den
                If s > 0.000000001 AndAlso s < 1 - 0.000000001 AndAlso u >= -0.000000001 AndAlso u <= 1 + 0.000000001 Then ts.Add(s)
            Next
        Next
        ts.Sort()
        Dim result As New List(Of Double)
        For Each s As Double In ts
            If result.Count = 0 OrElse s - result(result.Count - 1) > 0.000000001 Then result.Add(s)
        Next
        Return result
    End Function
End Class
