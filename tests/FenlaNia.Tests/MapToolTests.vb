Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.SystemUI


''' <summary>The map tools, each driven through its own handlers as ArcMap drives it, on surfaces the
''' test writes: a grid and a TIN of the plane z = x + 2y.</summary>
Public Class MapToolTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance for each Fact, so each test gets its own folder, which Dispose
    ''' removes.
    ''' </summary>
    Private ReadOnly m_dir As String = TestSetup.NewFolder("map_")
    Private m_app As MxApplication

    Public Sub New()
        ' ProfileName holds the surface chosen in the toolbar combo. Clearing it here keeps one
        ' test's choice from enabling the surface tools in the next test.
        App.WindowInterop.ProfileName = String.Empty
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A failed delete is ignored, so a file still held open does not fail the test after its
        ' asserts have passed.
        Try
            IO.Directory.Delete(m_dir, True)
        Catch
        End Try
    End Sub

    Private Function Grid(ByVal name As String) As ILayer
        ' Writes an ASCII grid of 10 by 10 cells of size 10, with its lower-left corner at the
        ' origin, so it covers 0 to 100 in both x and y.
        Dim sb As New Text.StringBuilder("ncols 10" & vbLf & "nrows 10" & vbLf & "xllcorner 0" & vbLf & "yllcorner 0" & vbLf & "cellsize 10" & vbLf & "NODATA_value -9999" & vbLf)
        For r As Integer = 0 To 9
            ' Rows are written top first, so row r has its cell centres at y = 95 - 10r, and
            ' column c has its centres at x = 5 + 10c. Each value is x + 2y at the centre; for row
            ' 0, column 0 that is 5 + 190 = 195.0. The invariant culture keeps the decimal point a
            ' period.
            Dim y As Double = 95 - r * 10
            sb.AppendLine(String.Join(" ", Enumerable.Range(0, 10).Select(Function(c) (5 + c * 10 + 2 * y).ToString("0.0", Globalization.CultureInfo.InvariantCulture))))
        Next
        Dim path As String = IO.Path.Combine(m_dir, name & ".asc")
        IO.File.WriteAllText(path, sb.ToString())
        Dim l As ILayer = ESRI.ArcGIS.Geodatabase.StandInData.OpenLayer(path)
        l.Name = name
        Return l
    End Function

    ''' <summary>A map with the grid "plane" and the TIN "tin" (TestSetup.MapWithPlane).</summary>
    Private Function MapWithPlane() As IMap
        Dim map As IMap = TestSetup.MapWithPlane(m_dir)
        ' The application object is read after the map is built, so the tools created with m_app
        ' work on the same document as the map.
        m_app = CType(FenlaNia.ETHelperFunctions.m_App, MxApplication)
        Return map
    End Function

    ''' <summary>The surface chooser on the toolbar, hooked to the application; its combo box.</summary>
    Private Function Chooser() As ComboBox
        Dim combo As New FenlaNia.ETS_SurfaceLayerCombo()
        combo.OnCreate(m_app)
        ' The combo's window handle is turned back into its WinForms ComboBox, so tests can read
        ' its items and set SelectedItem as a user would.
        Return CType(Control.FromHandle(New IntPtr(CType(combo, IToolControl).hWnd)), ComboBox)
    End Function

    Private Shared Sub Click(ByVal tool As ITool, ByVal x As Integer, ByVal y As Integer)
        ' The move before the press tells the tool where the pointer is. Button 1 is then pressed
        ' and released at the same spot with no shift keys, so there is no drag.
        tool.OnMouseMove(0, 0, x, y)
        tool.OnMouseDown(1, 0, x, y)
        tool.OnMouseUp(1, 0, x, y)
    End Sub

    Private Shared Function Graphics(ByVal map As IMap) As List(Of IElement)
        Dim l As New List(Of IElement)
        Dim gc As IGraphicsContainer = CType(map, IGraphicsContainer)
        ' Reset rewinds the container so Next starts at the first element. Next returns Nothing
        ' after the last one, which ends the loop.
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
        ' The items are sorted before comparing because the combo's own order is not asserted.
        Assert.Equal({"plane", "tin"}, box.Items.Cast(Of Object).Select(Function(o) o.ToString()).OrderBy(Function(s) s).ToArray())
        box.SelectedItem = "tin"
        ' Choosing an item stores its name in ProfileName, which the surface tools read to decide
        ' whether they are enabled.
        Assert.Equal("tin", App.WindowInterop.ProfileName)
        ' A surface added to the map is offered at once; a deleted one is gone.
        Dim dem As ILayer = Grid("dem")
        map.AddLayer(dem)
        Assert.Contains("dem", box.Items.Cast(Of Object).Select(Function(o) o.ToString()))
        map.DeleteLayer(dem)
        Assert.DoesNotContain("dem", box.Items.Cast(Of Object).Select(Function(o) o.ToString()))
        Assert.Equal("tin", box.Text)
        ' A surface renamed in the table of contents is offered under its new name.
        CType(map, ESRI.ArcGIS.Carto.Map).RenameLayer(map.Layer(0), "tin2")
        Assert.Equal({"plane", "tin2"}, box.Items.Cast(Of Object).Select(Function(o) o.ToString()).OrderBy(Function(s) s).ToArray())
    End Sub

    <Fact>
    Public Sub APointClickedOnTheSurfaceIsLabelledWithItsHeight()
        Dim map As IMap = MapWithPlane()
        ' The same click is made on each surface in turn. A new point tool is created after each
        ' choice.
        For Each surface As String In {"plane", "tin"}
            Chooser().SelectedItem = surface
            Dim tool As New FenlaNia.ETS_PointOnSurface()
            tool.OnCreate(m_app)
            Assert.True(tool.Enabled)
            tool.OnClick()
            ' (25, 35) is a cell centre of the grid (column 2, row 6), so both surfaces give
            ' exactly 25 + 2 × 35 = 95 there.
            Click(tool, 25, 35)
        Next
        ' Per click a text (the height, at the click) and a symbol (the point with that Z).
        Dim g As List(Of IElement) = Graphics(map)
        ' Two clicks with two elements each: the text sits at an even index and its symbol right
        ' after it.
        Assert.Equal(4, g.Count)
        For Each k As Integer In {0, 2}
            ' FormatNumber uses the current culture's separators, as the label written by the tool
            ' does, so the test holds in any locale.
            Assert.Equal(FormatNumber(95, 2), CType(g(k), ITextElement).Text)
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
        ' With a spacing of 20 map units, stations are inserted every 20 along the outline.
        App.AppConfig.Settings.SampleDistance = 20
        Dim tool As New FenlaNia.ETS_PolygonOnSurface()
        tool.OnCreate(m_app)
        tool.OnClick()
        ' Three clicks give a triangle, and the double-click closes it.
        Click(tool, 20, 20)
        Click(tool, 60, 20)
        Click(tool, 60, 50)
        tool.OnDblClick()
        Dim ring As IPointCollection = CType(Graphics(map).Single().Geometry, IPointCollection)
        ' The vertices, a station every 20 along the outline (40 + 30 + 50 long), and back to the
        ' start, turned clockwise as an exterior ring runs.
        Dim expected(,) As Double = {{20, 20}, {36, 32}, {52, 44}, {60, 50}, {60, 40}, {60, 20}, {40, 20}, {20, 20}}
        ' Stations are measured along the whole outline. 20 and 40 fall on the 50-long diagonal.
        ' 60 lies 10 down the vertical edge, at (60, 40), and 100 lies 20 along the base, at (40,
        ' 20). Each Z is x + 2y; at (36, 32) that is 36 + 64 = 100.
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
        ' No surface has been chosen in this test, so the tool reports itself disabled, and a
        ' click sent anyway adds no graphic.
        Assert.False(tool.Enabled)
        Click(tool, 25, 35)
        Assert.Empty(Graphics(map))
    End Sub


    ''' <summary>Presses at (x1, y1), drags to (x2, y2) and releases, as the host does.</summary>
    Private Sub Drag(ByVal tool As ITool, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        Dim display As ESRI.ArcGIS.Display.ScreenDisplay = CType(CType(m_app.Document, IMxDocument).ActiveView.ScreenDisplay, ESRI.ArcGIS.Display.ScreenDisplay)
        ' The press point and then the release point are queued on the display before the mouse
        ' events are sent. Clear removes any points left unread so they cannot reach a later tool.
        For Each xy As Integer() In {New Integer() {x1, y1}, New Integer() {x2, y2}}
            Dim p As IPoint = New ESRI.ArcGIS.Geometry.Point
            p.PutCoords(xy(0), xy(1))
            display.PointerTrack.Enqueue(p)
        Next
        tool.OnMouseMove(0, 0, x1, y1)
        tool.OnMouseDown(1, 0, x1, y1)
        ' A move with button 1 held between press and release is what makes this a drag rather
        ' than the plain Click above.
        tool.OnMouseMove(1, 0, x2, y2)
        tool.OnMouseUp(1, 0, x2, y2)
        display.PointerTrack.Clear()
    End Sub

    Private Shared Sub AssertOpenFor(ByVal mode As String, ByVal ParamArray xy() As Double)
        Dim f As FenlaNia.frmETS_Profile = App.WindowInterop.ProfileForm
        Assert.NotNull(f)
        Assert.True(f.Visible)
        Assert.Equal(mode, f.DisplayType)
        Assert.NotEmpty(f.cControl.ColProfiles)
        Dim pc As IPointCollection = CType(f.pPolyline, IPointCollection)
        ' xy holds x, y pairs, so half its length is the vertex count. Exact equality is used
        ' because the vertices come straight from the integer click positions.
        Assert.Equal(xy.Length \ 2, pc.PointCount)
        For i As Integer = 0 To pc.PointCount - 1
            Assert.Equal(xy(2 * i), pc.Point(i).X)
            Assert.Equal(xy(2 * i + 1), pc.Point(i).Y)
        Next
    End Sub

    ''' <summary>Disposes the window without closing it: closing asks whether to save the profiles.</summary>
    Private Shared Sub CloseProfile()
        ' Resets the shared profile state, including the stored start and end points. Each test
        ' then starts with no window open and no observer or target left from before.
        If App.WindowInterop.ProfileForm IsNot Nothing Then App.WindowInterop.ProfileForm.Dispose()
        App.WindowInterop.ProfileForm = Nothing
        App.WindowInterop.StartPoint = Nothing
        App.WindowInterop.EndPoint = Nothing
    End Sub

    <Fact>
    Public Sub ASightLineDrawnOnTheSurfaceOpensTheProfileWindowForIt()
        Dim map As IMap = MapWithPlane()
        ' Clearing first means a window left by another test cannot satisfy AssertOpenFor.
        CloseProfile()
        Chooser().SelectedItem = "plane"
        Dim tool As New FenlaNia.ETS_DrawVisLine()
        tool.OnCreate(m_app)
        Assert.True(tool.Enabled)
        tool.OnClick()
        Drag(tool, 10, 10, 70, 50)
        AssertOpenFor(App.StringTable.sw(42539), 10, 10, 70, 50)
        ' Its two observers and the visible and hidden stretches are on the map; a new observer 1
        ' redraws the line from there.
        Assert.Equal({"ProfObserver1", "ProfObserver2", App.StringTable.sw(95694)}, Graphics(map).Select(Function(g) CType(g, IElementProperties).Name).ToArray())
        Dim observer As New FenlaNia.ETS_DrawVisObserver()
        observer.OnCreate(m_app)
        Assert.True(observer.Enabled)
        observer.OnClick()
        Click(observer, 20, 80)
        ' The new observer at (20, 80) replaces the start of the line, and the end at (70, 50) is
        ' kept.
        AssertOpenFor(App.StringTable.sw(42539), 20, 80, 70, 50)
        CloseProfile()
    End Sub

    <Fact>
    Public Sub AnObserverAndATargetOpenTheProfileOfTheRayBetweenThem()
        MapWithPlane()
        CloseProfile()
        Chooser().SelectedItem = "tin"
        Dim observer As New FenlaNia.ETS_DrawVisObserver()
        observer.OnCreate(m_app)
        observer.OnClick()
        Click(observer, 30, 30)
        ' Without a target only the observer is set.
        Assert.Null(App.WindowInterop.ProfileForm)
        Dim target As New FenlaNia.ETS_DrawVisTarget()
        target.OnCreate(m_app)
        Assert.True(target.Enabled)
        target.OnClick()
        Click(target, 80, 40)
        ' The profile runs from the observer clicked on the TIN at (30, 30) to the target at (80,
        ' 40).
        AssertOpenFor(App.StringTable.sw(42539), 30, 30, 80, 40)
        CloseProfile()
    End Sub

    <Fact>
    Public Sub ACrossSectionLineOpensItsProfileAndAClickOffTheSurfaceIsRefused()
        MapWithPlane()
        CloseProfile()
        Chooser().SelectedItem = "plane"
        Dim tool As New FenlaNia.ETS_DrawCrossSecLine()
        tool.OnCreate(m_app)
        Assert.True(tool.Enabled)
        tool.OnClick()
        ' A click without a drag tracks no line.
        Click(tool, 5, 5)
        Assert.Null(App.WindowInterop.ProfileForm)
        Drag(tool, 5, 50, 95, 50)
        AssertOpenFor(App.StringTable.sw(43445), 5, 50, 95, 50)
        ' A second line is profiled over every surface of the open window.
        Drag(tool, 5, 20, 55, 20)
        AssertOpenFor(App.StringTable.sw(43445), 5, 20, 55, 20)
        ' Both profiles end at stationing 50, the 55 - 5 length of the second line, so neither
        ' keeps the 90 of the first line.
        Assert.Equal({50.0, 50.0}, App.WindowInterop.ProfileForm.cControl.ColProfiles.Cast(Of FenlaNia.ZalsaZo.Profile).Select(Function(p) p.MaxStationing).ToArray())
        CloseProfile()
        ' The observer needs the surface under the click: outside the grid nothing is set.
        Assert.Equal(-1000000000.0, App.SurfaceLayerHelpers.ET_Get_XY_Resolution("plane", New ESRI.ArcGIS.Geometry.Point With {.X = 150, .Y = 50}))
        Assert.Equal(10.0, App.SurfaceLayerHelpers.ET_Get_XY_Resolution("plane", New ESRI.ArcGIS.Geometry.Point With {.X = 50, .Y = 50}))
    End Sub

    <Fact>
    Public Sub AClickedGraphicsOutlineIsProfiledAndGraphicsAreSelectedGroupedAndDeletedByName()
        Dim map As IMap = MapWithPlane()
        CloseProfile()
        Chooser().SelectedItem = "plane"
        ' A spacing of 1000 exceeds the 120-long outline, so no stations are inserted. The
        ' profiled outline below therefore holds only the corners and the closing point.
        App.AppConfig.Settings.SampleDistance = 1000
        Dim poly As New FenlaNia.ETS_PolygonOnSurface()
        poly.OnCreate(m_app)
        poly.OnClick()
        Click(poly, 20, 20)
        Click(poly, 60, 20)
        Click(poly, 60, 50)
        poly.OnDblClick()
        Dim pt As New FenlaNia.ETS_PointOnSurface()
        pt.OnCreate(m_app)
        pt.OnClick()
        Click(pt, 80, 80)
        ' The profile of the polygon graphic clicked on its edge: its outline.
        Dim tool As New FenlaNia.ETS_ProfileGraphic()
        tool.OnCreate(m_app)
        Assert.True(tool.Enabled)
        tool.OnClick()
        ' (40, 21) lies one unit above the polygon's base edge from (20, 20) to (60, 20), well
        ' away from the point graphics at (80, 80).
        Click(tool, 40, 21)
        AssertOpenFor("Profile Graphic", 20, 20, 60, 50, 60, 20, 20, 20)
        ' Once the profile window is open, the tool reports itself disabled.
        Assert.False(tool.Enabled)
        CloseProfile()
        ' The selection dialog selects the point's two graphics by name, groups them, deletes the group.
        Dim cmd As New FenlaNia.ETS_SelectGraphics()
        cmd.OnCreate(m_app)
        cmd.OnClick()
        ' The command opens the dialog as a form, and Single asserts that exactly one is open.
        Dim dlg As App.ElementSelectionForm = Application.OpenForms.OfType(Of App.ElementSelectionForm)().Single()
        Dim names As String() = dlg.NamesComboBox.Items.Cast(Of Object).Select(Function(o) o.ToString()).ToArray()
        ' All, the polygon, the point's text and symbol, the sight stretches drawn with the profile.
        Assert.Equal(5, names.Length)
        dlg.NamesComboBox.SelectedItem = App.StringTable.ET_StrRes(45465)
        dlg.SelectButton.PerformClick()
        Assert.Equal("1", dlg.SelectedLabel.Text)
        dlg.NamesComboBox.SelectedItem = App.StringTable.ET_StrRes(45498)
        ' Index 1 of HowComboBox makes the second selection add to the first, which raises the
        ' count from 1 to 2.
        dlg.HowComboBox.SelectedIndex = 1
        dlg.SelectButton.PerformClick()
        Assert.Equal("2", dlg.SelectedLabel.Text)
        ' The two become one group graphic in their place; the deleted originals leave the selection.
        dlg.GroupElementsButton.PerformClick()
        Assert.Equal("0", dlg.SelectedLabel.Text)
        ' Three graphics remain: the polygon, the new unnamed group of two, and the graphic that
        ' the next selection finds by name and deletes.
        Assert.Equal(3, Graphics(map).Count)
        Assert.Equal(2, Graphics(map).OfType(Of IGroupElement)().Single(Function(g) CType(g, IElementProperties).Name = "").ElementCount)
        dlg.NamesComboBox.SelectedItem = App.StringTable.sw(95694)
        dlg.HowComboBox.SelectedIndex = 0
        dlg.SelectButton.PerformClick()
        Assert.Equal("1", dlg.SelectedLabel.Text)
        dlg.DeleteButton.PerformClick()
        Assert.Equal("0", dlg.SelectedLabel.Text)
        Assert.Equal({"Polygon", "Group"}, Graphics(map).Select(Function(g) CType(g, IElementProperties).Type).ToArray())
        dlg.Close()
    End Sub


    ''' <summary>A shapefile of one polyline (no Z) through the given x, y pairs, with an ID field.</summary>
    Private Function LineShapefile(ByVal name As String, ByVal ParamArray xy() As Double) As String
        ' The ParamArray holds x, y pairs, so n is the vertex count.
        Dim n As Integer = xy.Length \ 2
        Dim xs = Enumerable.Range(0, n).Select(Function(i) xy(2 * i)), ys = Enumerable.Range(0, n).Select(Function(i) xy(2 * i + 1))
        ' The bounding box in shapefile order: xmin, ymin, xmax, ymax.
        Dim box() As Double = {xs.Min(), ys.Min(), xs.Max(), ys.Max()}
        Dim rec As New IO.MemoryStream
        Dim w As New IO.BinaryWriter(rec)
        ' The record content, written little-endian by BinaryWriter: shape type 3 (PolyLine), the
        ' box, one part, n points, the part's start index 0, then the coordinates.
        w.Write(3) : Array.ForEach(box, Sub(v) w.Write(v)) : w.Write(1) : w.Write(n) : w.Write(0)
        Array.ForEach(xy, Sub(v) w.Write(v))
        Dim content() As Byte = rec.ToArray()
        ' The file code, the lengths and the record header are big-endian in a shapefile, so these
        ' integers are written byte-reversed. All lengths count 16-bit words, which is why
        ' content.Length is halved.
        Dim big As Func(Of Integer, Byte()) = Function(v) BitConverter.GetBytes(v).Reverse().ToArray()
        Dim header As Func(Of Integer, Byte()) =
            Function(words)
                Dim h As New IO.MemoryStream
                Dim hw As New IO.BinaryWriter(h)
                ' The 100-byte (50-word) header: file code 9994, 20 unused bytes, file length,
                ' version 1000, shape type 3, the box, and 32 zero bytes for the Z and M ranges.
                hw.Write(big(9994)) : hw.Write(New Byte(19) {}) : hw.Write(big(words)) : hw.Write(1000) : hw.Write(3)
                Array.ForEach(box, Sub(v) hw.Write(v)) : hw.Write(New Byte(31) {})
                Return h.ToArray()
            End Function
        Dim basePath As String = IO.Path.Combine(m_dir, name)
        ' The .shp length is the 50 header words, plus 4 words of record header (record number 1
        ' and content length), plus the content words.
        IO.File.WriteAllBytes(basePath & ".shp", header(50 + 4 + content.Length \ 2).Concat(big(1)).Concat(big(content.Length \ 2)).Concat(content).ToArray())
        ' The .shx file has the 50-word header plus one 4-word index entry, which makes 54 words.
        ' The entry holds offset 50, since the record starts just after the header, and the
        ' content length.
        IO.File.WriteAllBytes(basePath & ".shx", header(54).Concat(big(50)).Concat(big(content.Length \ 2)).ToArray())
        Dim dbf As New IO.MemoryStream
        Dim d As New IO.BinaryWriter(dbf)
        ' The dBASE header: version 3, then one record. The header is 65 bytes long, 32 plus one
        ' 32-byte field descriptor plus the terminator. Each record is 11 bytes long: the deletion
        ' flag plus the 10-character field.
        d.Write(New Byte() {3, 126, 1, 1}) : d.Write(1) : d.Write(CShort(65)) : d.Write(CShort(11)) : d.Write(New Byte(19) {})
        ' The field descriptor: the name padded to 11 bytes, type N, 4 reserved bytes, length 10
        ' with 0 decimals, and 14 reserved bytes.
        d.Write(Text.Encoding.ASCII.GetBytes("ID".PadRight(11, ChrW(0)))) : d.Write(CByte(AscW("N"c))) : d.Write(New Byte(3) {}) : d.Write(New Byte() {10, 0}) : d.Write(New Byte(13) {})
        ' 13 ends the field descriptors. The record that follows is a blank (not deleted) plus 1
        ' right-aligned in 10 characters, and 26 marks the end of the file.
        d.Write(CByte(13)) : d.Write(Text.Encoding.ASCII.GetBytes(" " & "1".PadLeft(10))) : d.Write(CByte(26))
        IO.File.WriteAllBytes(basePath & ".dbf", dbf.ToArray())
        Return basePath & ".shp"
    End Function

    <Fact>
    Public Sub AClickedFeatureOfTheChosenLineLayerIsProfiledAndAClickBesideItIsNot()
        Dim map As IMap = MapWithPlane()
        CloseProfile()
        Dim roads As ILayer = ESRI.ArcGIS.Geodatabase.StandInData.OpenLayer(LineShapefile("roads", 10, 10, 35, 10, 60, 10))
        roads.Name = "roads"
        map.AddLayer(roads)
        Chooser().SelectedItem = "roads"
        Dim tool As New FenlaNia.ETS_ProfileFeature()
        tool.OnCreate(m_app)
        Assert.True(tool.Enabled)
        tool.OnClick()
        ' (30, 30) lies 20 from the line along y = 10, so no feature is hit and no window opens.
        Click(tool, 30, 30)
        Assert.Null(App.WindowInterop.ProfileForm)
        ' (30, 12) lies 2 from the line, and the profile then covers the whole feature with all
        ' three vertices.
        Click(tool, 30, 12)
        AssertOpenFor(App.StringTable.sw(43445), 10, 10, 35, 10, 60, 10)
        CloseProfile()
    End Sub

    ''' <summary>On an ET TIN (a PolygonZ layer, one triangle a polygon) a click inside a triangle
    ''' profiles that triangle's outline, not its neighbour's of the same envelope.</summary>
    <Fact>
    Public Sub AClickInsideATriangleOfAPolygonZLayerProfilesThatTriangle()
        Dim map As IMap = MapWithPlane()
        CloseProfile()
        Dim rows As New List(Of Object())
        ' Two triangles that share the diagonal from (10, 10) to (60, 60) and so have the same
        ' envelope. Only the second triangle has the vertex (10, 60).
        For Each xy As Double() In {New Double() {10, 10, 60, 10, 60, 60}, New Double() {10, 10, 60, 60, 10, 60}}
            Dim pg As New Polygon
            pg.Parts.Add(Enumerable.Range(0, 3).Select(Function(i) CType(New Point With {.X = xy(2 * i), .Y = xy(2 * i + 1), .Z = 1}, IPoint)).ToList())
            rows.Add({pg})
        Next
        map.AddLayer(ESRI.ArcGIS.Geodatabase.StandInData.OpenLayer(TestShapes.WriteShapefile(m_dir, "ettin", esriGeometryType.esriGeometryPolygon, True, {}, rows.ToArray())))
        Chooser().SelectedItem = "ettin"
        Dim tool As New FenlaNia.ETS_ProfileFeature()
        tool.OnCreate(m_app)
        tool.OnClick()
        ' (20, 50) has y > x, so it lies inside the second triangle. The assert below looks for
        ' that triangle's own vertex (10, 60).
        Click(tool, 20, 50)
        Dim pc As IPointCollection = CType(App.WindowInterop.ProfileForm.pPolyline, IPointCollection)
        Assert.Contains(Enumerable.Range(0, pc.PointCount), Function(i) pc.Point(i).X = 10 AndAlso pc.Point(i).Y = 60)
        CloseProfile()
    End Sub

    <Fact>
    Public Sub ThePolylineToolGivesWayToTheNextTool()
        MapWithPlane()
        Dim tool As New FenlaNia.ETS_PolylineOnSurface()
        tool.OnCreate(m_app)
        tool.OnClick()
        ' Deactivate returning True lets the host switch to another tool while this one is active.
        Assert.True(tool.Deactivate())
    End Sub

End Class
