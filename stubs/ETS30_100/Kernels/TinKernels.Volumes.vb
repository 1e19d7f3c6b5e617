' Part of the stand-in for the missing engine ETS30_100: volume and polygon kernels on a plain
' triangle list. Areas and volumes above and below a reference height (VolumeOf...Tin), the same
' within polygons (VolumeOfPolygons...Tin, CutFill...Tin), the TIN cut to a polygon
' (PolygonToMultipatch...Tin, Polygon3DChars...Tin) and the footprint of a multipatch
' (MultipatchToPolygon). NetTopologySuite does the 2D clipping, union and triangulation.

Imports System.Collections.Generic
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.Geometries.Prepared
Imports NetTopologySuite.Operation.Union
Imports NetTopologySuite.Triangulate.Polygon

''' <summary>Areas and volumes of a surface against a reference height: Above where the surface
''' is higher than the height (cut), Below where it is lower (fill). Area2D is planimetric, Area3D
''' the surface area; volumes are between the surface and the level plane, both positive.</summary>
Friend Structure LevelVolume
    Public Area2DAbove As Double
    Public Area2DBelow As Double
    Public Area3DAbove As Double
    Public Area3DBelow As Double
    Public VolumeAbove As Double
    Public VolumeBelow As Double
End Structure

Friend Module TinVolumeKernels

    Private ReadOnly Factory As New GeometryFactory()

    ''' <summary>Areas and volumes of the whole TIN above and below level (VolumeOf...Tin). E.g. a
    ''' unit square at height 2 against level 0: VolumeAbove 2, Area2DAbove 1.</summary>
    Public Function VolumeAgainstLevel(ByVal tris As IEnumerable(Of P3()), ByVal level As Double) As LevelVolume
        Dim r As New LevelVolume
        For Each t As P3() In tris
            Dim parts = SplitAtLevel(t, level)
            AddPiece(r, t, parts.Above, level, True)
            AddPiece(r, t, parts.Below, level, False)
        Next
        Return r
    End Function

    ''' <summary>Areas and volumes of the part of the TIN inside a polygon, above and below level
    ''' (VolumeOfPolygons...Tin; CutFill...Tin: cut = VolumeAbove, fill = VolumeBelow). The
    ''' polygon is given by its rings (outer and holes, any orientation; see PolygonFromRings).</summary>
    Public Function VolumeInPolygon(ByVal index As TinIndex, ByVal rings As IEnumerable(Of P3()), ByVal level As Double) As LevelVolume
        Dim r As New LevelVolume
        Dim poly As Geometry = PolygonFromRings(rings)
        If poly.IsEmpty Then Return r
        Dim prep As IPreparedGeometry = PreparedGeometryFactory.Prepare(poly)
        Dim env As Envelope = poly.EnvelopeInternal
        For Each i As Integer In index.Candidates(env.MinX, env.MinY, env.MaxX, env.MaxY)
            Dim t As P3() = index.Triangles(i)
            Dim tg As Geometry = Flat(t)
            If tg Is Nothing OrElse Not prep.Intersects(tg) Then Continue For
            Dim inside As Boolean = prep.Contains(tg)
            Dim parts = SplitAtLevel(t, level)
            For Each side As Boolean In {True, False}
                Dim piece As List(Of P3) = If(side, parts.Above, parts.Below)
                If piece.Count < 3 Then Continue For
                If inside Then
                    AddPiece(r, t, piece, level, side)
                Else
                    Dim pg As Geometry = Flat(piece)
                    If pg Is Nothing Then Continue For
                    Dim clip As Geometry = pg.Intersection(poly)
                    If clip.Area <= 0 Then Continue For
                    Dim c As Coordinate = clip.Centroid.Coordinate
                    AddArea(r, t, clip.Area, TinKernels.PlaneZ(t, c.X, c.Y) - level, side)
                End If
            Next
        Next
        Return r
    End Function

    ''' <summary>The triangles of the TIN cut to the polygon, each with Z from its TIN triangle
    ''' (PolygonToMultipatch...Tin; their SurfaceCharsOf gives Polygon3DChars...Tin: 2D and 3D
    ''' area, min, max and mean Z, slope and aspect).</summary>
    Public Function DrapePolygon(ByVal index As TinIndex, ByVal rings As IEnumerable(Of P3())) As List(Of P3())
        Dim result As New List(Of P3())
        Dim poly As Geometry = PolygonFromRings(rings)
        If poly.IsEmpty Then Return result
        Dim prep As IPreparedGeometry = PreparedGeometryFactory.Prepare(poly)
        Dim env As Envelope = poly.EnvelopeInternal
        Dim ids As New List(Of Integer)(index.Candidates(env.MinX, env.MinY, env.MaxX, env.MaxY))
        ids.Sort()
        For Each i As Integer In ids
            Dim t As P3() = index.Triangles(i)
            Dim tg As Geometry = Flat(t)
            If tg Is Nothing OrElse Not prep.Intersects(tg) Then Continue For
            If prep.Contains(tg) Then
                result.Add(t)
                Continue For
            End If
            Dim clip As Geometry = tg.Intersection(poly)
            If clip.Area <= 0 Then Continue For
            Dim pieces As Geometry = PolygonTriangulator.Triangulate(clip)
            For k As Integer = 0 To pieces.NumGeometries - 1
                Dim cs As Coordinate() = pieces.GetGeometryN(k).Coordinates
                If cs.Length < 3 Then Continue For
                Dim tri(2) As P3
                For m As Integer = 0 To 2
                    tri(m) = New P3(cs(m).X, cs(m).Y, TinKernels.PlaneZ(t, cs(m).X, cs(m).Y))
                Next
                If TinKernels.SignedArea2D(tri) = 0 Then Continue For
                result.Add(TinKernels.Clockwise(tri))
            Next
        Next
        Return result
    End Function

    ''' <summary>The footprint of a multipatch given as triangles (MultipatchToPolygon): the 2D
    ''' union of its triangles (vertical ones add nothing), as polygons each a list of rings (outer
    ''' ring clockwise, holes counter-clockwise). A footprint vertex takes the lowest Z of the
    ''' multipatch's vertices at that XY, or else the lowest Z of the triangles over it.</summary>
    Public Function Footprint(ByVal tris As IEnumerable(Of P3())) As List(Of List(Of P3()))
        Dim result As New List(Of List(Of P3()))
        Dim lowest As New Dictionary(Of (Double, Double), Double)
        Dim flats As New List(Of Geometry)
        Dim kept As New List(Of P3())
        For Each t As P3() In tris
            For Each v As P3 In t
                Dim z As Double
                If Not lowest.TryGetValue(v.Key, z) OrElse v.Z < z Then lowest(v.Key) = v.Z
            Next
            Dim g As Geometry = Flat(t)
            If g IsNot Nothing Then flats.Add(g) : kept.Add(t)
        Next
        If flats.Count = 0 Then Return result
        Dim union As Geometry = UnaryUnionOp.Union(flats)
        For i As Integer = 0 To union.NumGeometries - 1
            Dim pg As Polygon = TryCast(union.GetGeometryN(i), Polygon)
            If pg Is Nothing OrElse pg.IsEmpty Then Continue For
            Dim rings As New List(Of P3())
            rings.Add(RingWithZ(pg.Shell, lowest, kept, True))
            For Each hole As LinearRing In pg.Holes
                rings.Add(RingWithZ(hole, lowest, kept, False))
            Next
            result.Add(rings)
        Next
        Return result
    End Function

    Private Function RingWithZ(ByVal ring As LineString, ByVal lowest As Dictionary(Of (Double, Double), Double),
                               ByVal tris As List(Of P3()), ByVal clockwise As Boolean) As P3()
        Dim pts As New List(Of P3)
        For Each c As Coordinate In ring.Coordinates
            Dim z As Double
            If Not lowest.TryGetValue((c.X, c.Y), z) Then
                z = Double.PositiveInfinity
                For Each t As P3() In tris
                    If TinKernels.Contains(t, c.X, c.Y) Then z = Math.Min(z, TinKernels.PlaneZ(t, c.X, c.Y))
                Next
                If Double.IsInfinity(z) Then z = Double.NaN
            End If
            pts.Add(New P3(c.X, c.Y, z))
        Next
        Dim open As List(Of P3) = pts.GetRange(0, pts.Count - 1)
        If (TinKernels.SignedArea2D(open) < 0) <> clockwise Then pts.Reverse()
        Return pts.ToArray()
    End Function

    ''' <summary>A 2D polygon from rings (closed or not) by the even-odd rule: each ring toggles
    ''' what it encloses, so outer rings and holes need no particular orientation.</summary>
    Public Function PolygonFromRings(ByVal rings As IEnumerable(Of P3())) As Geometry
        Dim result As Geometry = Factory.CreatePolygon()
        For Each r As P3() In rings
            Dim g As Geometry = Flat(r)
            If g Is Nothing Then Continue For
            result = result.SymmetricDifference(g)
        Next
        Return result
    End Function

    ''' <summary>The 2D polygon of a ring (closing point optional); Nothing when it has no area.</summary>
    Private Function Flat(ByVal ring As IList(Of P3)) As Geometry
        Dim cs As New List(Of Coordinate)
        For Each v As P3 In ring
            cs.Add(New Coordinate(v.X, v.Y))
        Next
        If cs.Count > 0 AndAlso Not cs(0).Equals2D(cs(cs.Count - 1)) Then cs.Add(cs(0).Copy())
        If cs.Count < 4 Then Return Nothing
        Dim g As Geometry = Factory.CreatePolygon(cs.ToArray())
        If Not g.IsValid Then g = g.Buffer(0)
        If g.Area <= 0 Then Return Nothing
        Return g
    End Function

    ''' <summary>Cuts a triangle at a height into the (convex) piece at or above it and the piece
    ''' below it, vertices in ring order; cut points lie on the level.</summary>
    Public Function SplitAtLevel(ByVal t As IList(Of P3), ByVal level As Double) As (Above As List(Of P3), Below As List(Of P3))
        Dim above As New List(Of P3), below As New List(Of P3)
        For k As Integer = 0 To 2
            Dim a As P3 = t(k), b As P3 = t((k + 1) Mod 3)
            If a.Z >= level Then above.Add(a) Else below.Add(a)
            If (a.Z >= level) <> (b.Z >= level) AndAlso a.Z <> level AndAlso b.Z <> level Then
                Dim s As Double = (level - a.Z) / (b.Z - a.Z)
                Dim c As New P3(a.X + s * (b.X - a.X), a.Y + s * (b.Y - a.Y), level)
                above.Add(c)
                below.Add(c)
            ElseIf b.Z = level AndAlso a.Z < level Then
                below.Add(b)
            ElseIf a.Z = level AndAlso b.Z < level Then
                below.Add(a)
            End If
        Next
        Return (above, below)
    End Function

    ''' <summary>Adds a planar piece of triangle t (fanned from its first vertex) to the totals.</summary>
    Private Sub AddPiece(ByRef r As LevelVolume, ByVal t As IList(Of P3), ByVal piece As List(Of P3), ByVal level As Double, ByVal above As Boolean)
        For k As Integer = 1 To piece.Count - 2
            Dim a As P3 = piece(0), b As P3 = piece(k), c As P3 = piece(k + 1)
            Dim area As Double = Math.Abs((b.X - a.X) * (c.Y - a.Y) - (b.Y - a.Y) * (c.X - a.X)) / 2
            AddArea(r, t, area, (a.Z + b.Z + c.Z) / 3 - level, above)
        Next
    End Sub

    ''' <summary>Adds a planar area of triangle t whose mean height over the level is dz.</summary>
    Private Sub AddArea(ByRef r As LevelVolume, ByVal t As IList(Of P3), ByVal area2D As Double, ByVal dz As Double, ByVal above As Boolean)
        If area2D <= 0 Then Return
        Dim c As SurfaceChars = TinKernels.TriangleChars(New P3() {t(0), t(1), t(2)})
        Dim area3D As Double = If(c.Area2D > 0, area2D * c.Area3D / c.Area2D, area2D)
        If above Then
            r.Area2DAbove += area2D
            r.Area3DAbove += area3D
            r.VolumeAbove += area2D * Math.Max(0, dz)
        Else
            r.Area2DBelow += area2D
            r.Area3DBelow += area3D
            r.VolumeBelow += area2D * Math.Max(0, -dz)
        End If
    End Sub

End Module
