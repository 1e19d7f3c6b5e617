Imports System.IO
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports System.Windows.Forms

''' <summary>Rasters from features. The GP tools run to their raster-name check, which
''' splits paths at a hidden separator and so refuses every real path (the job stops there from
''' that start); the engine methods then get the parts the check would have given, in the order the
''' tools pass them, and the tests check the cells by hand. Small shapefiles and ASCII grids in a
''' temp folder.</summary>
Public Class RastersFromFeaturesTests

    Private ReadOnly m_dir As String = Path.Combine(Path.GetTempPath(), "RastersFromFeatures_" & Guid.NewGuid().ToString("N").Substring(0, 8))
    Private ReadOnly m_core As ETS30_100.ETS_Core = New ETS30_100.ETS_CoreClass

    Public Sub New()
        Directory.CreateDirectory(m_dir)
    End Sub

    Private Shared Function Pt(ByVal x As Double, ByVal y As Double) As IPoint
        Dim p As IPoint = New ESRI.ArcGIS.Geometry.Point
        p.PutCoords(x, y)
        Return p
    End Function

    ''' <summary>A shapefile with double fields H and W; one feature per (geometry, H, W).</summary>
    Private Function Shapes(ByVal name As String, ByVal t As esriGeometryType, ByVal ParamArray rows()() As Object) As IFeatureClass
        Return StandInData.OpenFeatureClass(TestShapes.WriteShapefile(m_dir, name, t, False, {("H", esriFieldType.esriFieldTypeDouble), ("W", esriFieldType.esriFieldTypeDouble)}, rows))
    End Function

    ''' <summary>Two points: (0,0) H 1 W 1 and (40,20) H 2 W 4. With cell size 10 the grid is 4 x 2,
    ''' the sources are the cells (row 1, col 0) and (row 0, col 3).</summary>
    Private Function TwoPoints() As IFeatureClass
        Return Shapes("pts.shp", esriGeometryType.esriGeometryPoint, {Pt(0, 0), 1.0, 1.0}, {Pt(40, 20), 2.0, 4.0})
    End Function

    Private Function Grid(ByVal name As String, ByVal header As String, ByVal rows As String) As IRaster
        File.WriteAllText(Path.Combine(m_dir, name), header & vbLf & "xllcorner 0" & vbLf & "yllcorner 0" & vbLf &
                          "cellsize 10" & vbLf & "NODATA_value -9999" & vbLf & rows)
        Return TestGrids.OpenRaster(m_dir, name)
    End Function

    Private Function Cells(ByVal name As String) As Double(,)
        Return GridData.Read(Path.Combine(m_dir, name)).Cells
    End Function

    <Fact>
    Public Sub IdwWeighsByInverseSquareDistance()
        Dim fc As IFeatureClass = Shapes("idw.shp", esriGeometryType.esriGeometryPoint, {Pt(0, 0), 10.0, 1.0}, {Pt(20, 0), 30.0, 1.0})
        ' the tool's order: folder, name, format, field, cell size, radius, points, power
        Dim msg As String = ""
        Assert.NotNull(m_core.IDW(fc, m_dir, "idw.asc", "", "H", 10, 0, 0, 2, msg))
        Dim c As Double(,) = Cells("idw.asc")
        ' cell centres (5,5) and (15,5): weights 1/50 and 1/250
        Assert.Equal((10 / 50 + 30 / 250) / (1 / 50 + 1 / 250), c(0, 0), 9)
        Assert.Equal((10 / 250 + 30 / 50) / (1 / 50 + 1 / 250), c(0, 1), 9)
        ' the search radius leaves only the nearer point
        Assert.NotNull(m_core.IDW(fc, m_dir, "idw2.asc", "", "H", 10, 10, 0, 2, msg))
        Assert.Equal(10.0, Cells("idw2.asc")(0, 0), 9)
        Assert.Equal(30.0, Cells("idw2.asc")(0, 1), 9)
    End Sub

    <Fact>
    Public Sub EuclideanDistanceDirectionAndVoronoi()
        Dim fc As IFeatureClass = TwoPoints()
        Dim msg As String = ""
        Assert.NotNull(m_core.EUCDistance(fc, m_dir, "dist.asc", "", 10, msg))
        Assert.NotNull(m_core.EUCDirection(fc, m_dir, "dir.asc", "", 10, msg))
        Assert.NotNull(m_core.Voronoi(fc, m_dir, "vor.asc", "", "H", 10, msg))
        Dim d As Double(,) = Cells("dist.asc"), a As Double(,) = Cells("dir.asc"), v As Double(,) = Cells("vor.asc")
        Assert.Equal(0.0, d(1, 0))
        Assert.Equal(10.0, d(1, 1))
        Assert.Equal(Math.Sqrt(200), d(1, 2), 9)
        Assert.Equal(0.0, a(1, 0))
        Assert.Equal(270.0, a(1, 1), 9)      ' the source lies west
        Assert.Equal(45.0, a(1, 2), 9)       ' north-east
        Assert.Equal({1.0, 1.0, 2.0, 2.0}, {v(1, 0), v(1, 1), v(1, 2), v(0, 3)})
    End Sub

    <Fact>
    Public Sub CostDistanceAndAllocationFromSourcesOverAGridOfOnes()
        Dim fc As IFeatureClass = TwoPoints()
        Dim msg As String = ""
        ' the tool's order: value field, maximum distance, cell size
        Assert.NotNull(m_core.CostDistanceSource(fc, m_dir, "cds.asc", "", "H", 0, 10, msg))
        Dim d As Double(,) = Cells("cds.asc")
        Assert.Equal(10.0, d(1, 1), 9)
        Assert.Equal(Math.Sqrt(2) * 10, d(1, 2), 9)
        ' value field, accumulation field, cell size, maximum distance
        Assert.NotNull(m_core.CostAllocationSource(fc, m_dir, "cas.asc", "", "H", "", 10, 0, msg))
        Dim a As Double(,) = Cells("cas.asc")
        Assert.Equal({1.0, 1.0, 2.0}, {a(1, 0), a(1, 1), a(1, 2)})
        ' a maximum distance of 12 leaves the diagonal cell without a source
        Assert.NotNull(m_core.CostAllocationSource(fc, m_dir, "cas12.asc", "", "H", "", 10, 12, msg))
        Assert.Equal(-9999.0, Cells("cas12.asc")(1, 2))
    End Sub

    <Fact>
    Public Sub CostDistanceAndAllocationOverACostRaster()
        Dim cost As IRaster = Grid("cost.asc", "ncols 4" & vbLf & "nrows 1", "1.5 2.5 1.5 1.5")
        Dim fc As IFeatureClass = Shapes("src.shp", esriGeometryType.esriGeometryPoint, {Pt(5, 5), 3.0, 1.0}, {Pt(35, 5), 7.0, 1.0})
        Dim one As IFeatureClass = Shapes("one.shp", esriGeometryType.esriGeometryPoint, {Pt(5, 5), 3.0, 1.0})
        Dim msg As String = ""
        Assert.NotNull(m_core.CostDistanceRaster(cost, one, m_dir, "cdr.asc", "", 0, msg))
        Dim d As Double(,) = Cells("cdr.asc")
        ' a link costs the mean of its two cells times the cell size
        Assert.Equal({0.0, 20.0, 40.0, 55.0}, {d(0, 0), d(0, 1), d(0, 2), d(0, 3)})
        Assert.NotNull(m_core.CostAllocationRaster(cost, fc, m_dir, "car.asc", "", "H", 0, msg))
        Dim a As Double(,) = Cells("car.asc")
        Assert.Equal({3.0, 3.0, 7.0, 7.0}, {a(0, 0), a(0, 1), a(0, 2), a(0, 3)})
        ' a field the class does not have is refused with the reason
        Assert.Null(m_core.CostAllocationRaster(cost, fc, m_dir, "bad.asc", "", "NOPE", 0, msg))
        Assert.Contains("NOPE", msg)
    End Sub

    <Fact>
    Public Sub WeightedVoronoiGivesCellsToTheHeavierPointFurtherAway()
        Dim fc As IFeatureClass = TwoPoints()
        Dim msg As String = ""
        ' weight field W, value field H, power 1, cell size 10
        Assert.NotNull(m_core.WeightedVoronoi(fc, m_dir, "wv.asc", "", "W", "H", 1, 10, msg))
        Dim v As Double(,) = Cells("wv.asc")
        Assert.Equal({1.0, 2.0, 2.0}, {v(1, 0), v(1, 1), v(1, 2)})
        ' power 0 is the plain Voronoi
        Assert.NotNull(m_core.WeightedVoronoi(fc, m_dir, "wv0.asc", "", "W", "H", 0, 10, msg))
        Assert.Equal(1.0, Cells("wv0.asc")(1, 1))
    End Sub

    <Fact>
    Public Sub DensityCountsWeightedPointsInTheSearchCircle()
        Dim fc As IFeatureClass = TwoPoints()
        Dim msg As String = ""
        ' both callers pass cell size, search radius, area factor
        Assert.NotNull(m_core.Density(fc, m_dir, "den.asc", "", "W", 10, 15, 1, msg))
        Dim d As Double(,) = Cells("den.asc")
        Assert.Equal(1 / (Math.PI * 225), d(1, 0), 12)
        Assert.Equal(4 / (Math.PI * 225), d(0, 3), 12)
        Assert.Equal(0.0, d(0, 1))
        Assert.Null(m_core.Density(fc, m_dir, "den0.asc", "", "W", 10, 0, 1, msg))
    End Sub

    <Fact>
    Public Sub FeaturesAndContoursToRaster()
        Dim fc As IFeatureClass = TwoPoints()
        Dim msg As String = ""
        Assert.NotNull(m_core.FeaturesToRaster(fc, m_dir, "f2r.asc", "", "H", 10, "", Nothing, msg))
        Dim f As Double(,) = Cells("f2r.asc")
        Assert.Equal({1.0, 2.0, -9999.0}, {f(1, 0), f(0, 3), f(0, 0)})

        Dim l1 As New Polyline, l2 As New Polyline
        l1.Parts.Add(New List(Of IPoint) From {Pt(0, 0), Pt(20, 0)})
        l2.Parts.Add(New List(Of IPoint) From {Pt(0, 20), Pt(20, 20)})
        Dim lines As IFeatureClass = Shapes("cont.shp", esriGeometryType.esriGeometryPolyline, {l1, 0.0, 1.0}, {l2, 20.0, 1.0})
        Assert.NotNull(m_core.ContoursToRaster(lines, m_dir, "c2r.asc", "", "H", 10, msg))
        Dim c As Double(,) = Cells("c2r.asc")
        ' between the contours at 0 and 20 the surface rises with y
        Assert.Equal({15.0, 15.0, 5.0, 5.0}, {Math.Round(c(0, 0), 9), Math.Round(c(0, 1), 9), Math.Round(c(1, 0), 9), Math.Round(c(1, 1), 9)})
    End Sub

    <Fact>
    Public Sub FeaturesTo3DRasterReadsZFromTheSurface()
        Dim surface As IRaster = Grid("surf.asc", "ncols 2" & vbLf & "nrows 2", "10 20" & vbLf & "30 40")
        Dim fc As IFeatureClass = Shapes("p3.shp", esriGeometryType.esriGeometryPoint, {Pt(5, 15), 1.0, 1.0}, {Pt(10, 10), 2.0, 1.0}, {Pt(50, 50), 3.0, 1.0})
        Dim msg As String = ""
        Dim outFc As IFeatureClass = m_core.FeaturesTo3DRaster(fc, surface, Path.Combine(m_dir, "p3z.shp"), -1, msg)
        Assert.NotNull(outFc)
        Dim back As IFeatureClass = StandInData.OpenFeatureClass(Path.Combine(m_dir, "p3z.shp"))
        Dim zs As New List(Of Double), hs As New List(Of Double)
        Dim cur As IFeatureCursor = back.Search(Nothing, False)
        Dim f As IFeature = cur.NextFeature()
        While f IsNot Nothing
            zs.Add(CType(f.Shape, IPoint).Z) : hs.Add(CDbl(f.Value(back.FindField("H"))))
            f = cur.NextFeature()
        End While
        ' a cell centre, the mean of four cells, off the surface the default
        Assert.Equal({10.0, 25.0, -1.0}, zs.ToArray())
        Assert.Equal({1.0, 2.0, 3.0}, hs.ToArray())
    End Sub

    ''' <summary>The dialogs as App.WizardForm opens them (class by name, mode key), with a point, a
    ''' line layer in the map: each lists the layers its job takes. (CostDistanceWRaster needs a
    ''' raster layer, which is read through the hidden separator, so it is left out.)</summary>
    <Fact>
    Public Sub DialogsListTheLayersTheirJobTakes()
        TwoPoints()
        Dim l1 As New Polyline
        l1.Parts.Add(New List(Of IPoint) From {Pt(0, 0), Pt(20, 0)})
        Shapes("cont.shp", esriGeometryType.esriGeometryPolyline, {l1, 0.0, 1.0})
        Dim app As New ESRI.ArcGIS.ArcMapUI.MxApplication()
        Dim map As ESRI.ArcGIS.Carto.IMap = CType(app.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap
        For Each f As String In {"pts.shp", "cont.shp"}
            map.AddLayer(StandInData.OpenLayer(Path.Combine(m_dir, f)))
        Next
        Dim before As ESRI.ArcGIS.ArcMapUI.IMxApplication = FenlaNia.ETHelperFunctions.m_App
        FenlaNia.ETHelperFunctions.m_App = app
        Try
        Dim cases(,) As String = {{"frmETG_IDW", Nothing, "cmbLay", "cont|pts"}, {"frmETG_FeaturesToRaster", Nothing, "LayerCombo", "cont|pts"},
                                  {"frmETG_ContoursToRaster", Nothing, "cmbLay", "cont"},
                                  {"frmETG_CostDistanceWSource", "CostDistanceSource", "cmbLay", "pts"},
                                  {"frmETG_Density", Nothing, "cmbLay", "cont|pts"}, {"frmETG_RasterDistance", Global.App.StringTable.sw(109115), "cmbLay", "cont|pts"}}
        For i As Integer = 0 To cases.GetLength(0) - 1
            Dim t As Type = GetType(FenlaNia.ETS_GPIDW).Assembly.GetType("FenlaNia." & cases(i, 0), True)
            Dim args() As Object = If(cases(i, 1) Is Nothing, New Object() {}, New Object() {cases(i, 1)})
            Using dlg As Form = CType(Activator.CreateInstance(t, args), Form)
                Dim combo As ComboBox = CType(t.GetProperty(cases(i, 2), Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(dlg), ComboBox)
                Assert.Equal(cases(i, 3), String.Join("|", combo.Items.Cast(Of Object)()))
            End Using
        Next
        ' Cost allocation needs a source field (an integer one): pts has none, so Finish stays off.
        Using dlg As Form = Dialog("frmETG_CostDistanceWSource", "CostAllocationSource")
            CType(Member(dlg, "cmbLay"), ComboBox).SelectedItem = "pts"
            FinishIsOff(dlg)
        End Using
        Finally
            FenlaNia.ETHelperFunctions.m_App = before
        End Try
    End Sub

End Class
