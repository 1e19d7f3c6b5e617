Option Explicit On

Imports FenlaNia
Imports System.Math
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices

Imports System.IO

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI

Namespace Global.App
Module SurfaceLayerHelpers

#Region "Surface Layer functions"

    ''' <summary>
    ''' Fills the picker with surface layers of gETISurfaceType, then the other feature
    ''' layers (all but multipoint). Entries are deduplicated by display text, and the first one is kept. Returns False
    ''' on any exception, which can leave the list partly filled.
    ''' </summary>
    Public Function ETS_PopulateSurfaceLayersCombo(ByVal frmSLCombo As LayerComboForm) As Boolean
        'Populate the passed comboBox with surface layers from the toc

        Dim allSurfaceLayers As New Collection
        Dim cbCurrentLayers As ComboBox = frmSLCombo.LayerComboBox
        Dim sCurrVal As String ' current value of the combo
        Dim bValueFound As Boolean
        Dim ii As Integer
        Dim sLayersAdded As New List(Of String)

        Try
            ' The text is read before Clear so the choice can be restored if it is still offered.
            sCurrVal = Trim(cbCurrentLayers.Text)
            cbCurrentLayers.Items.Clear()


            'DOQs
            allSurfaceLayers = ET_GfenlaNiaLayers(gETISurfaceType, True, 0)
            bValueFound = False

            If Not allSurfaceLayers Is Nothing AndAlso allSurfaceLayers.Count > 0 Then
                ' Collection indexes start at 1.
                For ii = 1 To allSurfaceLayers.Count


                    'check all layers, even though grids come up before TINs when looping through toc
                    If allSurfaceLayers.Item(ii).ToString = sCurrVal Then
                        bValueFound = True
                    End If
                    ' A name found in both lists appears once, at its surface-layer position.
                    If Not sLayersAdded.Contains(allSurfaceLayers.Item(ii).ToString) Then
                        cbCurrentLayers.Items.Add(allSurfaceLayers.Item(ii))
                        sLayersAdded.Add(allSurfaceLayers.Item(ii).ToString)
                    End If


                Next
            End If


            'also add feature layers (points; lines for the profile of a feature)
            allSurfaceLayers = ET_GetFeatureLayers(gETAllLayerType, True)
            If Not allSurfaceLayers Is Nothing Then
                If allSurfaceLayers.Count > 0 Then

                    For ii = 1 To allSurfaceLayers.Count

                        'check all layers, even though grids come up before TINs when looping through toc
                        If allSurfaceLayers.Item(ii).ToString = sCurrVal Then
                            bValueFound = True
                        End If
                        If Not sLayersAdded.Contains(allSurfaceLayers.Item(ii).ToString) Then
                            cbCurrentLayers.Items.Add(allSurfaceLayers.Item(ii))
                            sLayersAdded.Add(allSurfaceLayers.Item(ii).ToString)
                        End If


                    Next

                End If
            End If

            ' An empty previous text leaves Text untouched. A previous choice that is no longer
            ' listed is cleared.
            If Len(sCurrVal) Then
                If bValueFound Then
                    cbCurrentLayers.Text = sCurrVal
                Else
                    cbCurrentLayers.Text = String.Empty
                End If
            End If

            ETS_PopulateSurfaceLayersCombo = True
        Catch ex As Exception
            ETS_PopulateSurfaceLayersCombo = False
        Finally
            allSurfaceLayers = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Maps layer name to data path for the focus map's top-level layers. Layers that are not
    ''' raster, TIN or feature layers are skipped, and a repeated name keeps its first path. Returns
    ''' Nothing, not an empty dictionary, when the map has no layers or a call throws.
    ''' </summary>
    Public Function ETS_GetMapLayers() As Dictionary(Of String, String)
        'creates a collection of file names of all layers in the toc
        Dim layers As New Dictionary(Of String, String)
        Dim pApp As IApplication = FenlaNia.ETHelperFunctions.m_App
        Dim pDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pDoc.FocusMap
        Dim ii As Integer
        Dim sFN As String
        Dim layer As ILayer
        Dim sName As String

        Try

            If pMap.LayerCount = 0 Then Return Nothing

            For ii = 0 To pMap.LayerCount - 1
                layer = pMap.Layer(ii)
                sName = layer.Name
                sFN = String.Empty

                If TypeOf layer Is IRasterLayer Then
                    Dim pLayer As IRasterLayer = layer
                    sFN = pLayer.FilePath
                    If Not layers.ContainsKey(sName) Then
                        layers.Add(sName, sFN)
                    End If
                ElseIf TypeOf layer Is ITinLayer Then
                    Dim pLayer As ITinLayer2 = layer
                    Dim pGDS As IDataset = pLayer.Dataset
                    Dim pWS As IWorkspace = pGDS.Workspace
                    ' Workspace path P and dataset name N give "P\N".
                    sFN = pWS.PathName & "\" & pGDS.Name
                    If Not layers.ContainsKey(sName) Then
                        layers.Add(sName, sFN)
                    End If
                ElseIf TypeOf layer Is IFeatureLayer Then
                    Dim pLayer As IFeatureLayer = layer
                    Dim pFC As IFeatureClass = pLayer.FeatureClass
                    Dim pGDS As IDataset = pFC
                    Dim pWS As IWorkspace = pGDS.Workspace
                    sFN = pWS.PathName & "\" & pGDS.Name
                    If Not layers.ContainsKey(sName) Then
                        layers.Add(sName, sFN)
                    End If
                End If

            Next

            Return layers
        Catch ex As Exception
            Return Nothing
        Finally
            ' This runs on every exit, including the early Return Nothing.
            ETReleaseObject(pDoc)
            ETReleaseObject(pMap)
        End Try

    End Function


#Region "Profiles along a line"

    ' A height that a surface does not give (outside it, or NoData) is this value throughout the
    ' chart, the forms and the project files.
    Private Const NO_HEIGHT As Single = -1000000000.0F

    ''' <summary>
    ''' One profile for every surface layer of the map (raster, Esri TIN, PolygonZ TIN) that gives
    ''' heights along the line, keyed by layer name; Nothing when none does.
    ''' </summary>
    Public Function calculateColProfile(ByVal pPolyline As IPolyline) As Collection
        Dim colProfile As New Collection
        Try
            Dim surfaces As Collection = ET_GfenlaNiaLayers(gETISurfaceType, False, 0)
            If surfaces Is Nothing Then Return Nothing
            For Each sName As Object In surfaces
                Dim prof As FenlaNia.ZalsaZo.Profile = ET_updateChartVC(sName.ToString, pPolyline)
                If prof IsNot Nothing AndAlso Not colProfile.Contains(prof.Name) Then colProfile.Add(prof, prof.Name)
            Next
            If colProfile.Count = 0 Then Return Nothing
            Return colProfile
        Catch ex As Exception
            LogFile.ET_WriteLogEntry("Error: " & ex.Message & SpatialFunctions.ET_GetVerString(), "SurfaceLayerHelpers.calculateColProfile", False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The profile of the line's own Z values, one point at each vertex ("Total Curve"); a vertex
    ''' without Z gets no height.
    ''' </summary>
    Public Function setProfile(ByVal pPolyline As IPolyline) As FenlaNia.ZalsaZo.Profile
        Try
            Dim prof As New FenlaNia.ZalsaZo.Profile(StringTable.sw(66778))
            prof.Type = "Total Curve"
            prof.Source = String.Empty
            Dim pc As IPointCollection = pPolyline
            Dim station As Double = 0
            For i As Integer = 0 To pc.PointCount - 1
                Dim pt As IPoint = pc.Point(i)
                If i > 0 Then station += Sqrt((pt.X - pc.Point(i - 1).X) ^ 2 + (pt.Y - pc.Point(i - 1).Y) ^ 2)
                Dim pp As New FenlaNia.ZalsaZo.profPoint
                pp.Station = CSng(station)
                pp.Height = If(Double.IsNaN(pt.Z), NO_HEIGHT, CSng(pt.Z))
                pp.Type = FenlaNia.ZalsaZo.PointType.Vertex
                prof.pointList.Add(pp)
            Next
            Return FinishProfile(prof)
        Catch ex As Exception
            LogFile.ET_WriteLogEntry("Error: " & ex.Message & SpatialFunctions.ET_GetVerString(), "SurfaceLayerHelpers.setProfile", False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The profile of the surface layer surfName along the line: a point at every vertex and every
    ''' sample distance (AppConfig SampleDistance). Nothing when there is no such surface or it gives
    ''' no height anywhere on the line.
    ''' </summary>
    Public Function ET_updateChartVC(ByVal surfName As String, ByVal pPolyline As IPolyline) As FenlaNia.ZalsaZo.Profile
        Try
            Dim sSource As String = String.Empty
            Dim sType As String = String.Empty
            Dim surf As Func(Of Double, Double, Double) = OpenSurface(surfName, sSource, sType)
            If surf Is Nothing OrElse pPolyline Is Nothing Then Return Nothing
            Dim prof As New FenlaNia.ZalsaZo.Profile(surfName)
            prof.Type = sType
            prof.Source = sSource
            For Each st As Double() In SampleStations(pPolyline, AppConfig.Settings.SampleDistance)
                Dim z As Double = surf(st(1), st(2))
                Dim pp As New FenlaNia.ZalsaZo.profPoint
                pp.Station = CSng(st(0))
                pp.Height = If(Double.IsNaN(z), NO_HEIGHT, CSng(z))
                pp.Type = CInt(st(3))
                prof.pointList.Add(pp)
            Next
            Return FinishProfile(prof)
        Catch ex As Exception
            LogFile.ET_WriteLogEntry("Error: " & ex.Message & SpatialFunctions.ET_GetVerString(), "SurfaceLayerHelpers.ET_updateChartVC", False)
            Return Nothing
        End Try
    End Function

    ''' <summary>The height of the surface layer surfName at a point; -1000000000 where it has none.</summary>
    Public Function ETdirectChargeInfo(ByVal surfName As String, ByVal pPoint As IPoint) As Double
        Dim surf As Func(Of Double, Double, Double) = OpenSurface(surfName, String.Empty, String.Empty)
        If surf Is Nothing OrElse pPoint Is Nothing Then Return NO_HEIGHT
        Dim z As Double = surf(pPoint.X, pPoint.Y)
        If Double.IsNaN(z) Then Return NO_HEIGHT
        Return z
    End Function

    ''' <summary>
    ''' Where the line crosses the features of a polyline or polygon layer: a crossing of a polyline
    ''' is one station, a polygon the stretches of the line inside it (sampled at the sample
    ''' distance, so the heights laid on later follow the ground). Description is the feature's
    ''' value in nameField.
    ''' </summary>
    Public Function ET_fillSurfaceProfile(ByVal pPolyline As IPolyline, ByVal layerName As String, ByVal nameField As String) As List(Of FenlaNia.ZalsaZo.sInter)
        Dim result As New List(Of FenlaNia.ZalsaZo.sInter)
        Try
            Dim pFL As IFeatureLayer = ET_getLayer(layerName)
            If pFL Is Nothing Then Return result
            Dim pFC As IFeatureClass = pFL.FeatureClass
            Dim fieldIx As Integer = If(String.IsNullOrEmpty(nameField), -1, pFC.FindField(nameField))
            Dim line As List(Of Double()) = Vertices(pPolyline)
            Dim step1 As Double = AppConfig.Settings.SampleDistance
            Dim cursor As IFeatureCursor = pFC.Search(Nothing, False)
            Dim pF As IFeature = cursor.NextFeature
            Dim colorIx As Integer = 0
            While pF IsNot Nothing
                Dim desc As String = If(fieldIx > -1, Convert.ToString(pF.Value(fieldIx)), String.Empty)
                Dim rings As List(Of List(Of Double())) = Parts(pF.Shape)
                Dim cuts As New List(Of Double)
                For Each ring As List(Of Double()) In rings
                    cuts.AddRange(Crossings(line, ring))
                Next
                cuts.Sort()
                If pFC.ShapeType = esriGeometryType.esriGeometryPolygon Then
                    ' The stretches inside: between the crossings, where the midpoint lies inside.
                    Dim ends As New List(Of Double) From {0.0}
                    ends.AddRange(cuts)
                    ends.Add(pPolyline.Length)
                    For k As Integer = 0 To ends.Count - 2
                        Dim a As Double = ends(k), b As Double = ends(k + 1)
                        If b - a <= 0 Then Continue For
                        Dim mid() As Double = PointAt(line, (a + b) / 2)
                        If Not InsideRings(rings, mid(0), mid(1)) Then Continue For
                        Dim pts As New List(Of PointF) From {New PointF(CSng(a), 0)}
                        If step1 > 0 Then
                            Dim s As Double = (Floor(a / step1) + 1) * step1
                            While s < b
                                pts.Add(New PointF(CSng(s), 0))
                                s += step1
                            End While
                        End If
                        pts.Add(New PointF(CSng(b), 0))
                        result.Add(NewInter(pts, colorIx, desc))
                    Next
                Else
                    For Each c As Double In cuts
                        result.Add(NewInter(New List(Of PointF) From {New PointF(CSng(c), 0), New PointF(CSng(c), 0)}, colorIx, desc))
                    Next
                End If
                colorIx += 1
                pF = cursor.NextFeature
            End While
        Catch ex As Exception
            LogFile.ET_WriteLogEntry("Error: " & ex.Message & SpatialFunctions.ET_GetVerString(), "SurfaceLayerHelpers.ET_fillSurfaceProfile", False)
        End Try
        Return result
    End Function

    Private Function NewInter(ByVal pts As List(Of PointF), ByVal colorIx As Integer, ByVal desc As String) As FenlaNia.ZalsaZo.sInter
        Dim si As New FenlaNia.ZalsaZo.sInter
        si.grPath = New Drawing2D.GraphicsPath
        si.grPath.AddLines(pts.ToArray)
        si.Color = colorIx
        si.Description = desc
        Return si
    End Function

    ''' <summary>
    ''' The points of a point layer within buffer of the line, in station order, one entry per
    ''' definition in defList's order, with pCategory the definition's pField. Ground is the
    ''' surface's height at the point (none without a surface), top the point's own Z or else the
    ''' ground. The category entry (51009) is the point itself: pHeight top, bHeight ground. A field
    ''' definition turns the feature's value v into a height h from a base: with record type 50835
    ''' h = base - v, with 50854 h = base + v, with any other h = v. The base is top, or, when
    ''' stacked, where the point's previous field entry ended. Points display puts the entry at h
    ''' (pHeight h, bHeight ground); Lines and Bars run from the base (pHeight) to h (bHeight). A
    ''' null value gives no heights and the no-data category (42507). Description is the value in
    ''' nameField.
    ''' </summary>
    Public Function ET_fillPointProfile(ByVal pPolyline As IPolyline, ByVal layerName As String, ByVal surfName As String, ByVal nameField As String, ByVal buffer As Single, ByVal dType As String, ByVal elevationType As String, ByVal bStacked As Boolean, ByVal defList As List(Of FenlaNia.ZalsaZo.graphDefinition)) As List(Of FenlaNia.ZalsaZo.sPoint)
        Dim result As New List(Of FenlaNia.ZalsaZo.sPoint)
        Try
            Dim pFL As IFeatureLayer = ET_getLayer(layerName)
            If pFL Is Nothing Then Return result
            Dim pFC As IFeatureClass = pFL.FeatureClass
            Dim fieldIx As Integer = If(String.IsNullOrEmpty(nameField), -1, pFC.FindField(nameField))
            Dim surf As Func(Of Double, Double, Double) = OpenSurface(surfName, String.Empty, String.Empty)
            Dim line As List(Of Double()) = Vertices(pPolyline)
            Dim cursor As IFeatureCursor = pFC.Search(Nothing, False)
            Dim pF As IFeature = cursor.NextFeature
            While pF IsNot Nothing
                Dim pt As IPoint = TryCast(pF.Shape, IPoint)
                If pt IsNot Nothing Then
                    Dim dist As Double, station As Double
                    Nearest(line, pt.X, pt.Y, station, dist)
                    If dist <= buffer Then
                        Dim zs As Double = If(surf Is Nothing, Double.NaN, surf(pt.X, pt.Y))
                        Dim ground As Single = If(Double.IsNaN(zs), NO_HEIGHT, CSng(zs))
                        Dim top As Single = If(Double.IsNaN(pt.Z), ground, CSng(pt.Z))
                        Dim fromH As Single = top
                        Dim desc As String = If(fieldIx > -1, Convert.ToString(pF.Value(fieldIx)), String.Empty)
                        For Each def As FenlaNia.ZalsaZo.graphDefinition In defList
                            Dim sp As New FenlaNia.ZalsaZo.sPoint
                            sp.Station = CSng(station)
                            sp.Description = desc
                            sp.pCategory = def.pField
                            If def.pField = StringTable.GetStringSYS(51009) Then
                                sp.pHeight = top
                                sp.bHeight = ground
                            Else
                                Dim v As Object = pF.Value(pFC.FindField(def.pField))
                                If v Is Nothing OrElse IsDBNull(v) Then
                                    sp.pHeight = NO_HEIGHT
                                    sp.bHeight = NO_HEIGHT
                                    sp.pCategory = StringTable.sw(42507)
                                Else
                                    Dim base As Single = If(bStacked, fromH, top)
                                    Dim h As Single
                                    If elevationType = StringTable.GetStringSYS(50835) Then
                                        h = If(base = NO_HEIGHT, NO_HEIGHT, base - CSng(v))
                                    ElseIf elevationType = StringTable.GetStringSYS(50854) Then
                                        h = If(base = NO_HEIGHT, NO_HEIGHT, base + CSng(v))
                                    Else
                                        h = CSng(v)
                                    End If
                                    If dType = StringTable.GetStringSYS(41281) Then
                                        sp.pHeight = h
                                        sp.bHeight = ground
                                    Else
                                        sp.pHeight = base
                                        sp.bHeight = h
                                    End If
                                    fromH = h
                                End If
                            End If
                            result.Add(sp)
                        Next
                    End If
                End If
                pF = cursor.NextFeature
            End While
            ' A stable sort, so a point's entries keep the definitions' order.
            result = result.OrderBy(Function(a) a.Station).ToList()
        Catch ex As Exception
            LogFile.ET_WriteLogEntry("Error: " & ex.Message & SpatialFunctions.ET_GetVerString(), "SurfaceLayerHelpers.ET_fillPointProfile", False)
        End Try
        Return result
    End Function

    ''' <summary>Lays each crossing path on the surface profile: its height at every station.</summary>
    Public Sub InterpolateProfile(ByRef inter As FenlaNia.ZalsaZo.pInter, ByRef surface As FenlaNia.ZalsaZo.Profile)
        For i As Integer = 0 To inter.pointList.Count - 1
            Dim s As FenlaNia.ZalsaZo.sInter = inter.pointList(i)
            Dim pts As New List(Of PointF)
            For Each pt As PointF In s.grPath.PathPoints
                pts.Add(New PointF(pt.X, HeightAt(surface, pt.X)))
            Next
            s.grPath = New Drawing2D.GraphicsPath
            If pts.Count > 1 Then s.grPath.AddLines(pts.ToArray)
            inter.pointList(i) = s
        Next
    End Sub

    ''' <summary>The profile's height at a station, linear between its points; none outside it.</summary>
    Private Function HeightAt(ByVal surface As FenlaNia.ZalsaZo.Profile, ByVal station As Single) As Single
        Dim prev As FenlaNia.ZalsaZo.profPoint
        Dim first As Boolean = True
        For Each p As FenlaNia.ZalsaZo.profPoint In surface.pointList
            If p.Station >= station Then
                If p.Station = station Then Return p.Height
                If first Then Return NO_HEIGHT
                If p.Height = NO_HEIGHT OrElse prev.Height = NO_HEIGHT Then Return NO_HEIGHT
                Return prev.Height + (p.Height - prev.Height) * (station - prev.Station) / (p.Station - prev.Station)
            End If
            prev = p
            first = False
        Next
        Return NO_HEIGHT
    End Function

    ''' <summary>
    ''' Metres to the linear unit of the surface named profileName (its spatial reference's unit);
    ''' 1 when the surface has no projected unit.
    ''' </summary>
    Public Function GetLinearUnitFactor(ByVal profileName As String) As Double
        Try
            Dim pGeo As IGeoDataset = TryCast(LayerData(FindLayer(profileName)), IGeoDataset)
            If pGeo Is Nothing Then Return 1.0
            Dim pPCS As IProjectedCoordinateSystem = TryCast(pGeo.SpatialReference, IProjectedCoordinateSystem)
            If pPCS Is Nothing OrElse pPCS.CoordinateUnit Is Nothing Then Return 1.0
            Dim m As Double = pPCS.CoordinateUnit.MetersPerUnit
            If m <= 0 Then Return 1.0
            Return 1.0 / m
        Catch ex As Exception
            Return 1.0
        End Try
    End Function

    ''' <summary>
    ''' The cross section at WindowInterop.RunningTotal along WindowInterop.CurrentPolyline: a line
    ''' MeasuredLength long, square to the line there and centred on it, drawn on the map and
    ''' profiled in the profile window.
    ''' </summary>
    Public Sub AnimateProfile()
        Try
            Dim pSection As IPolyline = CrossSectionAt(WindowInterop.CurrentPolyline, WindowInterop.RunningTotal, WindowInterop.MeasuredLength)
            GraphicElementHelpers.ETS_DeleteGraphicElements(StringTable.sw(66797), True, False)
            GraphicElementHelpers.ETS_DrawPolyline(pSection, True, StringTable.sw(66797), 255, 2, 0)
            If WindowInterop.ProfileForm IsNot Nothing Then WindowInterop.ProfileForm.newProfile(pSection)
        Catch ex As Exception
            LogFile.ET_WriteLogEntry("Error: " & ex.Message & SpatialFunctions.ET_GetVerString(), "SurfaceLayerHelpers.AnimateProfile", False)
        End Try
    End Sub

    ''' <summary>A line sectionLength long, square to the polyline at station and centred on it,
    ''' from its left to its right side.</summary>
    Public Function CrossSectionAt(ByVal pPolyline As IPolyline, ByVal station As Double, ByVal sectionLength As Double) As IPolyline
        Dim at() As Double = PointAt(Vertices(pPolyline), station)
        Dim half As Double = sectionLength / 2
        ' at(2), at(3): the direction of the segment holding the station; its left normal is (-dy, dx).
        Dim nx As Double = -at(3), ny As Double = at(2)
        Dim pSection As IPolyline = New Polyline
        Dim pc As IPointCollection = pSection
        Dim p0 As IPoint = New Point, p1 As IPoint = New Point
        p0.PutCoords(at(0) + nx * half, at(1) + ny * half)
        p1.PutCoords(at(0) - nx * half, at(1) - ny * half)
        pc.AddPoint(p0)
        pc.AddPoint(p1)
        Return pSection
    End Function

    ''' <summary>
    ''' A line dHeight long standing square on the segment pFrom-pTo, at pFrom when bAtFrom, else at
    ''' pTo, to the right of the direction from pFrom to pTo (to its left for a negative height).
    ''' </summary>
    Public Function CreateOffsetLine(ByVal pFrom As IPoint, ByVal pTo As IPoint, ByVal dHeight As Double, ByVal bAtFrom As Boolean) As IPolyline
        Dim dx As Double = pTo.X - pFrom.X, dy As Double = pTo.Y - pFrom.Y
        Dim len As Double = Sqrt(dx * dx + dy * dy)
        Dim pLine As IPolyline = New Polyline
        If len = 0 Then Return pLine
        Dim pAt As IPoint = If(bAtFrom, pFrom, pTo)
        Dim p0 As IPoint = New Point, p1 As IPoint = New Point
        p0.PutCoords(pAt.X, pAt.Y)
        ' (dy, -dx) is the right normal of the direction (dx, dy).
        p1.PutCoords(pAt.X + dy / len * dHeight, pAt.Y - dx / len * dHeight)
        Dim pc As IPointCollection = pLine
        pc.AddPoint(p0)
        pc.AddPoint(p1)
        Return pLine
    End Function

    ''' <summary>
    ''' Writes every profile of the chart to a CSV file, one row per point: profile, type, station,
    ''' height, base height and description (points and crossings). False when it can't be written.
    ''' </summary>
    Public Function ET_SaveAllProfilesToCSV(ByVal sFile As String, ByVal sMode As String, ByVal chart As FenlaNia.ZalsaZo.chartControl) As Boolean
        Dim ic As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Try
            Using w As New StreamWriter(sFile, False)
                w.WriteLine("Profile,Type,Station,Height,Base,Description")
                For Each item As Object In chart.ColProfiles
                    If TypeOf item Is FenlaNia.ZalsaZo.Profile Then
                        Dim p As FenlaNia.ZalsaZo.Profile = item
                        For Each pp As FenlaNia.ZalsaZo.profPoint In p.pointList
                            w.WriteLine(String.Join(",", p.Name, p.Type, pp.Station.ToString(ic), pp.Height.ToString(ic), String.Empty, String.Empty))
                        Next
                    ElseIf TypeOf item Is FenlaNia.ZalsaZo.pPoint Then
                        Dim p As FenlaNia.ZalsaZo.pPoint = item
                        For Each sp As FenlaNia.ZalsaZo.sPoint In p.pointList
                            w.WriteLine(String.Join(",", p.Name, p.Type, sp.Station.ToString(ic), sp.pHeight.ToString(ic), sp.bHeight.ToString(ic), sp.Description))
                        Next
                    ElseIf TypeOf item Is FenlaNia.ZalsaZo.pInter Then
                        Dim p As FenlaNia.ZalsaZo.pInter = item
                        For Each si As FenlaNia.ZalsaZo.sInter In p.pointList
                            If si.grPath Is Nothing OrElse si.grPath.PointCount = 0 Then Continue For
                            For Each pf As PointF In si.grPath.PathPoints
                                w.WriteLine(String.Join(",", p.Name, p.Type, pf.X.ToString(ic), pf.Y.ToString(ic), String.Empty, si.Description))
                            Next
                        Next
                    End If
                Next
            End Using
            Return True
        Catch ex As Exception
            LogFile.ET_WriteLogEntry("Error: " & ex.Message & SpatialFunctions.ET_GetVerString(), "SurfaceLayerHelpers.ET_SaveAllProfilesToCSV", False)
            Return False
        End Try
    End Function

    ''' <summary>The first feature layer of the map whose shape type is in geomTypes (visible ones
    ''' only when bVisible): the layer profiles are saved into. Nothing when there is none.</summary>
    Public Function ETS_GetFirstFeatureLayer(ByVal geomTypes As List(Of esriGeometryType), ByVal bVisible As Boolean, ByVal bZAware As Boolean) As IFeatureLayer
        Dim pMap As IMap = CType(FenlaNia.ETHelperFunctions.m_App.Document, IMxDocument).FocusMap
        For i As Integer = 0 To pMap.LayerCount - 1
            Dim pFL As IFeatureLayer = TryCast(pMap.Layer(i), IFeatureLayer)
            If pFL Is Nothing OrElse pFL.FeatureClass Is Nothing Then Continue For
            If bVisible AndAlso Not pFL.Visible Then Continue For
            If geomTypes.Contains(pFL.FeatureClass.ShapeType) Then Return pFL
        Next
        Return Nothing
    End Function

#End Region

#Region "Surface sampling"

    Private Function FindLayer(ByVal name As String) As ILayer
        Dim pMap As IMap = CType(FenlaNia.ETHelperFunctions.m_App.Document, IMxDocument).FocusMap
        For i As Integer = 0 To pMap.LayerCount - 1
            If pMap.Layer(i).Name = name Then Return pMap.Layer(i)
        Next
        Return Nothing
    End Function

    Private Function LayerData(ByVal pLayer As ILayer) As Object
        If TypeOf pLayer Is IRasterLayer Then Return CType(pLayer, IRasterLayer).Raster
        If TypeOf pLayer Is ITinLayer Then Return CType(pLayer, ITinLayer).Dataset
        If TypeOf pLayer Is IFeatureLayer Then Return CType(pLayer, IFeatureLayer).FeatureClass
        Return Nothing
    End Function

    ''' <summary>
    ''' The heights of the surface layer named name as a function of x, y (NaN where it has none):
    ''' a raster or an Esri TIN through ISurface, a PolygonZ TIN through the plane of the triangle
    ''' holding the point. Nothing when no such layer is in the map.
    ''' </summary>
    Private Function OpenSurface(ByVal name As String, ByRef sSource As String, ByRef sType As String) As Func(Of Double, Double, Double)
        If String.IsNullOrEmpty(name) OrElse FenlaNia.ETHelperFunctions.m_App Is Nothing Then Return Nothing
        Dim pLayer As ILayer = FindLayer(name)
        Dim data As Object = LayerData(pLayer)
        If data Is Nothing Then Return Nothing
        Dim ds As IDataset = TryCast(data, IDataset)
        Dim surf As ISurface = Nothing
        If TypeOf pLayer Is IRasterLayer Then
            Dim rs As New RasterSurface
            rs.PutRaster(CType(data, IRaster), 0)
            surf = rs
            sType = gETPointType
            sSource = CType(pLayer, IRasterLayer).FilePath
        ElseIf TypeOf pLayer Is ITinLayer Then
            surf = TryCast(data, ISurface)
            sType = gETBreakDelineateType
            If ds IsNot Nothing Then sSource = ds.Workspace.PathName & "\" & ds.Name
        End If
        If surf IsNot Nothing Then
            Return Function(x As Double, y As Double)
                       Dim p As IPoint = New Point
                       p.PutCoords(x, y)
                       Return surf.GetElevation(p)
                   End Function
        End If
        Dim pFC As IFeatureClass = TryCast(data, IFeatureClass)
        If pFC Is Nothing OrElse pFC.ShapeType <> esriGeometryType.esriGeometryPolygon Then Return Nothing
        sType = gETTINBREAKAREA
        If ds IsNot Nothing Then sSource = ds.Workspace.PathName & "\" & ds.Name
        ' The triangles, read once: three vertices x, y, z each.
        Dim tris As New List(Of Double())
        Dim cursor As IFeatureCursor = pFC.Search(Nothing, False)
        Dim pF As IFeature = cursor.NextFeature
        While pF IsNot Nothing
            Dim pc As IPointCollection = TryCast(pF.Shape, IPointCollection)
            If pc IsNot Nothing AndAlso pc.PointCount >= 3 Then
                Dim t(8) As Double
                For k As Integer = 0 To 2
                    t(k * 3) = pc.Point(k).X : t(k * 3 + 1) = pc.Point(k).Y : t(k * 3 + 2) = pc.Point(k).Z
                Next
                tris.Add(t)
            End If
            pF = cursor.NextFeature
        End While
        Return Function(x As Double, y As Double)
                   For Each t As Double() In tris
                       Dim d As Double = (t(4) - t(7)) * (t(0) - t(6)) + (t(6) - t(3)) * (t(1) - t(7))
                       If d = 0 Then Continue For
                       Dim a As Double = ((t(4) - t(7)) * (x - t(6)) + (t(6) - t(3)) * (y - t(7))) / d
                       Dim b As Double = ((t(7) - t(1)) * (x - t(6)) + (t(0) - t(6)) * (y - t(7))) / d
                       Dim c As Double = 1 - a - b
                       If a >= -0.000000001 AndAlso b >= -0.000000001 AndAlso c >= -0.000000001 Then Return a * t(2) + b * t(5) + c * t(8)
                   Next
                   Return Double.NaN
               End Function
    End Function

    ''' <summary>The vertices of a line or ring as x, y.</summary>
    Private Function Vertices(ByVal pGeom As IGeometry) As List(Of Double())
        Dim l As New List(Of Double())
        Dim pc As IPointCollection = pGeom
        For i As Integer = 0 To pc.PointCount - 1
            l.Add(New Double() {pc.Point(i).X, pc.Point(i).Y})
        Next
        Return l
    End Function

    ''' <summary>The parts (rings or paths) of a polygon or polyline as vertex lists.</summary>
    Private Function Parts(ByVal pGeom As IGeometry) As List(Of List(Of Double()))
        Dim l As New List(Of List(Of Double()))
        Dim gc As IGeometryCollection = TryCast(pGeom, IGeometryCollection)
        If gc IsNot Nothing AndAlso gc.GeometryCount > 0 Then
            For i As Integer = 0 To gc.GeometryCount - 1
                l.Add(Vertices(gc.Geometry(i)))
            Next
        Else
            l.Add(Vertices(pGeom))
        End If
        Return l
    End Function

    ''' <summary>Station, x, y and point type (vertex or sample station) along a line, in order.</summary>
    Private Function SampleStations(ByVal pPolyline As IPolyline, ByVal stepLength As Double) As List(Of Double())
        Dim l As New List(Of Double())
        Dim v As List(Of Double()) = Vertices(pPolyline)
        If v.Count = 0 Then Return l
        Dim total As Double = 0
        l.Add(New Double() {0, v(0)(0), v(0)(1), FenlaNia.ZalsaZo.PointType.Vertex})
        For i As Integer = 1 To v.Count - 1
            Dim dx As Double = v(i)(0) - v(i - 1)(0), dy As Double = v(i)(1) - v(i - 1)(1)
            Dim len As Double = Sqrt(dx * dx + dy * dy)
            If stepLength > 0 AndAlso len > 0 Then
                Dim s As Double = (Floor(total / stepLength) + 1) * stepLength
                While s < total + len - 0.000000001
                    Dim f As Double = (s - total) / len
                    l.Add(New Double() {s, v(i - 1)(0) + f * dx, v(i - 1)(1) + f * dy, FenlaNia.ZalsaZo.PointType.Station})
                    s += stepLength
                End While
            End If
            total += len
            l.Add(New Double() {total, v(i)(0), v(i)(1), FenlaNia.ZalsaZo.PointType.Vertex})
        Next
        Return l
    End Function

    ''' <summary>x, y and the unit direction of the line at a station (clamped to the line).</summary>
    Private Function PointAt(ByVal v As List(Of Double()), ByVal station As Double) As Double()
        Dim total As Double = 0
        For i As Integer = 1 To v.Count - 1
            Dim dx As Double = v(i)(0) - v(i - 1)(0), dy As Double = v(i)(1) - v(i - 1)(1)
            Dim len As Double = Sqrt(dx * dx + dy * dy)
            If len > 0 AndAlso (station <= total + len OrElse i = v.Count - 1) Then
                Dim f As Double = Max(0, Min(1, (station - total) / len))
                Return New Double() {v(i - 1)(0) + f * dx, v(i - 1)(1) + f * dy, dx / len, dy / len}
            End If
            total += len
        Next
        Return New Double() {v(0)(0), v(0)(1), 1, 0}
    End Function

    ''' <summary>The stations where the line crosses a path.</summary>
    Private Function Crossings(ByVal line As List(Of Double()), ByVal path As List(Of Double())) As List(Of Double)
        Dim l As New List(Of Double)
        Dim total As Double = 0
        For i As Integer = 1 To line.Count - 1
            Dim ax As Double = line(i - 1)(0), ay As Double = line(i - 1)(1)
            Dim rx As Double = line(i)(0) - ax, ry As Double = line(i)(1) - ay
            Dim len As Double = Sqrt(rx * rx + ry * ry)
            For k As Integer = 1 To path.Count - 1
                Dim bx As Double = path(k - 1)(0), by As Double = path(k - 1)(1)
                Dim sx As Double = path(k)(0) - bx, sy As Double = path(k)(1) - by
                Dim den As Double = rx * sy - ry * sx
                If den = 0 Then Continue For
                Dim t As Double = ((bx - ax) * sy - (by - ay) * sx) / den
                Dim u As Double = ((bx - ax) * ry - (by - ay) * rx) / den
                If t >= 0 AndAlso t <= 1 AndAlso u >= 0 AndAlso u < 1 Then l.Add(total + t * len)
            Next
            total += len
        Next
        Return l
    End Function

    Private Function InsideRings(ByVal rings As List(Of List(Of Double())), ByVal x As Double, ByVal y As Double) As Boolean
        Dim inside As Boolean = False
        For Each r As List(Of Double()) In rings
            Dim j As Integer = r.Count - 1
            For i As Integer = 0 To r.Count - 1
                If ((r(i)(1) > y) <> (r(j)(1) > y)) AndAlso (x < (r(j)(0) - r(i)(0)) * (y - r(i)(1)) / (r(j)(1) - r(i)(1)) + r(i)(0)) Then inside = Not inside
                j = i
            Next
        Next
        Return inside
    End Function

    ''' <summary>The station of the point of the line nearest x, y and the distance to it.</summary>
    Private Sub Nearest(ByVal line As List(Of Double()), ByVal x As Double, ByVal y As Double, ByRef station As Double, ByRef dist As Double)
        Dim total As Double = 0
        dist = Double.MaxValue
        For i As Integer = 1 To line.Count - 1
            Dim ax As Double = line(i - 1)(0), ay As Double = line(i - 1)(1)
            Dim dx As Double = line(i)(0) - ax, dy As Double = line(i)(1) - ay
            Dim len2 As Double = dx * dx + dy * dy
            Dim f As Double = If(len2 = 0, 0, Max(0, Min(1, ((x - ax) * dx + (y - ay) * dy) / len2)))
            Dim d As Double = Sqrt((ax + f * dx - x) ^ 2 + (ay + f * dy - y) ^ 2)
            If d < dist Then dist = d : station = total + f * Sqrt(len2)
            total += Sqrt(len2)
        Next
    End Sub

    ''' <summary>Sets the profile's station and height range (points without a height left out);
    ''' Nothing when no point has a height.</summary>
    Private Function FinishProfile(ByVal prof As FenlaNia.ZalsaZo.Profile) As FenlaNia.ZalsaZo.Profile
        Dim any As Boolean = False
        prof.MinHeight = Double.MaxValue
        prof.MaxHeight = Double.MinValue
        For Each pp As FenlaNia.ZalsaZo.profPoint In prof.pointList
            If pp.Height = NO_HEIGHT Then Continue For
            any = True
            prof.MinHeight = Min(prof.MinHeight, pp.Height)
            prof.MaxHeight = Max(prof.MaxHeight, pp.Height)
        Next
        If Not any Then Return Nothing
        prof.MinStationing = prof.pointList(0).Station
        prof.MaxStationing = prof.pointList(prof.pointList.Count - 1).Station
        Return prof
    End Function

#End Region

    Public Structure profStruct
        Dim station As Double
        Dim height As Double
        Dim typ As Integer
    End Structure

#End Region

End Module
End Namespace
