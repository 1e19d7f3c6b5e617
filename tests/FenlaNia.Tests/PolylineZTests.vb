Imports System.IO
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing


''' <summary>Job group H (polylines and Z values): each GP tool made as the factory makes it, its
''' parameters filled as text, Validate then Execute, on small shapefiles written to a temp folder.</summary>
Public Class PolylineZTests

    ''' <summary>
    ''' Each test instance writes its shapefiles into a folder of its own.
    ''' </summary>
    Private ReadOnly m_dir As String = TestSetup.NewFolder("PolylineZTests_")

    ''' <summary>
    ''' Tests pass output names without an extension, both to the tools and to Read.
    ''' </summary>
    Private Function P(ByVal name As String) As String
        Return Path.Combine(m_dir, name)
    End Function

    ''' <summary>A Z-aware shapefile of the given type; each feature its parts (x, y, z triples)
    ''' and the value of the double field ELEV.</summary>
    Private Function MakeShapefile(ByVal name As String, ByVal t As esriGeometryType, ByVal hasZ As Boolean, ByVal ParamArray feats() As (Elev As Double, Parts As Double()())) As String
        Dim rows As New List(Of Object())
        For Each f In feats
            ' Any type other than polyline gets a multipatch geometry. Point files are therefore
            ' written through TestShapes directly.
            Dim g As PartsGeometry = If(t = esriGeometryType.esriGeometryPolyline, CType(New Polyline, PartsGeometry), New MultiPatch)
            For Each part As Double() In f.Parts
                Dim l As New List(Of IPoint)
                ' Each part is a flat array read three values at a time as x, y, z.
                For i As Integer = 0 To part.Length - 1 Step 3
                    l.Add(New Point With {.X = part(i), .Y = part(i + 1), .Z = part(i + 2)})
                Next
                g.Parts.Add(l)
            Next
            ' The row holds the geometry followed by the ELEV value, matching the one field
            ' declared below.
            rows.Add({g, f.Elev})
        Next
        Return TestShapes.WriteShapefile(m_dir, name, t, hasZ, {("ELEV", esriFieldType.esriFieldTypeDouble)}, rows.ToArray())
    End Function

    Private Function Line(ByVal ParamArray xyz() As Double) As String
        ' One feature of one part with ELEV 0, always written as the shapefile "in".
        Return MakeShapefile("in", esriGeometryType.esriGeometryPolyline, True, (0.0, {xyz}))
    End Function

    ''' <summary>Fills the tool's parameters from text (Nothing leaves one empty), validates and
    ''' executes; the Execute messages.</summary>
    Private Shared Function Run(ByVal tool As IGPFunction, ByRef pars As IArray, ByVal ParamArray values() As String) As IGPMessages
        ' pars is ByRef so the caller can read what Validate put into the parameters, such as the
        ' output's declared shape type.
        pars = tool.ParameterInfo
        For i As Integer = 0 To values.Length - 1
            ' A Nothing entry leaves that parameter unset. An empty string still creates a value
            ' through the DataType.
            If values(i) Is Nothing Then Continue For
            Dim pe As IGPParameterEdit = CType(pars.Element(i), IGPParameterEdit)
            pe.Value = CType(pe, IGPParameter).DataType.CreateValue(values(i))
        Next
        Dim env As New GPEnvironmentManager
        ' Validate runs first because it can update the parameters, but its messages are dropped.
        ' Execute runs whatever Validate reported, so callers see only Execute's messages.
        tool.Validate(pars, True, env)
        Dim msgs As IGPMessages = New GPMessages
        tool.Execute(pars, Nothing, env, msgs)
        Return msgs
    End Function

    Private Shared Function Errors(ByVal msgs As IGPMessages) As String
        Dim s As String = ""
        For i As Integer = 0 To msgs.Count - 1
            ' Each error description is followed by ";". An empty result means no errors.
            If msgs.GetMessage(i).IsError() Then s &= msgs.GetMessage(i).Description & ";"
        Next
        Return s
    End Function

    ''' <summary>The output's features: per feature its parts' vertices and its field values by name.</summary>
    Private Shared Function Read(ByVal path As String) As List(Of (Parts As List(Of List(Of IPoint)), Values As Dictionary(Of String, Object)))
        Dim fc As IFeatureClass = StandInData.OpenFeatureClass(path)
        Assert.NotNull(fc)
        Dim result As New List(Of (Parts As List(Of List(Of IPoint)), Values As Dictionary(Of String, Object)))
        Dim cur As IFeatureCursor = fc.Search(Nothing, False)
        Dim f As IFeature = cur.NextFeature()
        Do While f IsNot Nothing
            ' Field names are matched without regard to case, so tests can ask for "ELEV" however
            ' the output spells it.
            Dim d As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            For i As Integer = 0 To fc.Fields.FieldCount - 1
                d(fc.Fields.Field(i).Name) = f.Value(i)
            Next
            Dim pt As IPoint = TryCast(f.Shape, IPoint)
            ' A point feature becomes one part holding one point, so Parts(0) and Zs work the same
            ' for every geometry type.
            result.Add((If(pt IsNot Nothing, New List(Of List(Of IPoint)) From {New List(Of IPoint) From {pt}}, CType(f.Shape, PartsGeometry).Parts), d))
            f = cur.NextFeature()
        Loop
        Return result
    End Function

    Private Shared Function Zs(ByVal part As List(Of IPoint)) As Double()
        Return part.Select(Function(q) q.Z).ToArray()
    End Function

    <Fact>
    Public Sub OffsetZsRaisesEveryVertex()
        Dim pars As IArray = Nothing
        ' The line's Zs of 10, 20 and -3 plus 2.5 give 12.5, 22.5 and -0.5.
        Dim msgs = Run(New FenlaNia.ETS_GPOffsetZs, pars, Line(0, 0, 10, 10, 0, 20, 20, 5, -3), P("up"), "2.5")
        Assert.Equal("", Errors(msgs))
        Dim out = Read(P("up"))
        Assert.Equal({12.5, 22.5, -0.5}, Zs(out(0).Parts(0)))
        ' The ELEV attribute is carried over unchanged.
        Assert.Equal(0.0, CDbl(out(0).Values("ELEV")))
    End Sub

    <Fact>
    Public Sub MultiplyZsScalesEveryVertexAndDeclaresTheInputsShapeType()
        Dim pars As IArray = Nothing
        ' The output named as the tool's point-file choice passes Validate's name check.
        Dim msgs = Run(New FenlaNia.ETS_GPMultiplyZs, pars, Line(0, 0, 100, 10, 0, -10), P("Output point file"), "0.3048")
        Assert.Equal("", Errors(msgs))
        ' After Validate, the output parameter holds a feature class value whose ShapeType follows
        ' the input's polyline type.
        Dim outValue As IDEFeatureClass = CType(CType(pars.Element(1), IGPParameter).Value, IDEFeatureClass)
        Assert.Equal(esriGeometryType.esriGeometryPolyline, outValue.ShapeType)
        Dim z = Zs(Read(P("Output point file"))(0).Parts(0))
        ' 100 × 0.3048 = 30.48 and -10 × 0.3048 = -3.048.
        Assert.Equal(30.48, z(0), 9)
        Assert.Equal(-3.048, z(1), 9)
        ' A point layer, the tool's own kind of input, passes Validate and is declared as points.
        Dim pts As String = TestShapes.WriteShapefile(m_dir, "pts", esriGeometryType.esriGeometryPoint, True, {}, New Object() {New Point With {.X = 5, .Y = 5, .Z = 50}})
        ' The point output goes into a new subfolder, so it does not meet the file of the same
        ' name left by the first run.
        Dim outPts As String = Path.Combine(Directory.CreateDirectory(P("pts")).FullName, "Output point file")
        Dim tool As IGPFunction = New FenlaNia.ETS_GPMultiplyZs
        pars = FillParameters(tool, {pts, outPts, "0.3048"})
        Assert.Equal("", Errors(tool.Validate(pars, True, New GPEnvironmentManager)))
        Assert.Equal(esriGeometryType.esriGeometryPoint, CType(CType(pars.Element(1), IGPParameter).Value, IDEFeatureClass).ShapeType)
        ' Run rebuilds pars from the tool's ParameterInfo, so the array filled above is replaced.
        Assert.Equal("", Errors(Run(tool, pars, pts, outPts, "0.3048")))
        ' 50 × 0.3048 = 15.24.
        Assert.Equal(15.24, Zs(Read(outPts)(0).Parts(0))(0), 9)
    End Sub

    <Fact>
    Public Sub ZToolsRefuseAnInputWithoutZOrAnExistingOutput()
        ' hasZ False writes a file without Z, even though the triples carry a third value.
        Dim flat As String = MakeShapefile("flat", esriGeometryType.esriGeometryPolyline, False, (0.0, {New Double() {0, 0, 0, 1, 1, 0}}))
        Dim pars As IArray = Nothing
        Dim msgs = Run(New FenlaNia.ETS_GPOffsetZs, pars, flat, P("o1"), "1")
        Assert.Contains("no Z values", Errors(msgs))
        ' The tool stops before writing anything, so no output file exists.
        Assert.False(File.Exists(P("o1.shp")))
        ' An existing output with overwrite off: the tool reports it and stops before the engine.
        Dim src As String = Line(0, 0, 1, 1, 1, 2)
        ' The first run writes o2 with Zs of 1 + 1 and 2 + 1. The second run, offsetting by 5,
        ' must leave those 2 and 3 in place.
        Run(New FenlaNia.ETS_GPOffsetZs, pars, src, P("o2"), "1")
        msgs = Run(New FenlaNia.ETS_GPOffsetZs, pars, src, P("o2"), "5")
        ' The only error is the output path followed by a text from the string table and the
        ' separator.
        Assert.Equal(P("o2") & App.StringTable.sw(29133) & ";", Errors(msgs))
        Assert.Equal({2.0, 3.0}, Zs(Read(P("o2"))(0).Parts(0)))
    End Sub

    <Fact>
    Public Sub CleanSpikesDropsAVertexStandingOutByMoreThanTheDepth()
        ' Zs run 0, 1, 50, 3, 4 along x = 0 to 4. The vertex at x = 2 stands 48 above the line
        ' through its neighbours at 1 and 3.
        Dim src As String = Line(0, 0, 0, 1, 0, 1, 2, 0, 50, 3, 0, 3, 4, 0, 4)
        Dim pars As IArray = Nothing
        Dim msgs = Run(New FenlaNia.ETS_GPCleanPolylineZSpikes, pars, src, P("ObjClass"), "Tolerance", "30", "0.5")
        Assert.Equal("", Errors(msgs))
        Assert.Equal(esriGeometryType.esriGeometryPolyline, CType(CType(pars.Element(1), IGPParameter).Value, IDEFeatureClass).ShapeType)
        ' Only the spike is removed. The other vertices keep their Zs.
        Assert.Equal({0.0, 1.0, 3.0, 4.0}, Zs(Read(P("ObjClass"))(0).Parts(0)))
    End Sub

    <Fact>
    Public Sub CleanSpikesDescriptiveCriterionKeepsSpikesWiderThanTheDistance()
        Dim src As String = Line(0, 0, 0, 1, 0, 1, 2, 0, 50, 3, 0, 3, 4, 0, 4)
        Dim pars As IArray = Nothing
        ' Neighbours 1 away: beyond a limit of 0.5 the spike stays, within 2 it goes.
        Run(New FenlaNia.ETS_GPCleanPolylineZSpikes, pars, src, P("a"), "Descriptive", "30", "0.5")
        ' 5 vertices means the spike was kept, and 4 means it was removed.
        Assert.Equal(5, Read(P("a"))(0).Parts(0).Count)
        Run(New FenlaNia.ETS_GPCleanPolylineZSpikes, pars, src, P("b"), "Descriptive", "30", "2")
        Assert.Equal(4, Read(P("b"))(0).Parts(0).Count)
        ' A depth below the spike's 48 above its neighbours' line but above the others' keeps it too.
        Run(New FenlaNia.ETS_GPCleanPolylineZSpikes, pars, src, P("c"), "Tolerance", "48.5", "")
        Assert.Equal(5, Read(P("c"))(0).Parts(0).Count)
    End Sub

    <Fact>
    Public Sub SplitBySlopeCutsWhereTheClassChangesAndWritesTheSplitVertices()
        ' Slopes 1 %, 10 %, 1 %: with bounds 2 and 8 in percent the classes are 0, 2, 0.
        Dim src As String = Line(0, 0, 0, 100, 0, 1, 200, 0, 11, 300, 0, 12)
        Dim pars As IArray = Nothing
        ' Parameters in order: input, output, LESS (slopes in percent), the cut-points output, the
        ' class bounds 2 and 8, and an empty last value.
        Dim msgs = Run(New FenlaNia.ETS_GPSplitPolylineBySlope, pars, src, P("parts"), "LESS", P("cuts"), "2", "8", "")
        Assert.Equal("", Errors(msgs))
        Assert.Equal(esriGeometryType.esriGeometryPolyline, CType(CType(pars.Element(1), IGPParameter).Value, IDEFeatureClass).ShapeType)
        Dim parts = Read(P("parts"))
        ' Three features, numbered from 1 in SLPSGMNTN. The middle one runs from z 1 to 11.
        Assert.Equal(3, parts.Count)
        Assert.Equal({0, 2, 0}, parts.Select(Function(f) CInt(f.Values("SLPCLSSD"))).ToArray())
        Assert.Equal({1, 2, 3}, parts.Select(Function(f) CInt(f.Values("SLPSGMNTN"))).ToArray())
        Assert.Equal({1.0, 11.0}, Zs(parts(1).Parts(0)))
        Dim cuts = Read(P("cuts"))
        ' The cut vertices lie at x = 100 and 200, where the class changes.
        Assert.Equal({100.0, 200.0}, cuts.Select(Function(c) c.Parts(0)(0).X).ToArray())
        ' In degrees (any choice but LESS) the middle slope, 5.7 degrees, falls in class 1.
        Run(New FenlaNia.ETS_GPSplitPolylineBySlope, pars, src, P("deg"), "MORE", "", "2", "8", "")
        Assert.Equal({0, 1, 0}, Read(P("deg")).Select(Function(f) CInt(f.Values("SLPCLSSD"))).ToArray())
    End Sub

    <Fact>
    Public Sub PolylineZCharsGivesLengthsZRangeAndSlope()
        ' Two segments, each 5 long in plan. The first rises 12, so its 3D length is 13. The
        ' second falls 6, so its 3D length is √61.
        Dim src As String = Line(0, 0, 0, 3, 4, 12, 6, 8, 6)
        Dim pars As IArray = Nothing
        Dim msgs = Run(New FenlaNia.ETS_GPPolylineZChars, pars, src, P("Characteristics"), "2", "3", "")
        Assert.Equal("", Errors(msgs))
        Dim v = Read(P("Characteristics"))(0).Values
        Assert.Equal(3, CInt(v("CNT")))
        Assert.Equal(10.0, CDbl(v("LEN2D")))
        ' The mean Z is (0 + 12 + 6) / 3 = 6, and MINMAX is the range 12 - 0.
        Assert.Equal(13.0 + Math.Round(Math.Sqrt(61), 3), CDbl(v("LEN3D")), 9)
        Assert.Equal({0.0, 12.0, 6.0, 12.0}, {CDbl(v("MINZ")), CDbl(v("MAXZ")), CDbl(v("MEANZ")), CDbl(v("MINMAX"))})
        ' Overall slope: 6 up over 10 = 30.96 degrees; the steepest segment 12 over 5 = 67.38.
        Assert.Equal(30.96, CDbl(v("SLOPE")))
        Assert.Equal(67.38, CDbl(v("MAXSLOPE")))
    End Sub

    <Fact>
    Public Sub PolylineZCharsLeavesVerticesAtOrBelowTheThresholdOut()
        ' The middle vertex's Z equals the threshold, so it is excluded. That gives a minimum of
        ' 5, a maximum of 7 and a mean of (5 + 7) / 2 = 6.
        Dim src As String = Line(0, 0, 5, 10, 0, -9999, 20, 0, 7)
        Dim pars As IArray = Nothing
        Run(New FenlaNia.ETS_GPPolylineZChars, pars, src, P("MaxZ"), "", "", "-9999")
        Dim v = Read(P("MaxZ"))(0).Values
        Assert.Equal({5.0, 7.0, 6.0}, {CDbl(v("MINZ")), CDbl(v("MAXZ")), CDbl(v("MEANZ"))})
        ' The 3D length comes out as the plan length, 20.
        Assert.Equal(20.0, CDbl(v("LEN3D")))
    End Sub

    <Fact>
    Public Sub CleanContourGapsJoinsPiecesOfOneHeightWithinTheTolerance()
        ' Two pieces at height 100 with a 0.5 gap between x = 10 and 10.5. The third piece is at
        ' 110, so it is never joined to them.
        Dim src As String = MakeShapefile("contours", esriGeometryType.esriGeometryPolyline, True,
                                          (100.0, {New Double() {0, 0, 100, 10, 0, 100}}),
                                          (100.0, {New Double() {10.5, 0, 100, 20, 0, 100}}),
                                          (110.0, {New Double() {11, 0, 110, 30, 0, 110}}))
        Dim pars As IArray = Nothing
        ' Parameters: input, output, tolerance 1, and ELEV as the height field.
        Dim msgs = Run(New FenlaNia.ETS_GPCleanContourGaps, pars, src, P("POINTS"), "1", "ELEV")
        Assert.Equal("", Errors(msgs))
        Dim out = Read(P("POINTS"))
        Assert.Equal(2, out.Count)
        Dim joined = out.Single(Function(f) CDbl(f.Values("ELEV")) = 100)
        ' The joined feature keeps the vertices of both pieces in order along x.
        Assert.Equal({0.0, 10.0, 10.5, 20.0}, joined.Parts(0).Select(Function(q) q.X).ToArray())
        ' A gap wider than the tolerance stays open.
        Run(New FenlaNia.ETS_GPCleanContourGaps, pars, src, P("NODES"), "0.4", "ELEV")
        ' 0.4 is less than the 0.5 gap, so all three features remain.
        Assert.Equal(3, Read(P("NODES")).Count)
    End Sub

    <Fact>
    Public Sub MultipatchToPolygonGivesTheFootprintWithZ()
        ' A U-shaped roof face (a 3 x 7 notch cut from the top of a 9 x 10 square) rising with X.
        Dim src As String = MakeShapefile("roof", esriGeometryType.esriGeometryMultiPatch, True,
                                          (1.0, {New Double() {0, 0, 0, 0, 10, 0, 3, 10, 3, 3, 3, 3, 6, 3, 6, 6, 10, 6, 9, 10, 9, 9, 0, 9}}))
        Dim pars As IArray = Nothing
        Dim msgs = Run(New FenlaNia.ETS_GPMultipatchToPolygon, pars, src, P("foot"))
        Assert.Equal("", Errors(msgs))
        ' Validate, past the input's unpacking, reaches the output name, which it compares with hidden ids
        ' (a stop README names); Execute above ran all the same.
        Assert.Contains(App.StringTable.sw(30458), Errors(New FenlaNia.ETS_GPMultipatchToPolygon().Validate(pars, True, New GPEnvironmentManager)))
        Dim out = Read(P("foot"))
        Assert.Single(out)
        Dim ring = out(0).Parts(0)
        ' The area is 9 × 10 - 3 × 7 = 69. Abs is taken because the sign follows the ring's
        ' direction.
        Assert.Equal(69.0, Math.Abs(CType(StandInData.OpenFeatureClass(P("foot")).GetFeature(0).Shape, IArea).Area))
        ' 8 corners plus the closing vertex make 9 points.
        Assert.Equal(9, ring.Count)
        Assert.All(ring, Sub(q) Assert.Equal(q.X, q.Z))
        Assert.Equal(1.0, CDbl(out(0).Values("ELEV")))
    End Sub

    ' ---- Dialogs: opened as the launcher opens them, with the layers in the map; the output
    ' ---- location set as its chooser sets it, then Finish; the result window is closed.

    Private Const Inst As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic

    Private Shared Sub SetOutput(ByVal form As Object, ByVal field As String, ByVal path As String)
        ' Builds the details record that the dialog's output chooser would store, with replacement
        ' of an existing class turned off.
        Dim d As New FenlaNia.ETHelperFunctions.FCdetails With {.fullName = path, .baseName = IO.Path.GetFileNameWithoutExtension(path),
                                                                 .locationPath = IO.Path.GetDirectoryName(path), .classReplace = False}
        ' The field is set by reflection because it need not be public; Inst includes NonPublic
        ' members.
        form.GetType().GetField(field, Inst).SetValue(form, d)
    End Sub

    <Fact>
    Public Sub OffsetDialogListsZLayersAndAddsTheShiftedLayer()
        Dim map = MapWith(Line(0, 0, 10, 10, 0, 20))
        ' The launcher's "Offset Zs" key.
        Using f As Form = Dialog("frmMultiplyOffsetZs", App.StringTable.sw(109602))
            Dim lay As ComboBox = CType(Member(f, "cmbLay"), ComboBox)
            ' Only the one Z-aware line layer, "in", is offered.
            Assert.Equal({"in"}, lay.Items.Cast(Of String).ToArray())
            ' Finish is off until a layer, an output and a number are given.
            Dim finish As Button = CType(Member(f, "Wizard1"), NorlaTro.Wizard).cmdFinish
            Assert.False(finish.Enabled)
            lay.SelectedIndex = 0
            SetOutput(f, "m_ClassDetails", P("down.shp"))
            CType(Member(f, "txtResult"), TextBox).Text = P("down.shp")
            CType(Member(f, "OffsetTextBox"), TextBox).Text = "-4"
            ' Finish turns on once the layer, the output and the offset are all set.
            Assert.True(finish.Enabled)
            FinishDialog(f, "Wizard1_FinishClick")
        End Using
        ' 10 - 4 = 6 and 20 - 4 = 16.
        Assert.Equal({6.0, 16.0}, Zs(Read(P("down.shp"))(0).Parts(0)))
        ' The shifted layer is added to the map beside the input.
        Assert.Equal(2, map.LayerCount)
    End Sub

    <Fact>
    Public Sub CleanSpikesDialogSetsSteepSpikesToNoData()
        Dim map = MapWith(Line(0, 0, 0, 10, 0, 1, 20, 0, 90, 30, 0, 3, 40, 0, 4))
        Using f As Form = Dialog("frmCleanSpikes")
            CType(Member(f, "cmbLay"), ComboBox).SelectedIndex = 0
            ' 45 degrees: the vertex at 20 rises 89 over 10 and falls 87 over 10; its neighbours do not.
            CType(Member(f, "_txtTol2"), TextBox).Text = "45"
            ' With the percent option cleared, the tolerance of 45 is read as degrees.
            CType(Member(f, "_opPercent"), RadioButton).Checked = False
            CType(Member(f, "_txtNodata2"), TextBox).Text = "-9999"
            SetOutput(f, "OutFC", P("clean.shp"))
            FinishDialog(f, "Wizard1_FinishClick")
        End Using
        ' The spike's Z is replaced with the no-data value rather than the vertex being removed,
        ' so all 5 vertices remain.
        Assert.Equal({0.0, 1.0, -9999.0, 3.0, 4.0}, Zs(Read(P("clean.shp"))(0).Parts(0)))
        Assert.Equal(2, map.LayerCount)
    End Sub

    <Fact>
    Public Sub SlopeDialogSplitsByTheTwoClassBoundsAndAddsBothLayers()
        Dim map = MapWith(Line(0, 0, 0, 100, 0, 1, 200, 0, 11, 300, 0, 12))
        Using f As Form = Dialog("frmETS_PolylineZSlope")
            CType(Member(f, "cmbLay"), ComboBox).SelectedIndex = 0
            CType(Member(f, "LinearTextBox"), TextBox).Text = "2"
            CType(Member(f, "AngleTextBox"), TextBox).Text = "8"
            CType(Member(f, "NoDataTextBox"), TextBox).Text = "-9999"
            CType(Member(f, "PercentRadio"), RadioButton).Checked = True
            ' Checking this box also asks for the split-vertices output. That is why pFCV is set
            ' and the map ends with three layers.
            CType(Member(f, "VCheckBox"), CheckBox).Checked = True
            SetOutput(f, "pFCResultShape", P("slopes.shp"))
            SetOutput(f, "pFCV", P("vertices.shp"))
            FinishDialog(f, "frmETS_PolylineZSlope_FinishButtonClick")
        End Using
        Assert.Equal({0, 2, 0}, Read(P("slopes.shp")).Select(Function(x) CInt(x.Values("SLPCLSSD"))).ToArray())
        ' One vertex is written at each class change, at x = 100 and 200.
        Assert.Equal(2, Read(P("vertices.shp")).Count)
        Assert.Equal(3, map.LayerCount)
    End Sub

    <Fact>
    Public Sub ZCharsDialogWritesANewLayerWithTheCharacteristics()
        ' One segment 5 long in plan, rising 12, so its 3D length is 13.
        Dim map = MapWith(Line(0, 0, 0, 3, 4, 12))
        Using f As Form = Dialog("frmZCharsWizard")
            CType(Member(f, "cmbLay"), ComboBox).SelectedIndex = 0
            CType(Member(f, "LinearValueBox"), TextBox).Text = "1"
            CType(Member(f, "AngleValueBox"), TextBox).Text = "1"
            CType(Member(f, "NewShapeOption"), RadioButton).Checked = True
            SetOutput(f, "wizFC", P("chars.shp"))
            FinishDialog(f, "Wizard1_FinishClick")
        End Using
        Dim v = Read(P("chars.shp"))(0).Values
        ' atan(12 / 5) is about 67.38 degrees, shown here as 67.4.
        Assert.Equal({5.0, 13.0, 67.4}, {CDbl(v("LEN2D")), CDbl(v("LEN3D")), CDbl(v("SLOPE"))})
        Assert.Equal(2, map.LayerCount)
    End Sub

    <Fact>
    Public Sub CleanContoursDialogJoinsByTheChosenHeightField()
        Dim src As String = MakeShapefile("contours", esriGeometryType.esriGeometryPolyline, True,
                                          (100.0, {New Double() {0, 0, 100, 10, 0, 100}}),
                                          (100.0, {New Double() {10.5, 0, 100, 20, 0, 100}}))
        Dim map = MapWith(src)
        Using f As Form = Dialog("frmCleanContoursWizard")
            CType(Member(f, "cmbLay"), ComboBox).SelectedIndex = 0
            Dim fields As ComboBox = CType(Member(f, "FieldList"), ComboBox)
            ' The height field is picked by its name's index in the list, not by its position.
            fields.SelectedIndex = fields.Items.IndexOf("ELEV")
            CType(Member(f, "ToleranceTextBox"), TextBox).Text = "1"
            SetOutput(f, "m_Fc", P("joined.shp"))
            FinishDialog(f, "eWizOutF2btL_FinishClick")
        End Using
        ' The two pieces are joined into one feature holding all four vertices.
        Assert.Equal(4, Read(P("joined.shp")).Single().Parts(0).Count)
        Assert.Equal(2, map.LayerCount)
    End Sub

End Class
