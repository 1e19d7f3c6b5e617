' Part of the stand-in for the missing engine ETS30_100: the Esri TIN side of the TIN work. An Esri
' TIN (the stand-in's TIN folder) gives its triangles as a plain triangle list, so the Esri TIN
' methods run the same jobs as the ET TIN methods (TinData in EngineData.Tins.vb). Here the volume
' report of a whole TIN, the triangles with their characteristics (EsriTIN2TIN, AnalyzeETTin) and the
' polygon draped as a multipatch (both PolygonToMultipatch methods).

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Friend Module EngineData

    ''' <summary>The triangles of an Esri TIN (each three P3 vertices, Z the node heights); none
    ''' when there is no TIN.</summary>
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

    Private Function ToP3(ByVal n As ITinNode) As P3
        Return New P3(n.X, n.Y, n.Z)
    End Function

    ''' <summary>The spatial reference of a dataset (Nothing when it has none).</summary>
    Public Function SpatialReferenceOf(ByVal data As Object) As ISpatialReference
        Dim gd As IGeoDataset = TryCast(data, IGeoDataset)
        If gd Is Nothing Then Return Nothing
        Return gd.SpatialReference
    End Function

End Module

''' <summary>The Esri TIN jobs (some shared with the ET TIN methods), on a plain triangle list.</summary>
Friend Module TinJobs

    Private Const D As esriFieldType = esriFieldType.esriFieldTypeDouble

    ''' <summary>Volumes of the whole TIN against a level: fill (below), cut (above), the area of
    ''' the vertical walls between the TIN's boundary and the level, and the planimetric area.</summary>
    Public Function Volume(ByVal tris As List(Of P3()), ByVal level As Double, ByRef fill As Double, ByRef cut As Double,
                           ByRef wallArea As Double, ByRef area As Double, ByRef msg As String) As Boolean
        If tris.Count = 0 Then msg = "the TIN has no triangles" : Return False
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

    ''' <summary>The triangles as PolygonZ features (an ET TIN), with the fields asked for: node
    ''' heights (ET_MinZ, ET_MaxZ, ET_MeanZ), ET_Slope (degrees), ET_Aspect, ET_Hillshade (lit from
    ''' azimuth and altitude), ET_Area2D and ET_Area3D.</summary>
    Public Function TrianglesAsPolygons(ByVal tris As List(Of P3()), ByVal sr As ISpatialReference, ByVal outPath As String,
                                        ByVal elevation As Boolean, ByVal withSlope As Boolean, ByVal withAspect As Boolean, ByVal withHillshade As Boolean,
                                        ByVal azimuth As Double, ByVal altitude As Double, ByVal withArea As Boolean) As IFeatureClass
        If tris.Count = 0 Then Throw New ArgumentException("the TIN has no triangles")
        Dim fields As New List(Of (Name As String, Type As esriFieldType))
        If elevation Then fields.AddRange({("ET_MinZ", D), ("ET_MaxZ", D), ("ET_MeanZ", D)})
        If withSlope Then fields.Add(("ET_Slope", D))
        If withAspect Then fields.Add(("ET_Aspect", D))
        If withHillshade Then fields.Add(("ET_Hillsh", D))
        If withArea Then fields.AddRange({("ET_Area2D", D), ("ET_Area3D", D)})
        Dim fc = TinData.CreateOutput(outPath, esriGeometryType.esriGeometryPolygon, sr, fields.ToArray())
        TinData.WriteRows(fc, tris.Select(Function(t)
                                                  Dim c = TinKernels.TriangleChars(t)
                                                  Dim v As New List(Of Object)
                                                  If elevation Then v.AddRange({c.MinZ, c.MaxZ, c.MeanZ})
                                                  If withSlope Then v.Add(c.SlopeDegrees)
                                                  If withAspect Then v.Add(c.Aspect)
                                                  If withHillshade Then v.Add(TinKernels.Hillshade(c.SlopeDegrees, c.Aspect, azimuth, altitude))
                                                  If withArea Then v.AddRange({c.Area2D, c.Area3D})
                                                  Return (TinData.PolygonZ({TinKernels.Clockwise(t)}), v.ToArray())
                                              End Function))
        Return fc
    End Function

    ''' <summary>Each polygon draped on the TIN as a multipatch, with the 3D characteristics of the
    ''' TIN's triangles cut to it (ET_Area2D, ET_Area3D, ET_MinZ, ET_MaxZ, ET_MeanZ). The patch keeps
    ''' the polygon's rings, each draped on the TIN with a vertex wherever it crosses a triangle edge.</summary>
    Public Function DrapedMultipatch(ByVal tris As List(Of P3()), ByVal polygons As IFeatureClass, ByVal outPath As String) As IFeatureClass
        If tris.Count = 0 Then Throw New ArgumentException("the TIN has no triangles")
        Dim index As New TinIndex(tris)
        Dim fc = TinData.CreateOutput(outPath, esriGeometryType.esriGeometryMultiPatch, EngineData.SpatialReferenceOf(polygons),
                                          ("ET_PolyID", esriFieldType.esriFieldTypeInteger), ("ET_Area2D", D), ("ET_Area3D", D), ("ET_MinZ", D), ("ET_MaxZ", D), ("ET_MeanZ", D))
        Dim rows As New List(Of (Shape As IGeometry, Values As Object()))
        For Each f In TinData.FeaturesOf(polygons)
            Dim rings = TinData.PartsOf(f.Shape)
            Dim draped = TinVolumeKernels.DrapePolygon(index, rings).Where(Function(t) Math.Abs(TinKernels.SignedArea2D(t)) > 0).ToList()
            If draped.Count = 0 Then Continue For
            Dim c = TinKernels.SurfaceCharsOf(draped)
            Dim outline = rings.Select(Function(r) TinKernels.DrapeLine(index, r, False).Select(Function(q) New P3(q.X, q.Y, If(Double.IsNaN(q.Z), 0, q.Z))).ToArray())
            rows.Add((TinData.PolygonZ(outline, True), New Object() {f.OID, c.Area2D, c.Area3D, c.MinZ, c.MaxZ, c.MeanZ}))
        Next
        TinData.WriteRows(fc, rows)
        Return fc
    End Function

End Module
