' Stand-in engine internals (not part of the original product): the plain grid and feature
' shapes the raster kernels work on, and the geometry helpers they share (cell of a point,
' point in polygon, burning features into cells). No ArcObjects types here.
Option Strict On
Option Explicit On
' Namespace ETS30_100 comes from the project's RootNamespace.

''' <summary>A raster as plain values: Values(row, col), row 0 is the northern row (ESRI ASCII grid order).</summary>
Friend Class KGrid
    Public NCols As Integer
    Public NRows As Integer
    Public XLL As Double
    Public YLL As Double
    Public CellSize As Double
    Public NoData As Double
    Public Values As Double(,)

    ''' <summary>A new grid with every cell NoData.</summary>
    Public Sub New(nCols As Integer, nRows As Integer, xll As Double, yll As Double, cellSize As Double, noData As Double)
        Me.NCols = nCols : Me.NRows = nRows : Me.XLL = xll : Me.YLL = yll
        Me.CellSize = cellSize : Me.NoData = noData
        ReDim Values(nRows - 1, nCols - 1)
        For r As Integer = 0 To nRows - 1
            For c As Integer = 0 To nCols - 1
                Values(r, c) = noData
            Next
        Next
    End Sub

    ''' <summary>A grid over the same cells, every cell NoData.</summary>
    Public Function EmptyLike() As KGrid
        Return New KGrid(NCols, NRows, XLL, YLL, CellSize, NoData)
    End Function

    Public Function CellX(col As Integer) As Double
        Return XLL + (col + 0.5) * CellSize
    End Function

    Public Function CellY(row As Integer) As Double
        Return YLL + (NRows - row - 0.5) * CellSize
    End Function

    Public ReadOnly Property XMax As Double
        Get
            Return XLL + NCols * CellSize
        End Get
    End Property

    Public ReadOnly Property YMax As Double
        Get
            Return YLL + NRows * CellSize
        End Get
    End Property

    Public Function IsNoData(row As Integer, col As Integer) As Boolean
        Dim v As Double = Values(row, col)
        Return Double.IsNaN(v) OrElse v = NoData
    End Function

    ''' <summary>The cell holding (x, y); a point on the grid's east or north edge falls in the last cell.</summary>
    Public Function CellOf(x As Double, y As Double, ByRef row As Integer, ByRef col As Integer) As Boolean
        If x < XLL OrElse x > XMax OrElse y < YLL OrElse y > YMax Then Return False
        col = Math.Min(CInt(Math.Floor((x - XLL) / CellSize)), NCols - 1)
        row = Math.Min(CInt(Math.Floor((YMax - y) / CellSize)), NRows - 1)
        Return True
    End Function

    ''' <summary>
    ''' A NoData grid covering the extent with the given cell size. With a snap grid the origin is
    ''' moved onto the snap grid's cell edges and the extent is clipped to the snap grid.
    ''' Nothing when nothing is left.
    ''' </summary>
    Public Shared Function ForExtent(xMin As Double, yMin As Double, xMax As Double, yMax As Double,
                                     cellSize As Double, noData As Double, Optional snap As KGrid = Nothing) As KGrid
        If cellSize <= 0 Then Return Nothing
        If snap IsNot Nothing Then
            xMin = Math.Max(xMin, snap.XLL) : yMin = Math.Max(yMin, snap.YLL)
            xMax = Math.Min(xMax, snap.XMax) : yMax = Math.Min(yMax, snap.YMax)
            If xMin > xMax OrElse yMin > yMax Then Return Nothing
            xMin = snap.XLL + Math.Floor((xMin - snap.XLL) / cellSize) * cellSize
            yMin = snap.YLL + Math.Floor((yMin - snap.YLL) / cellSize) * cellSize
        End If
        Dim nc As Integer = Math.Max(1, CInt(Math.Ceiling((xMax - xMin) / cellSize - 0.000000001)))
        Dim nr As Integer = Math.Max(1, CInt(Math.Ceiling((yMax - yMin) / cellSize - 0.000000001)))
        Return New KGrid(nc, nr, xMin, yMin, cellSize, noData)
    End Function
End Class

Friend Structure KXY
    Public X As Double
    Public Y As Double
    Public Sub New(x As Double, y As Double)
        Me.X = x : Me.Y = y
    End Sub
End Structure

Friend Enum KShapeKind
    Point
    Polyline
    Polygon
End Enum

''' <summary>
''' One feature as coordinates: a point is one part of one vertex; a polyline's parts are paths;
''' a polygon's parts are rings (outer rings and holes alike, inside = odd number of crossings).
''' Value is the field value the caller chose (height, weight, zone...), Priority decides overlaps.
''' </summary>
Friend Class KShape
    Public Kind As KShapeKind
    Public Parts As New List(Of KXY())
    Public Value As Double
    Public Weight As Double = 1
    Public Priority As Double

    Public Sub New(kind As KShapeKind, value As Double, ParamArray parts As KXY()())
        Me.Kind = kind : Me.Value = value
        Me.Parts.AddRange(parts)
    End Sub

    Public Sub Envelope(ByRef xMin As Double, ByRef yMin As Double, ByRef xMax As Double, ByRef yMax As Double)
        For Each p As KXY() In Parts
            For Each v As KXY In p
                xMin = Math.Min(xMin, v.X) : yMin = Math.Min(yMin, v.Y)
                xMax = Math.Max(xMax, v.X) : yMax = Math.Max(yMax, v.Y)
            Next
        Next
    End Sub
End Class

Friend Module RasterKernelsCore

    ''' <summary>Envelope of the shapes; False when there are no vertices.</summary>
    Public Function ShapesEnvelope(shapes As IEnumerable(Of KShape), ByRef xMin As Double, ByRef yMin As Double,
                                   ByRef xMax As Double, ByRef yMax As Double) As Boolean
        xMin = Double.MaxValue : yMin = Double.MaxValue : xMax = Double.MinValue : yMax = Double.MinValue
        For Each s As KShape In shapes
            s.Envelope(xMin, yMin, xMax, yMax)
        Next
        Return xMin <= xMax
    End Function

    ''' <summary>Even-odd test over all rings of the polygon, so holes are outside.</summary>
    Public Function PointInPolygon(x As Double, y As Double, polygon As KShape) As Boolean
        Dim inside As Boolean = False
        For Each ring As KXY() In polygon.Parts
            Dim n As Integer = ring.Length
            If n < 3 Then Continue For
            Dim j As Integer = n - 1
            For i As Integer = 0 To n - 1
                Dim a As KXY = ring(i), b As KXY = ring(j)
                If (a.Y > y) <> (b.Y > y) Then
                    Dim xc As Double = a.X + (y - a.Y) * (b.X - a.X) / (b.Y - a.Y)
                    If x < xc Then inside = Not inside
                End If
                j = i
            Next
        Next
        Return inside
    End Function

    ''' <summary>The cells (row, col) a shape covers: a point's cell, the cells a line passes through, the cells whose centre is inside a polygon.</summary>
    Public Function CellsOfShape(g As KGrid, s As KShape) As List(Of Integer())
        Dim cells As New List(Of Integer())
        Dim seen As New HashSet(Of Integer)
        Dim r, c As Integer
        Select Case s.Kind
            Case KShapeKind.Point
                For Each p As KXY() In s.Parts
                    For Each v As KXY In p
                        If g.CellOf(v.X, v.Y, r, c) AndAlso seen.Add(r * g.NCols + c) Then cells.Add({r, c})
                    Next
                Next
            Case KShapeKind.Polyline
                Dim stepLen As Double = g.CellSize / 8
                For Each p As KXY() In s.Parts
                    For i As Integer = 0 To p.Length - 1
                        If i = 0 Then
                            If g.CellOf(p(0).X, p(0).Y, r, c) AndAlso seen.Add(r * g.NCols + c) Then cells.Add({r, c})
                            Continue For
                        End If
                        Dim a As KXY = p(i - 1), b As KXY = p(i)
                        Dim len As Double = Math.Sqrt((b.X - a.X) ^ 2 + (b.Y - a.Y) ^ 2)
                        Dim n As Integer = Math.Max(1, CInt(Math.Ceiling(len / stepLen)))
                        For k As Integer = 1 To n
                            Dim t As Double = k / n
                            If g.CellOf(a.X + t * (b.X - a.X), a.Y + t * (b.Y - a.Y), r, c) AndAlso seen.Add(r * g.NCols + c) Then cells.Add({r, c})
                        Next
                    Next
                Next
            Case KShapeKind.Polygon
                Dim x0 As Double = Double.MaxValue, y0 As Double = Double.MaxValue
                Dim x1 As Double = Double.MinValue, y1 As Double = Double.MinValue
                s.Envelope(x0, y0, x1, y1)
                Dim c0 As Integer = Math.Max(0, CInt(Math.Floor((x0 - g.XLL) / g.CellSize)))
                Dim c1 As Integer = Math.Min(g.NCols - 1, CInt(Math.Floor((x1 - g.XLL) / g.CellSize)))
                Dim r0 As Integer = Math.Max(0, CInt(Math.Floor((g.YMax - y1) / g.CellSize)))
                Dim r1 As Integer = Math.Min(g.NRows - 1, CInt(Math.Floor((g.YMax - y0) / g.CellSize)))
                For r = r0 To r1
                    For c = c0 To c1
                        If PointInPolygon(g.CellX(c), g.CellY(r), s) Then cells.Add({r, c})
                    Next
                Next
        End Select
        Return cells
    End Function

    ''' <summary>
    ''' Burns each shape's Value into the cells it covers (a NoData grid like the template).
    ''' Where shapes overlap, the higher Priority wins; on equal priority the later shape.
    ''' </summary>
    Public Function BurnShapes(template As KGrid, shapes As IList(Of KShape)) As KGrid
        Dim outG As KGrid = template.EmptyLike()
        Dim prio(outG.NRows - 1, outG.NCols - 1) As Double
        For Each s As KShape In shapes
            For Each rc As Integer() In CellsOfShape(outG, s)
                If outG.IsNoData(rc(0), rc(1)) OrElse s.Priority >= prio(rc(0), rc(1)) Then
                    outG.Values(rc(0), rc(1)) = s.Value
                    prio(rc(0), rc(1)) = s.Priority
                End If
            Next
        Next
        Return outG
    End Function

    ''' <summary>The index into shapes of the shape burnt into each cell, -1 where none (same rules as BurnShapes).</summary>
    Public Function BurnShapeIndex(template As KGrid, shapes As IList(Of KShape)) As Integer(,)
        Dim idx(template.NRows - 1, template.NCols - 1) As Integer
        For r As Integer = 0 To template.NRows - 1
            For c As Integer = 0 To template.NCols - 1
                idx(r, c) = -1
            Next
        Next
        For i As Integer = 0 To shapes.Count - 1
            For Each rc As Integer() In CellsOfShape(template, shapes(i))
                Dim cur As Integer = idx(rc(0), rc(1))
                If cur < 0 OrElse shapes(i).Priority >= shapes(cur).Priority Then idx(rc(0), rc(1)) = i
            Next
        Next
        Return idx
    End Function

    ''' <summary>
    ''' Surface height at (x, y): bilinear between the four nearest cell centres; where one of
    ''' them is NoData (or at the grid's rim), the value of the cell holding the point.
    ''' Returns False outside the grid or on a NoData cell.
    ''' </summary>
    Public Function SurfaceZ(g As KGrid, x As Double, y As Double, ByRef z As Double) As Boolean
        Dim r, c As Integer
        If Not g.CellOf(x, y, r, c) OrElse g.IsNoData(r, c) Then Return False
        Dim fc As Double = (x - g.XLL) / g.CellSize - 0.5
        Dim fr As Double = (g.YMax - y) / g.CellSize - 0.5
        Dim c0 As Integer = CInt(Math.Floor(fc)), r0 As Integer = CInt(Math.Floor(fr))
        If c0 >= 0 AndAlso r0 >= 0 AndAlso c0 + 1 < g.NCols AndAlso r0 + 1 < g.NRows AndAlso
           Not g.IsNoData(r0, c0) AndAlso Not g.IsNoData(r0, c0 + 1) AndAlso
           Not g.IsNoData(r0 + 1, c0) AndAlso Not g.IsNoData(r0 + 1, c0 + 1) Then
            Dim tx As Double = fc - c0, ty As Double = fr - r0
            z = (1 - ty) * ((1 - tx) * g.Values(r0, c0) + tx * g.Values(r0, c0 + 1)) +
                ty * ((1 - tx) * g.Values(r0 + 1, c0) + tx * g.Values(r0 + 1, c0 + 1))
        Else
            z = g.Values(r, c)
        End If
        Return True
    End Function
End Module
