Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

''' <summary>The Esri TIN jobs through their GP tools, on TIN folders written here: a
''' plane rising 1 in x (slope 45 degrees, facing west) and a pyramid 5 high over a 10 x 10 square.
''' The tools write the shared log file, so these run apart from the other classes.</summary>
<Collection("EsriTin")>
Public Class EsriTinTests

    ''' <summary>
    ''' Each call makes a new folder under the temp directory, named from a GUID in "N" form (32 hex
    ''' digits, no dashes), so no two tests share output paths. Nothing here deletes the folder
    ''' afterwards.
    ''' </summary>
    Private Shared Function Folder() As String
        Dim d As String = IO.Path.Combine(IO.Path.GetTempPath(), "esritin_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(d)
        Return d
    End Function

    ''' <summary>
    ''' Each node is an {x, y, z} triple. TinFolder.Write writes them as a folder named "tin" inside
    ''' dir, and the returned path is what the tools take as their TIN input.
    ''' </summary>
    Private Shared Function Tin(ByVal dir As String, ByVal ParamArray nodes()() As Double) As String
        Dim p As String = IO.Path.Combine(dir, "tin")
        TinFolder.Write(p, nodes)
        Return p
    End Function

    ''' <summary>
    ''' The four corners of a 10 x 10 square with z equal to x: z climbs 10 over 10 units eastward,
    ''' so slope is atan(1) = 45 degrees and the face looks west (aspect 270). The tests expect two
    ''' triangles, each of 2D area 50.
    ''' </summary>
    Private Shared Function Plane(ByVal dir As String) As String
        Return Tin(dir, {0, 0, 0}, {10, 0, 10}, {0, 10, 0}, {10, 10, 10})
    End Function

    ''' <summary>
    ''' Four base corners at z 0 and an apex at (5,5,5) make four triangles, 12 edge uses and 8
    ''' distinct edges. A level cut at height h is a square of side 10(1 - h/5); for example, h 2.5
    ''' gives side 5.
    ''' </summary>
    Private Shared Function Pyramid(ByVal dir As String) As String
        Return Tin(dir, {0, 0, 0}, {10, 0, 0}, {0, 10, 0}, {10, 10, 0}, {5, 5, 5})
    End Function

    ''' <summary>Fills the tool's parameters from texts (Nothing leaves one as it is), then
    ''' Validate and Execute as the framework calls them; returns Execute's messages.</summary>
    Private Shared Function Run(ByVal tool As IGPFunction, ByVal ParamArray texts() As String) As IGPMessages
        ' The texts are matched to the parameter array by position: texts(i) fills parameter i,
        ' and any parameter past texts.Length keeps its default.
        Dim pars As IArray = tool.ParameterInfo
        For i As Integer = 0 To texts.Length - 1
            ' A Nothing entry lets a caller set a later parameter without touching an earlier one,
            ' as the hard-edge call does with the fourth.
            If texts(i) Is Nothing Then Continue For
            Dim p As IGPParameterEdit = CType(pars.Element(i), IGPParameterEdit)
            ' Each parameter's own data type parses its text, so paths, numbers and booleans are
            ' all passed here as strings.
            p.Value = p.DataType.CreateValue(texts(i))
        Next
        Dim env As New GPEnvironmentManager
        ' Validate gets the same array and environment before Execute, as in the framework. Its
        ' returned messages are dropped, so only what Execute reports reaches the caller.
        tool.Validate(pars, True, env)
        Dim msgs As New GPMessages
        ' Nothing is passed as the track-cancel argument, and Execute writes its messages into
        ' msgs.
        tool.Execute(pars, Nothing, env, msgs)
        Return msgs
    End Function

    ''' <summary>
    ''' Keeps only messages flagged as errors and joins their descriptions with " | ". An empty
    ''' result therefore means no error, which is how every test below tells success from failure.
    ''' </summary>
    Private Shared Function Errors(ByVal m As IGPMessages) As String
        Dim s As New List(Of String)
        For i As Integer = 0 To m.Count - 1
            If m.GetMessage(i).IsError() Then s.Add(m.GetMessage(i).Description)
        Next
        Return String.Join(" | ", s)
    End Function

    ''' <summary>
    ''' Asserts that the output opened, then walks a non-recycling cursor until NextFeature returns
    ''' Nothing. Each feature in the list is a separate object that later reads can still use.
    ''' </summary>
    Private Shared Function FeaturesAt(ByVal path As String) As List(Of IFeature)
        Dim fc As IFeatureClass = StandInData.OpenFeatureClass(path)
        Assert.NotNull(fc)
        Dim result As New List(Of IFeature)
        Dim cur As IFeatureCursor = fc.Search(Nothing, False)
        Dim f As IFeature = cur.NextFeature()
        While f IsNot Nothing
            result.Add(f)
            f = cur.NextFeature()
        End While
        Return result
    End Function

    ''' <summary>
    ''' The field is found by name, so the test's field names must match the output columns exactly.
    ''' </summary>
    Private Shared Function Num(ByVal f As IFeature, ByVal field As String) As Double
        Return CDbl(f.Value(f.Fields.FindField(field)))
    End Function

    <Fact>
    Public Sub SlopeOfAPlaneIs45DegreesInTheDefaultBreakOf45()
        Dim d As String = Folder()
        Dim out As String = IO.Path.Combine(d, "slope.shp")
        ' Takes the TIN, the output path, the method "Horn", and an empty fourth text that leaves
        ' class breaks to the tool's own setting, which the class check below relies on.
        Dim m = Run(New FenlaNia.ETS_GPSlopeFromEsriTIN, Plane(d), out, "Horn", "")
        Assert.Equal("", Errors(m))
        Dim rows = FeaturesAt(out)
        ' One feature per triangle of the plane.
        Assert.Equal(2, rows.Count)
        For Each f In rows
            Assert.Equal(45, Num(f, "ET_Slope"), 6)
            ' Default degree breaks 0.5, 1.5, 3, 6, 12, 25, 45, 90: 45 falls in the seventh class.
            Assert.Equal(6, Num(f, "ET_Class"))
        Next
        ' A TIN picked by its full path, written with backslashes, keeps that path.
        Dim out2 As String = IO.Path.Combine(d, "slope2.shp")
        ' The same TIN path is passed with every '/' turned into '\', and the run must still find
        ' it and write both triangles.
        Assert.Equal("", Errors(Run(New FenlaNia.ETS_GPSlopeFromEsriTIN, IO.Path.Combine(d, "tin").Replace("/", "\"), out2, "Horn", "")))
        Assert.Equal(2, FeaturesAt(out2).Count)
    End Sub

    <Fact>
    Public Sub AspectOfAPlaneRisingEastIsWest()
        Dim d As String = Folder()
        Dim out As String = IO.Path.Combine(d, "aspect.shp")
        ' Only the TIN and output are filled. Because z = x, the surface falls toward the west,
        ' 270 degrees clockwise from north, on both triangles.
        Dim m = Run(New FenlaNia.ETS_GPAspectFromESRITIN, Plane(d), out)
        Assert.Equal("", Errors(m))
        Assert.All(FeaturesAt(out), Sub(f) Assert.Equal(270, Num(f, "ET_Aspect"), 6))
    End Sub

    <Fact>
    Public Sub EdgesNodesAndPeaksOfThePyramid()
        Dim d As String = Folder()
        Dim t As String = Pyramid(d)
        Dim edges As String = IO.Path.Combine(d, "edges.shp")
        Dim every As String = IO.Path.Combine(d, "every.shp")
        Assert.Equal("", Errors(Run(New FenlaNia.ETS_GPEdgesEsriTIN, t, every)))
        ' Four triangles times three edges gives 12, with each of the 4 ridges counted twice.
        Assert.Equal(12, FeaturesAt(every).Count)       ' flag off: each triangle's three edges
        ' "true" writes each edge once: 12 uses minus the 4 repeated ridges leaves 8.
        Assert.Equal("", Errors(Run(New FenlaNia.ETS_GPEdgesEsriTIN, t, edges, "true")))
        Dim e = FeaturesAt(edges)
        ' Four sides on the boundary (one triangle each), four ridges to the top (two each).
        Assert.Equal(8, e.Count)
        ' ET_Tris holds the number of triangles meeting at an edge. With 8 edges in total and 4 of
        ' them at 1, the 4 ridges carry the remaining count of two each.
        Assert.Equal(4, e.Where(Function(f) Num(f, "ET_Tris") = 1).Count())
        ' A TIN folder holds no breaklines, so it has no hard edges.
        Dim hard As String = IO.Path.Combine(d, "hard.shp")
        ' The third parameter stays at its default, while the fourth names the hard-edge method by
        ' the tool's own constant.
        Assert.Equal("", Errors(Run(New FenlaNia.ETS_GPEdgesEsriTIN, t, hard, Nothing, FenlaNia.ETS_GPEdgesEsriTIN_Names.g_ETS_EdgeMethodHard)))
        Assert.Empty(FeaturesAt(hard))
        Dim nodes As String = IO.Path.Combine(d, "nodes.shp")
        ' The four corners are at 0 and the apex at 5. Sorting makes the check independent of the
        ' order the tool writes nodes in.
        Assert.Equal("", Errors(Run(New FenlaNia.ETS_GPNodesEsriTIN, t, nodes, "true")))
        Assert.Equal({0.0, 0, 0, 0, 5}, FeaturesAt(nodes).Select(Function(f) Num(f, "ET_Z")).OrderBy(Function(z) z).ToArray())
        Dim peaks As String = IO.Path.Combine(d, "peaks.shp")
        Assert.Equal("", Errors(Run(New FenlaNia.ETS_GPPeaksAndSinksEsriTIN, t, peaks)))
        ' Single fails unless exactly one peak or sink is written, and only the apex stands above
        ' all its neighbours.
        Dim p = FeaturesAt(peaks).Single()
        Assert.Equal(1, Num(p, "ET_Type"))
        Assert.Equal(5, Num(p, "ET_Z"))
    End Sub

    <Fact>
    Public Sub ContoursOfThePyramidAreSquaresAtTheirLevel()
        Dim d As String = Folder()
        Dim out As String = IO.Path.Combine(d, "cont.shp")
        ' With interval 1 and base 0.5, the levels are 0.5, 1.5, 2.5, 3.5 and 4.5, the last one
        ' below the apex at 5.
        Assert.Equal("", Errors(Run(New FenlaNia.ETS_GPContoursFromEsriTIN, Pyramid(d), out, "1", "0.5", "false")))
        Dim rows = FeaturesAt(out)
        Assert.Equal({0.5, 1.5, 2.5, 3.5, 4.5}, rows.Select(Function(f) Num(f, "ET_Contour")).OrderBy(Function(z) z).ToArray())
        ' At level 2.5 the section is a square of side 5: length 20, every vertex at Z 2.5.
        Dim c = rows.Single(Function(f) Num(f, "ET_Contour") = 2.5)
        ' Side 10(1 - 2.5/5) = 5, so the perimeter is 4 x 5 = 20.
        Assert.Equal(20, CType(c.Shape, IPolyline).Length, 6)
        Dim pc As IPointCollection = CType(c.Shape, IPointCollection)
        For i As Integer = 0 To pc.PointCount - 1
            ' Checking to 9 decimals confirms the contour's vertices carry their level as Z, not a
            ' value interpolated elsewhere.
            Assert.Equal(2.5, pc.Point(i).Z, 9)
        Next
        ' Validate refuses an interval of zero; a base Z of zero is valid.
        Dim tool As IGPFunction = New FenlaNia.ETS_GPContoursFromEsriTIN
        ' FillParameters sets the values without running the tool, so Validate's own messages can
        ' be read. A base Z of "0" passes, while an interval of "0" must produce exactly this
        ' text.
        Dim pars As IArray = FillParameters(tool, {Pyramid(d), IO.Path.Combine(d, "cont0.shp"), "0", "0", "false"})
        Assert.Equal("Contour Interval Field must be greater than Zero", Errors(tool.Validate(pars, True, New GPEnvironmentManager)))
    End Sub

    ''' <summary>A shapefile of features at the given parts (one ring or one point each).</summary>
    Private Shared Function Shapes(ByVal path As String, ByVal kind As esriGeometryType, ByVal ParamArray parts()() As Double) As String
        ' Each row holds only its geometry, matching the empty attribute list given to
        ' WriteShapefile.
        Dim rows As New List(Of Object())
        For Each xy In parts
            Dim pts As New List(Of IPoint)
            ' Each part is a flat list of x, y pairs read two at a time, so every part needs an
            ' even length.
            For k As Integer = 0 To xy.Length - 1 Step 2
                Dim q As New ESRI.ArcGIS.Geometry.Point
                q.PutCoords(xy(k), xy(k + 1))
                pts.Add(q)
            Next
            ' A point part uses only its first pair, while a polygon part becomes one ring from
            ' all its pairs. The tests close each ring by repeating the first pair.
            If kind = esriGeometryType.esriGeometryPoint Then
                rows.Add({pts(0)})
            Else
                Dim g As New ESRI.ArcGIS.Geometry.Polygon
                g.Parts.Add(pts)
                rows.Add({g})
            End If
        Next
        ' The path is split into directory and file name for WriteShapefile, whose return value is
        ' passed back as the shapefile to feed a tool.
        Return TestShapes.WriteShapefile(IO.Path.GetDirectoryName(path), IO.Path.GetFileName(path), kind, False, {}, rows.ToArray())
    End Function

    <Fact>
    Public Sub VisibilityAcrossThePyramidTopIsHidden()
        Dim d As String = Folder()
        ' The observer stands at (1,5) on the west flank, below and before the apex at (5,5).
        Dim obs = Shapes(IO.Path.Combine(d, "obs.shp"), esriGeometryType.esriGeometryPoint, {1, 5})
        ' One target beyond the top (hidden), one on the near flank (seen).
        Dim tar = Shapes(IO.Path.Combine(d, "tar.shp"), esriGeometryType.esriGeometryPoint, {9, 5}, {4, 5})
        Dim out As String = IO.Path.Combine(d, "vis.shp")
        Assert.Equal("", Errors(Run(New FenlaNia.ETS_GPVisibilityEsriTIN, obs, tar, Pyramid(d), out)))
        Dim rows = FeaturesAt(out)
        ' Target 0 is (9,5), behind the apex. Its rows must be exactly two, one with ET_Visible 0
        ' and one with 1, and its ET_TrgSeen is 0. Target 1, at (4,5) on the observer's flank, is
        ' visible in every row.
        Assert.Equal({0, 1}, rows.Where(Function(f) Num(f, "ET_TrgID") = 0).Select(Function(f) CInt(Num(f, "ET_Visible"))).OrderBy(Function(v) v).ToArray())
        Assert.Equal(0, Num(rows.First(Function(f) Num(f, "ET_TrgID") = 0), "ET_TrgSeen"))
        Assert.All(rows.Where(Function(f) Num(f, "ET_TrgID") = 1), Sub(f) Assert.Equal(1, Num(f, "ET_Visible")))
    End Sub

    <Fact>
    Public Sub PolygonDrapedOnThePlaneAsMultipatch()
        Dim d As String = Folder()
        ' A 6 x 6 square from (2,2) to (8,8), closed by repeating (2,2).
        Dim poly = Shapes(IO.Path.Combine(d, "poly.shp"), esriGeometryType.esriGeometryPolygon, {2, 2, 2, 8, 8, 8, 8, 2, 2, 2})
        Dim out As String = IO.Path.Combine(d, "patch.shp")
        Assert.Equal("", Errors(Run(New FenlaNia.ETS_GPPolygonToMultipatchEsriTIN, poly, Plane(d), out)))
        Dim f = FeaturesAt(out).Single()
        ' The planar area is 36. On a 45-degree face, area grows by 1/cos 45 = sqrt 2, giving
        ' about 50.91. Since z = x, MinZ is 2 at x 2 and MaxZ is 8 at x 8.
        Assert.Equal(36, Num(f, "ET_Area2D"), 6)
        Assert.Equal(36 * Math.Sqrt(2), Num(f, "ET_Area3D"), 6)
        Assert.Equal(2, Num(f, "ET_MinZ"), 6)
        Assert.Equal(8, Num(f, "ET_MaxZ"), 6)
    End Sub

    <Fact>
    Public Sub EsriTinToPolygonZWritesEachTriangleWithItsCharacteristics()
        Dim d As String = Folder()
        Dim out As String = IO.Path.Combine(d, "tri.shp")
        ' Each triangle is half the 10 x 10 square, giving area 50, on the 45-degree plane.
        Assert.Equal("", Errors(Run(New FenlaNia.ETS_GPEsriTINToPolygonZ, Plane(d), out, "315", "45")))
        Dim rows = FeaturesAt(out)
        Assert.Equal(2, rows.Count)
        Assert.All(rows, Sub(f)
                             Assert.Equal(45, Num(f, "ET_Slope"), 6)
                             Assert.Equal(50, Num(f, "ET_Area2D"), 6)
                         End Sub)
    End Sub
    <Fact>
    Public Sub ToolsComparingTheTinTypeToHiddenTextStopThere()
        ' VolumeOf, VolumeOfPolygons, CutFill, FeaturesTo3D and Polygon3dChars compare the input's
        ' data type name to StringTable markers, which no outside name equals: they stop with an
        ' input error and write nothing. So does EsriTINToRaster, at its output name.
        Dim d As String = Folder()
        Dim t As String = Plane(d)
        Dim poly = Shapes(IO.Path.Combine(d, "poly.shp"), esriGeometryType.esriGeometryPolygon, {2, 2, 2, 8, 8, 8, 8, 2, 2, 2})
        Dim report As String = IO.Path.Combine(d, "vol.txt")
        ' The failure check is twofold: the error text must be non-empty, and no report file may
        ' exist.
        Assert.NotEqual("", Errors(Run(New FenlaNia.ETS_GPVolumeOfEsriTIN, t, report, "0")))
        Assert.False(IO.File.Exists(report))
        ' Casting the first element makes IGPFunction the array's element type, so the other tools
        ' are converted to it too.
        For Each tool As IGPFunction In {CType(New FenlaNia.ETS_GPVolumeOfPolygonsEsriTIN, IGPFunction), New FenlaNia.ETS_GPCutFillEsriTIN, New FenlaNia.ETS_GPPolygon3dCharsEsriTIN, New FenlaNia.ETS_GPFeaturesTo3DEsriTIN}
            ' Using tool.Name gives each tool its own output file, so one tool's output cannot
            ' hide another's.
            Dim out As String = IO.Path.Combine(d, tool.Name & ".shp")
            Dim m = Run(tool, poly, t, out)
            Assert.NotEqual("", Errors(m))
            Assert.False(IO.File.Exists(out), tool.Name)
        Next
        ' EsriTINToRaster splits its output path at a hidden separator (ETG_IsValidRasterName).
        Dim ras As String = IO.Path.Combine(d, "ras.asc")
        ' The error text must begin with the string-table entry at that index.
        Assert.StartsWith(App.StringTable.sw(86510), Errors(Run(New FenlaNia.ETS_GPEsriTINToRaster, t, ras, "2")))
        Assert.False(IO.File.Exists(ras))
    End Sub

    <Fact>
    Public Sub EsriTinToPolygonZDialogAddsTheTrianglesToTheMap()
        Dim d As String = Folder()
        ' A new application whose focus map gets the plane TIN as its only layer.
        Dim app As New ESRI.ArcGIS.ArcMapUI.MxApplication
        Dim map As ESRI.ArcGIS.Carto.IMap = CType(app.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap
        map.AddLayer(StandInData.OpenLayer(Plane(d)))
        ' The shared m_App is set before the dialog is constructed, and the dialog's layer list is
        ' read straight away.
        FenlaNia.ETHelperFunctions.m_App = app
        Dim out As String = IO.Path.Combine(d, "tri.shp")
        Using f As New FenlaNia.frmESRITINToPolygonZWizard
            Dim lay As ComboBox = CType(Member(f, "cmbLay"), ComboBox)
            Assert.Equal({"tin"}, lay.Items.Cast(Of String)().ToArray())
            lay.SelectedIndex = 0
            Dim fcOut As FenlaNia.ETHelperFunctions.FCdetails = CType(Member(f, "fcOut"), FenlaNia.ETHelperFunctions.FCdetails)
            fcOut.fullName = out
            ' The changed copy is written back into the private field with SetValue, so the form
            ' sees the new fullName even if FCdetails is a value type.
            f.GetType().GetField("fcOut", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(f, fcOut)
            CType(Member(f, "SlopeCheckBox"), CheckBox).Checked = True
            ' FinishDialog drives the named finish handler of the form.
            FinishDialog(f, "Wizard1_FinishClick")
        End Using
        ' Finishing adds the output as a second layer after the TIN.
        Assert.Equal(2, map.LayerCount)
        Assert.All(FeaturesAt(out), Sub(r) Assert.Equal(45, Num(r, "ET_Slope"), 6))
        ' The raster dialog lists the TIN too (its run stops at the raster name's hidden separator).
        Using f As New FenlaNia.frmETG_EsriTINToRaster
            Assert.Equal({"tin"}, CType(Member(f, "cmbLay"), ComboBox).Items.Cast(Of String)().ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub SlopeDialogTakesAnEsriTinUnderTheLaunchersSlopeKey()
        Dim d As String = Folder()
        Dim mx As New ESRI.ArcGIS.ArcMapUI.MxApplication
        CType(mx.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap.AddLayer(StandInData.OpenLayer(Plane(d)))
        FenlaNia.ETHelperFunctions.m_App = mx
        Dim out As String = IO.Path.Combine(d, "slope.shp")
        ' The form type is found by name in the assembly that holds App.ResultForm, and
        ' throwOnError True makes a wrong name fail here. It is built with one string-table entry
        ' as its constructor argument.
        Using f = CType(Activator.CreateInstance(GetType(App.ResultForm).Assembly.GetType("FenlaNia.frmTINSlopeAspect", True), App.StringTable.sw(33904)), Form)
            ' Show raises the form's Load before its layer list is read.
            f.Show()
            Dim lay As ComboBox = CType(Member(f, "cmbLay"), ComboBox)
            Assert.Equal({"tin"}, lay.Items.Cast(Of String)().ToArray())
            lay.SelectedIndex = 0
            ' Degrees are set and percent cleared, so slopes come back as 45 rather than tan 45 =
            ' 100 percent.
            CType(Member(f, "DegreesOption"), RadioButton).Checked = True
            CType(Member(f, "PercentOption"), RadioButton).Checked = False
            f.GetType().GetField("m_FCDetails", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(f, New FenlaNia.ETHelperFunctions.FCdetails With {
                .fullName = out, .baseName = "slope", .locationPath = d, .classReplace = False})
            FinishDialog(f, "MainWizard_FinishClick")
        End Using
        ' Values are rounded to 6 places because a sequence comparison has no tolerance argument.
        ' The two triangles give two rows.
        Assert.Equal({45.0, 45.0}, FeaturesAt(out).Select(Function(r) Math.Round(Num(r, "ET_Slope"), 6)))
    End Sub
End Class

''' <summary>
''' DisableParallelization makes xUnit run this collection on its own, never beside other
''' collections, which may otherwise run in parallel.
''' </summary>
<CollectionDefinition("EsriTin", DisableParallelization:=True)>
Public Class EsriTinCollection
End Class
