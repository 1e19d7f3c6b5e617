Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.SystemUI

' The extension keeps one application (ETHelperFunctions.m_App) and one chosen surface for all its
' parts, as in ArcMap; test classes that set them must not run at the same time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The map tools, each driven through its own handlers as ArcMap drives it, on surfaces the
''' test writes: a grid and a TIN of the plane z = x + 2y.</summary>
Public Class MapToolTests
    Implements IDisposable

    Private ReadOnly m_dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "map_" & Guid.NewGuid().ToString("N"))
    Private m_app As MxApplication

    Public Sub New()
        IO.Directory.CreateDirectory(m_dir)
        App.WindowInterop.ProfileName = String.Empty
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            IO.Directory.Delete(m_dir, True)
        Catch
        End Try
    End Sub

    Private Function Grid(ByVal name As String) As ILayer
        Dim sb As New Text.StringBuilder("ncols 10" & vbLf & "nrows 10" & vbLf & "xllcorner 0" & vbLf & "yllcorner 0" & vbLf & "cellsize 10" & vbLf & "NODATA_value -9999" & vbLf)
        For r As Integer = 0 To 9
            Dim y As Double = 95 - r * 10
            sb.AppendLine(String.Join(" ", Enumerable.Range(0, 10).Select(Function(c) (5 + c * 10 + 2 * y).ToString("0.0", Globalization.CultureInfo.InvariantCulture))))
        Next
        Dim path As String = IO.Path.Combine(m_dir, name & ".asc")
        IO.File.WriteAllText(path, sb.ToString())
        Dim l As ILayer = ESRI.ArcGIS.Geodatabase.StandInData.OpenLayer(path)
        l.Name = name
        Return l
    End Function

    ''' <summary>A map with the grid "plane" and the TIN "tin".</summary>
    Private Function MapWithPlane() As IMap
        Dim tin As String = IO.Path.Combine(m_dir, "tin")
        ESRI.ArcGIS.Geodatabase.TinFolder.Write(tin, {New Double() {0, 0, 0}, New Double() {100, 0, 100}, New Double() {0, 100, 200}, New Double() {100, 100, 300}})
        m_app = New MxApplication()
        Dim map As IMap = CType(m_app.Document, IMxDocument).FocusMap
        map.AddLayer(Grid("plane"))
        Dim lt As ILayer = ESRI.ArcGIS.Geodatabase.StandInData.OpenLayer(tin)
        lt.Name = "tin"
        map.AddLayer(lt)
        Return map
    End Function

    ''' <summary>The surface chooser on the toolbar, hooked to the application; its combo box.</summary>
    Private Function Chooser() As ComboBox
        Dim combo As New FenlaNia.ETS_SurfaceLayerCombo()
        combo.OnCreate(m_app)
        Return CType(Control.FromHandle(New IntPtr(CType(combo, IToolControl).hWnd)), ComboBox)
    End Function

    Private Shared Sub Click(ByVal tool As ITool, ByVal x As Integer, ByVal y As Integer)
        tool.OnMouseMove(0, 0, x, y)
        tool.OnMouseDown(1, 0, x, y)
        tool.OnMouseUp(1, 0, x, y)
    End Sub

    Private Shared Function Graphics(ByVal map As IMap) As List(Of IElement)
        Dim l As New List(Of IElement)
        Dim gc As IGraphicsContainer = CType(map, IGraphicsContainer)
        gc.Reset()
        Dim e As IElement = gc.Next()
        While e IsNot Nothing
            l.Add(e)
            e = gc.Next()
        End While
        Return l
    End Function

    <Fact>
    Public Sub TheSurfaceChooserListsTheSurfacesSetsTheChosenOneAndFollowsTheMap()
        Dim map As IMap = MapWithPlane()
        Dim box As ComboBox = Chooser()
        Assert.Equal({"plane", "tin"}, box.Items.Cast(Of Object).Select(Function(o) o.ToString()).OrderBy(Function(s) s).ToArray())
        box.SelectedItem = "tin"
        Assert.Equal("tin", App.WindowInterop.ProfileName)
        ' A surface added to the map is offered at once; a deleted one is gone.
        Dim dem As ILayer = Grid("dem")
        map.AddLayer(dem)
        Assert.Contains("dem", box.Items.Cast(Of Object).Select(Function(o) o.ToString()))
        map.DeleteLayer(dem)
        Assert.DoesNotContain("dem", box.Items.Cast(Of Object).Select(Function(o) o.ToString()))
        Assert.Equal("tin", box.Text)
    End Sub

    <Fact>
    Public Sub APointClickedOnTheSurfaceIsLabelledWithItsHeight()
        Dim map As IMap = MapWithPlane()
        For Each surface As String In {"plane", "tin"}
            Chooser().SelectedItem = surface
            Dim tool As New FenlaNia.ETS_PointOnSurface()
            tool.OnCreate(m_app)
            Assert.True(tool.Enabled)
            tool.OnClick()
            Click(tool, 25, 35)
        Next
        ' Per click a text (the height, at the click) and a symbol (the point with that Z).
        Dim g As List(Of IElement) = Graphics(map)
        Assert.Equal(4, g.Count)
        For Each k As Integer In {0, 2}
            Assert.Equal(FormatNumber(95, 2), CType(g(k), App.PendingMapElement).Text)
            Dim p As IPoint = CType(g(k + 1).Geometry, IPoint)
            Assert.Equal(25.0, p.X)
            Assert.Equal(35.0, p.Y)
            Assert.Equal(95.0, p.Z, 6)
        Next
    End Sub

    <Fact>
    Public Sub APolygonSketchedOnTheSurfaceIsDrapedAtTheSampleDistance()
        Dim map As IMap = MapWithPlane()
        Chooser().SelectedItem = "plane"
        App.AppConfig.Settings.SampleDistance = 20
        Dim tool As New FenlaNia.ETS_PolygonOnSurface()
        tool.OnCreate(m_app)
        tool.OnClick()
        Click(tool, 20, 20)
        Click(tool, 60, 20)
        Click(tool, 60, 50)
        tool.OnDblClick()
        Dim ring As IPointCollection = CType(Graphics(map).Single().Geometry, IPointCollection)
        ' The vertices, a station every 20 along the outline (40 + 30 + 50 long), and back to the start.
        Dim expected(,) As Double = {{20, 20}, {40, 20}, {60, 20}, {60, 40}, {60, 50}, {52, 44}, {36, 32}, {20, 20}}
        Assert.Equal(expected.GetLength(0), ring.PointCount)
        For i As Integer = 0 To ring.PointCount - 1
            Assert.Equal(expected(i, 0), ring.Point(i).X, 6)
            Assert.Equal(expected(i, 1), ring.Point(i).Y, 6)
            Assert.Equal(expected(i, 0) + 2 * expected(i, 1), ring.Point(i).Z, 6)
        Next
    End Sub

    <Fact>
    Public Sub WithNoSurfaceChosenThePointToolIsOffAndAClickDrawsNothing()
        Dim map As IMap = MapWithPlane()
        Dim tool As New FenlaNia.ETS_PointOnSurface()
        tool.OnCreate(m_app)
        Assert.False(tool.Enabled)
        Click(tool, 25, 35)
        Assert.Empty(Graphics(map))
    End Sub

End Class
