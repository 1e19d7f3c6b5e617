' Part of the stand-in for the missing engine ETS30_100: moves data between the ArcObjects stand-in
' and the kernels' plain arrays. The triangles of an Esri TIN or of an ET TIN (PolygonZ features),
' features read as rings of P3 vertices, and new shapefile feature classes written from P3 lists.
' Shared by the Esri TIN and ET TIN engine methods.

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Friend Module EngineData

    ''' <summary>The triangles of an Esri TIN (each three P3 vertices, Z the node heights).</summary>
    Public Function TinTriangles(ByVal tin As ITin) As List(Of P3())
        Dim result As New List(Of P3())
        Dim adv As ITinAdvanced = TryCast(tin, ITinAdvanced)
        If adv Is Nothing Then Return result
        For i As Integer = 0 To adv.TriangleCount - 1
            Dim t As ITinTriangle = adv.GetTriangle(i)
            result.Add(New P3() {ToP3(t.Node(0)), ToP3(t.Node(1)), ToP3(t.Node(2))})
        Next
        Return result
    End Function

    ''' <summary>The nodes of an Esri TIN, in node order.</summary>
    Public Function TinNodes(ByVal tin As ITin) As List(Of P3)
        Dim result As New List(Of P3)
        Dim adv As ITinAdvanced = TryCast(tin, ITinAdvanced)
        If adv Is Nothing Then Return result
        For i As Integer = 0 To adv.NodeCount - 1
            result.Add(ToP3(adv.GetNode(i)))
        Next
        Return result
    End Function

    Private Function ToP3(ByVal n As ITinNode) As P3
        Return New P3(n.X, n.Y, n.Z)
    End Function

    ''' <summary>The spatial reference of a dataset (Nothing when it has none).</summary>
    Public Function SpatialReferenceOf(ByVal data As Object) As ISpatialReference
        Dim gd As IGeoDataset = TryCast(data, IGeoDataset)
        If gd Is Nothing Then Return Nothing
        Return gd.SpatialReference
    End Function

    ''' <summary>The features of a feature class, in order.</summary>
    Public Function FeaturesOf(ByVal fc As IFeatureClass) As List(Of IFeature)
        Dim result As New List(Of IFeature)
        Dim cur As IFeatureCursor = fc.Search(Nothing, False)
        Dim f As IFeature = cur.NextFeature()
        While f IsNot Nothing
            result.Add(f)
            f = cur.NextFeature()
        End While
        Return result
    End Function

    ''' <summary>The parts of a shape (rings of a polygon, paths of a polyline, the point of a
    ''' point) as P3 lists; Z is 0 where the shape has none.</summary>
    Public Function PartsOf(ByVal shape As IGeometry) As List(Of P3())
        Dim result As New List(Of P3())
        If shape Is Nothing Then Return result
        Dim pt As IPoint = TryCast(shape, IPoint)
        If pt IsNot Nothing Then
            result.Add(New P3() {New P3(pt.X, pt.Y, If(Double.IsNaN(pt.Z), 0, pt.Z))})
            Return result
        End If
        Dim pg As PartsGeometry = TryCast(shape, PartsGeometry)
        If pg Is Nothing Then Return result
        For Each part In pg.Parts
            result.Add(part.Select(Function(q) New P3(q.X, q.Y, If(Double.IsNaN(q.Z), 0, q.Z))).ToArray())
        Next
        Return result
    End Function

    ''' <summary>A numeric attribute of a feature by field name; NaN when the field is missing or empty.</summary>
    Public Function NumberOf(ByVal f As IFeature, ByVal fieldName As String) As Double
        If String.IsNullOrEmpty(fieldName) Then Return Double.NaN
        Dim i As Integer = f.Fields.FindField(fieldName)
        If i < 0 Then Return Double.NaN
        Dim v As Object = f.Value(i)
        Dim d As Double
        If v Is Nothing OrElse v Is DBNull.Value OrElse Not Double.TryParse(Convert.ToString(v, Globalization.CultureInfo.InvariantCulture), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then Return Double.NaN
        Return d
    End Function

    Private Function Pt(ByVal p As P3, ByVal hasZ As Boolean) As IPoint
        Dim q As New ESRI.ArcGIS.Geometry.Point
        q.PutCoords(p.X, p.Y)
        If hasZ Then q.Z = p.Z
        q.ZAware = hasZ
        Return q
    End Function

    ''' <summary>A point shape.</summary>
    Public Function MakePoint(ByVal p As P3, ByVal hasZ As Boolean) As IGeometry
        Return Pt(p, hasZ)
    End Function

    ''' <summary>A polyline of one or more paths.</summary>
    Public Function MakePolyline(ByVal paths As IEnumerable(Of P3()), ByVal hasZ As Boolean) As IGeometry
        Dim g As New Polyline
        For Each path In paths
            g.Parts.Add(path.Select(Function(p) Pt(p, hasZ)).ToList())
        Next
        g.ZAware = hasZ
        Return g
    End Function

    ''' <summary>A polygon of rings (closed here when given open).</summary>
    Public Function MakePolygon(ByVal rings As IEnumerable(Of P3()), ByVal hasZ As Boolean) As IGeometry
        Dim g As New Polygon
        For Each ring In rings
            Dim pts As List(Of IPoint) = ring.Select(Function(p) Pt(p, hasZ)).ToList()
            If ring.Length > 0 AndAlso (ring(0).X <> ring(ring.Length - 1).X OrElse ring(0).Y <> ring(ring.Length - 1).Y) Then pts.Add(Pt(ring(0), hasZ))
            g.Parts.Add(pts)
        Next
        g.ZAware = hasZ
        Return g
    End Function

    ''' <summary>A new, empty shapefile feature class at path (folder and name; ".shp" optional)
    ''' with the shape field and the given attribute fields. Deletes what stood there.</summary>
    Public Function CreateFeatureClass(ByVal path As String, ByVal shapeType As esriGeometryType, ByVal hasZ As Boolean,
                                       ByVal sr As ISpatialReference, ByVal ParamArray fields() As (Name As String, Type As esriFieldType)) As IFeatureClass
        Dim folder As String = System.IO.Path.GetDirectoryName(path)
        If String.IsNullOrEmpty(folder) Then folder = "."
        Dim name As String = System.IO.Path.GetFileName(path)
        System.IO.Directory.CreateDirectory(folder)
        StandInData.DeletePath(System.IO.Path.Combine(folder, name))
        Dim fe As New Fields
        Dim oid As New Field
        oid.Name_2 = "FID" : oid.Type_2 = esriFieldType.esriFieldTypeOID
        fe.AddField(oid)
        Dim gd As New GeometryDef
        gd.GeometryType_2 = shapeType
        gd.HasZ_2 = hasZ
        If sr IsNot Nothing Then gd.SpatialReference_2 = sr
        Dim shp As New Field
        shp.Name_2 = "Shape" : shp.Type_2 = esriFieldType.esriFieldTypeGeometry : shp.GeometryDef_2 = gd
        fe.AddField(shp)
        For Each fd In fields
            Dim f As New Field
            f.Name_2 = fd.Name : f.Type_2 = fd.Type
            If fd.Type = esriFieldType.esriFieldTypeString Then f.Length_2 = 50
            fe.AddField(f)
        Next
        Return CType(New FolderWorkspace(folder), IFeatureWorkspace).CreateFeatureClass(name, fe, Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
    End Function

    ''' <summary>Writes features to a feature class made by CreateFeatureClass: each a shape and the
    ''' values of the attribute fields in their order. Stored once at the end.</summary>
    Public Sub WriteFeatures(ByVal fc As IFeatureClass, ByVal rows As IEnumerable(Of (Shape As IGeometry, Values As Object())))
        Dim cur As IFeatureCursor = fc.Insert(True)
        For Each row In rows
            Dim buf As IFeatureBuffer = fc.CreateFeatureBuffer()
            buf.Shape = row.Shape
            For k As Integer = 0 To row.Values.Length - 1
                buf.Value(k + 2) = row.Values(k)
            Next
            cur.InsertFeature(buf)
        Next
        cur.Flush()
    End Sub

End Module

''' <summary>The TIN jobs on a plain triangle list, shared by the Esri TIN methods (triangles from
''' TinTriangles) and the ET TIN methods (triangles from PolygonZ features): each writes its
''' shapefile at outPath and returns it, or Nothing with the reason in msg.</summary>
Friend Module TinJobs

    Private Function NoTriangles(ByVal tris As List(Of P3()), ByRef msg As String) As Boolean
        If tris IsNot Nothing AndAlso tris.Count > 0 Then Return False
        msg = "the TIN has no triangles"
        Return True
    End Function

    ''' <summary>One PolygonZ a triangle with its slope (degrees, or percent rise when bPer) and
    ''' the class of that slope among the ramp's breaks ("Class": the class's upper break).</summary>
    Public Function Slope(ByVal tris As List(Of P3()), ByVal sr As ESRI.ArcGIS.Geometry.ISpatialReference, ByVal outPath As String,
                          ByVal classBreaks As Object, ByVal bPer As Boolean, ByRef msg As String) As IFeatureClass
        If NoTriangles(tris, msg) Then Return Nothing
        Dim ramp As LegendColorRamp = TryCast(classBreaks, LegendColorRamp)
        If ramp Is Nothing OrElse ramp.Count = 0 Then msg = "no class breaks" : Return Nothing
        Dim breaks As List(Of Double) = ramp.Values
        Dim fc = EngineData.CreateFeatureClass(outPath, esriGeometryType.esriGeometryPolygon, True, sr,
                                               ("SLOPE", esriFieldType.esriFieldTypeDouble), ("CLASS_ID", esriFieldType.esriFieldTypeInteger), ("Class", esriFieldType.esriFieldTypeString))
        EngineData.WriteFeatures(fc, tris.Select(Function(t)
                                                     Dim c = TinKernels.TriangleChars(t)
                                                     Dim s As Double = If(bPer, TinKernels.SlopePercent(c.SlopeDegrees), c.SlopeDegrees)
                                                     Dim k As Integer = TinKernels.ClassOf(s, breaks)
                                                     Dim label As String = If(k < breaks.Count, breaks(k).ToString(Globalization.CultureInfo.InvariantCulture), ">" & breaks(breaks.Count - 1).ToString(Globalization.CultureInfo.InvariantCulture))
                                                     Return (EngineData.MakePolygon({TinKernels.Clockwise(t)}, True), New Object() {s, k, label})
                                                 End Function))
        Return fc
    End Function

    ''' <summary>One PolygonZ a triangle with its aspect (degrees clockwise from north, -1 flat) and
    ''' aspect class (0 flat, 1 to 8 north ... north-west).</summary>
    Public Function Aspect(ByVal tris As List(Of P3()), ByVal sr As ESRI.ArcGIS.Geometry.ISpatialReference, ByVal outPath As String, ByRef msg As String) As IFeatureClass
        If NoTriangles(tris, msg) Then Return Nothing
        Dim fc = EngineData.CreateFeatureClass(outPath, esriGeometryType.esriGeometryPolygon, True, sr,
                                               ("ASPECT", esriFieldType.esriFieldTypeDouble), ("CLASS_ID", esriFieldType.esriFieldTypeInteger))
        EngineData.WriteFeatures(fc, tris.Select(Function(t)
                                                     Dim c = TinKernels.TriangleChars(t)
                                                     Return (EngineData.MakePolygon({TinKernels.Clockwise(t)}, True), New Object() {c.Aspect, TinKernels.AspectClass(c.Aspect)})
                                                 End Function))
        Return fc
    End Function

    ''' <summary>The TIN's edges as polylines (Z from the nodes when withZ) with the number of
    ''' triangles holding each (1 on the boundary) and the mean height.</summary>
    Public Function Edges(ByVal tris As List(Of P3()), ByVal sr As ESRI.ArcGIS.Geometry.ISpatialReference, ByVal outPath As String,
                          ByVal withZ As Boolean, ByVal edgeList As IEnumerable(Of TinEdge), ByRef msg As String) As IFeatureClass
        If NoTriangles(tris, msg) Then Return Nothing
        Dim fc = EngineData.CreateFeatureClass(outPath, esriGeometryType.esriGeometryPolyline, withZ, sr,
                                               ("TRIANGLES", esriFieldType.esriFieldTypeInteger), ("Z_MEAN", esriFieldType.esriFieldTypeDouble))
        EngineData.WriteFeatures(fc, edgeList.Select(Function(e) (EngineData.MakePolyline({New P3() {e.A, e.B}}, withZ), New Object() {e.TriangleCount, (e.A.Z + e.B.Z) / 2})))
        Return fc
    End Function

    ''' <summary>Points with their height in "Z" (PointZ when withZ).</summary>
    Public Function Points(ByVal pts As IEnumerable(Of P3), ByVal sr As ESRI.ArcGIS.Geometry.ISpatialReference, ByVal outPath As String, ByVal withZ As Boolean) As IFeatureClass
        Dim fc = EngineData.CreateFeatureClass(outPath, esriGeometryType.esriGeometryPoint, withZ, sr, ("Z", esriFieldType.esriFieldTypeDouble))
        EngineData.WriteFeatures(fc, pts.Select(Function(p) (EngineData.MakePoint(p, withZ), New Object() {p.Z})))
        Return fc
    End Function

    ''' <summary>Peaks (TYPE "Peak", KIND 1) and sinks (TYPE "Sink", KIND -1) of the TIN.</summary>
    Public Function PeaksAndSinks(ByVal tris As List(Of P3()), ByVal sr As ESRI.ArcGIS.Geometry.ISpatialReference, ByVal outPath As String,
                                  ByVal withZ As Boolean, ByVal flatAsPeak As Boolean, ByRef msg As String) As IFeatureClass
        If NoTriangles(tris, msg) Then Return Nothing
        Dim fc = EngineData.CreateFeatureClass(outPath, esriGeometryType.esriGeometryPoint, withZ, sr,
                                               ("Z", esriFieldType.esriFieldTypeDouble), ("KIND", esriFieldType.esriFieldTypeInteger), ("TYPE", esriFieldType.esriFieldTypeString))
        EngineData.WriteFeatures(fc, TinKernels.PeaksAndSinks(tris, flatAsPeak).Select(Function(p) (EngineData.MakePoint(p.Node, withZ), New Object() {p.Node.Z, p.Kind, If(p.Kind > 0, "Peak", "Sink")})))
        Return fc
    End Function

    ''' <summary>Contour polylines at baseZ + k * interval with their height in LEVEL; smoothed by
    ''' smoothPasses corner-cutting passes; vertices at Z 0 when zToZero, else at the height.</summary>
    Public Function Contours(ByVal tris As List(Of P3()), ByVal sr As ESRI.ArcGIS.Geometry.ISpatialReference, ByVal outPath As String,
                             ByVal interval As Double, ByVal baseZ As Double, ByVal smoothPasses As Integer, ByVal zToZero As Boolean, ByRef msg As String) As IFeatureClass
        If NoTriangles(tris, msg) Then Return Nothing
        If Not interval > 0 Then msg = "the contour interval must be above 0" : Return Nothing
        Dim lines = TinContourKernels.Contours(tris, baseZ, interval)
        Dim fc = EngineData.CreateFeatureClass(outPath, esriGeometryType.esriGeometryPolyline, True, sr, ("LEVEL", esriFieldType.esriFieldTypeDouble))
        EngineData.WriteFeatures(fc, lines.Select(Function(l)
                                                      Dim pts As P3() = If(smoothPasses > 0, TinContourKernels.SmoothLine(l.Points, smoothPasses), l.Points)
                                                      If zToZero Then pts = pts.Select(Function(p) New P3(p.X, p.Y, 0)).ToArray()
                                                      Return (EngineData.MakePolyline({pts}, True), New Object() {l.Height})
                                                  End Function))
        Return fc
    End Function

    ''' <summary>Volumes of the whole TIN against a level: fill (below), cut (above), the area of
    ''' the vertical walls between the TIN's boundary and the level, and the planimetric area.</summary>
    Public Function Volume(ByVal tris As List(Of P3()), ByVal level As Double, ByRef fill As Double, ByRef cut As Double,
                           ByRef wallArea As Double, ByRef area As Double, ByRef msg As String) As Boolean
        If NoTriangles(tris, msg) Then Return False
        Dim v = TinVolumeKernels.VolumeAgainstLevel(tris, level)
        fill = v.VolumeBelow : cut = v.VolumeAbove
        area = v.Area2DAbove + v.Area2DBelow
        wallArea = 0
        For Each e In TinKernels.Edges(tris).Where(Function(x) x.TriangleCount = 1)
            Dim len As Double = Math.Sqrt((e.B.X - e.A.X) ^ 2 + (e.B.Y - e.A.Y) ^ 2)
            Dim a As Double = e.A.Z - level, b As Double = e.B.Z - level
            If a * b >= 0 Then
                wallArea += len * (Math.Abs(a) + Math.Abs(b)) / 2
            Else
                wallArea += len * (a * a + b * b) / (2 * (Math.Abs(a) + Math.Abs(b)))
            End If
        Next
        msg = String.Format(Globalization.CultureInfo.InvariantCulture, "level {0}: cut {1}, fill {2}, area {3}, wall area {4}", level, cut, fill, area, wallArea)
        Return True
    End Function

    ''' <summary>Each polygon with the TIN's volumes inside it against its level (the value of
    ''' levelField where given, else level): VOL_ABOVE/VOL_BELOW, or CUT/FILL when cutFill.</summary>
    Public Function VolumesInPolygons(ByVal tris As List(Of P3()), ByVal polygons As IFeatureClass, ByVal outPath As String,
                                      ByVal level As Double, ByVal levelField As String, ByVal cutFill As Boolean, ByRef msg As String) As IFeatureClass
        If NoTriangles(tris, msg) Then Return Nothing
        If polygons Is Nothing Then msg = "no polygon feature class" : Return Nothing
        Dim index As New TinIndex(tris)
        Dim fc = EngineData.CreateFeatureClass(outPath, esriGeometryType.esriGeometryPolygon, False, EngineData.SpatialReferenceOf(polygons),
                                               ("LEVEL", esriFieldType.esriFieldTypeDouble), ("AREA2D", esriFieldType.esriFieldTypeDouble), ("AREA3D", esriFieldType.esriFieldTypeDouble),
                                               (If(cutFill, "CUT", "VOL_ABOVE"), esriFieldType.esriFieldTypeDouble), (If(cutFill, "FILL", "VOL_BELOW"), esriFieldType.esriFieldTypeDouble))
        EngineData.WriteFeatures(fc, EngineData.FeaturesOf(polygons).Select(Function(f)
                                                                                Dim lv As Double = If(String.IsNullOrEmpty(levelField), level, EngineData.NumberOf(f, levelField))
                                                                                If Double.IsNaN(lv) Then lv = level
                                                                                Dim rings = EngineData.PartsOf(f.Shape)
                                                                                Dim v = TinVolumeKernels.VolumeInPolygon(index, rings, lv)
                                                                                Return (EngineData.MakePolygon(rings, False), New Object() {lv, v.Area2DAbove + v.Area2DBelow, v.Area3DAbove + v.Area3DBelow, v.VolumeAbove, v.VolumeBelow})
                                                                            End Function))
        Return fc
    End Function

    ''' <summary>Sight lines from every observer point to every target point over the TIN, cut
    ''' into visible (VISIBLE 1) and hidden (0) polylines; offsets from the named fields (0 where
    ''' none); TAR_VIS tells whether the target is seen.</summary>
    Public Function Visibility(ByVal tris As List(Of P3()), ByVal sr As ESRI.ArcGIS.Geometry.ISpatialReference, ByVal observers As IFeatureClass, ByVal targets As IFeatureClass,
                               ByVal outPath As String, ByVal obsField As String, ByVal tarField As String,
                               ByVal useCurvature As Boolean, ByVal refraction As Double, ByVal radiusFactor As Double, ByRef msg As String) As IFeatureClass
        If NoTriangles(tris, msg) Then Return Nothing
        If observers Is Nothing OrElse targets Is Nothing Then msg = "observer and target points are needed" : Return Nothing
        Dim index As New TinIndex(tris)
        Dim rows As New List(Of (Shape As IGeometry, Values As Object()))
        Dim obs = EngineData.FeaturesOf(observers), tar = EngineData.FeaturesOf(targets)
        For Each o In obs
            Dim op As P3 = EngineData.PartsOf(o.Shape)(0)(0)
            Dim oOff As Double = EngineData.NumberOf(o, obsField)
            For Each t In tar
                Dim tp As P3 = EngineData.PartsOf(t.Shape)(0)(0)
                Dim tOff As Double = EngineData.NumberOf(t, tarField)
                Dim seen As Boolean
                Dim parts = TinVisibilityKernels.SightLine(index, op, tp, If(Double.IsNaN(oOff), 0, oOff), If(Double.IsNaN(tOff), 0, tOff), useCurvature, refraction, radiusFactor, seen)
                If parts Is Nothing Then Continue For
                For Each p In parts.Where(Function(q) q.Points.Length >= 2)
                    rows.Add((EngineData.MakePolyline({p.Points}, True), New Object() {o.OID, t.OID, If(p.Visible, 1, 0), If(seen, 1, 0)}))
                Next
            Next
        Next
        Dim fc = EngineData.CreateFeatureClass(outPath, esriGeometryType.esriGeometryPolyline, True, sr,
                                               ("OBS_ID", esriFieldType.esriFieldTypeInteger), ("TAR_ID", esriFieldType.esriFieldTypeInteger),
                                               ("VISIBLE", esriFieldType.esriFieldTypeInteger), ("TAR_VIS", esriFieldType.esriFieldTypeInteger))
        EngineData.WriteFeatures(fc, rows)
        Return fc
    End Function

    ''' <summary>Each polygon draped on the TIN (chars False: a multipatch; chars True: the polygon)
    ''' with the 3D characteristics of the TIN's triangles cut to it.</summary>
    Public Function DrapedPolygons(ByVal tris As List(Of P3()), ByVal polygons As IFeatureClass, ByVal outPath As String, ByVal chars As Boolean, ByRef msg As String) As IFeatureClass
        If NoTriangles(tris, msg) Then Return Nothing
        If polygons Is Nothing Then msg = "no polygon feature class" : Return Nothing
        Dim index As New TinIndex(tris)
        Dim fc = EngineData.CreateFeatureClass(outPath, If(chars, esriGeometryType.esriGeometryPolygon, esriGeometryType.esriGeometryMultiPatch), Not chars, EngineData.SpatialReferenceOf(polygons),
                                               ("AREA2D", esriFieldType.esriFieldTypeDouble), ("AREA3D", esriFieldType.esriFieldTypeDouble), ("ZMIN", esriFieldType.esriFieldTypeDouble),
                                               ("ZMAX", esriFieldType.esriFieldTypeDouble), ("ZMEAN", esriFieldType.esriFieldTypeDouble), ("SLOPE", esriFieldType.esriFieldTypeDouble), ("ASPECT", esriFieldType.esriFieldTypeDouble))
        Dim rows As New List(Of (Shape As IGeometry, Values As Object()))
        For Each f In EngineData.FeaturesOf(polygons)
            Dim rings = EngineData.PartsOf(f.Shape)
            Dim draped = TinVolumeKernels.DrapePolygon(index, rings).Where(Function(t) Math.Abs(TinKernels.SignedArea2D(t)) > 0).ToList()
            If draped.Count = 0 Then Continue For
            Dim c = TinKernels.SurfaceCharsOf(draped)
            Dim shape As IGeometry
            If chars Then
                shape = EngineData.MakePolygon(rings, False)
            Else
                ' A shapefile keeps a multipatch as a PolygonZ, and rings that touch (the draped
                ' triangles) do not read back from one: the patch keeps the polygon's rings, each
                ' draped on the TIN with a vertex wherever it crosses a triangle edge.
                Dim mp As New MultiPatch
                For Each ring In rings
                    Dim r As P3() = TinKernels.DrapeLine(index, ring, False).Select(Function(q) New P3(q.X, q.Y, If(Double.IsNaN(q.Z), 0, q.Z))).ToArray()
                    mp.Parts.Add(CType(EngineData.MakePolygon({r}, True), PartsGeometry).Parts(0))
                Next
                mp.ZAware = True
                shape = mp
            End If
            rows.Add((shape, New Object() {c.Area2D, c.Area3D, c.MinZ, c.MaxZ, c.MeanZ, c.SlopeDegrees, c.Aspect}))
        Next
        EngineData.WriteFeatures(fc, rows)
        Return fc
    End Function

    ''' <summary>Features given Z from the TIN: points at the TIN's height, lines and polygon
    ''' rings draped (with ownVerticesOnly a vertex is added nowhere). A vertex off the TIN gets
    ''' Z 0.</summary>
    Public Function FeaturesTo3D(ByVal tris As List(Of P3()), ByVal input As IFeatureClass, ByVal outPath As String, ByVal ownVerticesOnly As Boolean, ByRef msg As String) As IFeatureClass
        If NoTriangles(tris, msg) Then Return Nothing
        If input Is Nothing Then msg = "no input feature class" : Return Nothing
        Dim index As New TinIndex(tris)
        Dim kind As esriGeometryType = input.ShapeType
        Dim fc = EngineData.CreateFeatureClass(outPath, kind, True, EngineData.SpatialReferenceOf(input), ("SRC_ID", esriFieldType.esriFieldTypeInteger))
        EngineData.WriteFeatures(fc, EngineData.FeaturesOf(input).Select(Function(f)
                                                                             Dim parts = EngineData.PartsOf(f.Shape).Select(Function(p)
                                                                                                                               Dim d As P3() = If(kind = esriGeometryType.esriGeometryPoint OrElse kind = esriGeometryType.esriGeometryMultipoint,
                                                                                                                                                  p.Select(Function(q) New P3(q.X, q.Y, index.ZAt(q.X, q.Y))).ToArray(),
                                                                                                                                                  TinKernels.DrapeLine(index, p, ownVerticesOnly))
                                                                                                                               Return d.Select(Function(q) New P3(q.X, q.Y, If(Double.IsNaN(q.Z), 0, q.Z))).ToArray()
                                                                                                                           End Function).ToList()
                                                                             Dim shape As IGeometry
                                                                             Select Case kind
                                                                                 Case esriGeometryType.esriGeometryPoint : shape = EngineData.MakePoint(parts(0)(0), True)
                                                                                 Case esriGeometryType.esriGeometryPolygon : shape = EngineData.MakePolygon(parts, True)
                                                                                 Case Else : shape = EngineData.MakePolyline(parts, True)
                                                                             End Select
                                                                             Return (shape, New Object() {f.OID})
                                                                         End Function))
        Return fc
    End Function

    ''' <summary>The triangles as PolygonZ features (an ET TIN), with the fields asked for: node
    ''' heights (Z_MIN, Z_MAX, Z_MEAN), SLOPE (degrees), ASPECT, HILLSHADE (lit from azimuth and
    ''' altitude), AREA2D and AREA3D.</summary>
    Public Function TrianglesAsPolygons(ByVal tris As List(Of P3()), ByVal sr As ESRI.ArcGIS.Geometry.ISpatialReference, ByVal outPath As String,
                                        ByVal elevation As Boolean, ByVal withSlope As Boolean, ByVal withAspect As Boolean, ByVal withHillshade As Boolean,
                                        ByVal azimuth As Double, ByVal altitude As Double, ByVal withArea As Boolean, ByRef msg As String) As IFeatureClass
        If NoTriangles(tris, msg) Then Return Nothing
        Dim fields As New List(Of (Name As String, Type As esriFieldType))
        If elevation Then fields.AddRange({("Z_MIN", esriFieldType.esriFieldTypeDouble), ("Z_MAX", esriFieldType.esriFieldTypeDouble), ("Z_MEAN", esriFieldType.esriFieldTypeDouble)})
        If withSlope Then fields.Add(("SLOPE", esriFieldType.esriFieldTypeDouble))
        If withAspect Then fields.Add(("ASPECT", esriFieldType.esriFieldTypeDouble))
        If withHillshade Then fields.Add(("HILLSHADE", esriFieldType.esriFieldTypeDouble))
        If withArea Then fields.AddRange({("AREA2D", esriFieldType.esriFieldTypeDouble), ("AREA3D", esriFieldType.esriFieldTypeDouble)})
        Dim fc = EngineData.CreateFeatureClass(outPath, esriGeometryType.esriGeometryPolygon, True, sr, fields.ToArray())
        EngineData.WriteFeatures(fc, tris.Select(Function(t)
                                                     Dim c = TinKernels.TriangleChars(t)
                                                     Dim v As New List(Of Object)
                                                     If elevation Then v.AddRange({c.MinZ, c.MaxZ, c.MeanZ})
                                                     If withSlope Then v.Add(c.SlopeDegrees)
                                                     If withAspect Then v.Add(c.Aspect)
                                                     If withHillshade Then v.Add(TinKernels.Hillshade(c.SlopeDegrees, c.Aspect, azimuth, altitude))
                                                     If withArea Then v.AddRange({c.Area2D, c.Area3D})
                                                     Return (EngineData.MakePolygon({TinKernels.Clockwise(t)}, True), v.ToArray())
                                                 End Function))
        Return fc
    End Function

End Module
