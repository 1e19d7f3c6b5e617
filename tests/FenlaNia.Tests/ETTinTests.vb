Imports System.IO
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

''' <summary>The ET TIN jobs through their GP tools, behind the licence check: each tool
''' made as the factory makes it, its parameters filled as text, Validate then Execute, on small
''' shapefiles written to a temp folder. An ET TIN is a PolygonZ shapefile, one triangle a polygon.</summary>
Public Class ETTinTests

    ''' <summary>
    ''' xUnit makes a new instance of the class for each test, so this initializer runs once per
    ''' test, and P paths resolve under that instance's own folder.
    ''' </summary>
    Private ReadOnly m_dir As String = TestSetup.NewFolder("ETTinTests_")

    Private Function P(ByVal name As String) As String
        Return Path.Combine(m_dir, name)
    End Function

    ''' <summary>A shapefile of the given geometry type (Z aware) with one double field "H", one
    ''' feature a (parts, H) pair; points given as x,y,z triples.</summary>
    Private Function Shapes(ByVal name As String, ByVal t As esriGeometryType, ByVal ParamArray feats() As (Parts As Double()(), H As Double)) As String
        Dim rows As New List(Of Object())
        For Each f In feats
            ' A polygon type gets a Polygon and any other type a Polyline. For points the
            ' Polyline's parts stay empty and the row takes a point instead.
            Dim g As PartsGeometry = If(t = esriGeometryType.esriGeometryPolygon, CType(New Polygon, PartsGeometry), New Polyline)
            Dim geom As IGeometry = g
            For Each part As Double() In f.Parts
                Dim pts As New List(Of IPoint)
                ' Each part is a flat run of x, y, z triples, so its length must be a multiple of
                ' three, or part(i + 1) and part(i + 2) run past the end. Polygon rings repeat
                ' their first vertex at the end to close.
                For i As Integer = 0 To part.Length - 1 Step 3
                    Dim q As New ESRI.ArcGIS.Geometry.Point : q.PutCoords(part(i), part(i + 1)) : q.Z = part(i + 2) : q.ZAware = True
                    pts.Add(q)
                Next
                ' A point feature takes the first vertex of its part; when there are several
                ' parts, the last part's vertex wins. Other types add each part's vertex list.
                If t = esriGeometryType.esriGeometryPoint Then geom = pts(0) Else g.Parts.Add(pts)
            Next
            If g IsNot Nothing Then g.ZAware = True
            ' Row values follow field order: the shape first, then H.
            rows.Add({geom, f.H})
        Next
        Return TestShapes.WriteShapefile(m_dir, name, t, True, {("H", esriFieldType.esriFieldTypeDouble)}, rows.ToArray())
    End Function

    ''' <summary>The plane z = x / 10 (slope 5.71 degrees, aspect 270) over the square 0..10 as an
    ''' ET TIN of two triangles.</summary>
    Private Function PlaneTin() As String
        ' The rings are (0,0)-(0,10)-(10,10) and (0,0)-(10,10)-(10,0), each closed on (0,0). Every
        ' vertex has z = x / 10, so (10,10) has 1. They share the diagonal (0,0)-(10,10), which
        ' gives 5 distinct edges, or 6 when edges are counted per triangle.
        Return Shapes("plane", esriGeometryType.esriGeometryPolygon,
                      ({New Double() {0, 0, 0, 0, 10, 0, 10, 10, 1, 0, 0, 0}}, 0),
                      ({New Double() {0, 0, 0, 10, 10, 1, 10, 0, 1, 0, 0, 0}}, 0))
    End Function

    ''' <summary>Runs a tool: each parameter's value made from its text by its data type (Nothing
    ''' leaves the default), Validate, then Execute; returns the error texts.</summary>
    Private Shared Function Run(ByVal tool As IGPFunction, ByVal ParamArray values() As String) As List(Of String)
        ' Texts are matched to parameters by position. CreateValue parses each one by that
        ' parameter's data type, so paths, numbers, booleans and field names are all given as
        ' text.
        Dim pars As IArray = tool.ParameterInfo
        For i As Integer = 0 To values.Length - 1
            If values(i) Is Nothing Then Continue For
            Dim par As IGPParameter = CType(pars.Element(i), IGPParameter)
            CType(par, IGPParameterEdit).Value = par.DataType.CreateValue(values(i))
        Next
        ' OverwriteOutput lets an existing output file be replaced instead of refused.
        Dim env As New GPEnvironmentManager With {.OverwriteOutput = True}
        ' Validate runs before Execute, as the framework runs it. Its returned messages are not
        ' read here; FieldRefused is the helper that reads them.
        tool.Validate(pars, True, env)
        Dim msgs As New GPMessages
        tool.Execute(pars, Nothing, env, msgs)
        Dim errs As New List(Of String)
        ' Only messages flagged as errors are kept, and warnings pass. An empty list therefore
        ' means the tool ran without error.
        For i As Integer = 0 To msgs.Count - 1
            If msgs.GetMessage(i).IsError Then errs.Add(msgs.GetMessage(i).Description)
        Next
        Return errs
    End Function

    ''' <summary>Every row of a shapefile: its shape and its fields by name.</summary>
    Private Shared Function Rows(ByVal file As String) As List(Of (Shape As IGeometry, V As Dictionary(Of String, Object)))
        Dim fc As IFeatureClass = StandInData.OpenFeatureClass(file)
        Dim res As New List(Of (Shape As IGeometry, V As Dictionary(Of String, Object)))
        ' Recycling is off, so each NextFeature returns a new feature object. The shapes kept in
        ' the list are then not overwritten by the next row.
        Dim cur As IFeatureCursor = fc.Search(Nothing, False)
        Dim f As IFeature = cur.NextFeature()
        While f IsNot Nothing
            ' Names are matched ignoring case, so lookups such as ET_MinZ do not depend on how the
            ' shapefile cases its field names.
            Dim d As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            For i As Integer = 0 To f.Fields.FieldCount - 1
                d(f.Fields.Field(i).Name) = f.Value(i)
            Next
            res.Add((f.Shape, d))
            f = cur.NextFeature()
        End While
        Return res
    End Function

    <Fact>
    Public Sub BuildTinTriangulatesThePointsWithZFromTheField()
        Dim pts As String = Shapes("pts", esriGeometryType.esriGeometryPoint,
                                   ({New Double() {0, 0, 0}}, 1), ({New Double() {10, 0, 0}}, 2), ({New Double() {0, 10, 0}}, 3), ({New Double() {10, 10, 0}}, 4))
        ' Point z is 0 everywhere, so heights come from field H (1 to 4 at the four corners).
        ' Whichever diagonal is chosen, the square splits into two triangles, the lowest minimum
        ' is 1 and the highest maximum is 4.
        Dim errs = Run(New FenlaNia.ETS_GPBuildTIN, pts, P("tin.shp"), "H")
        Assert.Empty(errs)
        Dim tris = Rows(P("tin.shp"))
        Assert.Equal(2, tris.Count)
        Assert.Equal(1.0, tris.Min(Function(r) CDbl(r.V("ET_MinZ"))))
        Assert.Equal(4.0, tris.Max(Function(r) CDbl(r.V("ET_MaxZ"))))
    End Sub

    ''' <summary>A field given as text takes its type from the field of that name in the layer its
    ''' parameter depends on: the numeric field H passes Validate, the text field NAME does not.</summary>
    <Fact>
    Public Sub FieldParametersTakeTheTypeOfTheirLayersField()
        Dim pt As New ESRI.ArcGIS.Geometry.Point With {.X = 1, .Y = 5, .Z = 0, .ZAware = True}
        ' One point with a double H and a text NAME. The polygon file carries the same two fields,
        ' so a field parameter depending on either layer can meet both types.
        Dim pts As String = TestShapes.WriteShapefile(m_dir, "pts", esriGeometryType.esriGeometryPoint, True, {("H", esriFieldType.esriFieldTypeDouble), ("NAME", esriFieldType.esriFieldTypeString)}, {pt, 1.0, "a"})
        Dim sq As String = TestShapes.WriteShapefile(m_dir, "sqf", esriGeometryType.esriGeometryPolygon, False, {("H", esriFieldType.esriFieldTypeDouble), ("NAME", esriFieldType.esriFieldTypeString)}, {TestShapes.Rectangle(0, 0, 5, 10), 0.0, "a"})
        For Each fld As String In {"H", "NAME"}
            ' The index is that of each tool's field parameter: 2 for Build TIN, 4 for visibility,
            ' and 3 for the two polygon tools. A refusal is expected exactly when the field is
            ' NAME.
            Assert.Equal(fld = "NAME", FieldRefused(New FenlaNia.ETS_GPBuildTIN, 2, pts, P("ET_MaxZ.shp"), fld))
            Assert.Equal(fld = "NAME", FieldRefused(New FenlaNia.ETS_GPVisibilityPolygonZTIN, 4, pts, pts, PlaneTin(), P("vis.shp"), fld, "H", "false"))
            Assert.Equal(fld = "NAME", FieldRefused(New FenlaNia.ETS_GPVolumeOfPolygonsPolygonZTIN, 3, sq, PlaneTin(), P("vp.shp"), fld, "3"))
            Assert.Equal(fld = "NAME", FieldRefused(New FenlaNia.ETS_GPCutFillPolygonZTIN, 3, sq, PlaneTin(), P("KDAAS_null.shp"), fld, "1"))
        Next
    End Sub

    ''' <summary>Whether Validate refuses parameter index of the tool filled from the texts.</summary>
    Private Shared Function FieldRefused(ByVal tool As IGPFunction, ByVal index As Integer, ByVal ParamArray values() As String) As Boolean
        ' Unlike Run, every text is set and none is skipped.
        Dim pars As IArray = tool.ParameterInfo
        For i As Integer = 0 To values.Length - 1
            Dim par As IGPParameter = CType(pars.Element(i), IGPParameter)
            CType(par, IGPParameterEdit).Value = par.DataType.CreateValue(values(i))
        Next
        ' Validate returns one message per parameter, in order (the multipatch case checks that
        ' the counts match), so the message at index belongs to that parameter.
        Return tool.Validate(pars, True, New GPEnvironmentManager With {.OverwriteOutput = True}).GetMessage(index).IsError()
    End Function

    <Fact>
    Public Sub AnalyzeSlopeAndAspectGiveEachTrianglesPlane()
        Dim tin As String = PlaneTin()
        ' Rise 1 over run 10 gives a slope of atan(0.1), about 5.71 degrees, on both triangles,
        ' since both lie in z = x / 10.
        Dim slope As Double = Math.Atan(0.1) * 180 / Math.PI
        Assert.Empty(Run(New FenlaNia.ETS_GPAnalyzeTIN, tin, P("an.shp"), "315", "45"))
        Dim an = Rows(P("an.shp"))
        Assert.Equal(2, an.Count)
        Assert.All(an, Sub(r) Assert.Equal(slope, CDbl(r.V("ET_Slope")), 6))
        ' The two triangles' plan areas add up to the 10 by 10 square: 100.
        Assert.Equal(100.0, an.Sum(Function(r) CDbl(r.V("ET_Area2D"))), 6)

        ' Degrees chosen: degrees written (the tool once set percent here).
        Assert.Empty(Run(New FenlaNia.ETS_GPSlopeFromPolygonZTIN, tin, P("sd.shp"), "Chc degree"))
        Assert.All(Rows(P("sd.shp")), Sub(r) Assert.Equal(slope, CDbl(r.V("ET_Slope")), 6))
        Assert.Empty(Run(New FenlaNia.ETS_GPSlopeFromPolygonZTIN, tin, P("sp.shp"), "percent"))
        ' Percent slope is 100 times rise over run: 100 × 1 / 10 = 10.
        Assert.All(Rows(P("sp.shp")), Sub(r) Assert.Equal(10.0, CDbl(r.V("ET_Slope")), 6))

        ' z rises to the east, so the surface faces west.
        Assert.Empty(Run(New FenlaNia.ETS_GPAspectFromPolygonZTIN, tin, P("as.shp")))
        Assert.All(Rows(P("as.shp")), Sub(r) Assert.Equal(270.0, CDbl(r.V("ET_Aspect")), 6))
    End Sub

    <Fact>
    Public Sub EdgesNodesAndPeaksOfTheTin()
        Dim tin As String = PlaneTin()
        Assert.Empty(Run(New FenlaNia.ETS_GPEdgesPolygonZTIN, tin, P("e1.shp"), "true"))
        Assert.Equal(5, Rows(P("e1.shp")).Count)        ' the diagonal once
        Assert.Empty(Run(New FenlaNia.ETS_GPEdgesPolygonZTIN, tin, P("e0.shp"), "false"))
        ' Without merging, each triangle gives its own three edges: 2 × 3 = 6, with the diagonal
        ' counted twice.
        Assert.Equal(6, Rows(P("e0.shp")).Count)
        Assert.Empty(Run(New FenlaNia.ETS_GPNodesPolygonZTIN, tin, P("n.shp"), "true"))
        Dim nodes = Rows(P("n.shp"))
        ' There are four distinct nodes with z 0, 0, 1, 1 (x = 0 and x = 10), so their sum is 2.
        Assert.Equal(4, nodes.Count)
        Assert.Equal(2.0, nodes.Sum(Function(r) CDbl(r.V("ET_Z"))), 9)

        ' A pyramid: apex (5,5,3) over a square at 0 is a peak; the add-to-map option adds no X/Y fields.
        Dim pyr As String = Shapes("pyr", esriGeometryType.esriGeometryPolygon,
                                   ({New Double() {0, 0, 0, 5, 5, 3, 10, 0, 0}}, 0), ({New Double() {10, 0, 0, 5, 5, 3, 10, 10, 0}}, 0),
                                   ({New Double() {10, 10, 0, 5, 5, 3, 0, 10, 0}}, 0), ({New Double() {0, 10, 0, 5, 5, 3, 0, 0, 0}}, 0))
        ' The four faces share the apex (5,5,3), which is above every corner at 0. Exactly one
        ' node is typed 1, and its z is 3.
        Assert.Empty(Run(New FenlaNia.ETS_GPPeaksAndSinksPolygonZTIN, pyr, P("pk.shp"), "false", "true"))
        Dim peaks = Rows(P("pk.shp")).Where(Function(r) CInt(r.V("ET_Type")) = 1).ToList()
        Assert.Single(peaks)
        Assert.Equal(3.0, CDbl(peaks(0).V("ET_Z")))
        Assert.False(peaks(0).V.ContainsKey("ET_X"))
    End Sub

    <Fact>
    Public Sub ContoursRunAtBasePlusIntervalAsPolylines()
        ' The order is interval 0.25, then base 0.5: the checks below refuse index 2 at zero and
        ' accept index 3. Lines therefore fall at 0.5 plus or minus multiples of 0.25 within the
        ' TIN's z range of 0 to 1.
        Assert.Empty(Run(New FenlaNia.ETS_GPContoursFromPolygonZTIN, PlaneTin(), P("c.shp"), "0.25", "0.5", "false"))
        Dim c = Rows(P("c.shp"))
        Assert.All(c, Sub(r) Assert.Equal(esriGeometryType.esriGeometryPolyline, r.Shape.GeometryType))
        Dim half = c.Where(Function(r) CDbl(r.V("ET_Contour")) = 0.5).ToList()
        Assert.NotEmpty(half)
        ' Since z = x / 10, the 0.5 contour lies on x = 5, so each of its vertices must sit there
        ' to 9 decimals.
        For Each pt As IPoint In CType(half(0).Shape, PartsGeometry).Parts.SelectMany(Function(q) q)
            Assert.Equal(5.0, pt.X, 9)
        Next
        Assert.Contains(c, Function(r) CDbl(r.V("ET_Contour")) = 0.25)
        ' Validate refuses an interval of zero; a base contour of zero is valid.
        Assert.True(FieldRefused(New FenlaNia.ETS_GPContoursFromPolygonZTIN, 2, PlaneTin(), P("c0.shp"), "0", "0", "false"))
        Assert.False(FieldRefused(New FenlaNia.ETS_GPContoursFromPolygonZTIN, 3, PlaneTin(), P("c0.shp"), "0", "0", "false"))
    End Sub

    <Fact>
    Public Sub VolumesOfTheTinAndUnderPolygons()
        Dim tin As String = PlaneTin()
        ' Whole TIN against 0.5: 12.5 above (x from 5 to 10), 12.5 below.
        Assert.Empty(Run(New FenlaNia.ETS_GPVolumeOfPolygonZTIN, tin, P("vol.txt"), "0.5"))
        Dim report As String = File.ReadAllText(P("vol.txt"))
        ' Only the numbers are checked. 12.5 is the volume above 0.5, and 50 is the area above it
        ' (x from 5 to 10 across the full width of 10).
        Assert.Contains("12.5", report)
        Assert.Contains("50", report)

        ' The polygon x 0..5 against its own height 0 (field H, before the given 3).
        Dim sq As String = Shapes("sq", esriGeometryType.esriGeometryPolygon, ({New Double() {0, 0, 0, 0, 10, 0, 5, 10, 0, 5, 0, 0}}, 0))
        ' Field H (0 here) is used instead of the given 3. Volume above is 10 × ∫ x/10 dx over x
        ' 0..5 = 10 × 25 / 20 = 12.5, with nothing below.
        Assert.Empty(Run(New FenlaNia.ETS_GPVolumeOfPolygonsPolygonZTIN, sq, tin, P("vp.shp"), "H", "3"))
        Dim vp = Rows(P("vp.shp"))(0).V
        Assert.Equal(12.5, CDbl(vp("ET_VolAbv")), 6)
        Assert.Equal(0.0, CDbl(vp("ET_VolBlw")), 6)
        ' Cut/fill of the same polygon against 1 (the given height, no height field): all fill.
        Assert.Empty(Run(New FenlaNia.ETS_GPCutFillPolygonZTIN, sq, tin, P("KDAAS_null.shp"), Nothing, "1"))
        Dim cf = Rows(P("KDAAS_null.shp"))(0).V
        ' Level 1 lies above the surface everywhere on x 0..5. Fill is 10 × ∫ (1 − x/10) dx = 10 ×
        ' (5 − 1.25) = 37.5, and there is no cut. Net is cut minus fill, −37.5.
        Assert.Equal(0.0, CDbl(cf("ET_Cut")), 6)
        Assert.Equal(37.5, CDbl(cf("ET_Fill")), 6)
        Assert.Equal(-37.5, CDbl(cf("ET_Net")), 6)
    End Sub

    <Fact>
    Public Sub PolygonsAndLinesTakeTheirHeightsFromTheTin()
        Dim tin As String = PlaneTin()
        Dim sq As String = Shapes("sq2", esriGeometryType.esriGeometryPolygon, ({New Double() {2, 2, 0, 2, 8, 0, 8, 8, 0, 8, 2, 0}}, 0))
        Assert.Empty(Run(New FenlaNia.ETS_GPPolygon3dCharsPolygonZTIN, tin, sq, P("p3.shp")))
        Dim p3 = Rows(P("p3.shp"))(0).V
        ' The square 2..8 spans z = 0.2 at x = 2 to 0.8 at x = 8. Its 3D area is the plan area 36
        ' times the plane's stretch, sqrt(1 + 0.1²).
        Assert.Equal(0.2, CDbl(p3("ET_MinZ")), 9)
        Assert.Equal(0.8, CDbl(p3("ET_MaxZ")), 9)
        Assert.Equal(36.0 * Math.Sqrt(1.01), CDbl(p3("ET_Area3D")), 6)

        Assert.Empty(Run(New FenlaNia.ETS_GPPolygonToMultipatchPolygonZTIN, sq, tin, P("mp.shp")))
        ' Read back: one face, the square draped on the TIN (not the cut triangles), as the Esri TIN version writes it.
        Dim mp = Rows(P("mp.shp")).Single()
        Assert.Single(CType(mp.Shape, PartsGeometry).Parts)
        ' The multipatch's 2D area and z range match the polygon characteristics above: 36, 0.2
        ' and 0.8.
        Assert.Equal({36.0, 0.2, 0.8}, {Math.Round(CDbl(mp.V("ET_Area2D")), 9), Math.Round(CDbl(mp.V("ET_MinZ")), 9), Math.Round(CDbl(mp.V("ET_MaxZ")), 9)})
        ' An output named while the input is still empty adds no error to the parameters' own messages.
        Dim mpTool As IGPFunction = New FenlaNia.ETS_GPPolygonToMultipatchPolygonZTIN
        ' Both inputs are left as Nothing and only the output is given. Validate must return one
        ' message per parameter, with none appended for the empty inputs.
        Dim mpPars As IArray = FillParameters(mpTool, {Nothing, Nothing, P("mp2.shp")})
        Dim mpMsgs As IGPMessages = mpTool.Validate(mpPars, True, New GPEnvironmentManager)
        Assert.Equal(mpPars.Count, mpMsgs.Count)

        Dim ln As String = Shapes("ln", esriGeometryType.esriGeometryPolyline, ({New Double() {1, 1, 0, 9, 1, 0}}, 0))
        Assert.Empty(Run(New FenlaNia.ETS_GPFeaturesTo3DPolygonZTIN, ln, tin, P("l3.shp"), "true"))
        Dim l3 = Rows(P("l3.shp"))(0)
        Dim zs = CType(l3.Shape, PartsGeometry).Parts(0).Select(Function(q) q.Z).ToList()
        ' The line y = 1 from x = 1 to x = 9 meets the diagonal only at its start (1,1), so no
        ' vertex is added. Its two z values are 0.1 and 0.9.
        Assert.Equal({0.1, 0.9}, zs.Select(Function(z) Math.Round(z, 9)))
        ' The 3D length is sqrt(8² + 0.8²) = sqrt(64.64).
        Assert.Equal(Math.Sqrt(64 + 0.64), CDbl(l3.V("ET_Len3D")), 9)
    End Sub

    <Fact>
    Public Sub VisibilityCutsTheSightLineBehindARidge()
        ' A ridge at x = 5 (height 10) between an observer at x = 1 and a target at x = 9.
        Dim ridge As String = Shapes("ridge", esriGeometryType.esriGeometryPolygon,
                                     ({New Double() {0, 0, 0, 0, 10, 0, 5, 10, 10}}, 0), ({New Double() {0, 0, 0, 5, 10, 10, 5, 0, 10}}, 0),
                                     ({New Double() {5, 0, 10, 5, 10, 10, 10, 10, 0}}, 0), ({New Double() {5, 0, 10, 10, 10, 0, 10, 0, 0}}, 0))
        Dim obs As String = Shapes("obs", esriGeometryType.esriGeometryPoint, ({New Double() {1, 5, 0}}, 1))
        Dim trg As String = Shapes("trg", esriGeometryType.esriGeometryPoint, ({New Double() {9, 5, 0}}, 1))
        ' Ground under the observer at x = 1 is 2 (10 × 1 / 5), and under the target at x = 9 it
        ' is also 2. With the offsets read from H (1), both sit at 3. The straight line between
        ' them at height 3 passes below the ridge top of 10, so part is seen, part is hidden, and
        ' the target is not seen.
        Assert.Empty(Run(New FenlaNia.ETS_GPVisibilityPolygonZTIN, obs, trg, ridge, P("vis.shp"), "H", "H", "false"))
        Dim vis = Rows(P("vis.shp"))
        Assert.Contains(vis, Function(r) CInt(r.V("ET_Visible")) = 1)
        Assert.Contains(vis, Function(r) CInt(r.V("ET_Visible")) = 0)
        Assert.All(vis, Sub(r) Assert.Equal(0, CInt(r.V("ET_TrgSeen"))))
    End Sub

    <Fact>
    Public Sub ToolsReportAnEmptyTinAsAnError()
        ' Without features the result is an empty polygon shapefile. The aspect tool must fail and
        ' leave no output file, and the volume tool must fail too.
        Dim empty As String = Shapes("empty", esriGeometryType.esriGeometryPolygon)
        Assert.NotEmpty(Run(New FenlaNia.ETS_GPAspectFromPolygonZTIN, empty, P("x.shp")))
        Assert.False(File.Exists(P("x.shp")))
        Assert.NotEmpty(Run(New FenlaNia.ETS_GPVolumeOfPolygonZTIN, empty, P("x.txt"), "0"))
    End Sub

    ' ---- Dialogs: opened as the launcher opens them (class by name, mode key), with the layers in
    ' ---- the map; the output set as its chooser sets it; then Finish (the result window closed).

    Private Const Inst As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic

    ''' <summary>
    ''' Sets the form's field named by field directly, as the output chooser would. Inst includes
    ''' NonPublic, so private fields are found. The name must match exactly, or GetField returns
    ''' Nothing and SetValue throws.
    ''' </summary>
    Private Shared Sub SetOutput(ByVal form As Object, ByVal field As String, ByVal file As String)
        Dim d As New FenlaNia.ETHelperFunctions.FCdetails With {.fullName = file, .baseName = Path.GetFileNameWithoutExtension(file),
                                                                 .locationPath = Path.GetDirectoryName(file), .classReplace = False}
        form.GetType().GetField(field, Inst).SetValue(form, d)
    End Sub

    ''' <summary>An ET TIN built by the Build TIN tool from the corners of the plane z = x / 10.</summary>
    Private Function BuiltPlaneTin() As String
        ' Heights from H are 0 at x = 0 and 1 at x = 10, so the built TIN lies in z = x / 10 like
        ' PlaneTin. Its file's base name, etin, is the layer name the dialogs list.
        Dim pts As String = Shapes("corners", esriGeometryType.esriGeometryPoint,
                                   ({New Double() {0, 0, 0}}, 0), ({New Double() {10, 0, 0}}, 1), ({New Double() {0, 10, 0}}, 0), ({New Double() {10, 10, 0}}, 1))
        Assert.Empty(Run(New FenlaNia.ETS_GPBuildTIN, pts, P("etin.shp"), "H"))
        Return P("etin.shp")
    End Function

    <Fact>
    Public Sub EdgesDialogListsTheEtTinAndAddsItsEdges()
        Dim map = MapWith(BuiltPlaneTin())
        Using f = Dialog("frmTIN2EdgesNodes", App.StringTable.sw(108372))
            Dim lay = CType(Member(f, "cmbLay"), System.Windows.Forms.ComboBox)
            Assert.Equal({"etin"}, lay.Items.Cast(Of String).ToArray())
            lay.SelectedIndex = 0
            CType(Member(f, "ZCheckBox"), System.Windows.Forms.CheckBox).Checked = True
            SetOutput(f, "m_ResultFCDetails", P("edges.shp"))
            FinishDialog(f, "Wizard1_FinishClick")
        End Using
        Assert.Equal(5, Rows(P("edges.shp")).Count)
        ' The map held the TIN, and finishing added the edges output: two layers.
        Assert.Equal(2, map.LayerCount)
    End Sub

    <Fact>
    Public Sub ContoursDialogTakesItsBoxes()
        Dim map = MapWith(BuiltPlaneTin())
        Using f = Dialog("frmInterpolateContours", "TIN")
            Dim lay = CType(Member(f, "cmbLay"), System.Windows.Forms.ComboBox)
            Assert.Equal({"etin"}, lay.Items.Cast(Of String).ToArray())
            lay.SelectedIndex = 0
            CType(Member(f, "BaseTextBox"), System.Windows.Forms.TextBox).Text = "0.1"
            CType(Member(f, "IntervalTextBox"), System.Windows.Forms.TextBox).Text = "0.25"
            CType(Member(f, "ZCheckBox"), System.Windows.Forms.CheckBox).Checked = True
            CType(Member(f, "SmoothCheckBox"), System.Windows.Forms.CheckBox).Checked = True
            CType(Member(f, "SmoothTextBox"), System.Windows.Forms.TextBox).Text = "2"
            SetOutput(f, "outfc", P("cont.shp"))
            FinishDialog(f, "MainWizard_FinishClick")
        End Using
        ' 0.1, 0.35, 0.6, 0.85: four contours, at x = 1, 3.5, 6, 8.5.
        Dim cont = Rows(P("cont.shp"))
        Assert.Equal({0.1, 0.35, 0.6, 0.85}, cont.Select(Function(r) Math.Round(CDbl(r.V("ET_Contour")), 9)).OrderBy(Function(h) h).ToArray())
        ' Z forced to 0, no index contours; each line of three vertices (across the diagonal) smoothed twice: six.
        Dim pts = cont.Select(Function(r) CType(r.Shape, PartsGeometry).Parts.Single()).ToList()
        Assert.All(pts, Sub(l) Assert.Equal(6, l.Count))
        Assert.All(pts.SelectMany(Function(l) l), Sub(q) Assert.Equal(0.0, q.Z))
        Assert.All(cont, Sub(r) Assert.Equal(0, CInt(r.V("ET_Index"))))
        Assert.Equal(2, map.LayerCount)
    End Sub

    <Fact>
    Public Sub CutFillDialogGivesFillUnderAPolygonAboveTheTin()
        Dim sq As String = Shapes("half", esriGeometryType.esriGeometryPolygon, ({New Double() {0, 0, 0, 0, 10, 0, 5, 10, 0, 5, 0, 0}}, 0))
        Dim map = MapWith(sq, BuiltPlaneTin())
        ' The launcher's "Cut/Fill of Polygons" key.
        Using f = Dialog("frmETS_VolumeForPolygons", App.StringTable.sw(108884))
            Dim lay = CType(Member(f, "LayerComboBox"), System.Windows.Forms.ComboBox)
            Dim tins = CType(Member(f, "TinLayerComboBox"), System.Windows.Forms.ComboBox)
            Assert.Equal({"etin"}, tins.Items.Cast(Of String).ToArray())
            ' The polygon layer is chosen by name; only the ET TIN appears in the TIN list.
            lay.SelectedItem = "half"
            tins.SelectedIndex = 0
            CType(Member(f, "VerticesCheckBox"), System.Windows.Forms.CheckBox).Checked = False
            ' Level 1 over the half square x 0..5 gives the same 37.5 of fill as the GP cut/fill
            ' run.
            CType(Member(f, "LevelTextBox"), System.Windows.Forms.TextBox).Text = "1"
            SetOutput(f, "FCdt", P("cutfill.shp"))
            FinishDialog(f, "FinishClickButtonWizard")
        End Using
        Dim cf = Rows(P("cutfill.shp"))(0).V
        Assert.Equal(37.5, CDbl(cf("ET_Fill")), 6)
        Assert.Equal(0.0, CDbl(cf("ET_Cut")), 6)
        ' Polygon, TIN and output make three layers.
        Assert.Equal(3, map.LayerCount)
    End Sub

    <Fact>
    Public Sub FeaturesTo3DDialogListsTheSurfacesAndDrapesTheLine()
        Dim ln As String = Shapes("ln", esriGeometryType.esriGeometryPolyline, ({New Double() {0, 0, 0, 5, 5, 0, 9, 9, 0}}, 0))
        Dim map = MapWith(ln, BuiltPlaneTin())
        Using f = Dialog("frmFeaturesTo3D")
            Dim surf = CType(Member(f, "cmbTINLay"), System.Windows.Forms.ComboBox)
            Assert.Equal({"etin"}, surf.Items.Cast(Of String).ToArray())
            CType(Member(f, "cmbLay"), System.Windows.Forms.ComboBox).SelectedItem = "ln"
            surf.SelectedIndex = 0
            SetOutput(f, "FC_Details", P("l3d.shp"))
            FinishDialog(f, "MainWizard_FinishClick")
        End Using
        Dim zs = CType(Rows(P("l3d.shp"))(0).Shape, PartsGeometry).Parts(0).Select(Function(q) Math.Round(q.Z, 9))
        ' The line runs along the TIN's diagonal (0,0)-(10,10), so it crosses no triangle edge and
        ' keeps its three vertices. z = x / 10 gives 0, 0.5 and 0.9.
        Assert.Equal({0.0, 0.5, 0.9}, zs)
        Assert.Equal(3, map.LayerCount)
    End Sub

    <Fact>
    Public Sub AnalyzeDialogWritesEachTrianglesSlope()
        Dim map = MapWith(BuiltPlaneTin())
        Using f = Dialog("frmAnalizeTINWizard")
            Dim lay = CType(Member(f, "cmbLay"), System.Windows.Forms.ComboBox)
            Assert.Equal({"etin"}, lay.Items.Cast(Of String).ToArray())
            lay.SelectedIndex = 0
            ' The boxes' first texts are hidden texts (StringTable markers): typed as a user does.
            CType(Member(f, "AzimuthTextBox"), System.Windows.Forms.TextBox).Text = "270"
            CType(Member(f, "AltitudeTextBox"), System.Windows.Forms.TextBox).Text = "45"
            CType(Member(f, "SlopeCheckBox"), System.Windows.Forms.CheckBox).Checked = True
            CType(Member(f, "HillCheckBox"), System.Windows.Forms.CheckBox).Checked = True
            SetOutput(f, "m_FC", P("anal.shp"))
            FinishDialog(f, "MainWizard_FinishClick")
        End Using
        Dim slope As Double = Math.Atan(0.1) * 180 / Math.PI
        Assert.All(Rows(P("anal.shp")), Sub(r) Assert.Equal(slope, CDbl(r.V("ET_Slope")), 6))
        ' Lit from the west, the side it faces, 45 degrees up; only the fields ticked.
        Assert.All(Rows(P("anal.shp")), Sub(r) Assert.Equal(255 * Math.Cos((45 - slope) * Math.PI / 180), CDbl(r.V("ET_Hillsh")), 6))
        Assert.All(Rows(P("anal.shp")), Sub(r) Assert.False(r.V.ContainsKey("ET_Aspect") OrElse r.V.ContainsKey("ET_MinZ")))
        Assert.Equal(2, map.LayerCount)
    End Sub

    <Fact>
    Public Sub AnalyzeDialogWithoutShadedReliefLeavesTheSunBoxesUnread()
        MapWith(BuiltPlaneTin())
        Using f = Dialog("frmAnalizeTINWizard")
            CType(Member(f, "cmbLay"), System.Windows.Forms.ComboBox).SelectedIndex = 0
            CType(Member(f, "AzimuthTextBox"), System.Windows.Forms.TextBox).Text = ""
            CType(Member(f, "ElevationCheckBox"), System.Windows.Forms.CheckBox).Checked = True
            SetOutput(f, "m_FC", P("elev.shp"))
            FinishDialog(f, "MainWizard_FinishClick")
        End Using
        ' The azimuth box was emptied and shaded relief was not ticked, yet the run still
        ' finishes. Both triangles contain the corner (0,0,0), so ET_MinZ is 0 on each.
        Assert.All(Rows(P("elev.shp")), Sub(r) Assert.Equal(0.0, CDbl(r.V("ET_MinZ"))))
    End Sub

    <Fact>
    Public Sub SlopeDialogWritesDegreesAndReportsSuccess()
        Dim map = MapWith(BuiltPlaneTin())
        Dim msg As String
        ' The launcher's "Slope" key.
        Using f = Dialog("frmTINSlopeAspect", App.StringTable.sw(33904))
            Dim lay = CType(Member(f, "cmbLay"), System.Windows.Forms.ComboBox)
            Assert.Equal({"etin"}, lay.Items.Cast(Of String).ToArray())
            lay.SelectedIndex = 0
            CType(Member(f, "DegreesOption"), System.Windows.Forms.RadioButton).Checked = True
            ' Both options are set explicitly, so degrees is the only unit chosen.
            CType(Member(f, "PercentOption"), System.Windows.Forms.RadioButton).Checked = False
            SetOutput(f, "m_FCDetails", P("slope.shp"))
            msg = FinishDialog(f, "MainWizard_FinishClick")
        End Using
        Assert.All(Rows(P("slope.shp")), Sub(r) Assert.Equal(Math.Atan(0.1) * 180 / Math.PI, CDbl(r.V("ET_Slope")), 6))
        Assert.Equal(2, map.LayerCount)
        ' The success text (the dialog once showed it on failure).
        Assert.Equal(App.StringTable.sw(83838), msg)
    End Sub

    <Fact>
    Public Sub VolumeDialogAppendsTheReportOfEachRun()
        ' The same plane as an Esri TIN too.
        ESRI.ArcGIS.Geodatabase.TinFolder.Write(P("esri"), {New Double() {0, 0, 0}, New Double() {10, 0, 1}, New Double() {0, 10, 0}, New Double() {10, 10, 1}})
        Dim map = MapWith(BuiltPlaneTin(), P("esri"))
        ' Three runs append to one report: the ET TIN at 0.5, the ET TIN at 0, and the Esri TIN at
        ' 0.5.
        For Each tv In {("etin", "0.5"), ("etin", "0"), ("esri", "0.5")}
            Using f = Dialog("frmTinVolume")
                Dim lay = CType(Member(f, "cmbLay"), System.Windows.Forms.ComboBox)
                Assert.Equal({"esri", "etin"}, lay.Items.Cast(Of String).OrderBy(Function(n) n).ToArray())
                lay.SelectedItem = tv.Item1
                CType(Member(f, "LevelTextBox"), System.Windows.Forms.TextBox).Text = tv.Item2
                CType(Member(f, "txtResult"), System.Windows.Forms.TextBox).Text = P("vol.txt")
                FinishDialog(f, "SetupWizard_FinishClick")
            End Using
        Next
        Dim lines = File.ReadAllLines(P("vol.txt"))
        Assert.Equal({"Volume above the height: 12.5", "Area above the height: 50"}, {lines(1), lines(2)})
        ' Against 0 the whole plane lies above it: 10 × ∫ x/10 dx over 0..10 = 50, with nothing
        ' below.
        Assert.Equal({"Volume above the height: 50", "Volume below the height: 0"}, {lines(7), lines(9)})
        ' The Esri TIN's engine method gives cut, fill, 2D area and wall area.
        Assert.Equal({"Cut volume (above the height): 12.5", "Fill volume (below the height): 12.5", "2D area: 100", "Wall area: 15"}, lines.Skip(13).Take(4))
    End Sub

    <Fact>
    Public Sub BuildDialogTriangulatesTheChosenLayerWithTheChosenZField()
        Dim pts As String = Shapes("spots", esriGeometryType.esriGeometryPoint,
                                   ({New Double() {0, 0, 0}}, 5), ({New Double() {10, 0, 0}}, 6), ({New Double() {5, 8, 0}}, 7))
        Dim map = MapWith(pts)
        Using f = Dialog("frmBuildTINWizard")
            Dim lay = CType(Member(f, "cmbLay"), System.Windows.Forms.ComboBox)
            Assert.Equal({"spots"}, lay.Items.Cast(Of String).ToArray())
            lay.SelectedIndex = 0
            CType(Member(f, "cmbZ"), System.Windows.Forms.ComboBox).SelectedItem = "H"
            SetOutput(f, "m_CurrentResultFC", P("built.shp"))
            FinishDialog(f, "MainWizard_FinishClick")
        End Using
        Dim tri = Rows(P("built.shp")).Single()
        ' Three points form a single triangle. Heights 5, 6 and 7 from H give a minimum of 5 and a
        ' maximum of 7.
        Assert.Equal({5.0, 7.0}, {CDbl(tri.V("ET_MinZ")), CDbl(tri.V("ET_MaxZ"))})
        Assert.Equal(2, map.LayerCount)
    End Sub

    <Fact>
    Public Sub VisibilityDialogCutsTheSightLineBehindTheRidge()
        ' A ridge at x = 5 (height 10) built as an ET TIN; observer at x = 1, target at x = 9, both 1 above the ground.
        Dim spots As String = Shapes("ridgepts", esriGeometryType.esriGeometryPoint,
                                     ({New Double() {0, 0, 0}}, 0), ({New Double() {0, 10, 0}}, 0), ({New Double() {5, 0, 0}}, 10),
                                     ({New Double() {5, 10, 0}}, 10), ({New Double() {10, 0, 0}}, 0), ({New Double() {10, 10, 0}}, 0))
        ' Spot heights are 0 along x = 0 and x = 10 and 10 along x = 5, so Build TIN yields the
        ' same ridge as the GP visibility case.
        Assert.Empty(Run(New FenlaNia.ETS_GPBuildTIN, spots, P("ridgetin.shp"), "H"))
        Dim obs As String = Shapes("obs", esriGeometryType.esriGeometryPoint, ({New Double() {1, 5, 0}}, 1))
        Dim trg As String = Shapes("trg", esriGeometryType.esriGeometryPoint, ({New Double() {9, 5, 0}}, 1))
        Dim map = MapWith(obs, trg, P("ridgetin.shp"))
        Using f = Dialog("frmETS_Visibility")
            Dim surf = CType(Member(f, "TinLayerCombo"), System.Windows.Forms.ComboBox)
            Assert.Equal({"ridgetin"}, surf.Items.Cast(Of String).ToArray())
            CType(Member(f, "LayerCombo"), System.Windows.Forms.ComboBox).SelectedItem = "obs"
            CType(Member(f, "SecondLayerCombo"), System.Windows.Forms.ComboBox).SelectedItem = "trg"
            surf.SelectedIndex = 0
            ' Offsets are given as the field name H, which is 1 for both points.
            CType(Member(f, "cmbObserverOffset"), System.Windows.Forms.ComboBox).Text = "H"
            CType(Member(f, "cmbTargetOffset"), System.Windows.Forms.ComboBox).Text = "H"
            SetOutput(f, "m_FCDetails", P("sight.shp"))
            FinishDialog(f, "Wizard1_FinishClick")
        End Using
        Dim vis = Rows(P("sight.shp"))
        Assert.Contains(vis, Function(r) CInt(r.V("ET_Visible")) = 1)
        Assert.Contains(vis, Function(r) CInt(r.V("ET_Visible")) = 0)
        Assert.All(vis, Sub(r) Assert.Equal(0, CInt(r.V("ET_TrgSeen"))))
        ' Observers, targets, TIN and output make four layers.
        Assert.Equal(4, map.LayerCount)
    End Sub

End Class
