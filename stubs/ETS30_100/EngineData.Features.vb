' Stand-in engine internals (not part of the original product): moves data between the
' ArcObjects stand-in (feature classes as shapefiles, rasters as ASCII grids) and the plain KGrid /
' KShape values the kernels work on. Used by the engine methods of ETS_Core.Features.vb.

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesRaster

Friend Module FeatureData

    ''' <summary>
    ''' The features of a class as shapes. Value: the number in valueField; where the class has no
    ''' such field, the Z of the first vertex of a Z-aware shape, else the feature's OID. Weight:
    ''' the number in weightField (1 without one). Priority: the number in priorityField (0).
    ''' </summary>
    Public Function ShapesOf(ByVal fc As IFeatureClass, ByVal valueField As String,
                             Optional ByVal weightField As String = "", Optional ByVal priorityField As String = "") As List(Of KShape)
        Dim res As New List(Of KShape)
        Dim vi As Integer = FieldIndex(fc, valueField), wi As Integer = FieldIndex(fc, weightField), pi As Integer = FieldIndex(fc, priorityField)
        Dim cur As IFeatureCursor = fc.Search(Nothing, False)
        Dim f As IFeature = cur.NextFeature()
        While f IsNot Nothing
            If f.Shape IsNot Nothing Then
                Dim s As KShape = ShapeOf(f.Shape)
                If vi >= 0 Then
                    s.Value = TinData.NumberOf(f, valueField, 0)
                Else
                    Dim z As Double = FirstZ(f.Shape)
                    s.Value = If(Double.IsNaN(z), f.OID, z)
                End If
                If wi >= 0 Then s.Weight = TinData.NumberOf(f, weightField, 0)
                If pi >= 0 Then s.Priority = TinData.NumberOf(f, priorityField, 0)
                res.Add(s)
            End If
            f = cur.NextFeature()
        End While
        Return res
    End Function

    Private Function FieldIndex(ByVal fc As IFeatureClass, ByVal name As String) As Integer
        If String.IsNullOrEmpty(name) Then Return -1
        Return fc.FindField(name)
    End Function

    ''' <summary>Z of the first vertex of a Z-aware geometry; NaN when it has none.</summary>
    Private Function FirstZ(ByVal g As IGeometry) As Double
        Dim p As IPoint = TryCast(g, IPoint)
        If p IsNot Nothing Then Return If(CType(p, IZAware).ZAware, p.Z, Double.NaN)
        Dim pg As PartsGeometry = TryCast(g, PartsGeometry)
        If pg Is Nothing OrElse Not pg.ZAware OrElse pg.Parts.Count = 0 OrElse pg.Parts(0).Count = 0 Then Return Double.NaN
        Return pg.Parts(0)(0).Z
    End Function

    Public Function ShapeOf(ByVal g As IGeometry) As KShape
        Dim p As IPoint = TryCast(g, IPoint)
        If p IsNot Nothing Then Return New KShape(KShapeKind.Point, 0, New KXY() {New KXY(p.X, p.Y)})
        Dim kind As KShapeKind = KShapeKind.Point
        If g.GeometryType = esriGeometryType.esriGeometryPolygon Then kind = KShapeKind.Polygon
        If g.GeometryType = esriGeometryType.esriGeometryPolyline Then kind = KShapeKind.Polyline
        Dim s As New KShape(kind, 0)
        Dim pg As PartsGeometry = TryCast(g, PartsGeometry)
        If pg IsNot Nothing Then
            For Each part As List(Of IPoint) In pg.Parts
                s.Parts.Add(part.Select(Function(q) New KXY(q.X, q.Y)).ToArray())
            Next
        End If
        Return s
    End Function

    ''' <summary>A NoData grid over the shapes' envelope (or over the snap grid's cells), or Nothing
    ''' with the reason in msg.</summary>
    Public Function TemplateFor(ByVal shapes As IList(Of KShape), ByVal cellSize As Double, ByRef msg As String,
                                Optional ByVal snap As KGrid = Nothing) As KGrid
        Dim x0, y0, x1, y1 As Double
        If shapes.Count = 0 OrElse Not RasterKernelsCore.ShapesEnvelope(shapes, x0, y0, x1, y1) Then
            msg = "the input has no features" : Return Nothing
        End If
        If cellSize <= 0 Then
            msg = "the cell size must be greater than 0" : Return Nothing
        End If
        Dim g As KGrid = KGrid.ForExtent(x0, y0, x1, y1, cellSize, -9999, snap)
        If g Is Nothing Then msg = "the features lie outside the snap raster"
        Return g
    End Function

    ''' <summary>The geometry with every vertex's Z read from the surface (defaultZ off the surface).</summary>
    Public Function Draped(ByVal g As IGeometry, ByVal surface As KGrid, ByVal defaultZ As Double) As IGeometry
        Dim p As IPoint = TryCast(g, IPoint)
        If p IsNot Nothing Then
            Dim z As Double
            If Not RasterKernelsCore.SurfaceZ(surface, p.X, p.Y, z) Then z = defaultZ
            Dim q As IPoint = New ESRI.ArcGIS.Geometry.Point
            q.PutCoords(p.X, p.Y) : CType(q, IZAware).ZAware = True : q.Z = z
            Return q
        End If
        Dim pg As PartsGeometry = CType(g, PartsGeometry)
        Dim res As PartsGeometry
        If TypeOf g Is Polygon Then
            res = New Polygon
        ElseIf TypeOf g Is Multipoint Then
            res = New Multipoint
        Else
            res = New Polyline
        End If
        For Each part As List(Of IPoint) In pg.Parts
            Dim pts As New List(Of IPoint)
            For Each v As Double() In RasterKernelsFeatures.DrapePart(surface, part.Select(Function(q) New KXY(q.X, q.Y)).ToArray(), 0, defaultZ)
                Dim q As IPoint = New ESRI.ArcGIS.Geometry.Point
                q.PutCoords(v(0), v(1)) : CType(q, IZAware).ZAware = True : q.Z = v(2)
                pts.Add(q)
            Next
            res.Parts.Add(pts)
        Next
        res.ZAware = True
        Return res
    End Function

End Module
