' Plain stand-in for ArcGIS Desktop (ArcObjects): where the stand-in keeps data. Feature classes are
' shapefiles, rasters ESRI ASCII grids at the path named, Esri TINs folders with a node list. This
' module opens, tests and deletes them by path, turns shapes to and from NetTopologySuite
' geometries, and applies query filters.

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports NetTopologySuite.IO.Esri

Namespace ESRI.ArcGIS.Geodatabase

    Public Module StandInData

        Private Function ShpPath(ByVal path As String) As String
            If path.EndsWith(".shp", StringComparison.OrdinalIgnoreCase) Then Return path
            Return path & ".shp"
        End Function

        ''' <summary>What kind of data stands at a path, when the caller does not say.</summary>
        Public Function KindOf(ByVal path As String) As esriDatasetType
            If String.IsNullOrEmpty(path) Then Return esriDatasetType.esriDTAny
            If System.IO.Directory.Exists(path) AndAlso TinFolder.IsTinFolder(path) Then Return esriDatasetType.esriDTTin
            If System.IO.File.Exists(ShpPath(path)) Then Return esriDatasetType.esriDTFeatureClass
            If System.IO.File.Exists(path) Then Return esriDatasetType.esriDTRasterDataset
            Return esriDatasetType.esriDTAny
        End Function

        Public Function Exists(ByVal path As String, ByVal kind As esriDatasetType) As Boolean
            If String.IsNullOrEmpty(path) Then Return False
            Select Case kind
                Case esriDatasetType.esriDTFeatureClass
                    Return System.IO.File.Exists(ShpPath(path))
                Case esriDatasetType.esriDTRasterDataset
                    Return System.IO.File.Exists(path)
                Case esriDatasetType.esriDTTin
                    Return TinFolder.IsTinFolder(path)
                Case Else
                    Return System.IO.File.Exists(path) OrElse System.IO.Directory.Exists(path) OrElse System.IO.File.Exists(ShpPath(path))
            End Select
        End Function

        Public Function OpenFeatureClass(ByVal path As String) As IFeatureClass
            ' A missing shapefile gives Nothing, whereas opening a missing feature class through
            ' an ArcObjects workspace raises an error.
            If Not System.IO.File.Exists(ShpPath(path)) Then Return Nothing
            Return ShapefileFeatureClass.Load(ShpPath(path))
        End Function

        ''' <summary>The dataset at a path: an IFeatureClass, an IRasterDataset2 or an ITin; Nothing if none.</summary>
        Public Function OpenPath(ByVal path As String, ByVal kind As esriDatasetType) As Object
            If String.IsNullOrEmpty(path) Then Return Nothing
            If kind = esriDatasetType.esriDTAny OrElse kind = esriDatasetType.esriDTLayer Then kind = KindOf(path)
            Try
                Select Case kind
                    Case esriDatasetType.esriDTFeatureClass
                        Return OpenFeatureClass(path)
                    Case esriDatasetType.esriDTRasterDataset
                        Return AsciiGridDataset.Open(path)
                    Case esriDatasetType.esriDTTin
                        If Not TinFolder.IsTinFolder(path) Then Return Nothing
                        Return New TinFolder(path)
                End Select
            Catch ex As System.IO.IOException
                Return Nothing
            End Try
            Return Nothing
        End Function

        ''' <summary>A layer showing the data at a path: a shapefile gives a feature layer, an ASCII
        ''' grid a raster layer, a TIN folder a TIN layer.</summary>
        Public Function OpenLayer(ByVal path As String, Optional ByVal kind As esriDatasetType = esriDatasetType.esriDTAny) As ILayer
            If kind = esriDatasetType.esriDTAny OrElse kind = esriDatasetType.esriDTLayer Then kind = KindOf(path)
            Dim data As Object = OpenPath(path, kind)
            If data Is Nothing Then Return Nothing
            Dim name As String = System.IO.Path.GetFileNameWithoutExtension(path.TrimEnd("/"c, "\"c))
            Select Case kind
                Case esriDatasetType.esriDTFeatureClass
                    Return New FeatureLayer With {.FeatureClass = CType(data, IFeatureClass), .Name = name}
                Case esriDatasetType.esriDTRasterDataset
                    Dim rl As New RasterLayer
                    rl.CreateFromDataset(CType(data, IRasterDataset))
                    rl.Name = name
                    Return rl
                Case esriDatasetType.esriDTTin
                    Return New TinLayer With {.Dataset = CType(data, ITin), .Name = name}
            End Select
            Return Nothing
        End Function

        ''' <summary>Removes the data at a path: a shapefile and its side files, a grid, a TIN folder.</summary>
        Public Sub DeletePath(ByVal path As String)
            If String.IsNullOrEmpty(path) Then Return
            If System.IO.Directory.Exists(path) Then
                System.IO.Directory.Delete(path, True)
                Return
            End If
            If System.IO.File.Exists(ShpPath(path)) Then
                Dim stem As String = ShpPath(path).Substring(0, ShpPath(path).Length - 4)
                For Each ext In {".shp", ".shx", ".dbf", ".prj", ".cpg"}
                    If System.IO.File.Exists(stem & ext) Then System.IO.File.Delete(stem & ext)
                Next
                Return
            End If
            If System.IO.File.Exists(path) Then System.IO.File.Delete(path)
        End Sub

        Friend Function ToEsriType(ByVal t As ShapeType) As esriGeometryType
            If t = ShapeType.MultiPatch Then Return esriGeometryType.esriGeometryMultiPatch
            If t.IsPoint() Then Return esriGeometryType.esriGeometryPoint
            If t.IsMultiPoint() Then Return esriGeometryType.esriGeometryMultipoint
            If t.IsPolyLine() Then Return esriGeometryType.esriGeometryPolyline
            If t.IsPolygon() Then Return esriGeometryType.esriGeometryPolygon
            Return esriGeometryType.esriGeometryNull
        End Function

        Friend Function ToShapeType(ByVal t As esriGeometryType, ByVal hasZ As Boolean) As ShapeType
            Select Case t
                Case esriGeometryType.esriGeometryPoint : Return If(hasZ, ShapeType.PointZM, ShapeType.Point)
                Case esriGeometryType.esriGeometryMultipoint : Return If(hasZ, ShapeType.MultiPointZM, ShapeType.MultiPoint)
                Case esriGeometryType.esriGeometryPolyline : Return If(hasZ, ShapeType.PolyLineZM, ShapeType.PolyLine)
                Case esriGeometryType.esriGeometryPolygon : Return If(hasZ, ShapeType.PolygonZM, ShapeType.Polygon)
                Case esriGeometryType.esriGeometryMultiPatch : Return ShapeType.PolygonZM  ' made a MultiPatch file once written
            End Select
            Return ShapeType.NullShape
        End Function

        Private Function Pt(ByVal c As NetTopologySuite.Geometries.Coordinate, ByVal hasZ As Boolean) As IPoint
            Dim p As New Point
            p.PutCoords(c.X, c.Y)
            ' A Z-aware point whose source coordinate has no Z gets 0 here, whereas a Z-aware
            ' ArcObjects point with no Z value set holds NaN.
            p.Z = If(hasZ AndAlso Not Double.IsNaN(c.Z), c.Z, If(hasZ, 0, Double.NaN))
            p.ZAware = hasZ
            Return p
        End Function

        ''' <summary>A NetTopologySuite geometry as a stand-in geometry (Z kept); polygons as a
        ''' multipatch when patch.</summary>
        Public Function FromNts(ByVal g As NetTopologySuite.Geometries.Geometry, ByVal hasZ As Boolean, Optional ByVal patch As Boolean = False) As IGeometry
            If g Is Nothing Then Return Nothing
            If TypeOf g Is NetTopologySuite.Geometries.Point Then
                Return Pt(g.Coordinate, hasZ)
            End If
            Dim result As PartsGeometry
            If TypeOf g Is NetTopologySuite.Geometries.Polygon OrElse TypeOf g Is NetTopologySuite.Geometries.MultiPolygon Then
                result = If(patch, CType(New MultiPatch, PartsGeometry), New Polygon)
                For i As Integer = 0 To g.NumGeometries - 1
                    Dim poly = CType(g.GetGeometryN(i), NetTopologySuite.Geometries.Polygon)
                    result.Parts.Add(poly.ExteriorRing.Coordinates.Select(Function(c) Pt(c, hasZ)).ToList())
                    For Each hole In poly.InteriorRings
                        result.Parts.Add(hole.Coordinates.Select(Function(c) Pt(c, hasZ)).ToList())
                    Next
                Next
            Else
                If TypeOf g Is NetTopologySuite.Geometries.MultiPoint Then
                    result = New Multipoint
                    result.Parts.Add(g.Coordinates.Select(Function(c) Pt(c, hasZ)).ToList())
                Else
                    result = New Polyline
                    For i As Integer = 0 To g.NumGeometries - 1
                        result.Parts.Add(g.GetGeometryN(i).Coordinates.Select(Function(c) Pt(c, hasZ)).ToList())
                    Next
                End If
            End If
            result.ZAware = hasZ
            Return result
        End Function

        Private Function Co(ByVal p As IPoint) As NetTopologySuite.Geometries.Coordinate
            Return New NetTopologySuite.Geometries.CoordinateZ(p.X, p.Y, If(Double.IsNaN(p.Z), 0, p.Z))
        End Function

        ''' <summary>A stand-in geometry as a NetTopologySuite geometry for a shapefile of the given type.</summary>
        Public Function ToNts(ByVal g As IGeometry, ByVal t As esriGeometryType) As NetTopologySuite.Geometries.Geometry
            Dim gf As New NetTopologySuite.Geometries.GeometryFactory
            If g Is Nothing Then Return Nothing
            Dim p As IPoint = TryCast(g, IPoint)
            If p IsNot Nothing Then Return gf.CreatePoint(Co(p))
            Dim pg As PartsGeometry = TryCast(g, PartsGeometry)
            If pg Is Nothing Then Return Nothing
            Select Case t
                Case esriGeometryType.esriGeometryPolygon, esriGeometryType.esriGeometryMultiPatch
                    Dim rings = pg.Parts.Where(Function(pp) pp.Count >= 3).Select(Function(pp)
                                                                                       Dim cs = pp.Select(Function(q) Co(q)).ToList()
                                                                                       If Not cs(0).Equals2D(cs(cs.Count - 1)) Then cs.Add(cs(0).Copy())
                                                                                       Return gf.CreateLinearRing(cs.ToArray())
                                                                                   End Function).ToList()
                    If t = esriGeometryType.esriGeometryMultiPatch Then Return gf.CreateMultiPolygon(rings.Select(Function(r) gf.CreatePolygon(r)).ToArray())
                    ' A polygon's ring that lies inside a larger ring is a hole of it.
                    Dim shells As New List(Of (Shell As NetTopologySuite.Geometries.LinearRing, Holes As List(Of NetTopologySuite.Geometries.LinearRing)))
                    ' Ring direction is ignored: the largest rings become shells and each smaller
                    ' ring becomes a hole of the first larger shell that contains it. The
                    ' shapefile format instead marks outer rings by clockwise vertex order, so
                    ' nested islands can come out differently.
                    For Each r In rings.OrderByDescending(Function(x) gf.CreatePolygon(x).Area)
                        Dim host = shells.FirstOrDefault(Function(sh) gf.CreatePolygon(sh.Shell).Contains(r))
                        If host.Shell Is Nothing Then shells.Add((r, New List(Of NetTopologySuite.Geometries.LinearRing))) Else host.Holes.Add(r)
                    Next
                    Return gf.CreateMultiPolygon(shells.Select(Function(sh) gf.CreatePolygon(sh.Shell, sh.Holes.ToArray())).ToArray())
                Case esriGeometryType.esriGeometryMultipoint
                    Return gf.CreateMultiPointFromCoords(pg.Parts.SelectMany(Function(pp) pp).Select(Function(q) Co(q)).ToArray())
                Case Else
                    Return gf.CreateMultiLineString(pg.Parts.Where(Function(pp) pp.Count >= 2).Select(Function(pp) gf.CreateLineString(pp.Select(Function(q) Co(q)).ToArray())).ToArray())
            End Select
        End Function

        ''' <summary>Whether the filter's geometry q stands in the relation asked to the shape s, as
        ''' ArcObjects reads it (Within: q within s; Contains: q contains s); the envelope and
        ''' undefined relations ask no more than the envelope test.</summary>
        Private Function Related(ByVal q As IGeometry, ByVal s As IGeometry, ByVal rel As esriSpatialRelEnum) As Boolean
            Dim e As IEnvelope = TryCast(q, IEnvelope)
            Dim a = If(e Is Nothing, ToNts(q, q.GeometryType), New NetTopologySuite.Geometries.GeometryFactory().ToGeometry(New NetTopologySuite.Geometries.Envelope(e.XMin, e.XMax, e.YMin, e.YMax)))
            Dim b = ToNts(s, s.GeometryType)
            If a Is Nothing OrElse b Is Nothing Then Return True
            Select Case rel
                Case esriSpatialRelEnum.esriSpatialRelIntersects : Return a.Intersects(b)
                Case esriSpatialRelEnum.esriSpatialRelTouches : Return a.Touches(b)
                Case esriSpatialRelEnum.esriSpatialRelOverlaps : Return a.Overlaps(b)
                Case esriSpatialRelEnum.esriSpatialRelCrosses : Return a.Crosses(b)
                Case esriSpatialRelEnum.esriSpatialRelWithin : Return a.Within(b)
                Case esriSpatialRelEnum.esriSpatialRelContains : Return a.Contains(b)
            End Select
            Return True
        End Function

        ''' <summary>Whether a feature passes a filter: a where clause of one comparison
        ''' ("FIELD op value", op one of = &lt;&gt; &lt; &gt; &lt;= &gt;=) and a spatial filter's
        ''' relation to the filter geometry.</summary>
        Friend Function Passes(ByVal f As StandInFeature, ByVal filter As IQueryFilter) As Boolean
            If filter Is Nothing Then Return True
            Dim sf As ISpatialFilter = TryCast(filter, ISpatialFilter)
            If sf IsNot Nothing AndAlso sf.Geometry IsNot Nothing AndAlso f.Shape IsNot Nothing Then
                Dim a As IEnvelope = sf.Geometry.Envelope, b As IEnvelope = f.Shape.Envelope
                If a.XMax < b.XMin OrElse b.XMax < a.XMin OrElse a.YMax < b.YMin OrElse b.YMax < a.YMin Then Return False
                If Not Related(sf.Geometry, f.Shape, sf.SpatialRel) Then Return False
            End If
            Dim w As String = If(filter.WhereClause, "").Trim()
            If w = "" Then Return True
            ' Only a single comparison of the form FIELD op value is understood. Any other clause,
            ' such as two comparisons joined by AND, fails this match and is ignored, so every
            ' feature passes, whereas a geodatabase query would evaluate it or reject it.
            Dim m = System.Text.RegularExpressions.Regex.Match(w, "^\W?(\w+)\W?\s*(<>|<=|>=|=|<|>)\s*'?([^']*)'?$")
            If Not m.Success Then Return True
            Dim idx As Integer = f.Fields.FindField(m.Groups(1).Value)
            ' A field name the table lacks excludes the feature instead of raising the error a
            ' real query gives.
            If idx < 0 Then Return False
            Dim v As Object = f.Value(idx)
            Dim lit As String = m.Groups(3).Value
            Dim cmp As Integer
            Dim dv, dl As Double
            If v IsNot Nothing AndAlso v IsNot DBNull.Value AndAlso Double.TryParse(Convert.ToString(v, Globalization.CultureInfo.InvariantCulture), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, dv) AndAlso Double.TryParse(lit, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, dl) Then
                cmp = dv.CompareTo(dl)
            Else
                ' A null or DBNull value is compared as empty text, so with <> and a non-empty
                ' literal it passes, whereas SQL comparisons with NULL never select the row.
                cmp = String.Compare(Convert.ToString(v), lit, StringComparison.Ordinal)
            End If
            Select Case m.Groups(2).Value
                Case "=" : Return cmp = 0
                Case "<>" : Return cmp <> 0
                Case "<" : Return cmp < 0
                Case ">" : Return cmp > 0
                Case "<=" : Return cmp <= 0
                Case Else : Return cmp >= 0
            End Select
        End Function

    End Module

End Namespace
