' Stand-in engine internals (not part of the original product): moves data between the
' ArcObjects stand-in (rasters as ASCII grids, feature classes as shapefiles) and the plain KGrid /
' KShape values the kernels work on. Used by the engine methods of ETS_Core.Rasters.vb; every engine
' method that writes a raster writes it through WriteGrid.

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesRaster

Friend Module RasterData

    ''' <summary>Whether a raster's cells are whole numbers (an integer pixel type).</summary>
    Public Function IsWhole(ByVal r As IRaster) As Boolean
        Dim props As IRasterProps = TryCast(r, IRasterProps)
        If props Is Nothing Then Return False
        Return props.PixelType <= rstPixelType.PT_LONG
    End Function

    ''' <summary>Writes a grid as an ASCII grid at folder\name, exactly as the caller names it, and
    ''' opens it. whole: integer pixel type (values rounded). sr is written beside it (.prj).</summary>
    Public Function WriteGrid(ByVal g As KGrid, ByVal folder As String, ByVal name As String, ByVal whole As Boolean,
                              ByVal sr As ISpatialReference) As IRasterDataset2
        If String.IsNullOrEmpty(folder) OrElse String.IsNullOrEmpty(name) Then Throw New ArgumentException("no output raster path given")
        If Not System.IO.Directory.Exists(folder) Then Throw New ArgumentException("no folder " & folder)
        Dim d As New GridData With {.NCols = g.NCols, .NRows = g.NRows, .XLL = g.XLL, .YLL = g.YLL, .CellSize = g.CellSize,
                                    .NoData = g.NoData, .Cells = g.Values, .SpatialReference = sr,
                                    .PixelType = If(whole, rstPixelType.PT_LONG, rstPixelType.PT_FLOAT)}
        Dim p As String = System.IO.Path.Combine(folder, name)
        d.Write(p)
        Return AsciiGridDataset.Open(p)
    End Function

    ''' <summary>The polygons of a feature class as shapes (rings as parts); other shapes are skipped.</summary>
    Public Function PolygonsOf(ByVal fc As IFeatureClass) As List(Of KShape)
        Dim res As New List(Of KShape)
        Dim cur As IFeatureCursor = fc.Search(Nothing, False)
        Dim f As IFeature = cur.NextFeature()
        While f IsNot Nothing
            Dim pg As PartsGeometry = TryCast(f.Shape, PartsGeometry)
            If pg IsNot Nothing AndAlso f.Shape.GeometryType = esriGeometryType.esriGeometryPolygon Then
                Dim s As New KShape(KShapeKind.Polygon, 0)
                For Each part As List(Of IPoint) In pg.Parts
                    s.Parts.Add(part.Select(Function(q) New KXY(q.X, q.Y)).ToArray())
                Next
                res.Add(s)
            End If
            f = cur.NextFeature()
        End While
        Return res
    End Function

End Module
