Imports System.IO
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

''' <summary>Rasters from rasters through their GP tools, made as the factory makes
''' them, behind IsLicensed: Validate, then Execute, on small grids and shapefiles in a temp folder;
''' the dialogs opened as the launcher opens them. The dialogs set the program's one application and
''' show message boxes, so this class runs apart from the others (not in parallel).</summary>
<Collection("RastersFromRasters")>
Public Class RastersFromRastersTests

    Private ReadOnly m_dir As String = TestSetup.NewFolder("RastersFromRasters_")

    ''' <summary>An ASCII grid, cell size 10, lower-left corner at the origin.</summary>
    Private Function Grid(ByVal name As String, ByVal rows As String) As String
        Return TestGrids.WriteAsciiGrid(m_dir, name, rows)
    End Function

    ''' <summary>A polygon shapefile holding one rectangle.</summary>
    Private Function Rectangle(ByVal name As String, ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double) As String
        Return TestShapes.WriteShapefile(m_dir, name, esriGeometryType.esriGeometryPolygon, False, {}, New Object() {TestShapes.Rectangle(x0, y0, x1, y1)})
    End Function

    ''' <summary>Fills the tool's parameters (TestSetup.FillParameters), then Validate and (unless
    ''' validateOnly) Execute; the messages of Validate by parameter index and the errors of Execute.</summary>
    Private Shared Function Run(ByVal tool As IGPFunction, ByRef validation As IGPMessages, ByVal validateOnly As Boolean, ByVal ParamArray values() As Object) As List(Of String)
        Dim params As IArray = TestSetup.FillParameters(tool, values)
        Dim env As New GPEnvironmentManager
        validation = tool.Validate(params, True, env)
        Dim res As New List(Of String)
        If validateOnly Then Return res
        Dim ex As IGPMessages = New GPMessages
        tool.Execute(params, Nothing, env, ex)
        For i As Integer = 0 To ex.Count - 1
            Console.Error.WriteLine("MSG " & ex.GetMessage(i).Type.ToString() & " " & ex.GetMessage(i).Description)
            If ex.GetMessage(i).Type = esriGPMessageType.esriGPMessageTypeError Then res.Add(ex.GetMessage(i).Description)
        Next
        Return res
    End Function

    Private Shared Function Run(ByVal tool As IGPFunction, ByVal ParamArray values() As Object) As List(Of String)
        Dim v As IGPMessages = Nothing
        Return Run(tool, v, False, values)
    End Function

    ''' <summary>Each tool of the group, and the raster cut/fill and volume tools (D2), checks its output
    ''' name with RasterFileUtils.ETG_IsValidRasterName, which splits paths at a hidden separator no
    ''' path holds: the run stops there with the invalid-name message and writes nothing (the engine
    ''' gets no output folder).</summary>
    <Theory>
    <InlineData("ConstantRaster")>
    <InlineData("RandomRaster")>
    <InlineData("RasterSlope")>
    <InlineData("RasterAspect")>
    <InlineData("RasterHillshade")>
    <InlineData("SmoothRaster")>
    <InlineData("CleanBoundaries")>
    <InlineData("ClipRasterWithEnvelope")>
    <InlineData("ClipRasterWithPolygons")>
    <InlineData("EraseRasterWithPolygons")>
    <InlineData("ChangeRasterType")>
    <InlineData("RasterCutFill")>
    <InlineData("RasterVolume")>
    Public Sub EachToolStopsAtTheHiddenNameSeparator(ByVal job As String)
        Dim dem As IGPValue = TestSetup.RasterValue(Grid("dem.asc", "5 15 25" & vbLf & "5 15 25" & vbLf & "5 15 25"))
        Dim o As String = Path.Combine(m_dir, "out.asc")
        Dim errs As List(Of String)
        Select Case job
            Case "ConstantRaster" : errs = Run(New FenlaNia.ETS_GPConstantRaster, o, Nothing, "Float", Nothing, "0 0 30 30", "10", "7")
            Case "RandomRaster" : errs = Run(New FenlaNia.ETS_GPRandomRaster, o, Nothing, Nothing, "0 0 30 30", "10", "3", "50")
            Case "RasterSlope" : errs = Run(New FenlaNia.ETS_GPRasterSlope, dem, o, FenlaNia.ET_Main_Slope_Slope_Unit_Degree)
            Case "RasterAspect" : errs = Run(New FenlaNia.ETS_GPRasterAspect, dem, o)
            Case "RasterHillshade" : errs = Run(New FenlaNia.ETS_GPRasterHillshade, dem, o, "315", "45")
            Case "SmoothRaster" : errs = Run(New FenlaNia.ETS_GPSmoothRaster, dem, o)
            Case "CleanBoundaries" : errs = Run(New FenlaNia.ETS_GPCleanBoundaries, dem, o)
            Case "ClipRasterWithEnvelope" : errs = Run(New FenlaNia.ETS_GPClipRasterWithEnvelope, dem, o, Nothing, "0 0 20 20")
            Case "ClipRasterWithPolygons" : errs = Run(New FenlaNia.ETS_GPClipRasterWithPolygons, dem, Rectangle("box", 0, 0, 20, 30), o)
            Case "EraseRasterWithPolygons" : errs = Run(New FenlaNia.ETS_GPEraseRasterWithPolygons, dem, Rectangle("box", 0, 0, 20, 30), o)
            Case "RasterCutFill" : errs = Run(New FenlaNia.ETS_GPRasterCutFill, Rectangle("box", 0, 0, 20, 30), dem, o, "LEVEL")
            Case "RasterVolume" : errs = Run(New FenlaNia.ETS_GPRasterVolume, dem, o, "11", "greater")
            Case Else : errs = Run(New FenlaNia.ETS_GPChangeRasterType, dem, o, "8_BIT_UNSIGNED")
        End Select
        Assert.Contains(App.StringTable.GetString(86510) & o, errs)
        Assert.False(File.Exists(o))
    End Sub

    ''' <summary>Aspect asks for byte, short or int pixels: a whole-number grid passes, a float grid
    ''' is refused with that message.</summary>
    <Fact>
    Public Sub AspectTakesWholeNumberGridsAndRefusesFloats()
        Dim v As IGPMessages = Nothing
        Run(New FenlaNia.ETS_GPRasterAspect, v, True, TestSetup.RasterValue(Grid("i.asc", "1 2" & vbLf & "3 4")))
        Assert.NotEqual(esriGPMessageType.esriGPMessageTypeError, v.GetMessage(0).Type)
        Run(New FenlaNia.ETS_GPRasterAspect, v, True, TestSetup.RasterValue(Grid("f.asc", "1.5 2" & vbLf & "3 4")))
        Assert.Equal(esriGPMessageType.esriGPMessageTypeError, v.GetMessage(0).Type)
        Assert.Contains("must be byte, short or int pixel type", v.GetMessage(0).Description)
    End Sub

    ''' <summary>Clean boundaries asks for floating point: a float grid passes, a whole-number grid
    ''' is refused with that message.</summary>
    <Fact>
    Public Sub CleanBoundariesTakesFloatGridsAndRefusesWholeNumbers()
        Dim v As IGPMessages = Nothing
        Run(New FenlaNia.ETS_GPCleanBoundaries, v, True, TestSetup.RasterValue(Grid("f.asc", "1.5 2" & vbLf & "3 4")))
        Assert.NotEqual(esriGPMessageType.esriGPMessageTypeError, v.GetMessage(0).Type)
        Run(New FenlaNia.ETS_GPCleanBoundaries, v, True, TestSetup.RasterValue(Grid("i.asc", "1 2" & vbLf & "3 4")))
        Assert.Contains("must be floating point", v.GetMessage(0).Description)
        Assert.Equal(esriGPMessageType.esriGPMessageTypeError, v.GetMessage(0).Type)
    End Sub

    ' ---- Dialogs: opened as the launcher opens them (class name and mode key), with the layers in
    ' ---- the map of a stand-in application.

    Private Const Prj As String = "PROJCS[""Test_Grid"",GEOGCS[""GCS_WGS_1984""],PROJECTION[""Transverse_Mercator""],UNIT[""Meter"",1.0]]"
    Private Const Inst As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic

    ''' <summary>The map of a stand-in application holding the layers (each file given a projected .prj).</summary>
    Private Shared Function MapWith(ByVal ParamArray paths() As String) As ESRI.ArcGIS.Carto.IMap
        Dim app As New ESRI.ArcGIS.ArcMapUI.MxApplication()
        Dim map As ESRI.ArcGIS.Carto.IMap = CType(app.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap
        For Each p As String In paths
            File.WriteAllText(Path.ChangeExtension(p, ".prj"), Prj)
            map.AddLayer(StandInData.OpenLayer(p))
        Next
        FenlaNia.ETHelperFunctions.m_App = app
        Return map
    End Function

    Private Shared Function Items(ByVal f As Form, ByVal combo As String) As String()
        Return CType(Member(f, combo), ComboBox).Items.Cast(Of Object).Select(Function(i) CStr(i)).ToArray()
    End Function

    ''' <summary>Runs an action of a dialog; each other window it opens (message box, result window) is
    ''' closed at once. The texts shown in those windows.</summary>
    Private Shared Function Closing(ByVal dialogType As Type, ByVal action As Action) As List(Of String)
        Dim shown As New List(Of String)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each w As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If w.GetType() Is dialogType OrElse Not w.Visible Then Continue For
                                   Dim mb = w.GetType().GetField("msgbox_text", Inst)
                                   shown.Add(If(mb IsNot Nothing, CStr(mb.GetValue(w)), String.Join(" ", w.Controls.Cast(Of Control).Select(Function(c) c.Text))))
                                   w.Close()
                               Next
                           End Sub
        t.Start()
        action()
        t.Stop()
        Return shown
    End Function

    Private Shared Function Dialog(ByVal name As String, ByRef messages As List(Of String), ByVal ParamArray args() As Object) As Form
        Dim ft As Type = GetType(App.ResultForm).Assembly.GetType("FenlaNia." & name, True)
        Dim f As Form = Nothing
        messages = Closing(ft, Sub() f = CType(Activator.CreateInstance(ft, args), Form))
        If Not f.IsDisposed Then Closing(ft, Sub() f.Show())
        Return f
    End Function

    ''' <summary>Calls the dialog's Finish handler; the texts of the windows it opened.</summary>
    Private Shared Function Finish(ByVal form As Form, ByVal handler As String) As List(Of String)
        Return Closing(form.GetType(), Sub() form.GetType().GetMethod(handler, Inst).Invoke(form, Nothing))
    End Function

    ''' <summary>Constant mode: the layer chosen gives the extent and the spatial reference; Finish
    ''' stops at the hidden name separator and writes nothing.</summary>
    <Fact>
    Public Sub ConstantDialogTakesExtentAndReferenceFromTheChosenLayer()
        Dim map = MapWith(Rectangle("box", 0, 0, 20, 30))
        ' A layer in another coordinate system (its .prj's AUTHORITY code) is not listed.
        Dim ft As String = Rectangle("ft", 0, 0, 5, 5)
        File.WriteAllText(Path.ChangeExtension(ft, ".prj"), "PROJCS[""NAD83 / New York Long Island (ftUS)"",GEOGCS[""NAD83""],UNIT[""US survey foot"",0.3048006096012192],AUTHORITY[""EPSG"",""2263""]]")
        map.AddLayer(StandInData.OpenLayer(ft))
        Dim msgs As List(Of String) = Nothing
        Dim o As String = Path.Combine(m_dir, "c.asc")
        Using f As Form = Dialog("frmETG_ConstantRandom", msgs, "GC")
            Assert.Equal({"box"}, Items(f, "cmbLay"))
            CType(Member(f, "cmbLay"), ComboBox).SelectedIndex = 0
            Assert.Equal({"0", "20", "0", "30"}, {"MinXTextBox", "MaxXTextBox", "MinYTextBox", "MaxYTextBox"}.Select(Function(n) CType(Member(f, n), TextBox).Text).ToArray())
            Assert.Equal("Test_Grid", CType(Member(f, "SpatialRefLabel"), Label).Text)
            CType(Member(f, "txtResult"), TextBox).Text = o
            Assert.Contains(App.StringTable.GetString(86510) & o, Finish(f, "Wizard1_FinishClick"))
        End Using
        Assert.False(File.Exists(o))
    End Sub

    ''' <summary>The clip dialogs list the map's polygon layers (the map's raster layer is opened through
    ''' RasterHelpers.ETG_OpenRasterFromLayer, which stops at the hidden separator).</summary>
    <Theory>
    <InlineData("frmETG_ClipRasterEnvelope", Nothing, "cmbLayExtent")>
    <InlineData("frmETG_ClipEraseRaster", "Clip", "cmbLay")>
    Public Sub ClipDialogsListThePolygonLayers(ByVal dialogName As String, ByVal mode As String, ByVal combo As String)
        MapWith(Grid("dem.asc", "1.5 2" & vbLf & "3 4"), Rectangle("box", 0, 0, 10, 20))
        Dim msgs As List(Of String) = Nothing
        Dim f As Form = If(mode Is Nothing, Dialog(dialogName, msgs), Dialog(dialogName, msgs, mode))
        Assert.Equal({"box"}, Items(f, combo))
    End Sub

End Class

<CollectionDefinition("RastersFromRasters", DisableParallelization:=True)>
Public Class RastersFromRastersCollection
End Class
