' Stand-in engine internals (not part of the original product): kernels of the engine's
' raster-from-raster methods (constant/random, slope, aspect, hillshade, smooth, boundary clean,
' clip and erase, cut/fill, volume, viewshed, zonal statistics, contours) on plain KGrid values.
Option Strict On
Option Explicit On

Friend Module RasterKernelsSurface

    '---------------------------------------------------------------- constant / random

    ''' <summary>CreateConstantRaster: every cell of the grid the given value.</summary>
    Public Function ConstantGrid(g As KGrid, value As Double) As KGrid
        Dim o As KGrid = g.EmptyLike()
        For r As Integer = 0 To o.NRows - 1
            For c As Integer = 0 To o.NCols - 1
                o.Values(r, c) = value
            Next
        Next
        Return o
    End Function

    ''' <summary>CreateRandomRaster (dialog: value range): uniform values in [minValue, maxValue], whole numbers when asInteger.</summary>
    Public Function RandomUniformGrid(g As KGrid, minValue As Double, maxValue As Double, asInteger As Boolean, rnd As Random) As KGrid
        Dim o As KGrid = g.EmptyLike()
        For r As Integer = 0 To o.NRows - 1
            For c As Integer = 0 To o.NCols - 1
                If asInteger Then
                    o.Values(r, c) = Math.Floor(minValue) + rnd.Next(0, CInt(Math.Floor(maxValue) - Math.Floor(minValue)) + 1)
                Else
                    o.Values(r, c) = minValue + rnd.NextDouble() * (maxValue - minValue)
                End If
            Next
        Next
        Return o
    End Function

    ''' <summary>
    ''' CreateRandomRaster (GP tool: "maximum number of hills", "maximum height"): a random surface
    ''' of 1..maxHills round hills (Gaussian bumps, random centre, height in (0, maxHeight], spread
    ''' 1 cell .. a quarter of the extent); each cell the highest hill there, so no cell exceeds maxHeight.
    ''' </summary>
    Public Function RandomHillsGrid(g As KGrid, maxHills As Integer, maxHeight As Double, rnd As Random) As KGrid
        Dim o As KGrid = ConstantGrid(g, 0)
        If maxHills < 1 OrElse maxHeight <= 0 Then Return o
        Dim n As Integer = rnd.Next(1, maxHills + 1)
        Dim span As Double = Math.Max(g.NCols, g.NRows) * g.CellSize
        For h As Integer = 1 To n
            Dim hx As Double = g.XLL + rnd.NextDouble() * g.NCols * g.CellSize
            Dim hy As Double = g.YLL + rnd.NextDouble() * g.NRows * g.CellSize
            Dim hz As Double = maxHeight * (1 - rnd.NextDouble())
            Dim sigma As Double = g.CellSize + rnd.NextDouble() * Math.Max(0, span / 4 - g.CellSize)
            For r As Integer = 0 To o.NRows - 1
                For c As Integer = 0 To o.NCols - 1
                    Dim d2 As Double = (g.CellX(c) - hx) ^ 2 + (g.CellY(r) - hy) ^ 2
                    o.Values(r, c) = Math.Max(o.Values(r, c), hz * Math.Exp(-d2 / (2 * sigma * sigma)))
                Next
            Next
        Next
        Return o
    End Function

    '---------------------------------------------------------------- slope / aspect / hillshade

    ''' <summary>
    ''' Horn's gradient of a cell: dzdx (east) and dzdy (the ArcGIS sign: positive when the surface
    ''' rises to the south), in z per map unit. Neighbours off the grid or NoData take the centre value.
    ''' </summary>
    Private Sub HornGradient(g As KGrid, r As Integer, c As Integer, ByRef dzdx As Double, ByRef dzdy As Double)
        Dim e As Double = g.Values(r, c)
        Dim z(2, 2) As Double
        For dr As Integer = -1 To 1
            For dc As Integer = -1 To 1
                Dim rr As Integer = r + dr, cc As Integer = c + dc
                If rr < 0 OrElse cc < 0 OrElse rr >= g.NRows OrElse cc >= g.NCols OrElse g.IsNoData(rr, cc) Then
                    z(dr + 1, dc + 1) = e
                Else
                    z(dr + 1, dc + 1) = g.Values(rr, cc)
                End If
            Next
        Next
        ' a b c / d e f / g h i
        dzdx = ((z(0, 2) + 2 * z(1, 2) + z(2, 2)) - (z(0, 0) + 2 * z(1, 0) + z(2, 0))) / (8 * g.CellSize)
        dzdy = ((z(2, 0) + 2 * z(2, 1) + z(2, 2)) - (z(0, 0) + 2 * z(0, 1) + z(0, 2))) / (8 * g.CellSize)
    End Sub

    ''' <summary>SlopeRaster: steepest slope from the 3x3 neighbourhood, degrees or percent rise.</summary>
    Public Function SlopeGrid(g As KGrid, asPercent As Boolean) As KGrid
        Dim o As KGrid = g.EmptyLike()
        Dim dx, dy As Double
        For r As Integer = 0 To g.NRows - 1
            For c As Integer = 0 To g.NCols - 1
                If g.IsNoData(r, c) Then Continue For
                HornGradient(g, r, c, dx, dy)
                Dim rise As Double = Math.Sqrt(dx * dx + dy * dy)
                o.Values(r, c) = If(asPercent, rise * 100, Math.Atan(rise) * 180 / Math.PI)
            Next
        Next
        Return o
    End Function

    ''' <summary>AspectRaster: downslope direction, degrees clockwise from north (0..360), flat cells -1.</summary>
    Public Function AspectGrid(g As KGrid) As KGrid
        Dim o As KGrid = g.EmptyLike()
        Dim dx, dy As Double
        For r As Integer = 0 To g.NRows - 1
            For c As Integer = 0 To g.NCols - 1
                If g.IsNoData(r, c) Then Continue For
                HornGradient(g, r, c, dx, dy)
                If dx = 0 AndAlso dy = 0 Then
                    o.Values(r, c) = -1
                Else
                    Dim a As Double = Math.Atan2(dy, -dx) * 180 / Math.PI
                    If a > 90 Then
                        o.Values(r, c) = 360 - a + 90
                    Else
                        o.Values(r, c) = 90 - a
                    End If
                End If
            Next
        Next
        Return o
    End Function

    ''' <summary>HillshadeRaster: illumination 0..255 (whole numbers) from a light at azimuth (clockwise from north) and altitude (degrees).</summary>
    Public Function HillshadeGrid(g As KGrid, azimuth As Double, altitude As Double) As KGrid
        Dim o As KGrid = g.EmptyLike()
        Dim zenith As Double = (90 - altitude) * Math.PI / 180
        Dim azMath As Double = 360 - azimuth + 90
        If azMath >= 360 Then azMath -= 360
        Dim azRad As Double = azMath * Math.PI / 180
        Dim dx, dy As Double
        For r As Integer = 0 To g.NRows - 1
            For c As Integer = 0 To g.NCols - 1
                If g.IsNoData(r, c) Then Continue For
                HornGradient(g, r, c, dx, dy)
                Dim slope As Double = Math.Atan(Math.Sqrt(dx * dx + dy * dy))
                Dim aspect As Double = 0
                If dx <> 0 Then
                    aspect = Math.Atan2(dy, -dx)
                    If aspect < 0 Then aspect += 2 * Math.PI
                ElseIf dy > 0 Then
                    aspect = Math.PI / 2
                ElseIf dy < 0 Then
                    aspect = 1.5 * Math.PI
                End If
                Dim h As Double = 255 * (Math.Cos(zenith) * Math.Cos(slope) + Math.Sin(zenith) * Math.Sin(slope) * Math.Cos(azRad - aspect))
                o.Values(r, c) = Math.Max(0, Math.Round(h))
            Next
        Next
        Return o
    End Function

    '---------------------------------------------------------------- smooth / boundary clean

    ''' <summary>SmoothRaster: mean of the valid cells in the size x size window (3 or 5) around each data cell.</summary>
    Public Function SmoothGrid(g As KGrid, size As Integer) As KGrid
        Dim o As KGrid = g.EmptyLike()
        Dim h As Integer = size \ 2
        For r As Integer = 0 To g.NRows - 1
            For c As Integer = 0 To g.NCols - 1
                If g.IsNoData(r, c) Then Continue For
                Dim sum As Double = 0, n As Integer = 0
                For rr As Integer = Math.Max(0, r - h) To Math.Min(g.NRows - 1, r + h)
                    For cc As Integer = Math.Max(0, c - h) To Math.Min(g.NCols - 1, c + h)
                        If Not g.IsNoData(rr, cc) Then sum += g.Values(rr, cc) : n += 1
                    Next
                Next
                o.Values(r, c) = sum / n
            Next
        Next
        Return o
    End Function

    ''' <summary>
    ''' CleanBoundaries: boundary clean of zones, run twice (expand then shrink). First pass: zones
    ''' of larger value expand into smaller ones; second pass on its result with the priority reversed.
    ''' Expand: a cell takes the highest-priority value of its 3x3 window. Shrink: a cell takes back
    ''' its own value where one of its 8 neighbours in the expanded grid still holds that value.
    ''' Zones under 3 cells across disappear. NoData cells stay NoData and never expand.
    ''' </summary>
    Public Function BoundaryCleanGrid(g As KGrid) As KGrid
        Return BoundaryCleanPass(BoundaryCleanPass(g, True), False)
    End Function

    Private Function BoundaryCleanPass(g As KGrid, largerWins As Boolean) As KGrid
        Dim ex As KGrid = g.EmptyLike()
        For r As Integer = 0 To g.NRows - 1
            For c As Integer = 0 To g.NCols - 1
                If g.IsNoData(r, c) Then Continue For
                Dim best As Double = g.Values(r, c)
                For rr As Integer = Math.Max(0, r - 1) To Math.Min(g.NRows - 1, r + 1)
                    For cc As Integer = Math.Max(0, c - 1) To Math.Min(g.NCols - 1, c + 1)
                        If g.IsNoData(rr, cc) Then Continue For
                        Dim v As Double = g.Values(rr, cc)
                        If (largerWins AndAlso v > best) OrElse (Not largerWins AndAlso v < best) Then best = v
                    Next
                Next
                ex.Values(r, c) = best
            Next
        Next
        Dim o As KGrid = g.EmptyLike()
        For r As Integer = 0 To g.NRows - 1
            For c As Integer = 0 To g.NCols - 1
                If g.IsNoData(r, c) Then Continue For
                Dim own As Double = g.Values(r, c)
                Dim keep As Boolean = False
                For rr As Integer = Math.Max(0, r - 1) To Math.Min(g.NRows - 1, r + 1)
                    For cc As Integer = Math.Max(0, c - 1) To Math.Min(g.NCols - 1, c + 1)
                        If (rr <> r OrElse cc <> c) AndAlso Not ex.IsNoData(rr, cc) AndAlso ex.Values(rr, cc) = own Then keep = True
                    Next
                Next
                o.Values(r, c) = If(keep, own, ex.Values(r, c))
            Next
        Next
        Return o
    End Function

    '---------------------------------------------------------------- clip / erase

    ''' <summary>ClipRasterWithEnvelope: the cells overlapping the envelope, on the input's cell grid. Nothing when they don't overlap.</summary>
    Public Function ClipToEnvelope(g As KGrid, xMin As Double, yMin As Double, xMax As Double, yMax As Double) As KGrid
        Dim c0 As Integer = Math.Max(0, CInt(Math.Floor((xMin - g.XLL) / g.CellSize)))
        Dim c1 As Integer = Math.Min(g.NCols - 1, CInt(Math.Ceiling((xMax - g.XLL) / g.CellSize)) - 1)
        Dim r0 As Integer = Math.Max(0, CInt(Math.Floor((g.YMax - yMax) / g.CellSize)))
        Dim r1 As Integer = Math.Min(g.NRows - 1, CInt(Math.Ceiling((g.YMax - yMin) / g.CellSize)) - 1)
        If c1 < c0 OrElse r1 < r0 Then Return Nothing
        Return SubGrid(g, r0, r1, c0, c1)
    End Function

    Private Function SubGrid(g As KGrid, r0 As Integer, r1 As Integer, c0 As Integer, c1 As Integer) As KGrid
        Dim o As New KGrid(c1 - c0 + 1, r1 - r0 + 1, g.XLL + c0 * g.CellSize, g.YMax - (r1 + 1) * g.CellSize, g.CellSize, g.NoData)
        For r As Integer = r0 To r1
            For c As Integer = c0 To c1
                o.Values(r - r0, c - c0) = g.Values(r, c)
            Next
        Next
        Return o
    End Function

    ''' <summary>
    ''' ClipRasterWithFeatures (keepInside) / EraseRasterWithFeatures: cells whose centre is inside
    ''' a polygon (holes excluded) are kept / set to NoData. A clip is cut down to the polygons'
    ''' envelope. Nothing when a clip keeps no cell of the raster's extent.
    ''' </summary>
    Public Function MaskWithPolygons(g As KGrid, polygons As IList(Of KShape), keepInside As Boolean) As KGrid
        Dim o As KGrid = g.EmptyLike()
        For r As Integer = 0 To g.NRows - 1
            For c As Integer = 0 To g.NCols - 1
                Dim inside As Boolean = False
                For Each p As KShape In polygons
                    If PointInPolygon(g.CellX(c), g.CellY(r), p) Then inside = True : Exit For
                Next
                If inside = keepInside Then o.Values(r, c) = g.Values(r, c)
            Next
        Next
        If Not keepInside Then Return o
        Dim x0, y0, x1, y1 As Double
        If Not ShapesEnvelope(polygons, x0, y0, x1, y1) Then Return Nothing
        Return ClipToEnvelope(o, x0, y0, x1, y1)
    End Function

    '---------------------------------------------------------------- cut/fill, volume

    ''' <summary>
    ''' CutFillRaster: surface minus the pad level (each polygon's Value) in the cells whose centre is
    ''' inside a polygon: positive = cut (material above the pad), negative = fill. NoData elsewhere.
    ''' </summary>
    Public Function CutFillGrid(surface As KGrid, pads As IList(Of KShape)) As KGrid
        Dim level As KGrid = BurnShapes(surface, pads)
        Dim o As KGrid = surface.EmptyLike()
        For r As Integer = 0 To o.NRows - 1
            For c As Integer = 0 To o.NCols - 1
                If Not surface.IsNoData(r, c) AndAlso Not level.IsNoData(r, c) Then o.Values(r, c) = surface.Values(r, c) - level.Values(r, c)
            Next
        Next
        Return o
    End Function

    ''' <summary>Cut and fill totals of a cut/fill grid: areas (map units²) and volumes (positive numbers).</summary>
    Public Sub CutFillTotals(cutFill As KGrid, ByRef cutArea As Double, ByRef cutVolume As Double, ByRef fillArea As Double, ByRef fillVolume As Double)
        Dim a As Double = cutFill.CellSize * cutFill.CellSize
        cutArea = 0 : cutVolume = 0 : fillArea = 0 : fillVolume = 0
        For r As Integer = 0 To cutFill.NRows - 1
            For c As Integer = 0 To cutFill.NCols - 1
                If cutFill.IsNoData(r, c) Then Continue For
                Dim d As Double = cutFill.Values(r, c)
                If d > 0 Then cutArea += a : cutVolume += d * a
                If d < 0 Then fillArea += a : fillVolume -= d * a
            Next
        Next
    End Sub

    ''' <summary>
    ''' VolumeOfRaster: each cell's volume against the reference level (height difference x cell
    ''' area). compare "ABOVE"/"greater": the part above the level (0 where below); "BELOW"/"less":
    ''' the part below the level (0 where above); "BOTH"/"=" (anything else): signed, above positive.
    ''' area and volume return the totals over the cells counted (nonzero).
    ''' </summary>
    Public Function VolumeGrid(g As KGrid, level As Double, compare As String, ByRef area As Double, ByRef volume As Double) As KGrid
        Dim o As KGrid = g.EmptyLike()
        Dim cellArea As Double = g.CellSize * g.CellSize
        Dim mode As String = UCase(Trim(compare))
        area = 0 : volume = 0
        For r As Integer = 0 To g.NRows - 1
            For c As Integer = 0 To g.NCols - 1
                If g.IsNoData(r, c) Then Continue For
                Dim d As Double = g.Values(r, c) - level
                Select Case mode
                    Case "ABOVE", "GREATER" : d = Math.Max(d, 0)
                    Case "BELOW", "LESS" : d = Math.Max(-d, 0)
                End Select
                o.Values(r, c) = d * cellArea
                If d <> 0 Then area += cellArea : volume += d * cellArea
            Next
        Next
        Return o
    End Function

    '---------------------------------------------------------------- viewshed

    ''' <summary>
    ''' ViewshedRaster: for each data cell, how many observers see it. An observer stands on the
    ''' surface at its point plus its Value (offset); a target cell is its height plus targetOffset.
    ''' Sight lines are sampled every half cell (the observer's and target's own cells skipped).
    ''' curvature: heights drop by (1 - refraction) * d² / 12 740 000 with distance d (map units in
    ''' metres). cutoffAngle (degrees, 0 = none): targets seen more than that far below the
    ''' horizontal are not seen. minRadius/maxRadius (0 = none) limit the distance.
    ''' </summary>
    Public Function ViewshedGrid(surface As KGrid, observers As IList(Of KShape), targetOffset As Double, cutoffAngle As Double,
                                 curvature As Boolean, refraction As Double, minRadius As Double, maxRadius As Double) As KGrid
        Dim o As KGrid = surface.EmptyLike()
        For r As Integer = 0 To o.NRows - 1
            For c As Integer = 0 To o.NCols - 1
                If Not surface.IsNoData(r, c) Then o.Values(r, c) = 0
            Next
        Next
        Dim curv As Double = If(curvature, (1 - refraction) / 12740000.0, 0)
        For Each ob As KShape In observers
            If ob.Parts.Count = 0 OrElse ob.Parts(0).Length = 0 Then Continue For
            Dim ox As Double = ob.Parts(0)(0).X, oy As Double = ob.Parts(0)(0).Y
            Dim orow, ocol As Integer
            If Not surface.CellOf(ox, oy, orow, ocol) OrElse surface.IsNoData(orow, ocol) Then Continue For
            Dim oz As Double = surface.Values(orow, ocol) + ob.Value
            For r As Integer = 0 To o.NRows - 1
                For c As Integer = 0 To o.NCols - 1
                    If surface.IsNoData(r, c) Then Continue For
                    Dim tx As Double = surface.CellX(c), ty As Double = surface.CellY(r)
                    Dim d As Double = Math.Sqrt((tx - ox) ^ 2 + (ty - oy) ^ 2)
                    If minRadius > 0 AndAlso d < minRadius Then Continue For
                    If maxRadius > 0 AndAlso d > maxRadius Then Continue For
                    If r = orow AndAlso c = ocol Then o.Values(r, c) += 1 : Continue For
                    Dim tSlope As Double = (surface.Values(r, c) + targetOffset - curv * d * d - oz) / d
                    If cutoffAngle > 0 AndAlso Math.Atan(tSlope) * 180 / Math.PI < -cutoffAngle Then Continue For
                    Dim n As Integer = CInt(Math.Ceiling(d / (surface.CellSize / 2)))
                    Dim seen As Boolean = True
                    For k As Integer = 1 To n - 1
                        Dim s As Double = d * k / n
                        Dim sr, sc As Integer
                        If Not surface.CellOf(ox + (tx - ox) * k / n, oy + (ty - oy) * k / n, sr, sc) Then Continue For
                        If (sr = orow AndAlso sc = ocol) OrElse (sr = r AndAlso sc = c) OrElse surface.IsNoData(sr, sc) Then Continue For
                        If (surface.Values(sr, sc) - curv * s * s - oz) / s > tSlope Then seen = False : Exit For
                    Next
                    If seen Then o.Values(r, c) += 1
                Next
            Next
        Next
        Return o
    End Function

    '---------------------------------------------------------------- zonal statistics

    Friend Class KZoneStats
        Public CellCount As Integer      ' cells whose centre is in the zone
        Public Count As Integer          ' of those, cells with data
        Public Min As Double, Max As Double, Range As Double, Mean As Double, Sum As Double
        Public Variance As Double, Std As Double, Median As Double, Majority As Double, Minority As Double
    End Class

    ''' <summary>
    ''' ZonalStatistics: per polygon, statistics of the value cells whose centre is inside it
    ''' (population variance; median of an even count = mean of the middle two; majority/minority
    ''' = most/least frequent value, the lowest on a tie). Count 0 leaves the statistics NaN.
    ''' </summary>
    Public Function ZonalStats(values As KGrid, zones As IList(Of KShape)) As List(Of KZoneStats)
        Dim res As New List(Of KZoneStats)
        For Each z As KShape In zones
            Dim st As New KZoneStats
            Dim v As New List(Of Double)
            For Each rc As Integer() In CellsOfShape(values, z)
                st.CellCount += 1
                If Not values.IsNoData(rc(0), rc(1)) Then v.Add(values.Values(rc(0), rc(1)))
            Next
            st.Count = v.Count
            If v.Count = 0 Then
                st.Min = Double.NaN : st.Max = Double.NaN : st.Range = Double.NaN : st.Mean = Double.NaN : st.Sum = Double.NaN
                st.Variance = Double.NaN : st.Std = Double.NaN : st.Median = Double.NaN : st.Majority = Double.NaN : st.Minority = Double.NaN
            Else
                v.Sort()
                st.Min = v(0) : st.Max = v(v.Count - 1) : st.Range = st.Max - st.Min
                st.Sum = v.Sum() : st.Mean = st.Sum / v.Count
                Dim m As Double = st.Mean
                st.Variance = v.Sum(Function(x) (x - m) * (x - m)) / v.Count
                st.Std = Math.Sqrt(st.Variance)
                st.Median = If(v.Count Mod 2 = 1, v(v.Count \ 2), (v(v.Count \ 2 - 1) + v(v.Count \ 2)) / 2)
                Dim freq = v.GroupBy(Function(x) x).Select(Function(gr) New With {.Key = gr.Key, .N = gr.Count()}).ToList()
                Dim maxN As Integer = freq.Max(Function(f) f.N), minN As Integer = freq.Min(Function(f) f.N)
                st.Majority = freq.Where(Function(f) f.N = maxN).Min(Function(f) f.Key)
                st.Minority = freq.Where(Function(f) f.N = minN).Min(Function(f) f.Key)
            End If
            res.Add(st)
        Next
        Return res
    End Function

    '---------------------------------------------------------------- contours

    ''' <summary>
    ''' InterpolateContoursRaster: contour lines at base + k * interval by marching squares over the
    ''' cell centres (squares with a NoData corner skipped, saddles decided by the square's mean),
    ''' joined into polylines. Each result is a one-part polyline whose Value is its height.
    ''' </summary>
    Public Function ContourLines(g As KGrid, interval As Double, base As Double) As List(Of KShape)
        Dim res As New List(Of KShape)
        If interval <= 0 Then Return res
        Dim zMin As Double = Double.MaxValue, zMax As Double = Double.MinValue
        For r As Integer = 0 To g.NRows - 1
            For c As Integer = 0 To g.NCols - 1
                If Not g.IsNoData(r, c) Then zMin = Math.Min(zMin, g.Values(r, c)) : zMax = Math.Max(zMax, g.Values(r, c))
            Next
        Next
        If zMin > zMax Then Return res
        Dim k0 As Long = CLng(Math.Ceiling((zMin - base) / interval)), k1 As Long = CLng(Math.Floor((zMax - base) / interval))
        For k As Long = k0 To k1
            Dim level As Double = base + k * interval
            For Each line As List(Of KXY) In ContourLevel(g, level)
                res.Add(New KShape(KShapeKind.Polyline, level, line.ToArray()))
            Next
        Next
        Return res
    End Function

    ' Edge keys: horizontal edge between (r,c)-(r,c+1) = 2*(r*NCols+c); vertical (r,c)-(r+1,c) = that + 1.
    Private Function ContourLevel(g As KGrid, level As Double) As List(Of List(Of KXY))
        Dim pts As New Dictionary(Of Long, KXY)
        Dim links As New Dictionary(Of Long, List(Of Long))
        Dim addSeg = Sub(a As Long, b As Long)
                         If Not links.ContainsKey(a) Then links(a) = New List(Of Long)
                         If Not links.ContainsKey(b) Then links(b) = New List(Of Long)
                         links(a).Add(b) : links(b).Add(a)
                     End Sub
        For r As Integer = 0 To g.NRows - 2
            For c As Integer = 0 To g.NCols - 2
                If g.IsNoData(r, c) OrElse g.IsNoData(r, c + 1) OrElse g.IsNoData(r + 1, c) OrElse g.IsNoData(r + 1, c + 1) Then Continue For
                Dim tl As Double = g.Values(r, c), tr As Double = g.Values(r, c + 1)
                Dim br As Double = g.Values(r + 1, c + 1), bl As Double = g.Values(r + 1, c)
                Dim idx As Integer = If(tl >= level, 8, 0) + If(tr >= level, 4, 0) + If(br >= level, 2, 0) + If(bl >= level, 1, 0)
                If idx = 0 OrElse idx = 15 Then Continue For
                Dim eT As Long = 2L * (r * g.NCols + c), eB As Long = 2L * ((r + 1) * g.NCols + c)
                Dim eL As Long = 2L * (r * g.NCols + c) + 1, eR As Long = 2L * (r * g.NCols + c + 1) + 1
                Dim x0 As Double = g.CellX(c), x1 As Double = g.CellX(c + 1), y0 As Double = g.CellY(r), y1 As Double = g.CellY(r + 1)
                pts(eT) = New KXY(x0 + (level - tl) / (tr - tl) * (x1 - x0), y0)
                pts(eB) = New KXY(x0 + (level - bl) / (br - bl) * (x1 - x0), y1)
                pts(eL) = New KXY(x0, y0 + (level - tl) / (bl - tl) * (y1 - y0))
                pts(eR) = New KXY(x1, y0 + (level - tr) / (br - tr) * (y1 - y0))
                Dim centreAbove As Boolean = (tl + tr + br + bl) / 4 >= level
                Select Case idx
                    Case 1, 14 : addSeg(eL, eB)
                    Case 2, 13 : addSeg(eB, eR)
                    Case 3, 12 : addSeg(eL, eR)
                    Case 4, 11 : addSeg(eT, eR)
                    Case 6, 9 : addSeg(eT, eB)
                    Case 7, 8 : addSeg(eT, eL)
                    Case 5
                        If centreAbove Then addSeg(eT, eL) : addSeg(eR, eB) Else addSeg(eT, eR) : addSeg(eL, eB)
                    Case 10
                        If centreAbove Then addSeg(eT, eR) : addSeg(eL, eB) Else addSeg(eT, eL) : addSeg(eB, eR)
                End Select
            Next
        Next
        ' pts may hold points of edges not crossed (division by zero gives NaN/Infinity): only linked keys are used.
        Dim lines As New List(Of List(Of KXY))
        Dim walk = Sub(start As Long)
                       Dim line As New List(Of KXY)
                       Dim cur As Long = start
                       Do
                           Dim p As KXY = pts(cur)
                           If line.Count = 0 OrElse line(line.Count - 1).X <> p.X OrElse line(line.Count - 1).Y <> p.Y Then line.Add(p)
                           Dim nx As List(Of Long) = links(cur)
                           If nx.Count = 0 Then links.Remove(cur) : Exit Do
                           Dim nxt As Long = nx(0)
                           nx.RemoveAt(0)
                           links(nxt).Remove(cur)
                           If links(cur).Count = 0 Then links.Remove(cur)
                           cur = nxt
                           If cur = start Then
                               line.Add(line(0))
                               If links(cur).Count = 0 Then links.Remove(cur)
                               Exit Do
                           End If
                       Loop
                       If line.Count >= 2 Then lines.Add(line)
                   End Sub
        ' Open lines first (ends have one link), then closed rings.
        For Each key As Long In links.Keys.ToList()
            If links.ContainsKey(key) AndAlso links(key).Count = 1 Then walk(key)
        Next
        Do While links.Count > 0
            walk(links.Keys.First())
        Loop
        Return lines
    End Function

End Module
