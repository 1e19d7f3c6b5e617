Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports FenlaNia.ZalsaZo

' The profile window's dialogs, opened over a plane z = x + 2y (an ASCII grid "plane" and a TIN
' "tin") as the window opens them. No test reaches a message box.
Public Class ProfileDialogTests
    Implements IDisposable

    Private ReadOnly m_dir As String = TestSetup.NewFolder("pdlg_")
    Private Const Inst As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            IO.Directory.Delete(m_dir, True)
        Catch
        End Try
    End Sub

    ''' <summary>The profile window over a 10 x 10 grid of cell size 10 with z = x + 2y at the cell
    ''' centres, and a TIN of the same plane, for the line y = 30 from x = 20 to x = 80.</summary>
    Private Function OpenWindow() As FenlaNia.frmETS_Profile
        TestSetup.MapWithPlane(m_dir)
        App.AppConfig.Settings.SampleDistance = 10
        Dim f As New FenlaNia.frmETS_Profile(Line(), App.StringTable.GetString(43445))
        App.WindowInterop.ProfileForm = f
        Return f
    End Function

    Private Shared Function Line() As IPolyline
        Dim pl As New Polyline
        Dim pc As IPointCollection = pl
        For Each x As Double In {20.0, 80.0}
            Dim p As IPoint = New ESRI.ArcGIS.Geometry.Point
            p.PutCoords(x, 30)
            pc.AddPoint(p)
        Next
        Return pl
    End Function

    ''' <summary>A point layer "wells" (fields NAME, DEPTH) in the window's map, one well at (50, 35).</summary>
    Private Sub AddWells()
        Dim well As IPoint = New ESRI.ArcGIS.Geometry.Point
        well.PutCoords(50, 35)
        AddPointLayer("wells", False, {("NAME", ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString), ("DEPTH", ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble)}, New Object() {well})
    End Sub

    ''' <summary>A point shapefile layer of the given fields and rows (a point and its values) in the window's map.</summary>
    Private Function AddPointLayer(ByVal name As String, ByVal hasZ As Boolean, ByVal fields() As (Name As String, Type As ESRI.ArcGIS.Geodatabase.esriFieldType), ParamArray rows()() As Object) As ILayer
        Dim layer As ILayer = ESRI.ArcGIS.Geodatabase.StandInData.OpenLayer(TestShapes.WriteShapefile(m_dir, name, esriGeometryType.esriGeometryPoint, hasZ, fields, rows))
        layer.Name = name
        CType(CType(FenlaNia.ETHelperFunctions.m_App.Document, IMxDocument).FocusMap, IMap).AddLayer(layer)
        Return layer
    End Function

    Private Shared Sub Raise(ByVal o As Object, ByVal handler As String)
        o.GetType().GetMethod(handler, Inst).Invoke(o, {o, EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub SaveToANewLayerListsTheProfilesPointsAtTheirMapPlaces()
        Using f As FenlaNia.frmETS_Profile = OpenWindow(), d As New FenlaNia.frmETS_SaveNewLayer(f)
            d.pPolyline = Line()
            d.SurfaceComboBox.Items.Add("plane")
            d.SurfaceComboBox.SelectedIndex = 0
            Dim grid As DataGridView = d.PointsGrid
            Assert.Equal(7, grid.Rows.Count)
            Dim r As DataGridViewRow = grid.Rows(3)
            Assert.Equal(50.0, CDbl(r.Cells("colX").Value), 3)
            Assert.Equal(30.0, CDbl(r.Cells("colY").Value), 3)
            Assert.Equal(110.0, CDbl(r.Cells("colHeight").Value), 3)
        End Using
    End Sub

    <Fact>
    Public Sub IntersectionLineOptionsOfferTheSurfacesAndMoveTheLineOntoTheChosenOne()
        Using f As FenlaNia.frmETS_Profile = OpenWindow()
            Dim inter As New pInter("roads") With {.Surface = "tin", .Type = App.StringTable.sw(41308)}
            Dim s As New sInter With {.grPath = New System.Drawing.Drawing2D.GraphicsPath}
            s.grPath.AddLine(10.0F, 0.0F, 30.0F, 0.0F)
            inter.pointList.Add(s)
            f.cControl.addProfile(inter)
            Dim sym As profileSymbology = CType(f.cControl.ColSymbology("roads"), profileSymbology)
            Using o As New FenlaNia.frmETS_InterLineOptions(f)
                o.initInterLineProperties(sym)
                Assert.Equal({"plane", "tin"}, o.SurfaceCombo.Items.Cast(Of String)().OrderBy(Function(n) n).ToArray())
                o.SurfaceCombo.Text = "plane"
                o.LineTypeCombo.Text = "DashDot"
                Raise(o, "ApplyButton_Click")
            End Using
            Assert.Equal("plane", inter.Surface)
            Assert.Equal(System.Drawing.Drawing2D.DashStyle.DashDot, sym.line.style)
            ' Station 10 of the line lies at x = 30, y = 30: z = 90.
            Assert.Equal(90.0F, inter.pointList(0).grPath.PathPoints(0).Y, 3)
        End Using
    End Sub

    <Fact>
    Public Sub ProfileOnTheMapStandsEachHeightOffTheLineAtItsStation()
        Using f As FenlaNia.frmETS_Profile = OpenWindow(), v As New FenlaNia.frmETS_ProfileOnView(f)
            v.pPolyline = Line()
            v.cmbSurface.Text = "plane"
            v.txtBase.Text = "0"
            v.txtZScale.Text = "1"
            v.opLeft.Checked = True
            v.GetType().GetMethod("Main_CalcVertices", Inst).Invoke(v, Nothing)
            Dim data = CType(v.GetType().GetField("pDataSegments", Inst).GetValue(v), List(Of IPolyline))
            ' Stations 10 ... 50 lie between the line's ends: one line each, as long as the
            ' height (z = x + 60) times the scale, square to the line, on its left (north).
            Assert.Equal(5, data.Count)
            Assert.Equal(30.0, data(0).FromPoint.X, 3)
            Assert.Equal(30.0, data(0).ToPoint.X, 3)
            Assert.Equal(120.0, data(0).ToPoint.Y, 3)
            ' The line's ends get the vertex lines: 80 high at its start, 140 at its end.
            Dim ends = CType(v.GetType().GetField("pCrossSegments", Inst).GetValue(v), List(Of IPolyline))
            Assert.Equal({20.0, 80.0}, ends.Select(Function(l) l.FromPoint.X).ToArray())
            Assert.Equal({110.0, 170.0}, ends.Select(Function(l) l.ToPoint.Y).ToArray())
            v.opRight.Checked = True
            v.GetType().GetMethod("Main_CalcVertices", Inst).Invoke(v, Nothing)
            data = CType(v.GetType().GetField("pDataSegments", Inst).GetValue(v), List(Of IPolyline))
            Assert.Equal(-60.0, data(0).ToPoint.Y, 3)
        End Using
    End Sub

    <Fact>
    Public Sub AddingAPointLayerListsItsFieldsAndAddsItAsAPointProfile()
        Using f As FenlaNia.frmETS_Profile = OpenWindow()
            AddWells()
            Dim a As FenlaNia.frmETS_AddLayer = Nothing, fields() As String = Nothing
            Dim drive As EventHandler = Sub()
                a = Windows.Forms.Application.OpenForms.OfType(Of FenlaNia.frmETS_AddLayer)().FirstOrDefault()
                If a Is Nothing OrElse fields IsNot Nothing OrElse Not a.Visible Then Return
                a.cmbLay.SelectedIndex = 0
                fields = a.FieldListCombo.Items.Cast(Of String)().ToArray()
                a.cmbSurface.SelectedItem = "plane"
                a.FieldListCombo.SelectedItem = "NAME"
                a.BufferTextBox.Text = "10"
                a.GetType().GetMethod("AddWizard_FinishClick", Inst).Invoke(a, Nothing)
            End Sub
            AddHandler Windows.Forms.Application.Idle, drive
            ' The window's Add Layer action lists the map's feature layers for the dialog.
            f.exr.PerformClick()
            RemoveHandler Windows.Forms.Application.Idle, drive
            Assert.Equal({"wells"}, a.cmbLay.Items.Cast(Of String)().ToArray())
            Assert.Equal({"NAME", "DEPTH"}, fields)
            Assert.Equal({"DEPTH"}, a.FieldsCombo.Items.Cast(Of String)().ToArray())
            Assert.Equal(App.StringTable.GetStringSYS(41281), a.DisplayTypeCombo.Text)
            Assert.Single(a.defList)
            ' The profile it adds is drawn as points: the well 5 off the line at station 30.
            Dim pp As pPoint = CType(f.cControl.ColProfiles("wells"), pPoint)
            Assert.Equal(App.StringTable.GetStringSYS(41281), pp.Type)
            Dim sp As sPoint = Assert.Single(pp.pointList)
            Assert.Equal(30.0F, sp.Station, 3)
            ' It carries the category entry's field, which styles it from the definitions.
            Assert.Equal(App.StringTable.GetStringSYS(51009), sp.pCategory)
        End Using
    End Sub

    ''' <summary>Wells P1 at (50, 35) on ground 120 and P2 at (70, 30) on ground 130, with DEPTH
    ''' 12.5 and none, and SAND 2 and 4, within 10 of the line, read by each record type.</summary>
    <Fact>
    Public Sub PointFieldsAreReadAsDepthsStackedThicknessesOrElevations()
        TestSetup.MapWithPlane(m_dir)
        Dim p1 As IPoint = New ESRI.ArcGIS.Geometry.Point, p2 As IPoint = New ESRI.ArcGIS.Geometry.Point
        p1.PutCoords(50, 35)
        p2.PutCoords(70, 30)
        AddPointLayer("wells", False, {("DEPTH", ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble), ("SAND", ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble)}, New Object() {p1, 12.5, 2.0}, New Object() {p2, Nothing, 4.0})
        Dim S As Func(Of Integer, String) = AddressOf App.StringTable.GetStringSYS
        Dim defs = Function(names As String()) names.Select(Function(n) New graphDefinition(n, S(41301), n)).ToList()
        Dim heights = Function(l As List(Of sPoint)) l.Select(Function(p) (p.Station, p.pHeight, p.bHeight, p.pCategory)).ToArray()
        Const None As Single = -1000000000.0F
        Dim noData As String = App.StringTable.sw(42507)
        ' A depth field as bars runs from the ground down by the depth; P2's missing depth is no data.
        Assert.Equal({(30.0F, 120.0F, 107.5F, "DEPTH"), (50.0F, None, None, noData)},
                     heights(App.SurfaceLayerHelpers.ET_fillPointProfile(Line(), "wells", "plane", "", 10, S(41301), S(50835), False, defs({"DEPTH"}))))
        ' Stacked, SAND starts where DEPTH ended; below P2's missing depth it starts at the ground.
        Assert.Equal({(30.0F, 120.0F, 107.5F, "DEPTH"), (30.0F, 107.5F, 105.5F, "SAND"), (50.0F, None, None, noData), (50.0F, 130.0F, 126.0F, "SAND")},
                     heights(App.SurfaceLayerHelpers.ET_fillPointProfile(Line(), "wells", "plane", "", 10, S(41301), S(50835), True, defs({"DEPTH", "SAND"}))))
        ' As an elevation, SAND is the height itself; as a height above, it adds to the point's top.
        Assert.Equal({(30.0F, 2.0F, 120.0F, "SAND"), (50.0F, 4.0F, 130.0F, "SAND")},
                     heights(App.SurfaceLayerHelpers.ET_fillPointProfile(Line(), "wells", "plane", "", 10, S(41281), S(50865), False, defs({"SAND"}))))
        Assert.Equal({(30.0F, 122.0F, 120.0F, "SAND"), (50.0F, 134.0F, 130.0F, "SAND")},
                     heights(App.SurfaceLayerHelpers.ET_fillPointProfile(Line(), "wells", "plane", "", 10, S(41281), S(50854), False, defs({"SAND"}))))
    End Sub

    <Fact>
    Public Sub PointOptionsWithAWiderBufferAndLinesTakeInTheWellBesideTheLineAsALine()
        Using f As FenlaNia.frmETS_Profile = OpenWindow()
            AddWells()
            Dim pp As New pPoint("wells") With {.Type = App.StringTable.sw(41281), .Surface = "plane", .Buffer = 1}
            pp.definitionList.Add(New graphDefinition(App.StringTable.GetStringSYS(51009), pp.Type, "wells"))
            f.cControl.addProfile(pp)
            ' The tree takes the new profile as the window does when it is activated.
            f.ProfileTreeList.Roots = f.cControl.colNames
            Using o As New FenlaNia.frmETS_PointPointOptions(f, "wells")
                o.BufferBox.Text = "10"
                o.SurfaceCombo.Text = "tin"
                o.GraphTypeCombo.SelectedItem = App.StringTable.sw(41292)
                CType(o.DefinitionListView.Objects(0), graphDefinition).pColor = Drawing.Color.Blue
                Raise(o, "applySymbology")
            End Using
            ' The well lies 5 off the line at station 30; the surface there is z = 50 + 2 * 35.
            Assert.Equal("tin", pp.Surface)
            Assert.Equal(App.StringTable.sw(41292), pp.Type)
            Dim sp As sPoint = Assert.Single(pp.pointList)
            Assert.Equal(30.0F, sp.Station, 3)
            Assert.Equal(120.0F, sp.bHeight, 3)
            Assert.Equal(120.0, pp.MaxHeight, 3)
            ' The tree's row under the profile shows the definition's new colour.
            Dim row = f.ProfileTreeList.Items.Cast(Of BrightIdeasSoftware.OLVListItem)().Single(Function(i) f.ProfileTreeList.GetParent(i.RowObject) Is f.cControl.colNames(0))
            Assert.Equal(Drawing.Color.Blue.ToArgb(), CType(f.ProfileTreeList.SmallImageList.Images(row.ImageKey), Drawing.Bitmap).GetPixel(8, 8).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub ProfileOnTheLayoutTakesTheFramesScaleAndANameOfItsOwn()
        Using f As FenlaNia.frmETS_Profile = OpenWindow()
            Dim doc As IMxDocument = CType(FenlaNia.ETHelperFunctions.m_App.Document, IMxDocument)
            doc.FocusMap.SpatialReference = New ProjectedCoordinateSystem With {.WktText = "PROJCS[""plane"",UNIT[""Meter"",1.0]]"}
            ' 215.9 m of map across a letter page (8.5 in = 0.2159 m) is 1:1000.
            Dim env As IEnvelope = New Envelope
            env.PutCoords(0, 0, 215.9, 100)
            CType(doc.FocusMap, IActiveView).Extent = env
            Dim layout As IGraphicsContainer = CType(doc.PageLayout, IGraphicsContainer)
            layout.AddElement(New GroupElement With {.Name = "ETSProfile_LayoutGraphics"}, 0)
            Using l As New FenlaNia.frmETS_ProfileOnLayout(f)
                l.pPolyline = Line()
                Assert.Equal("1000", l.txtScale.Text)
                Raise(l, "cmdPreview_Click")
            End Using
            Dim names As New List(Of String)
            layout.Reset()
            Dim el As IElement = layout.Next()
            Do Until el Is Nothing
                names.Add(CType(el, IElementProperties).Name)
                el = layout.Next()
            Loop
            Assert.Equal({"ETSProfile_LayoutGraphics", "ETSProfile_LayoutGraphics1"}, names.OrderBy(Function(n) n).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub SavingInTheEditedLayerAddsAPointZAtEveryStation()
        Using f As FenlaNia.frmETS_Profile = OpenWindow()
            Dim layer As ILayer = AddPointLayer("stations", True, {("LevelHigh", ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString)})
            ' The edit session the user opens in ArcMap, on the layer the profile is saved in.
            Dim editor = CType(FenlaNia.ETHelperFunctions.m_App.FindExtensionByCLSID(New ESRI.ArcGIS.esriSystem.UID With {.Value = "esriEditor.Editor"}), ESRI.ArcGIS.Editor.IEditor)
            editor.StartEditing(Nothing)
            CType(editor, ESRI.ArcGIS.Editor.IEditLayers).SetCurrentLayer(CType(layer, IFeatureLayer), 0)
            Using d As New FenlaNia.frmETS_SaveInLayer(f)
                d.pPolyline = Line()
                d.SurfaceComboBox.Items.Add("plane")
                d.SurfaceComboBox.SelectedIndex = 0
                Raise(d, "btnSave_Click")
            End Using
            editor.StopEditing(True)
            Dim fc = CType(ESRI.ArcGIS.Geodatabase.StandInData.OpenLayer(IO.Path.Combine(m_dir, "stations.shp")), IFeatureLayer).FeatureClass
            Assert.Equal(7, fc.FeatureCount(Nothing))
            Dim cursor = fc.Search(Nothing, False)
            For i As Integer = 1 To 3
                cursor.NextFeature()
            Next
            ' The fourth station, 30 along the line, lies at (50, 30) where z = 110.
            Dim fourth = cursor.NextFeature()
            Dim p As IPoint = CType(fourth.Shape, IPoint)
            Assert.Equal({50.0, 30.0, 110.0}, {p.X, p.Y, p.Z})
            Assert.Equal("30", CStr(fourth.Value(fc.FindField("LevelHigh"))))
        End Using
    End Sub

End Class
