Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports FenlaNia.ZalsaZo
Imports System.Windows.Forms


''' <summary>
''' Each test builds its own map over the plane z = x + 2y, then checks profile heights against x +
''' 2y. Tests set shared App settings such as SampleDistance themselves, so no test depends on
''' another's leftovers.
''' </summary>
Public Class ProfileTests
    Implements IDisposable

    ''' <summary>
    ''' Each instance gets a fresh folder with this prefix for its map data and output files, and
    ''' Dispose removes it.
    ''' </summary>
    Private ReadOnly m_dir As String = TestSetup.NewFolder("prof_")

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Any exception from the delete is swallowed, so a file still held open leaves the folder
        ' behind instead of failing the test.
        Try
            IO.Directory.Delete(m_dir, True)
        Catch
        End Try
    End Sub

    ''' <summary>The map over the plane z = x + 2y (TestSetup.MapWithPlane) in this class's folder.</summary>
    Private Function MapWithPlane() As IMap
        Return TestSetup.MapWithPlane(m_dir)
    End Function

    ''' <summary>
    ''' Reads the arguments as x, y pairs: Line(20, 30, 80, 30) is one 60-long segment along y = 30.
    ''' </summary>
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
        ' Every surface under the line gets its own entry, keyed by layer name; here both the
        ' raster and the TIN qualify.
        Dim col As Collection = App.SurfaceLayerHelpers.calculateColProfile(Line(20, 30, 80, 30))
        Assert.Equal(2, col.Count)
        For Each name As String In {"plane", "tin"}
            Dim p As Profile = CType(col(name), Profile)
            ' Stations 0, 10, ... 60 along y = 30: z = x + 60.
            Assert.Equal(7, p.pointList.Count)
            For Each pp As profPoint In p.pointList
                ' Station s lies at (20 + s, 30), so z = 20 + s + 60; at station 30 that is 110.
                Assert.Equal(20 + pp.Station + 60, pp.Height, 3)
            Next
            ' The plane rises along the line, so the minimum is at station 0 (80) and the maximum
            ' at station 60 (140).
            Assert.Equal(80.0, p.MinHeight, 3)
            Assert.Equal(140.0, p.MaxHeight, 3)
            Assert.Equal(60.0, p.MaxStationing, 3)
        Next
    End Sub

    <Fact>
    Public Sub ALineOffEverySurfaceGivesNoProfileAndAPartlyCoveredOneMarksTheGap()
        MapWithPlane()
        App.AppConfig.Settings.SampleDistance = 10
        ' A line that touches no surface yields Nothing, not an empty collection.
        Assert.Null(App.SurfaceLayerHelpers.calculateColProfile(Line(200, 200, 300, 200)))
        Dim p As Profile = App.SurfaceLayerHelpers.ET_updateChartVC("plane", Line(80, 50, 120, 50))
        ' The last station, at x = 120, falls off the grid and carries the -1e9 no-data marker.
        Assert.Equal(-1000000000.0F, p.pointList.Last().Height)
        ' The minimum is 80 + 2 * 50 = 180 at the first station, so the marker is left out of
        ' MinHeight.
        Assert.Equal(180.0, p.MinHeight, 3)
    End Sub

    ''' <summary>The profile window opened as the map tools open it, over the plane.</summary>
    Private Function OpenWindow(ByVal line As IPolyline) As FenlaNia.frmETS_Profile
        MapWithPlane()
        App.AppConfig.Settings.SampleDistance = 10
        Dim f As New FenlaNia.frmETS_Profile(line, App.StringTable.GetString(43445))
        ' Registering the window here lets the helpers and dialogs find it.
        App.WindowInterop.ProfileForm = f
        Return f
    End Function

    <Fact>
    Public Sub WindowOpensWithAProfileOfEverySurfaceUnderTheLine()
        Using f As FenlaNia.frmETS_Profile = OpenWindow(Line(20, 30, 80, 30))
            Assert.Equal(2, f.cControl.ColProfiles.Count)
            Assert.Equal(2, f.cControl.colNames.Count)
            Dim p As Profile = CType(f.cControl.ColProfiles("tin"), Profile)
            ' Station 30 of the TIN profile lies at (50, 30): 50 + 60 = 110.
            Assert.Equal(110.0F, p.pointList(3).Height, 3)
        End Using
    End Sub

    <Fact>
    Public Sub StatisticsGiveTheLowestAndHighestHeight()
        Using f As FenlaNia.frmETS_Profile = OpenWindow(Line(20, 30, 80, 30)), st As New FenlaNia.frmETS_Stats(f)
            st.SurfaceComboBox.Items.Add("plane")
            ' Selecting a surface is what fills the grid, so the rows are read only after this
            ' line.
            st.SurfaceComboBox.SelectedIndex = 0
            ' The grid's placeholder new row is skipped so the dictionary holds only real
            ' header/value pairs.
            Dim rows = st.StatsGrid.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).ToDictionary(Function(r) CStr(r.Cells("colHeader").Value), Function(r) CStr(r.Cells("colValue").Value))
            Assert.Equal(80.0.ToString(App.ET_NumFormat), rows(App.ET_STF_MINZ_TXT))
            Assert.Equal(140.0.ToString(App.ET_NumFormat), rows(App.ET_STF_MAXZ_TXT))
        End Using
    End Sub

    <Fact>
    Public Sub ProfileDataListsTheChosenSurfacesHeightAtEachStation()
        Using f As FenlaNia.frmETS_Profile = OpenWindow(Line(20, 30, 80, 30)), d As New FenlaNia.frmETS_SaveData(f)
            d.pPolyline = Line(20, 30.25, 80, 30.25)
            d.SurfaceComboBox.Items.Add("plane")
            ' Index 1 is the added "plane", so the combo already holds one entry before this.
            d.SurfaceComboBox.SelectedIndex = 1
            ' The fourth station, 30 along the line, lies at (50, 30.25); its height 110 is the window's, at (50, 30).
            Assert.Equal(110.0, CDbl(d.SurfaceGrid.Rows(3).Cells("plane").Value), 3)
            ' Exported under a decimal-comma culture, each number stays one field.
            Dim csv As String = IO.Path.Combine(m_dir, "data.csv")
            Dim culture = Threading.Thread.CurrentThread.CurrentCulture
            ' German culture writes decimals with a comma, which would split "30.25" into two CSV
            ' fields unless the writer formats numbers invariantly.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            Try
                Using w As New IO.StreamWriter(csv)
                    ' writeDataInCSV is non-public, so it is reached by reflection and handed the
                    ' open writer.
                    d.GetType().GetMethod("writeDataInCSV", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(d, {w})
                End Using
            Finally
                ' Restoring the culture in Finally keeps a failed assertion from changing the
                ' culture for later tests on this thread.
                Threading.Thread.CurrentThread.CurrentCulture = culture
            End Try
            Assert.Equal("50,30.25,30,110", IO.File.ReadAllLines(csv)(4))
        End Using
    End Sub

    <Fact>
    Public Sub CsvExportWritesOneRowPerPointWithSingleSeparators()
        Using f As FenlaNia.frmETS_Profile = OpenWindow(Line(20, 30, 80, 30))
            Dim csv As String = IO.Path.Combine(m_dir, "all.csv")
            Assert.True(App.SurfaceLayerHelpers.ET_SaveAllProfilesToCSV(csv, App.StringTable.GetString(43445), f.cControl))
            Dim lines() As String = IO.File.ReadAllLines(csv)
            ' One header, plus seven stations for each of the two surfaces.
            Assert.Equal(1 + 14, lines.Length)
            Assert.Contains("plane," & gETPointType & ",30,110,,", lines)
            ' A run of six commas would mean doubled separators in some row.
            Assert.DoesNotContain(",,,,,,", String.Join(vbLf, lines))
        End Using
    End Sub

    <Fact>
    Public Sub SavedProjectReopensWithItsLayersAndSymbology()
        Using f As FenlaNia.frmETS_Profile = OpenWindow(Line(20, 30, 80, 30))
            Dim prj As String = IO.Path.Combine(m_dir, "p.edt")
            ' Changing the width before saving shows that the reopened symbology comes from the
            ' file, not from defaults.
            CType(f.cControl.ColSymbology("tin"), profileSymbology).line.width = 7
            Assert.True(App.LayerFieldNames.lf(prj, App.StringTable.GetString(43445), f.cControl))
            Dim c As New chartControl
            ' The project is read back into a fresh chartControl, along the window's polyline.
            Assert.True(App.LayerFieldNames.lh(prj, c, f.pPolyline))
            Assert.Equal({"plane", "tin"}, c.colNames.Select(Function(l) l.pName).OrderBy(Function(n) n).ToArray)
            Assert.Equal(7.0F, CType(c.ColSymbology("tin"), profileSymbology).line.width)
            Assert.Equal(7, CType(c.ColProfiles("plane"), Profile).pointList.Count)
            Dim layers As Collection = Nothing
            Dim typ As String = Nothing, msg As String = Nothing
            ' The layer collection, type and message come back through the ByRef arguments.
            Assert.True(App.LayerFieldNames.ET_loadObjectDefinitions(prj, layers, typ, msg))
            Assert.Equal(App.StringTable.GetString(43445), typ)
            Assert.Equal(FenlaNia.ETG.STAT_IMPORTED_OK, CType(layers(1), importDef).pStatus)
        End Using
    End Sub

    <Fact>
    Public Sub TheSightLineTurnsAboutItsObserverByTheRotationAngle()
        MapWithPlane()
        App.AppConfig.Settings.SampleDistance = 10
        ' The original angle is kept and put back at the end of the test.
        Dim angle As Double = App.AppConfig.Settings.VisRotationAngle
        App.AppConfig.Settings.VisRotationAngle = 90
        Dim chooser As New FenlaNia.ETS_SurfaceLayerCombo()
        chooser.OnCreate(FenlaNia.ETHelperFunctions.m_App)
        ' Control.FromHandle recovers the WinForms ComboBox behind the tool control's window
        ' handle, so the surface can be chosen as a user would.
        CType(Control.FromHandle(New IntPtr(CType(chooser, ESRI.ArcGIS.SystemUI.IToolControl).hWnd)), ComboBox).SelectedItem = "plane"
        App.SurfaceLayerHelpers.newVisibilityProfile(Line(20, 30, 80, 30), App.StringTable.sw(42539))
        ' newVisibilityProfile opens the window itself and stores it in ProfileForm.
        Using f As FenlaNia.frmETS_Profile = App.WindowInterop.ProfileForm
            f.RotateForwardButton.PerformClick()
            ' A quarter turn about (20, 30) points the line north, where z = 20 + 2y.
            Assert.Equal(20.0, f.pPolyline.ToPoint.X, 3)
            ' A 90° turn of (80, 30) about (20, 30) gives (20, 90), where z = 20 + 180 = 200.
            Assert.Equal(90.0, f.pPolyline.ToPoint.Y, 3)
            Assert.Equal(200.0F, CType(f.cControl.ColProfiles("plane"), Profile).pointList.Last().Height, 3)
            f.RotateBackwardButton.PerformClick()
            ' Turning back by the same angle restores the original end point.
            Assert.Equal(80.0, f.pPolyline.ToPoint.X, 3)
        End Using
        App.AppConfig.Settings.VisRotationAngle = angle
        ' Clearing the static reference stops later tests from reaching this disposed window.
        App.WindowInterop.ProfileForm = Nothing
    End Sub

    <Fact>
    Public Sub CrossSectionsStepAlongTheLineAndStopAtItsEnds()
        Using f As FenlaNia.frmETS_Profile = OpenWindow(Line(20, 30, 80, 30))
            ' As the cross-section dialog leaves them: sections 20 long, 25 apart, from the start.
            App.WindowInterop.CurrentPolyline = f.pPolyline
            App.WindowInterop.MeasuredLength = 20
            App.WindowInterop.SegmentLength = 25
            App.WindowInterop.RunningTotal = 0
            f.bAnimation = True
            ' With bAnimation set, this button steps to the next section: at 0 + 25, the section
            ' lies at x = 45.
            f.ClearSelectionButton.PerformClick()
            ' The section at x = 45 runs from y = 40 down to y = 20: z = 45 + 2y.
            Dim p As Profile = CType(f.cControl.ColProfiles("plane"), Profile)
            Assert.Equal({125.0F, 85.0F}, {p.pointList.First().Height, p.pointList.Last().Height})
            f.ClearSelectionButton.PerformClick()
            f.ClearSelectionButton.PerformClick()
            ' The steps go 25, 50, then stop at the line's length of 60 instead of 75, and the
            ' button is disabled at the end.
            Assert.Equal(60.0, App.WindowInterop.RunningTotal)
            Assert.False(f.ClearSelectionButton.Enabled)
            f.CollapseButton.PerformClick()
            ' Collapse steps back 25, from 60 to 35; that section's top end, at (55, 40), gives 55
            ' + 80 = 135 on the TIN.
            Assert.Equal(35.0, App.WindowInterop.RunningTotal)
            Assert.Equal(135.0F, CType(f.cControl.ColProfiles("tin"), Profile).pointList.First().Height, 3)
        End Using
    End Sub

End Class
