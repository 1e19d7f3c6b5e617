Imports System.IO
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

''' <summary>Raster analysis jobs (D2) through their GP tools, made as the factory makes them, behind
''' IsLicensed: Validate, then Execute, on small grids and shapefiles in a temp folder.</summary>
Public Class RasterAnalysisTests

    Private ReadOnly m_dir As String = TestSetup.NewFolder("RasterAnalysisTests_")

    ''' <summary>An ASCII grid, cell size 10, lower-left corner at the origin.</summary>
    Private Function Grid(ByVal name As String, ByVal rows As String) As String
        Return TestGrids.WriteAsciiGrid(m_dir, name, rows)
    End Function

    ''' <summary>A polygon shapefile, one rectangle (x0, y0, x1, y1) a feature, field LEVEL its value.</summary>
    Private Function Rectangles(ByVal name As String, ByVal ParamArray rects()() As Double) As String
        Return TestShapes.WriteShapefile(m_dir, name, esriGeometryType.esriGeometryPolygon, False, {("LEVEL", esriFieldType.esriFieldTypeDouble)},
                                         rects.Select(Function(r) New Object() {TestShapes.Rectangle(r(0), r(1), r(2), r(3)), r(4)}).ToArray())
    End Function

    ''' <summary>Fills the tool's parameters (TestSetup.FillParameters), then Validate and Execute;
    ''' the error messages of both.</summary>
    Private Shared Function Run(ByVal tool As IGPFunction, ByVal ParamArray values() As Object) As List(Of String)
        Dim params As IArray = TestSetup.FillParameters(tool, values)
        Dim env As New GPEnvironmentManager
        Dim res As New List(Of String)
        Dim v As IGPMessages = tool.Validate(params, True, env)
        Dim ex As New GPMessages
        tool.Execute(params, Nothing, env, ex)
        For Each m As IGPMessages In {v, CType(ex, IGPMessages)}
            For i As Integer = 0 To m.Count - 1
                If m.GetMessage(i).Type = esriGPMessageType.esriGPMessageTypeError Then res.Add(m.GetMessage(i).Description)
            Next
        Next
        Return res
    End Function

    Private Shared Function Rows(ByVal fc As IFeatureClass, ByVal field As String) As List(Of Object)
        Dim res As New List(Of Object)
        Dim cur As IFeatureCursor = fc.Search(Nothing, False)
        Dim f As IFeature = cur.NextFeature()
        While f IsNot Nothing
            res.Add(f.Value(fc.FindField(field)))
            f = cur.NextFeature()
        End While
        Return res
    End Function

    <Fact>
    Public Sub ContoursFromRasterFollowTheIntervalFromTheBase()
        ' Heights rise 1 per map unit eastwards (cell centres x = 5 ... 35): contours at 10, 20, 30
        ' run north-south at x = 10, 20, 30.
        Dim g As String = Grid("plane.asc", "5 15 25 35" & vbLf & "5 15 25 35" & vbLf & "5 15 25 35")
        Dim outFc As String = Path.Combine(m_dir, "cont.shp")
        Dim errs As List(Of String) = Run(New FenlaNia.ETS_GPContoursFromRaster, TestSetup.RasterValue(g), outFc, "10", "0", "false")
        Dim fc As IFeatureClass = StandInData.OpenFeatureClass(outFc)
        Assert.NotNull(fc)
        Dim heights As List(Of Object) = Rows(fc, "CONTOURHEI")
        heights.Sort()
        Assert.Equal({10.0, 20.0, 30.0}, heights.Select(Function(h) CDbl(h)).ToArray())
        Dim line As IPointCollection = CType(fc.GetFeature(0).Shape, IPointCollection)
        Dim z As Double = CDbl(fc.GetFeature(0).Value(fc.FindField("CONTOURHEI")))
        For i As Integer = 0 To line.PointCount - 1
            Assert.Equal(z, line.Point(i).X, 9)
            Assert.Equal(z, line.Point(i).Z, 9)
        Next
        ' Smoothed: the corners cut, more vertices.
        Run(New FenlaNia.ETS_GPContoursFromRaster, TestSetup.RasterValue(g), Path.Combine(m_dir, "smooth.shp"), "10", "0", "true")
        Assert.True(CType(StandInData.OpenFeatureClass(Path.Combine(m_dir, "smooth.shp")).GetFeature(0).Shape, IPointCollection).PointCount > line.PointCount)
    End Sub

    <Fact>
    Public Sub ViewshedHidesTheCellsBehindAWall()
        ' The tool and the dialog stop at the hidden name separator; this is the engine call they make.
        ' One row of cells 10 wide, a wall 50 high in the middle; the observer stands 2 above the first cell.
        Dim g As String = Grid("wall.asc", "0 0 50 0 0")
        Dim obs As String = TestShapes.WriteShapefile(m_dir, "obs", esriGeometryType.esriGeometryPoint, False, {("OFFSET", esriFieldType.esriFieldTypeDouble)},
                                                      {New Point With {.X = 5, .Y = 5}, 2.0})
        Dim errMsg As String = ""
        Dim out As IRasterDataset = New ETS30_100.ETS_CoreClass().ViewshedRaster(StandInData.OpenFeatureClass(obs), TestGrids.OpenRaster(m_dir, "wall.asc"),
                                                                                  m_dir, "vis.asc", "", "OFFSET", 0, False, 0, 1, 0, errMsg)
        Assert.True(out IsNot Nothing, errMsg)
        Assert.Equal("1 1 1 0 0", File.ReadAllLines(Path.Combine(m_dir, "vis.asc")).Last().Trim())
    End Sub

    <Fact>
    Public Sub VolumeRasterKeepsTheSurfacesCoordinateSystem()
        ' The tool and the dialog stop at the hidden name separator; this is the engine call they make.
        Dim g As String = Grid("utm.asc", "5 15" & vbLf & "5 15")
        File.WriteAllText(Path.ChangeExtension(g, ".prj"), "PROJCS[""WGS_1984_UTM_Zone_33N"",GEOGCS[""GCS_WGS_1984""],AUTHORITY[""EPSG"",32633]]")
        Dim out As IRasterDataset2 = New ETS30_100.ETS_CoreClass().VolumeOfRaster(TestGrids.OpenRaster(m_dir, "utm.asc"), m_dir, "vol.asc", "", "greater", 10, "")
        Assert.True(File.Exists(Path.Combine(m_dir, "vol.prj")))
        Assert.Equal("WGS_1984_UTM_Zone_33N", CType(out.CreateFullRaster(), ESRI.ArcGIS.DataSourcesRaster.IRasterProps).SpatialReference.Name)
    End Sub

    <Fact>
    Public Sub ContoursFromRasterAcceptBaseZeroAndRefuseANoughtInterval()
        Dim g As String = Grid("p2.asc", "5 15" & vbLf & "5 15")
        Dim errs As List(Of String) = Run(New FenlaNia.ETS_GPContoursFromRaster, TestSetup.RasterValue(g), Path.Combine(m_dir, "c0.shp"), "0", "0", "false")
        Assert.Contains(errs, Function(e) e.Contains("Contour Interval must be greater than 0"))
        Assert.DoesNotContain(errs, Function(e) e.Contains("Base Contour"))
        Assert.Contains(errs, Function(e) e.Contains("the interval must be greater than 0"))
        Assert.False(File.Exists(Path.Combine(m_dir, "c0.shp")))
    End Sub

    <Fact>
    Public Sub ZonalStatisticsWritesEachZonesStatisticsUnderTheTypePrefix()
        Dim g As String = Grid("v.asc", "1 2" & vbLf & "3 4")
        ' Zone 1 covers all four cells, zone 2 the western column (1 and 3).
        Dim zones As String = Rectangles("zones", New Double() {0, 0, 20, 20, 0}, New Double() {0, 0, 10, 20, 0})
        Dim outFc As String = Path.Combine(m_dir, "MIN.shp")
        Run(New FenlaNia.ETS_GPZonalStatistics, zones, TestSetup.RasterValue(g), outFc, "DEM")
        Dim fc As IFeatureClass = StandInData.OpenFeatureClass(outFc)
        Assert.NotNull(fc)
        Assert.Equal({1.0, 1.0}, Rows(fc, "DEM_RS_MIN").Select(Function(v) CDbl(v)).ToArray())
        Assert.Equal({4.0, 3.0}, Rows(fc, "DEM_RS_MAX").Select(Function(v) CDbl(v)).ToArray())
        Assert.Equal({2.5, 2.0}, Rows(fc, "DEM_RS_AVG").Select(Function(v) CDbl(v)).ToArray())
        Assert.Equal({10.0, 4.0}, Rows(fc, "DEM_RS_SUM").Select(Function(v) CDbl(v)).ToArray())
        Assert.Equal({1.25, 1.0}, Rows(fc, "DEM_RS_VAR").Select(Function(v) CDbl(v)).ToArray())
        ' A zone with a hole over the centre cell of a 3 x 3 grid: the hole's cell is left out, and
        ' the zone is written with its hole.
        Dim g3 As String = Grid("v3.asc", "1 2 3" & vbLf & "4 5 6" & vbLf & "7 8 9")
        Dim donut As Polygon = TestShapes.Rectangle(0, 0, 30, 30)
        donut.Parts.Add(TestShapes.Rectangle(10, 10, 20, 20).Parts(0))
        Dim ring As String = TestShapes.WriteShapefile(m_dir, "ring", esriGeometryType.esriGeometryPolygon, False, {("LEVEL", esriFieldType.esriFieldTypeDouble)}, {donut, 0.0})
        Run(New FenlaNia.ETS_GPZonalStatistics, ring, TestSetup.RasterValue(g3), Path.Combine(m_dir, "MIN3.shp"), "DEM")
        Dim fc3 As IFeatureClass = StandInData.OpenFeatureClass(Path.Combine(m_dir, "MIN3.shp"))
        Assert.Equal({40.0}, Rows(fc3, "DEM_RS_SUM").Select(Function(v) CDbl(v)).ToArray())
        Assert.Equal(800, CType(fc3.GetFeature(0).Shape, IArea).Area, 6)
    End Sub

    ''' <summary>Raster A is a model's intermediate (not written yet): an existing raster is opened only
    ''' under a hidden data-type name, so Validate stops there before the expression check.</summary>
    <Fact>
    Public Sub RasterCalculatorRefusesAnExpressionNamingARasterNotGiven()
        Dim a As String = Path.Combine(m_dir, "later.asc")
        Dim nameA As String = App.StringTable.GetString(78301), nameB As String = App.StringTable.GetString(78565)
        Dim tool As IGPFunction = New FenlaNia.ETS_GPRasterCalculator
        ' As ArcGIS asks first: the check builds the tool's parser and is refused.
        Assert.False(tool.IsLicensed())
        Dim params As IArray = tool.ParameterInfo
        Dim exprIndex As Integer = params.Count - 1
        Dim p0 As IGPParameterEdit = CType(params.Element(0), IGPParameterEdit)
        p0.Value = TestSetup.RasterValue(a)
        Dim pe As IGPParameterEdit = CType(params.Element(exprIndex), IGPParameterEdit)
        pe.Value = pe.DataType.CreateValue(nameA & " * 2 + 1")
        Dim m As IGPMessages = tool.Validate(params, True, New GPEnvironmentManager)
        Assert.NotEqual(esriGPMessageType.esriGPMessageTypeError, m.GetMessage(exprIndex).Type)
        pe.Value = pe.DataType.CreateValue(nameA & " + " & nameB)
        m = tool.Validate(params, True, New GPEnvironmentManager)
        Assert.Equal(esriGPMessageType.esriGPMessageTypeError, m.GetMessage(exprIndex).Type)
    End Sub

End Class
