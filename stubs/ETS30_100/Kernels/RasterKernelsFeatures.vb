' Stand-in engine internals (not part of the original product): kernels of the engine's
' raster-from-features methods (IDW, features to raster, contours to raster, density, Euclidean
' distance/direction/Voronoi, cost distance/allocation, weighted Voronoi) and of draping features
' on a raster surface, on plain KGrid values and KShape coordinates.
Option Strict On
Option Explicit On

Friend Module RasterKernelsFeatures

    '---------------------------------------------------------------- IDW

    ''' <summary>
    ''' IDW: each cell the inverse-distance weighted mean of the points' Values (weight 1/d^power),
    ''' using the maxPoints nearest (0 = all) within radius (0 = no limit). A point on the cell
    ''' centre gives its value. NoData where no point qualifies.
    ''' </summary>
    Public Function IdwGrid(template As KGrid, points As IList(Of KShape), power As Double, maxPoints As Integer, radius As Double) As KGrid
        Dim o As KGrid = template.EmptyLike()
        Dim pts As List(Of Double()) = PointList(points)
        Dim near As New List(Of Double())
        For r As Integer = 0 To o.NRows - 1
            For c As Integer = 0 To o.NCols - 1
                Dim x As Double = o.CellX(c), y As Double = o.CellY(r)
                near.Clear()
                For Each p As Double() In pts
                    Dim d As Double = Math.Sqrt((p(0) - x) ^ 2 + (p(1) - y) ^ 2)
                    If radius <= 0 OrElse d <= radius Then near.Add({d, p(2)})
                Next
                If near.Count = 0 Then Continue For
                near.Sort(Function(a, b) a(0).CompareTo(b(0)))
                If maxPoints > 0 AndAlso near.Count > maxPoints Then near.RemoveRange(maxPoints, near.Count - maxPoints)
                If near(0)(0) = 0 Then
                    o.Values(r, c) = near.Where(Function(n) n(0) = 0).Average(Function(n) n(1))
                    Continue For
                End If
                Dim sw As Double = 0, sv As Double = 0
                For Each n As Double() In near
                    Dim w As Double = 1 / Math.Pow(n(0), power)
                    sw += w : sv += w * n(1)
                Next
                o.Values(r, c) = sv / sw
            Next
        Next
        Return o
    End Function

    ''' <summary>(x, y, Value) of every vertex of the shapes.</summary>
    Private Function PointList(shapes As IList(Of KShape)) As List(Of Double())
        Dim l As New List(Of Double())
        For Each s As KShape In shapes
            For Each p As KXY() In s.Parts
                For Each v As KXY In p
                    l.Add({v.X, v.Y, s.Value})
                Next
            Next
        Next
        Return l
    End Function

    '---------------------------------------------------------------- features to raster

    ''' <summary>
    ''' FeaturesToRaster: each shape's Value burnt into the cells it covers (point: its cell; line:
    ''' the cells it passes through; polygon: cells whose centre is inside); higher Priority wins.
    ''' </summary>
    Public Function FeaturesToGrid(template As KGrid, shapes As IList(Of KShape)) As KGrid
        Return BurnShapes(template, shapes)
    End Function

    '---------------------------------------------------------------- contours to raster

    ''' <summary>
    ''' ContoursToRaster: a TIN (Delaunay triangulation) of the contour lines' vertices, each at its
    ''' line's Value as height, read linearly at every cell centre. NoData outside the triangulation.
    ''' </summary>
    Public Function TinLinearGrid(template As KGrid, lines As IList(Of KShape)) As KGrid
        Dim o As KGrid = template.EmptyLike()
        Dim seen As New Dictionary(Of KXY, Integer)
        Dim xs As New List(Of Double), ys As New List(Of Double), zs As New List(Of Double)
        For Each s As KShape In lines
            For Each p As KXY() In s.Parts
                For Each v As KXY In p
                    If seen.ContainsKey(v) Then Continue For
                    seen(v) = xs.Count
                    xs.Add(v.X) : ys.Add(v.Y) : zs.Add(s.Value)
                Next
            Next
        Next
        For Each t As Integer() In Delaunay(xs, ys)
            Dim ax As Double = xs(t(0)), ay As Double = ys(t(0)), bx As Double = xs(t(1)), by As Double = ys(t(1))
            Dim cx As Double = xs(t(2)), cy As Double = ys(t(2))
            Dim den As Double = (by - cy) * (ax - cx) + (cx - bx) * (ay - cy)
            If den = 0 Then Continue For
            Dim c0 As Integer = Math.Max(0, CInt(Math.Floor((Math.Min(ax, Math.Min(bx, cx)) - o.XLL) / o.CellSize)))
            Dim c1 As Integer = Math.Min(o.NCols - 1, CInt(Math.Floor((Math.Max(ax, Math.Max(bx, cx)) - o.XLL) / o.CellSize)))
            Dim r0 As Integer = Math.Max(0, CInt(Math.Floor((o.YMax - Math.Max(ay, Math.Max(by, cy))) / o.CellSize)))
            Dim r1 As Integer = Math.Min(o.NRows - 1, CInt(Math.Floor((o.YMax - Math.Min(ay, Math.Min(by, cy))) / o.CellSize)))
            For r As Integer = r0 To r1
                For c As Integer = c0 To c1
                    Dim x As Double = o.CellX(c), y As Double = o.CellY(r)
                    Dim l1 As Double = ((by - cy) * (x - cx) + (cx - bx) * (y - cy)) / den
                    Dim l2 As Double = ((cy - ay) * (x - cx) + (ax - cx) * (y - cy)) / den
                    Dim l3 As Double = 1 - l1 - l2
                    Const eps As Double = -0.000000001
                    If l1 >= eps AndAlso l2 >= eps AndAlso l3 >= eps Then o.Values(r, c) = l1 * zs(t(0)) + l2 * zs(t(1)) + l3 * zs(t(2))
                Next
            Next
        Next
        Return o
    End Function

    ''' <summary>Bowyer-Watson Delaunay triangulation; triangles as index triples into xs/ys.</summary>
    Public Function Delaunay(xs As IList(Of Double), ys As IList(Of Double)) As List(Of Integer())
        Dim n As Integer = xs.Count
        Dim res As New List(Of Integer())
        If n < 3 Then Return res
        Dim px As New List(Of Double)(xs), py As New List(Of Double)(ys)
        Dim minX As Double = px.Min(), maxX As Double = px.Max(), minY As Double = py.Min(), maxY As Double = py.Max()
        Dim d As Double = Math.Max(maxX - minX, maxY - minY) * 20 + 1
        Dim mx As Double = (minX + maxX) / 2, my As Double = (minY + maxY) / 2
        px.Add(mx - d) : py.Add(my - d) : px.Add(mx + d) : py.Add(my - d) : px.Add(mx) : py.Add(my + d)
        ' triangle: a, b, c, circumcentre x, y, radius²
        Dim tris As New List(Of Double())
        Dim mk = Function(a As Integer, b As Integer, c As Integer) As Double()
                     Dim ax As Double = px(a), ay As Double = py(a), bx As Double = px(b), by As Double = py(b), cx As Double = px(c), cy As Double = py(c)
                     Dim dd As Double = 2 * (ax * (by - cy) + bx * (cy - ay) + cx * (ay - by))
                     If dd = 0 Then Return {a, b, c, 0, 0, -1}
                     Dim ux As Double = ((ax * ax + ay * ay) * (by - cy) + (bx * bx + by * by) * (cy - ay) + (cx * cx + cy * cy) * (ay - by)) / dd
                     Dim uy As Double = ((ax * ax + ay * ay) * (cx - bx) + (bx * bx + by * by) * (ax - cx) + (cx * cx + cy * cy) * (bx - ax)) / dd
                     Return {a, b, c, ux, uy, (ax - ux) ^ 2 + (ay - uy) ^ 2}
                 End Function
        tris.Add(mk(n, n + 1, n + 2))
        For i As Integer = 0 To n - 1
            Dim x As Double = px(i), y As Double = py(i)
            Dim bad As New List(Of Double())
            For Each t As Double() In tris
                If t(5) < 0 OrElse (x - t(3)) ^ 2 + (y - t(4)) ^ 2 <= t(5) * (1 + 0.000000000001) Then bad.Add(t)
            Next
            Dim edges As New Dictionary(Of Long, Integer())
            For Each t As Double() In bad
                For k As Integer = 0 To 2
                    Dim a As Integer = CInt(t(k)), b As Integer = CInt(t((k + 1) Mod 3))
                    Dim key As Long = CLng(Math.Min(a, b)) * (n + 3) + Math.Max(a, b)
                    If edges.ContainsKey(key) Then edges(key) = Nothing Else edges(key) = {a, b}
                Next
            Next
            For Each t As Double() In bad
                tris.Remove(t)
            Next
            For Each e As Integer() In edges.Values
                If e IsNot Nothing Then tris.Add(mk(e(0), e(1), i))
            Next
        Next
        For Each t As Double() In tris
            If t(0) < n AndAlso t(1) < n AndAlso t(2) < n AndAlso t(5) >= 0 Then res.Add({CInt(t(0)), CInt(t(1)), CInt(t(2))})
        Next
        Return res
    End Function

    '---------------------------------------------------------------- density

    ''' <summary>
    ''' Density: for each cell, the Weight-weighted count of points (or length of lines) within radius
    ''' of the cell centre, divided by the circle's area (pi r²) and multiplied by areaFactor
    ''' (map units² per output area unit).
    ''' </summary>
    Public Function DensityGrid(template As KGrid, shapes As IList(Of KShape), radius As Double, areaFactor As Double) As KGrid
        Dim o As KGrid = template.EmptyLike()
        If radius <= 0 Then Return Nothing
        Dim circle As Double = Math.PI * radius * radius
        For r As Integer = 0 To o.NRows - 1
            For c As Integer = 0 To o.NCols - 1
                Dim x As Double = o.CellX(c), y As Double = o.CellY(r)
                Dim sum As Double = 0
                For Each s As KShape In shapes
                    For Each p As KXY() In s.Parts
                        If s.Kind = KShapeKind.Point Then
                            For Each v As KXY In p
                                If (v.X - x) ^ 2 + (v.Y - y) ^ 2 <= radius * radius Then sum += s.Weight
                            Next
                        Else
                            For i As Integer = 1 To p.Length - 1
                                sum += s.Weight * LengthInCircle(p(i - 1), p(i), x, y, radius)
                            Next
                        End If
                    Next
                Next
                o.Values(r, c) = sum / circle * areaFactor
            Next
        Next
        Return o
    End Function

    Private Function LengthInCircle(a As KXY, b As KXY, cx As Double, cy As Double, radius As Double) As Double
        Dim dx As Double = b.X - a.X, dy As Double = b.Y - a.Y
        Dim qa As Double = dx * dx + dy * dy
        If qa = 0 Then Return 0
        Dim fx As Double = a.X - cx, fy As Double = a.Y - cy
        Dim qb As Double = 2 * (dx * fx + dy * fy), qc As Double = fx * fx + fy * fy - radius * radius
        Dim disc As Double = qb * qb - 4 * qa * qc
        If disc <= 0 Then Return 0
        Dim t1 As Double = Math.Max(0, (-qb - Math.Sqrt(disc)) / (2 * qa))
        Dim t2 As Double = Math.Min(1, (-qb + Math.Sqrt(disc)) / (2 * qa))
        Return Math.Max(0, t2 - t1) * Math.Sqrt(qa)
    End Function

    '---------------------------------------------------------------- Euclidean distance, direction, Voronoi

    ''' <summary>
    ''' EUCDistance / EUCDirection / Voronoi in one pass: the sources are the cells the shapes cover
    ''' (as FeaturesToRaster burns them); for each cell, the nearest source cell centre gives the
    ''' distance, the direction to it (degrees clockwise from north, 90 = east, 360 = north, 0 on a
    ''' source cell) and its shape's Value. All NoData when there is no source cell.
    ''' </summary>
    Public Sub NearestSource(template As KGrid, sources As IList(Of KShape), ByRef distance As KGrid, ByRef direction As KGrid, ByRef allocation As KGrid)
        distance = template.EmptyLike() : direction = template.EmptyLike() : allocation = template.EmptyLike()
        Dim idx As Integer(,) = BurnShapeIndex(template, sources)
        Dim src As New List(Of Integer())
        For r As Integer = 0 To template.NRows - 1
            For c As Integer = 0 To template.NCols - 1
                If idx(r, c) >= 0 Then src.Add({r, c})
            Next
        Next
        If src.Count = 0 Then Return
        For r As Integer = 0 To template.NRows - 1
            For c As Integer = 0 To template.NCols - 1
                Dim best As Double = Double.MaxValue, bi As Integer = 0
                For i As Integer = 0 To src.Count - 1
                    Dim d2 As Double = CDbl(src(i)(0) - r) ^ 2 + CDbl(src(i)(1) - c) ^ 2
                    If d2 < best Then best = d2 : bi = i
                Next
                Dim sr As Integer = src(bi)(0), sc As Integer = src(bi)(1)
                distance.Values(r, c) = Math.Sqrt(best) * template.CellSize
                allocation.Values(r, c) = sources(idx(sr, sc)).Value
                If best = 0 Then
                    direction.Values(r, c) = 0
                Else
                    Dim a As Double = Math.Atan2(sc - c, r - sr) * 180 / Math.PI
                    If a <= 0 Then a += 360
                    direction.Values(r, c) = a
                End If
            Next
        Next
    End Sub

    '---------------------------------------------------------------- cost distance / allocation

    ''' <summary>
    ''' CostDistance* / CostAllocation*: least accumulated cost from the source cells (the cells the
    ''' shapes cover, cost 0) over the cost grid, moving to the 8 neighbours: a link costs the mean of
    ''' its two cells' costs times the cell size (times sqrt 2 on a diagonal). NoData or negative
    ''' cost cells are barriers. Cells whose cost exceeds maxDistance (0 = no limit) are NoData.
    ''' allocation gets the Value of the shape whose source the cell is reached from.
    ''' </summary>
    Public Function CostDistanceGrid(cost As KGrid, sources As IList(Of KShape), maxDistance As Double, ByRef allocation As KGrid) As KGrid
        Dim dist As KGrid = cost.EmptyLike()
        allocation = cost.EmptyLike()
        Dim nc As Integer = cost.NCols, total As Integer = cost.NRows * cost.NCols
        Dim acc(total - 1) As Double, owner(total - 1) As Integer, done(total - 1) As Boolean
        Dim idx As Integer(,) = BurnShapeIndex(cost, sources)
        Dim heap As New KMinHeap()
        For i As Integer = 0 To total - 1
            acc(i) = Double.PositiveInfinity : owner(i) = -1
            Dim r As Integer = i \ nc, c As Integer = i Mod nc
            If idx(r, c) >= 0 AndAlso Not cost.IsNoData(r, c) AndAlso cost.Values(r, c) >= 0 Then
                acc(i) = 0 : owner(i) = idx(r, c) : heap.Push(0, i)
            End If
        Next
        Dim dr() As Integer = {-1, -1, -1, 0, 0, 1, 1, 1}, dc() As Integer = {-1, 0, 1, -1, 1, -1, 0, 1}
        Dim key As Double, cur As Integer
        Do While heap.Pop(key, cur)
            If done(cur) OrElse key > acc(cur) Then Continue Do
            done(cur) = True
            Dim r As Integer = cur \ nc, c As Integer = cur Mod nc
            For k As Integer = 0 To 7
                Dim rr As Integer = r + dr(k), cc As Integer = c + dc(k)
                If rr < 0 OrElse cc < 0 OrElse rr >= cost.NRows OrElse cc >= nc Then Continue For
                If cost.IsNoData(rr, cc) OrElse cost.Values(rr, cc) < 0 Then Continue For
                Dim j As Integer = rr * nc + cc
                If done(j) Then Continue For
                Dim linkLen As Double = If(dr(k) <> 0 AndAlso dc(k) <> 0, Math.Sqrt(2), 1) * cost.CellSize
                Dim na As Double = acc(cur) + linkLen * (cost.Values(r, c) + cost.Values(rr, cc)) / 2
                If na < acc(j) Then acc(j) = na : owner(j) = owner(cur) : heap.Push(na, j)
            Next
        Loop
        For i As Integer = 0 To total - 1
            If owner(i) < 0 OrElse (maxDistance > 0 AndAlso acc(i) > maxDistance) Then Continue For
            dist.Values(i \ nc, i Mod nc) = acc(i)
            allocation.Values(i \ nc, i Mod nc) = sources(owner(i)).Value
        Next
        Return dist
    End Function

    ''' <summary>A binary min-heap of (key, cell index) for the cost search.</summary>
    Private Class KMinHeap
        Private ReadOnly keys As New List(Of Double)
        Private ReadOnly items As New List(Of Integer)

        Public Sub Push(key As Double, item As Integer)
            keys.Add(key) : items.Add(item)
            Dim i As Integer = keys.Count - 1
            Do While i > 0
                Dim p As Integer = (i - 1) \ 2
                If keys(p) <= keys(i) Then Exit Do
                Swap(i, p) : i = p
            Loop
        End Sub

        Public Function Pop(ByRef key As Double, ByRef item As Integer) As Boolean
            If keys.Count = 0 Then Return False
            key = keys(0) : item = items(0)
            Dim last As Integer = keys.Count - 1
            Swap(0, last) : keys.RemoveAt(last) : items.RemoveAt(last)
            Dim i As Integer = 0
            Do
                Dim l As Integer = 2 * i + 1, rgt As Integer = l + 1, m As Integer = i
                If l < keys.Count AndAlso keys(l) < keys(m) Then m = l
                If rgt < keys.Count AndAlso keys(rgt) < keys(m) Then m = rgt
                If m = i Then Exit Do
                Swap(i, m) : i = m
            Loop
            Return True
        End Function

        Private Sub Swap(a As Integer, b As Integer)
            Dim k As Double = keys(a) : keys(a) = keys(b) : keys(b) = k
            Dim t As Integer = items(a) : items(a) = items(b) : items(b) = t
        End Sub
    End Class

    '---------------------------------------------------------------- weighted Voronoi

    ''' <summary>
    ''' WeightedVoronoi: each cell the Value of the point whose weighted distance d / Weight^power is
    ''' smallest (points of Weight &lt;= 0 take no part; power 0 gives the plain Voronoi).
    ''' </summary>
    Public Function WeightedVoronoiGrid(template As KGrid, points As IList(Of KShape), power As Double) As KGrid
        Dim o As KGrid = template.EmptyLike()
        For r As Integer = 0 To o.NRows - 1
            For c As Integer = 0 To o.NCols - 1
                Dim x As Double = o.CellX(c), y As Double = o.CellY(r)
                Dim best As Double = Double.MaxValue
                For Each s As KShape In points
                    If s.Weight <= 0 OrElse s.Parts.Count = 0 OrElse s.Parts(0).Length = 0 Then Continue For
                    Dim v As KXY = s.Parts(0)(0)
                    Dim wd As Double = Math.Sqrt((v.X - x) ^ 2 + (v.Y - y) ^ 2) / Math.Pow(s.Weight, power)
                    If wd < best Then best = wd : o.Values(r, c) = s.Value
                Next
            Next
        Next
        Return o
    End Function

    '---------------------------------------------------------------- features to 3D from a raster

    ''' <summary>
    ''' FeaturesTo3DRaster: the part's vertices as (x, y, z) with z read from the surface (SurfaceZ:
    ''' bilinear), extra vertices every sampleDistance along each segment when sampleDistance &gt; 0,
    ''' and defaultZ where the surface has no data.
    ''' </summary>
    Public Function DrapePart(surface As KGrid, part As KXY(), sampleDistance As Double, defaultZ As Double) As List(Of Double())
        Dim res As New List(Of Double())
        Dim add = Sub(x As Double, y As Double)
                      Dim z As Double
                      If Not SurfaceZ(surface, x, y, z) Then z = defaultZ
                      res.Add({x, y, z})
                  End Sub
        For i As Integer = 0 To part.Length - 1
            If i > 0 AndAlso sampleDistance > 0 Then
                Dim a As KXY = part(i - 1), b As KXY = part(i)
                Dim len As Double = Math.Sqrt((b.X - a.X) ^ 2 + (b.Y - a.Y) ^ 2)
                Dim s As Double = sampleDistance
                Do While s < len
                    add(a.X + (b.X - a.X) * s / len, a.Y + (b.Y - a.Y) * s / len)
                    s += sampleDistance
                Loop
            End If
            add(part(i).X, part(i).Y)
        Next
        Return res
    End Function

End Module
