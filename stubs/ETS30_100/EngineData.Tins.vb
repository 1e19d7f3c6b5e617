' Stand-in engine internals (not part of the original product): the TIN work shared by the ET TIN
' methods (ETS_Core.ETTin.vb) and the Esri TIN methods: each takes a plain triangle list (the
' kernels' P3 triangles), does the job through the TIN kernels and writes the result as a shapefile
' feature class through the ArcObjects stand-in. Also the moves between the stand-in's feature
' classes and the kernels' arrays (triangles of an ET TIN, rings, points).

Imports System.Collections.Generic
Imports System.Linq
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Friend Module TinData

#Region "Reading"

    ''' <summary>Every feature of a class (no filter).</summary>
    Public Function FeaturesOf(ByVal fc As IFeatureClass) As List(Of IFeature)
        Dim res As New List(Of IFeature)
        Dim cur As IFeatureCursor = fc.Search(Nothing, False)
        Dim f As IFeature = cur.NextFeature()
        While f IsNot Nothing
            res.Add(f)
            f = cur.NextFeature()
        End While
        Return res
    End Function

    ''' <summary>The parts (rings, paths) of a geometry as P3 arrays (NaN Z as 0); a point gives one part.</summary>
    Public Function PartsOf(ByVal g As IGeometry) As List(Of P3())
        Dim res As New List(Of P3())
        If g Is Nothing Then Return res
        Dim p As IPoint = TryCast(g, IPoint)
        If p IsNot Nothing Then
            res.Add(New P3() {New P3(p.X, p.Y, If(Double.IsNaN(p.Z), 0, p.Z))})
            Return res
        End If
        Dim pg As PartsGeometry = TryCast(g, PartsGeometry)
        If pg Is Nothing Then Return res
        For Each part As List(Of IPoint) In pg.Parts
            res.Add(part.Select(Function(q) New P3(q.X, q.Y, If(Double.IsNaN(q.Z), 0, q.Z))).ToArray())
        Next
        Return res
    End Function

    ''' <summary>The triangles of an ET TIN: one PolygonZ feature a triangle.</summary>
    Public Function TrianglesOfETTin(ByVal fc As IFeatureClass) As List(Of P3())
        Dim rings As New List(Of P3())
        For Each f As IFeature In FeaturesOf(fc)
            rings.AddRange(PartsOf(f.Shape))
        Next
        Return TinKernels.TrianglesFromRings(rings)
    End Function

    ''' <summary>The number in a field of a feature, or the default when there is no such field or no number.</summary>
    Public Function NumberOf(ByVal f As IFeature, ByVal field As String, ByVal dflt As Double) As Double
        If String.IsNullOrEmpty(field) Then Return dflt
        Dim i As Integer = f.Fields.FindField(field)
        If i < 0 Then Return dflt
        Dim v As Object = f.Value(i)
        If v Is Nothing OrElse IsDBNull(v) OrElse Not IsNumeric(v) Then Return dflt
        Return CDbl(v)
    End Function

#End Region

#Region "Writing"

    ''' <summary>The full path of an output: a rooted name as given, else in the folder of the
    ''' input class's workspace.</summary>
    Public Function OutputPath(ByVal name As String, ByVal near As IFeatureClass) As String
        If System.IO.Path.IsPathRooted(name) Then Return name
        Dim ds As IDataset = TryCast(near, IDataset)
        Dim folder As String = If(ds IsNot Nothing AndAlso ds.Workspace IsNot Nothing, ds.Workspace.PathName, System.IO.Directory.GetCurrentDirectory())
        Return System.IO.Path.Combine(folder, name)
    End Function

    ''' <summary>A new Z-aware shapefile feature class (AnalysisData.NewFeatureClass) with the given
    ''' fields (name, type), in a folder that exists.</summary>
    Public Function CreateOutput(ByVal fullPath As String, ByVal geomType As esriGeometryType, ByVal sr As ISpatialReference,
                                 ByVal ParamArray fields() As (Name As String, Type As esriFieldType)) As IFeatureClass
        Dim folder As String = If(String.IsNullOrEmpty(fullPath), "", System.IO.Path.GetDirectoryName(fullPath))
        If folder = "" OrElse Not System.IO.Directory.Exists(folder) Then Throw New ArgumentException("no such output folder: " & folder)
        Return AnalysisData.NewFeatureClass(fullPath, geomType, True, sr, fields.Select(Function(fd) AnalysisData.NewField(fd.Name, fd.Type)).ToList())
    End Function

    ''' <summary>Writes the rows (shape, values in the order of the fields after the shape) and saves.</summary>
    Public Sub WriteRows(ByVal fc As IFeatureClass, ByVal rows As IEnumerable(Of (Shape As IGeometry, Values As Object())))
        Dim cur As IFeatureCursor = fc.Insert(True)
        Dim first As Integer = fc.FindField(fc.ShapeFieldName) + 1
        For Each r In rows
            Dim buf As IFeatureBuffer = fc.CreateFeatureBuffer()
            buf.Shape = r.Shape
            If r.Values IsNot Nothing Then
                For i As Integer = 0 To r.Values.Length - 1
                    buf.Value(first + i) = r.Values(i)
                Next
            End If
            cur.InsertFeature(buf)
        Next
        cur.Flush()
    End Sub

    Private Function Pt(ByVal v As P3) As IPoint
        Dim p As New ESRI.ArcGIS.Geometry.Point
        p.PutCoords(v.X, v.Y)
        p.Z = v.Z
        p.ZAware = True
        Return p
    End Function

    Public Function PointZ(ByVal v As P3) As IGeometry
        Return Pt(v)
    End Function

    ''' <summary>A PolygonZ (or multipatch when patch) of rings, each closed.</summary>
    Public Function PolygonZ(ByVal rings As IEnumerable(Of P3()), Optional ByVal patch As Boolean = False) As IGeometry
        Dim g As PartsGeometry = If(patch, CType(New MultiPatch, PartsGeometry), New Polygon)
        For Each r As P3() In rings
            ' The patches of a multipatch are each an outer ring: clockwise, as ArcObjects stores one.
            If patch AndAlso TinKernels.SignedArea2D(r) > 0 Then r = r.Reverse().ToArray()
            Dim pts As List(Of IPoint) = r.Select(Function(v) Pt(v)).ToList()
            If r.Length > 0 AndAlso (r(0).X <> r(r.Length - 1).X OrElse r(0).Y <> r(r.Length - 1).Y) Then pts.Add(Pt(r(0)))
            g.Parts.Add(pts)
        Next
        g.ZAware = True
        Return g
    End Function

    Public Function PolylineZ(ByVal paths As IEnumerable(Of P3())) As IGeometry
        Dim g As New Polyline
        For Each path As P3() In paths
            g.Parts.Add(path.Select(Function(v) Pt(v)).ToList())
        Next
        g.ZAware = True
        Return g
    End Function

    Public Function Length3D(ByVal path As IList(Of P3)) As Double
        Dim s As Double = 0
        For i As Integer = 1 To path.Count - 1
            s += Math.Sqrt((path(i).X - path(i - 1).X) ^ 2 + (path(i).Y - path(i - 1).Y) ^ 2 + (path(i).Z - path(i - 1).Z) ^ 2)
        Next
        Return s
    End Function

    Private Const D As esriFieldType = esriFieldType.esriFieldTypeDouble
    Private Const L As esriFieldType = esriFieldType.esriFieldTypeInteger

#End Region

#Region "Jobs on a triangle list (shared by the ET TIN and Esri TIN methods)"

    ''' <summary>An ET TIN: one PolygonZ triangle a feature with its number (ID), the in-use flag
    ''' (IS_USED 1; the two fields by which the map's layer lists know a TIN surface) and its min
    ''' and max Z.</summary>
    Public Function WriteTriangles(ByVal tris As IList(Of P3()), ByVal outPath As String, ByVal sr As ISpatialReference) As IFeatureClass
        Dim fc As IFeatureClass = CreateOutput(outPath, esriGeometryType.esriGeometryPolygon, sr, ("ID", L), ("IS_USED", L), ("ET_MinZ", D), ("ET_MaxZ", D))
        WriteRows(fc, tris.Select(Function(t, i) (PolygonZ({t}), New Object() {i + 1, 1, t.Min(Function(v) v.Z), t.Max(Function(v) v.Z)})))
        Return fc
    End Function

    ''' <summary>Slope of each triangle (degrees or percent) and its class among the breaks.</summary>
    Public Function SlopeTriangles(ByVal tris As IList(Of P3()), ByVal outPath As String, ByVal sr As ISpatialReference,
                                   ByVal breaks As IList(Of Double), ByVal percent As Boolean) As IFeatureClass
        Dim fc As IFeatureClass = CreateOutput(outPath, esriGeometryType.esriGeometryPolygon, sr, ("ET_Slope", D), ("ET_Class", L))
        WriteRows(fc, tris.Select(Function(t)
                                      Dim s As Double = TinKernels.TriangleChars(t).SlopeDegrees
                                      If percent Then s = TinKernels.SlopePercent(s)
                                      Return (PolygonZ({t}), New Object() {s, If(breaks Is Nothing, 0, TinKernels.ClassOf(s, breaks))})
                                  End Function))
        Return fc
    End Function

    ''' <summary>Aspect of each triangle (degrees clockwise from north, -1 flat) and its class (0 flat, 1..8).</summary>
    Public Function AspectTriangles(ByVal tris As IList(Of P3()), ByVal outPath As String, ByVal sr As ISpatialReference) As IFeatureClass
        Dim fc As IFeatureClass = CreateOutput(outPath, esriGeometryType.esriGeometryPolygon, sr, ("ET_Aspect", D), ("ET_Class", L))
        WriteRows(fc, tris.Select(Function(t)
                                      Dim a As Double = TinKernels.TriangleChars(t).Aspect
                                      Return (PolygonZ({t}), New Object() {a, TinKernels.AspectClass(a)})
                                  End Function))
        Return fc
    End Function

    ''' <summary>The edges as PolylineZ: each distinct edge once (optimize) or every triangle's three
    ''' edges; the count of triangles holding it and its 3D length.</summary>
    Public Function EdgeLines(ByVal tris As IList(Of P3()), ByVal outPath As String, ByVal sr As ISpatialReference, ByVal distinct As Boolean) As IFeatureClass
        Dim edges As List(Of TinEdge)
        If distinct Then
            edges = TinKernels.Edges(tris)
        Else
            edges = New List(Of TinEdge)
            For Each t As P3() In tris
                For k As Integer = 0 To 2
                    edges.Add(New TinEdge With {.A = t(k), .B = t((k + 1) Mod 3), .TriangleCount = 1})
                Next
            Next
        End If
        Dim fc As IFeatureClass = CreateOutput(outPath, esriGeometryType.esriGeometryPolyline, sr, ("ET_Tris", L), ("ET_Len3D", D))
        WriteRows(fc, edges.Select(Function(e) (PolylineZ({New P3() {e.A, e.B}}), New Object() {e.TriangleCount, Length3D({e.A, e.B})})))
        Return fc
    End Function

    ''' <summary>The nodes as PointZ with their Z: each XY once (distinct) or every triangle vertex.</summary>
    Public Function NodePoints(ByVal tris As IList(Of P3()), ByVal outPath As String, ByVal sr As ISpatialReference, ByVal distinct As Boolean) As IFeatureClass
        Dim nodes As List(Of P3) = If(distinct, TinKernels.Nodes(tris), TinKernels.AllVertices(tris))
        Dim fc As IFeatureClass = CreateOutput(outPath, esriGeometryType.esriGeometryPoint, sr, ("ET_Z", D))
        WriteRows(fc, nodes.Select(Function(n) (PointZ(n), New Object() {n.Z})))
        Return fc
    End Function

    ''' <summary>Peaks (ET_Type 1) and sinks (-1) as PointZ with Z, and X and Y when addXY.</summary>
    Public Function PeakSinkPoints(ByVal tris As IList(Of P3()), ByVal outPath As String, ByVal sr As ISpatialReference,
                                   ByVal flatAsPeak As Boolean, ByVal addXY As Boolean) As IFeatureClass
        Dim found = TinKernels.PeaksAndSinks(tris, flatAsPeak)
        Dim fc As IFeatureClass
        If addXY Then
            fc = CreateOutput(outPath, esriGeometryType.esriGeometryPoint, sr, ("ET_Type", L), ("ET_Z", D), ("ET_X", D), ("ET_Y", D))
            WriteRows(fc, found.Select(Function(p) (PointZ(p.Node), New Object() {p.Kind, p.Node.Z, p.Node.X, p.Node.Y})))
        Else
            fc = CreateOutput(outPath, esriGeometryType.esriGeometryPoint, sr, ("ET_Type", L), ("ET_Z", D))
            WriteRows(fc, found.Select(Function(p) (PointZ(p.Node), New Object() {p.Kind, p.Node.Z})))
        End If
        Return fc
    End Function

    ''' <summary>Contour PolylineZ at base + k * interval with the height (ET_Contour); with index
    ''' contours every fifth level from the base is marked ET_Index 1. Each line smoothed by the
    ''' given passes of corner cutting; its vertices' Z 0 when forceZ, else the height.</summary>
    Public Function ContourLines(ByVal tris As IList(Of P3()), ByVal outPath As String, ByVal sr As ISpatialReference,
                                 ByVal interval As Double, ByVal baseZ As Double, ByVal index As Boolean,
                                 ByVal smoothing As Integer, ByVal forceZ As Boolean) As IFeatureClass
        If Not (interval > 0) Then Throw New ArgumentException("the contour interval must be above 0")
        Dim lines = TinContourKernels.Contours(tris, baseZ, interval)
        Dim fc As IFeatureClass = CreateOutput(outPath, esriGeometryType.esriGeometryPolyline, sr, ("ET_Contour", D), ("ET_Index", L))
        WriteRows(fc, lines.Select(Function(c)
                                       Dim k As Long = CLng(Math.Round((c.Height - baseZ) / interval))
                                       Dim pts As P3() = TinContourKernels.SmoothLine(c.Points, smoothing)
                                       If forceZ Then pts = pts.Select(Function(v) New P3(v.X, v.Y, 0)).ToArray()
                                       Return (PolylineZ({pts}), New Object() {c.Height, If(index AndAlso k Mod 5 = 0, 1, 0)})
                                   End Function))
        Return fc
    End Function

    ''' <summary>One output row per polygon of a class with the areas and volumes of the TIN inside
    ''' it against a level (the polygon's number in levelField, else the given level).</summary>
    Public Function VolumesInPolygons(ByVal tris As IList(Of P3()), ByVal polygons As IFeatureClass, ByVal outPath As String,
                                      ByVal level As Double, ByVal levelField As String, ByVal cutFill As Boolean) As IFeatureClass
        Dim index As New TinIndex(tris)
        Dim fc As IFeatureClass
        If cutFill Then
            fc = CreateOutput(outPath, esriGeometryType.esriGeometryPolygon, EngineData.SpatialReferenceOf(polygons), ("ET_PolyID", L), ("ET_Level", D), ("ET_Cut", D), ("ET_Fill", D), ("ET_Net", D), ("ET_Area2D", D))
        Else
            fc = CreateOutput(outPath, esriGeometryType.esriGeometryPolygon, EngineData.SpatialReferenceOf(polygons), ("ET_PolyID", L), ("ET_Level", D), ("ET_VolAbv", D), ("ET_VolBlw", D), ("ET_Area3D", D), ("ET_Area2D", D))
        End If
        Dim rows As New List(Of (Shape As IGeometry, Values As Object()))
        For Each f As IFeature In FeaturesOf(polygons)
            Dim rings As List(Of P3()) = PartsOf(f.Shape)
            Dim lv As Double = NumberOf(f, levelField, level)
            Dim v As LevelVolume = TinVolumeKernels.VolumeInPolygon(index, rings, lv)
            Dim a2 As Double = v.Area2DAbove + v.Area2DBelow
            If cutFill Then
                rows.Add((f.ShapeCopy, New Object() {f.OID, lv, v.VolumeAbove, v.VolumeBelow, v.VolumeAbove - v.VolumeBelow, a2}))
            Else
                rows.Add((f.ShapeCopy, New Object() {f.OID, lv, v.VolumeAbove, v.VolumeBelow, v.Area3DAbove + v.Area3DBelow, a2}))
            End If
        Next
        WriteRows(fc, rows)
        Return fc
    End Function

    ''' <summary>Sight lines from every observer (from) to every target (to) over the TIN, offsets
    ''' from the named fields (0 when none): the ground profile cut into visible (ET_Visible 1) and
    ''' hidden (0) PolylineZ parts, with the ids of observer and target and whether the target is seen.</summary>
    Public Function SightLines(ByVal tris As IList(Of P3()), ByVal observers As IFeatureClass, ByVal targets As IFeatureClass,
                               ByVal outPath As String, ByVal observerField As String, ByVal targetField As String,
                               ByVal useCurvature As Boolean, ByVal refraction As Double, ByVal radiusFactor As Double) As IFeatureClass
        Dim index As New TinIndex(tris)
        Dim fc As IFeatureClass = CreateOutput(outPath, esriGeometryType.esriGeometryPolyline, EngineData.SpatialReferenceOf(observers),
                                               ("ET_ObsID", L), ("ET_TrgID", L), ("ET_Visible", L), ("ET_TrgSeen", L))
        Dim rows As New List(Of (Shape As IGeometry, Values As Object()))
        Dim tgts As List(Of IFeature) = FeaturesOf(targets)
        For Each o As IFeature In FeaturesOf(observers)
            Dim op As P3 = PartsOf(o.Shape)(0)(0)
            For Each t As IFeature In tgts
                Dim tp As P3 = PartsOf(t.Shape)(0)(0)
                Dim seen As Boolean
                Dim parts = TinVisibilityKernels.SightLine(index, op, tp, NumberOf(o, observerField, 0), NumberOf(t, targetField, 0),
                                                           useCurvature, refraction, radiusFactor, seen)
                If parts Is Nothing Then Continue For
                For Each part In parts
                    If part.Points.Length < 2 Then Continue For
                    rows.Add((PolylineZ({part.Points}), New Object() {o.OID, t.OID, If(part.Visible, 1, 0), If(seen, 1, 0)}))
                Next
            Next
        Next
        WriteRows(fc, rows)
        Return fc
    End Function

    ''' <summary>The 3D characteristics of the TIN under each polygon: min, max and mean Z, 3D area,
    ''' 3D perimeter (the boundary draped), slope and aspect of the mean plane.</summary>
    Public Function Polygon3DChars(ByVal tris As IList(Of P3()), ByVal polygons As IFeatureClass, ByVal outPath As String) As IFeatureClass
        Dim index As New TinIndex(tris)
        Dim fc As IFeatureClass = CreateOutput(outPath, esriGeometryType.esriGeometryPolygon, EngineData.SpatialReferenceOf(polygons),
                                               ("ET_PolyID", L), ("ET_MinZ", D), ("ET_MaxZ", D), ("ET_MeanZ", D), ("ET_Area2D", D), ("ET_Area3D", D),
                                               ("ET_Perim3D", D), ("ET_Slope", D), ("ET_Aspect", D))
        Dim rows As New List(Of (Shape As IGeometry, Values As Object()))
        For Each f As IFeature In FeaturesOf(polygons)
            Dim rings As List(Of P3()) = PartsOf(f.Shape)
            Dim cut As List(Of P3()) = TinVolumeKernels.DrapePolygon(index, rings)
            If cut.Count = 0 Then Continue For
            Dim c As SurfaceChars = TinKernels.SurfaceCharsOf(cut)
            Dim perim As Double = 0
            For Each r As P3() In rings
                Dim closed As List(Of P3) = r.ToList()
                If closed.Count > 0 AndAlso (closed(0).X <> closed(closed.Count - 1).X OrElse closed(0).Y <> closed(closed.Count - 1).Y) Then closed.Add(closed(0))
                perim += Length3D(TinKernels.DrapeLine(index, closed, False))
            Next
            rows.Add((f.ShapeCopy, New Object() {f.OID, c.MinZ, c.MaxZ, c.MeanZ, c.Area2D, c.Area3D, perim, c.SlopeDegrees, c.Aspect}))
        Next
        WriteRows(fc, rows)
        Return fc
    End Function

    ''' <summary>Features given Z from the TIN: points get the TIN height (ET_Z); lines and polygon
    ''' boundaries are draped (with ownVerticesOnly only their own vertices get Z, else a vertex is
    ''' added at every triangle edge crossed) and get their 3D length (ET_Length3D). Features off
    ''' the TIN are left out.</summary>
    Public Function FeaturesTo3D(ByVal tris As IList(Of P3()), ByVal input As IFeatureClass, ByVal outPath As String, ByVal ownVerticesOnly As Boolean) As IFeatureClass
        Dim index As New TinIndex(tris)
        Dim gt As esriGeometryType = input.ShapeType
        Dim fc As IFeatureClass = CreateOutput(outPath, gt, EngineData.SpatialReferenceOf(input), ("ET_FID", L), ("ET_Z", D), ("ET_Len3D", D))
        Dim rows As New List(Of (Shape As IGeometry, Values As Object()))
        For Each f As IFeature In FeaturesOf(input)
            Dim parts As List(Of P3()) = PartsOf(f.Shape)
            If gt = esriGeometryType.esriGeometryPoint Then
                Dim p As P3 = parts(0)(0)
                Dim z As Double = TinKernels.ZAt(index, p.X, p.Y)
                If Double.IsNaN(z) Then Continue For
                rows.Add((PointZ(New P3(p.X, p.Y, z)), New Object() {f.OID, z, 0.0}))
                Continue For
            End If
            Dim draped As New List(Of P3())
            Dim ok As Boolean = True
            For Each part As P3() In parts
                Dim d As P3() = TinKernels.DrapeLine(index, part, ownVerticesOnly)
                If d.Any(Function(v) Double.IsNaN(v.Z)) Then ok = False
                draped.Add(d)
            Next
            If Not ok Then Continue For
            Dim len As Double = draped.Sum(Function(d) Length3D(d))
            Dim meanZ As Double = draped.SelectMany(Function(d) d).Average(Function(v) v.Z)
            Dim g As IGeometry = If(gt = esriGeometryType.esriGeometryPolygon, PolygonZ(draped), PolylineZ(draped))
            rows.Add((g, New Object() {f.OID, meanZ, len}))
        Next
        WriteRows(fc, rows)
        Return fc
    End Function

#End Region

End Module
