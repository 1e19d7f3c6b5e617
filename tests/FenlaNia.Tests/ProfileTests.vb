Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports FenlaNia.ZalsaZo

Public Class ProfileTests
    Implements IDisposable

    Private ReadOnly m_dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "prof_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        IO.Directory.CreateDirectory(m_dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            IO.Directory.Delete(m_dir, True)
        Catch
        End Try
    End Sub

    ''' <summary>A map (set as the extension's application) holding a 10 x 10 grid of cell size 10
    ''' at the origin with z = x + 2y at every cell centre, named "plane", and a TIN "tin" of the
    ''' same plane's corners.</summary>
    Private Function MapWithPlane() As IMap
        Dim sb As New Text.StringBuilder("ncols 10" & vbLf & "nrows 10" & vbLf & "xllcorner 0" & vbLf & "yllcorner 0" & vbLf & "cellsize 10" & vbLf & "NODATA_value -9999" & vbLf)
        For r As Integer = 0 To 9
            Dim y As Double = 95 - r * 10
            sb.AppendLine(String.Join(" ", Enumerable.Range(0, 10).Select(Function(c) (5 + c * 10 + 2 * y).ToString("0.0", Globalization.CultureInfo.InvariantCulture))))
        Next
        Dim grid As String = IO.Path.Combine(m_dir, "plane.asc")
        IO.File.WriteAllText(grid, sb.ToString())
        Dim tin As String = IO.Path.Combine(m_dir, "tin")
        ESRI.ArcGIS.Geodatabase.TinFolder.Write(tin, {New Double() {0, 0, 0}, New Double() {100, 0, 100}, New Double() {0, 100, 200}, New Double() {100, 100, 300}})
        Dim app As New MxApplication()
        Dim map As IMap = CType(app.Document, IMxDocument).FocusMap
        Dim lg As ILayer = ESRI.ArcGIS.Geodatabase.StandInData.OpenLayer(grid)
        lg.Name = "plane"
        map.AddLayer(lg)
        Dim lt As ILayer = ESRI.ArcGIS.Geodatabase.StandInData.OpenLayer(tin)
        lt.Name = "tin"
        map.AddLayer(lt)
        FenlaNia.ETHelperFunctions.m_App = app
        Return map
    End Function

    Private Shared Function Line(ParamArray xy() As Double) As IPolyline
        Dim pl As New Polyline
        Dim pc As IPointCollection = pl
        For i As Integer = 0 To xy.Length - 1 Step 2
            Dim p As IPoint = New ESRI.ArcGIS.Geometry.Point
            p.PutCoords(xy(i), xy(i + 1))
            pc.AddPoint(p)
        Next
        Return pl
    End Function

    <Fact>
    Public Sub ProfileOverAPlaneRasterAndTinGivesThePlanesHeights()
        MapWithPlane()
        App.AppConfig.Settings.SampleDistance = 10
        Dim col As Collection = App.SurfaceLayerHelpers.calculateColProfile(Line(20, 30, 80, 30))
        Assert.Equal(2, col.Count)
        For Each name As String In {"plane", "tin"}
            Dim p As Profile = CType(col(name), Profile)
            ' Stations 0, 10, ... 60 along y = 30: z = x + 60.
            Assert.Equal(7, p.pointList.Count)
            For Each pp As profPoint In p.pointList
                Assert.Equal(20 + pp.Station + 60, pp.Height, 3)
            Next
            Assert.Equal(80.0, p.MinHeight, 3)
            Assert.Equal(140.0, p.MaxHeight, 3)
            Assert.Equal(60.0, p.MaxStationing, 3)
        Next
    End Sub

    <Fact>
    Public Sub ALineOffEverySurfaceGivesNoProfileAndAPartlyCoveredOneMarksTheGap()
        MapWithPlane()
        App.AppConfig.Settings.SampleDistance = 10
        Assert.Null(App.SurfaceLayerHelpers.calculateColProfile(Line(200, 200, 300, 200)))
        Dim p As Profile = App.SurfaceLayerHelpers.ET_updateChartVC("plane", Line(80, 50, 120, 50))
        Assert.Equal(-1000000000.0F, p.pointList.Last().Height)
        Assert.Equal(180.0, p.MinHeight, 3)
    End Sub

End Class
