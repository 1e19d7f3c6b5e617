Imports System.IO
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>The two shared TIN dialogs (frmMultipatchToFromPolygon, frmFeaturesTo3D) opened as the
''' launcher opens them (class by name, mode key), the layers in the map, the output set as its
''' chooser sets it, then Finish with the result window closed as soon as it shows.</summary>
<Collection("EsriTin")>
Public Class TinDialogTests

    ''' <summary>
    ''' Lets reflection reach the dialogs' public and non-public instance members, since the tests
    ''' read their combo boxes and write their output field directly.
    ''' </summary>
    Private Const Inst As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic
    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test writes tin, poly.shp and its outputs
    ''' into a folder of its own and the fixed file names never clash.
    ''' </summary>
    Private ReadOnly m_dir As String = TestSetup.NewFolder("TinDlg_")

    Private Function P(ByVal name As String) As String
        Return Path.Combine(m_dir, name)
    End Function

    ''' <summary>The plane z = x over 0..10 as an Esri TIN folder.</summary>
    Private Function PlaneTin() As String
        ' The corners give z = x: (10,0) and (10,10) sit at 10, the two at x = 0 at 0. Every face
        ' of the TIN is therefore the same tilted plane, which the expected slopes and areas below
        ' rely on.
        TinFolder.Write(P("tin"), New Double()() {New Double() {0, 0, 0}, New Double() {10, 0, 10}, New Double() {0, 10, 0}, New Double() {10, 10, 10}})
        Return P("tin")
    End Function

    ''' <summary>The plane z = x over 0..10 as an ET TIN, built by the Build TIN tool from its corners.</summary>
    Private Function PlaneEtTin() As String
        ' Each corner point is Z aware with Z = x, and its H field repeats x, so the built TIN
        ' matches PlaneTin whether the tool reads the heights from the geometry or from the field.
        Dim corners As New List(Of Object())
        For Each xy As Double() In New Double()() {New Double() {0, 0}, New Double() {10, 0}, New Double() {0, 10}, New Double() {10, 10}}
            Dim q As New ESRI.ArcGIS.Geometry.Point : q.PutCoords(xy(0), xy(1)) : q.Z = xy(0) : q.ZAware = True
            corners.Add({q, xy(0)})
        Next
        TestShapes.WriteShapefile(m_dir, "corners.shp", esriGeometryType.esriGeometryPoint, True, {("H", esriFieldType.esriFieldTypeDouble)}, corners.ToArray())
        Dim tool As ESRI.ArcGIS.Geoprocessing.IGPFunction = New FenlaNia.ETS_GPBuildTIN
        Dim pars As ESRI.ArcGIS.esriSystem.IArray = tool.ParameterInfo
        ' The three texts fill the tool's first three parameters in order, each turned into a
        ' value by that parameter's own data type.
        Dim texts = {P("corners.shp"), P("etin.shp"), "H"}
        For i As Integer = 0 To 2
            Dim par = CType(pars.Element(i), ESRI.ArcGIS.Geoprocessing.IGPParameter)
            CType(par, ESRI.ArcGIS.Geoprocessing.IGPParameterEdit).Value = par.DataType.CreateValue(texts(i))
        Next
        ' OverwriteOutput lets Execute replace an etin.shp already in the folder.
        Dim env As New ESRI.ArcGIS.Geoprocessing.GPEnvironmentManager With {.OverwriteOutput = True}
        tool.Validate(pars, True, env)
        ' The messages of Execute are not read; a build that did nothing shows up later as a
        ' missing etin entry in the dialog's TIN list.
        tool.Execute(pars, Nothing, env, New ESRI.ArcGIS.Geodatabase.GPMessages)
        Return P("etin.shp")
    End Function

    ''' <summary>The square 2..8 as a polygon shapefile.</summary>
    Private Function Square() As String
        ' The square 2..8 lies wholly inside the 0..10 TIN and covers 6 x 6 = 36 in plan.
        Return TestShapes.WriteShapefile(m_dir, "poly.shp", esriGeometryType.esriGeometryPolygon, False, {}, New Object() {TestShapes.Rectangle(2, 2, 8, 8)})
    End Function

    Private Shared Function Combo(ByVal f As Form, ByVal name As String) As ComboBox
        ' The combo boxes are taken as properties of the form, not as fields.
        Return CType(f.GetType().GetProperty(name, Inst).GetValue(f), ComboBox)
    End Function

    ''' <summary>Sets the output as the chooser does, calls Finish and returns the result window's message.</summary>
    Private Shared Function Finish(ByVal f As Form, ByVal field As String, ByVal file As String, ByVal handler As String) As String
        ' Filled as the chooser fills it: for P("patch.shp") the base name is "patch" and the
        ' location is m_dir, and the tests later find the added layer by that name.
        Dim d As New FenlaNia.ETHelperFunctions.FCdetails With {.fullName = file, .baseName = Path.GetFileNameWithoutExtension(file),
                                                                 .locationPath = Path.GetDirectoryName(file), .classReplace = False}
        f.GetType().GetField(field, Inst).SetValue(f, d)
        ' Returns the text of the result window, or Nothing if none showed before the handler
        ' returned.
        Return FinishDialog(f, handler)
    End Function

    ''' <summary>Opens frmMultipatchToFromPolygon in a mode as the launcher does ("=" keys are plain).
    ''' A message box it opens (no input layer) is closed at once.</summary>
    Private Shared Function Dialog(ByVal mode As String) As Form
        Using t As New Timer With {.Interval = 50}
            ' Every 50 ms any modal window, such as a message box raised while the dialog loads,
            ' is closed; the timer is disposed on return, so it only covers construction and Show.
            AddHandler t.Tick, Sub() Application.OpenForms.Cast(Of Form).Where(Function(w) w.Modal).ToList().ForEach(Sub(w) w.Close())
            t.Start()
            Dim f = CType(Activator.CreateInstance(GetType(App.ResultForm).Assembly.GetType("FenlaNia.frmMultipatchToFromPolygon", True), {mode}), Form)
            f.Show()
            FinishIsOff(f)
            Return f
        End Using
    End Function

    ''' <summary>
    ''' The cursor is not recycling (False), so each feature kept in the list stays its own object
    ''' after NextFeature.
    ''' </summary>
    Private Shared Function Rows(ByVal file As String) As List(Of IFeature)
        Dim fc As IFeatureClass = StandInData.OpenFeatureClass(file)
        Dim res As New List(Of IFeature)
        Dim cur As IFeatureCursor = fc.Search(Nothing, False)
        Dim r As IFeature = cur.NextFeature()
        While r IsNot Nothing
            res.Add(r) : r = cur.NextFeature()
        End While
        Return res
    End Function

    Private Shared Function Num(ByVal f As IFeature, ByVal field As String) As Double
        Return CDbl(f.Value(f.Fields.FindField(field)))
    End Function

    <Fact>
    Public Sub PolygonToMultipatchDialogDrapesThePolygonOnTheEsriTin()
        Dim map = MapWith(Square(), PlaneTin())
        Dim msg As String
        Using f = Dialog("tinpatch")
            ' Layer names are the file names without extension.
            Assert.Equal({"poly"}, Combo(f, "cmbLay").Items.Cast(Of String).ToArray())
            Assert.Equal({"tin"}, Combo(f, "cmbTINLay").Items.Cast(Of String).ToArray())
            Combo(f, "cmbLay").SelectedIndex = 0 : Combo(f, "cmbTINLay").SelectedIndex = 0
            msg = Finish(f, "m_FCdetails", P("patch.shp"), "cmdFinish_Click")
        End Using
        Assert.Equal(FenlaNia.ETMessages.ET_LOG_SUCCESS, msg)
        Dim r = Rows(P("patch.shp")).Single()
        ' The added layer holds multipatches.
        Dim added = Enumerable.Range(0, map.LayerCount).Select(Function(i) map.Layer(i)).Single(Function(l) l.Name = "patch")
        Assert.Equal(esriGeometryType.esriGeometryMultiPatch, CType(added, ESRI.ArcGIS.Carto.IFeatureLayer).FeatureClass.ShapeType)
        ' The plane z = x rises at 45 degrees, so each plan unit of area becomes √2 on the
        ' surface: 36 x 1.414… ≈ 50.91, compared to 6 decimals.
        Assert.Equal(36 * Math.Sqrt(2), Num(r, "ET_Area3D"), 6)
        Assert.Equal(3, map.LayerCount)
    End Sub

    <Fact>
    Public Sub Polygon3DCharsDialogGivesTheSlopeOfThePlane()
        Dim map = MapWith(Square(), PlaneTin())
        Using f = Dialog("tinpatchchrs")
            Combo(f, "cmbLay").SelectedIndex = 0 : Combo(f, "cmbTINLay").SelectedIndex = 0
            Finish(f, "m_FCdetails", P("chars.shp"), "cmdFinish_Click")
        End Using
        Dim r = Rows(P("chars.shp")).Single()
        ' Slope 45 because z rises 1 for each unit of x; mean z 5 because the square spans x =
        ' 2..8 around x = 5.
        Assert.Equal(45.0, Num(r, "ET_Slope"), 6)
        Assert.Equal(5.0, Num(r, "ET_MeanZ"), 6)
        Assert.Equal(3, map.LayerCount)
    End Sub

    <Fact>
    Public Sub MultipatchToPolygonDialogWritesTheFootprint()
        MapWith(Square(), PlaneTin())
        Using f = Dialog("tinpatch")
            Combo(f, "cmbLay").SelectedIndex = 0 : Combo(f, "cmbTINLay").SelectedIndex = 0
            Finish(f, "m_FCdetails", P("patch.shp"), "cmdFinish_Click")
        End Using
        ' The multipatches as a map loads them from disk.
        Dim map = MapWith(P("patch.shp"))
        Using f = Dialog("mptpol")
            Assert.Equal({"patch"}, Combo(f, "cmbLay").Items.Cast(Of String).ToArray())
            Combo(f, "cmbLay").SelectedIndex = 0
            Finish(f, "m_FCdetails", P("foot.shp"), "cmdFinish_Click")
        End Using
        Dim r = Rows(P("foot.shp")).Single()
        Assert.Equal(esriGeometryType.esriGeometryPolygon, r.Shape.GeometryType)
        ' The footprint keeps the plan area 6 x 6 = 36, not the draped 36√2.
        Assert.Equal(36.0, CType(r.Shape, IArea).Area, 6)
        Assert.Equal(2, map.LayerCount)
    End Sub

    <Fact>
    Public Sub PolygonDialogsTakeTheEtTinToo()
        Dim map = MapWith(Square(), PlaneEtTin())
        Dim msg As String
        Using f = Dialog("tinpatch")
            ' Only the ET TIN is listed, although the map also holds the polygon layer.
            Assert.Equal({"etin"}, Combo(f, "cmbTINLay").Items.Cast(Of String).ToArray())
            ' The polygon layer is chosen by name rather than by index.
            Combo(f, "cmbLay").SelectedItem = "poly" : Combo(f, "cmbTINLay").SelectedIndex = 0
            msg = Finish(f, "m_FCdetails", P("patch.shp"), "cmdFinish_Click")
        End Using
        Assert.Equal(FenlaNia.ETMessages.ET_LOG_SUCCESS, msg)
        ' The class the engine returned, as added to the map (the file's faces do not read back as one polygon).
        Dim added = CType(Enumerable.Range(0, map.LayerCount).Select(Function(i) map.Layer(i)).Single(Function(l) l.Name = "patch"), ESRI.ArcGIS.Carto.IFeatureLayer).FeatureClass
        Assert.Equal(esriGeometryType.esriGeometryMultiPatch, added.ShapeType)
        Assert.Equal(36 * Math.Sqrt(2), CDbl(added.GetFeature(0).Value(added.FindField("ET_Area3D"))), 6)
        Using f = Dialog("tinpatchchrs")
            Combo(f, "cmbLay").SelectedItem = "poly" : Combo(f, "cmbTINLay").SelectedIndex = 0
            Finish(f, "m_FCdetails", P("chars.shp"), "cmdFinish_Click")
        End Using
        Assert.Equal(45.0, Num(Rows(P("chars.shp")).Single(), "ET_Slope"), 6)
        ' poly and etin, plus the two outputs patch and chars.
        Assert.Equal(4, map.LayerCount)
    End Sub

End Class
