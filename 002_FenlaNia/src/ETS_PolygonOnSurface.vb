' Provides an ArcMap tool that lets the user sketch a polygon on the map and turns its boundary
' into a polygon derived from a surface profile, for the surface named by
' WindowInterop.ProfileName. OnClick caches the display transformation, screen display and editor
' snapping environment that OnMouseMove relies on. OnMouseMove tracks the cursor position in
' m_PLocHelper, and OnMouseDown feeds that position into a rubber-band polygon feedback.
' OnDblClick ends the sketch, samples the surface along the boundary and either inserts a feature
' into the current edit layer or draws a graphic. Editor events keep boolEditCheck current, and
' that flag chooses between the two outputs.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Display
Imports App


<ComClass(ETS_PolygonOnSurface.ClassId, ETS_PolygonOnSurface.InterfaceId, ETS_PolygonOnSurface.EventsId)> _
<ProgId("FenlaNia.ETS_PolygonOnSurface")> _
Public NotInheritable Class ETS_PolygonOnSurface
    Inherits BaseTool

    ''' <summary>
    ''' COM identities used by the ComClass attribute; the class registration made in
    ''' RegisterFunction is keyed on this class id, so changing these values breaks existing
    ''' registrations.
    ''' </summary>
    Public Const ClassId As String = "24127658-84F3-445b-8485-6E78D7B159E2"
    Public Const InterfaceId As String = "5F498F86-934C-4c9f-8D40-BDDDB7C214C9"
    Public Const EventsId As String = "FBD57484-5FD0-4906-8B86-22B48EDE337F"

    Public Sub New()
        MyBase.New()
        ' Change the properties of the constructor to modify the ArcGIS Button.
        MyBase.m_category = ET_Resources.strToolCategory    'localizable text
        MyBase.m_caption = ET_Resources.strPolyOnSurface   'localizable text
        MyBase.m_message = ET_Resources.strPolyOnSurface   'localizable text 
        MyBase.m_toolTip = ET_Resources.strPolyOnSurface  'localizable text 
        MyBase.m_name = ET_Resources.strETS_PolygonOnSurface   'unique id, non-localizable

        'set the help file properties
        MyBase.m_helpID = 1054 ' set this to the correct topic number from your help file
        MyBase.m_helpFile = ET_Resources.strHelpFile

        'get the icon for the button
        MyBase.m_bitmap = ImageResources.polylgon_on_surface

        ' If the cursor resource cannot be read, the error is logged and m_cursor stays unset, so
        ' the tool falls back to the default cursor.
        Try
            'load the cursor
            Dim ms As MemoryStream = New MemoryStream(ImageResources.cursorCross)
            m_cursor = New System.Windows.Forms.Cursor(ms)
        Catch ex As Exception
            LogFile.ET_WriteLogEntry(ex.Message & SpatialFunctions.ET_GetVerString(), ET_Resources.strETS_PolygonOnSurface_New, False)
        End Try
    End Sub
    ''' <summary>
    ''' Declared WithEvents so that the Handles clauses at the end of the class receive start-edit,
    ''' stop-edit and current-layer-changed notifications from the editor extension.
    ''' </summary>
    Private WithEvents m_pEditorEvents As ESRI.ArcGIS.Editor.Editor

    Private m_pApp As IApplication
    Private m_pMxdoc As IMxDocument
    Private m_pMap As IMap
    ''' <summary>
    ''' Holds the result of the last Enabled evaluation; its initial True is what OnCreate copies
    ''' into m_enabled before Enabled has ever run.
    ''' </summary>
    Private boolDeactivate As Boolean = True
    ''' <summary>
    ''' True only between the editor's OnStartEditing and OnStopEditing events, so a layer change
    ''' outside an edit session does not recompute boolEditCheck.
    ''' </summary>
    Private boolCheckEditDir As Boolean
    ''' <summary>
    ''' When True, OnDblClick stores the result as a feature in the editor's current layer;
    ''' otherwise it draws a graphic.
    ''' </summary>
    Private boolEditCheck As Boolean
    Private m_pActiveView As IActiveView
    Private m_pEditor As IEditor
    Private m_pDisTrans As IDisplayTransformation
    Private m_pNewPolyFeedback As INewPolygonFeedback
    Private m_pScreenDisplay As IScreenDisplay
    ''' <summary>
    ''' Latest cursor location in map units, snapped while editing; it is shared by mouse move,
    ''' mouse down, Refresh and Deactivate, and OnMouseDown uses it rather than its own X and Y.
    ''' </summary>
    Private m_PLocHelper As IPoint = New PointClass
    ''' <summary>
    ''' Stays False until the first mouse move, so no snap agent is erased before one has been
    ''' drawn.
    ''' </summary>
    Private m_bIsMouseMove As Boolean

    Private m_pSnapEnv As ISnapEnvironment

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Run during COM registration; it adds the type's GUID to the MxCommands component category so
    ''' that ArcMap can list the tool.
    ''' </summary>
    <ComRegisterFunction()> _
    <ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        setupTools(registerType)
    End Sub

    <ComUnregisterFunction()> _
    <ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        removeTools(registerType)
    End Sub

    Private Shared Sub setupTools(ByVal e As Type)
        'get full name of class
        Dim id As String = String.Format("{0}", e.GUID)

        'register the extension object 
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(id)
    End Sub

    Private Shared Sub removeTools(ByVal e As Type)
        'get full name of class
        Dim id As String = String.Format("{0}", e.GUID)

        'unregister the extension object 
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(id)
    End Sub

#End Region

    ''' <summary>
    ''' Only an IMxApplication hook enables the tool; the editor extension is then looked up by its
    ''' ProgID and attached to m_pEditorEvents so that the edit-session handlers start firing.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        Try
            If Not hook Is Nothing Then
                'Set hook
                If TypeOf hook Is IMxApplication Then
                    'set the hook
                    ETHelperFunctions.m_App = hook
                    m_enabled = boolDeactivate
                Else
                    m_enabled = False
                End If

                Dim pUID As New UID
                pUID.Value = "esriEditor.Editor"

                m_pApp = ETHelperFunctions.m_App
                m_pEditor = m_pApp.FindExtensionByCLSID(pUID)
                m_pEditorEvents = m_pEditor
            End If
        Catch ex As Exception
            LogFile.ET_WriteLogEntry(ex.Message & SpatialFunctions.ET_GetVerString(), ET_Resources.strETS_BarrierPtrMethod, False)
        End Try
    End Sub
    ''' <summary>
    ''' Evaluated repeatedly by the framework, so it re-reads the document each time instead of
    ''' relying on cached objects.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            m_pApp = CType(ETHelperFunctions.m_App, ESRI.ArcGIS.Framework.IApplication)
            m_pMxdoc = CType(m_pApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
            m_pActiveView = m_pMxdoc.ActiveView
            ' TryCast yields Nothing when the active view is a page layout, which disables the
            ' tool outside data view.
            Dim m_pMap1 = TryCast(m_pActiveView, ESRI.ArcGIS.Carto.IMap)
            If Not m_pMap1 Is Nothing Then
                'Check if there is one surface at least
                If WindowInterop.ProfileName <> String.Empty Then
                    ' Only a surface whose type is ET_IRstBandCollection disables the tool; every
                    ' other value enables it, while an empty profile name disables it. For
                    ' example, a TIN profile returns True.
                    Select Case LayerFinder.ET_SurfaceLayerType(WindowInterop.ProfileName)
                        Case ET_IRstBandCollection
                            boolDeactivate = False
                        Case Else
                            boolDeactivate = True
                    End Select
                Else
                    boolDeactivate = False
                End If
            Else
                boolDeactivate = False
            End If
            Return boolDeactivate
        End Get
    End Property
    Public Overrides Sub OnClick()
        Try
            m_pApp = CType(ETHelperFunctions.m_App, ESRI.ArcGIS.Framework.IApplication)
            m_pMxdoc = CType(m_pApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
            ' The focus map is used rather than the active view, so the display transformation
            ' always converts screen pixels to map coordinates, even in layout view.
            m_pActiveView = CType(m_pMxdoc.FocusMap, ESRI.ArcGIS.Carto.IActiveView)


            m_pDisTrans = m_pActiveView.ScreenDisplay.DisplayTransformation
            m_pScreenDisplay = m_pActiveView.ScreenDisplay

            ' The editor object also implements ISnapEnvironment; OnMouseMove snaps through it, so
            ' OnClick must run before the first mouse move.
            m_pSnapEnv = m_pEditor

        Catch ex As Exception

            Dim iMsgBoxResult As MsgBoxResult
            iMsgBoxResult = MsgBox(ET_Resources.strETS_MsgBoxPrefix & ex.Message)

            Dim strMessage As String = ex.Message & SpatialFunctions.ET_GetVerString()
            Dim strFunc As String = ET_Resources.strETS_PolygonOnSurface_OnClick
            Dim bStopTimer As Boolean = Nothing
            LogFile.ET_WriteLogEntry(strMessage, strFunc, bStopTimer)
        Finally
            ' The COM references are released in Finally so that they are released on both the
            ' normal path and the error path.
            SpatialFunctions.ETReleaseObject(CObj(m_pMxdoc))
            SpatialFunctions.ETReleaseObject(CObj(m_pMap))
        End Try
    End Sub
    Public Overrides Sub OnKeyDown(ByVal keyCode As Integer, ByVal Shift As Integer)
        Dim dDist As Double = AppConfig.Settings.SampleDistance
        Try
            Select Case keyCode

                ' Pressing S opens the sample-distance dialog, pre-filled with the stored setting
                ' and with its meter and vertex labels hidden.
                Case Keys.S
                    Using frmSampleDist As New frmETS_SampleDistance
                    frmSampleDist.lblMeter.Visible = False
                    frmSampleDist.lblStaticVertices.Text = ET_Resources.strETS_MinDistance
                    frmSampleDist.lblStaticVertices.Visible = False
                    frmSampleDist.txtSampleDistance.Text = AppConfig.Settings.SampleDistance.ToString

                    If frmSampleDist.ShowDialog() = DialogResult.OK Then
                        ' CDbl throws on non-numeric text; the Catch below logs the error, and the
                        ' stored distance stays unchanged.
                        Dim dNewDist As Double = CDbl(frmSampleDist.txtSampleDistance.Text)
                        If dNewDist <> AppConfig.Settings.SampleDistance Then
                            AppConfig.Settings.SampleDistance = dNewDist
                        End If
                    End If
                    End Using
            End Select
        Catch ex As Exception
            Dim strMessage As String = ex.Message & SpatialFunctions.ET_GetVerString()
            Dim strFunc As String = ET_Resources.strETS_CurveOnSurface_OnKeyDown2
            Dim bStopTimer As Boolean = Nothing
            LogFile.ET_WriteLogEntry(strMessage, strFunc, bStopTimer)
        End Try
    End Sub
    ''' <summary>
    ''' The first click creates the feedback and anchors it at the last mouse-move location; each
    ''' later click adds a vertex. For example, clicks at A, B and C followed by a double-click
    ''' produce the polygon A-B-C.
    ''' </summary>
    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Try

            If m_pNewPolyFeedback Is Nothing Then
                m_pNewPolyFeedback = New ESRI.ArcGIS.Display.NewPolygonFeedback

                m_pNewPolyFeedback.Display = m_pScreenDisplay
                m_pNewPolyFeedback.Start(m_PLocHelper)
                Exit Sub
            End If

            m_pNewPolyFeedback.AddPoint(m_PLocHelper)
        Catch ex As Exception

            Dim iMsgBoxResult As MsgBoxResult
            iMsgBoxResult = MsgBox(ET_Resources.strETS_MsgBoxPrefix & ex.Message)

            Dim strMessage As String = ex.Message & SpatialFunctions.ET_GetVerString()
            Dim strFunc As String = ET_Resources.strETS_PolygonOnSurface_OnMouseDown
            Dim bStopTimer As Boolean = Nothing
            LogFile.ET_WriteLogEntry(strMessage, strFunc, bStopTimer)
        End Try

    End Sub
    Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Try

            Dim bIsStartEditing As Boolean
            ' Snapping and the snap agent are used only while an edit session is active; outside
            ' one, the raw cursor position is used.
            If m_pEditor.EditState = ESRI.ArcGIS.Editor.esriEditState.esriStateEditing Then
                bIsStartEditing = True
            Else
                bIsStartEditing = False
            End If

            If bIsStartEditing = True Then
                If m_bIsMouseMove = True Then

                    ' InvertAgent draws by inversion, so calling it again at the old point erases
                    ' the previous agent. The Nothing check covers the state after Deactivate has
                    ' cleared the location.
                    If Not m_PLocHelper Is Nothing Then
                        m_pEditor.InvertAgent(m_PLocHelper, 0)
                    End If

                End If
            End If

            m_bIsMouseMove = True


            ' Requires m_pDisTrans from OnClick; screen pixels become map coordinates here, before
            ' any snapping.
            m_PLocHelper = m_pDisTrans.ToMapPoint(X, Y)

            If bIsStartEditing = True Then
                ' SnapPoint moves m_PLocHelper in place onto a snap target when one is in range;
                ' the returned flag is not needed because the point itself is updated.
                Dim pRetVal As Boolean = m_pSnapEnv.SnapPoint(m_PLocHelper)


                ' Draws the agent at the new, possibly snapped, point; the next mouse move erases
                ' it again.
                m_pEditor.InvertAgent(m_PLocHelper, 0)
            End If

            If Not m_pNewPolyFeedback Is Nothing Then
                ' Moves the rubber-band edge of an active sketch to the cursor; before the first
                ' click there is no feedback to update.
                m_pNewPolyFeedback.MoveTo(m_PLocHelper)
            End If

        Catch ex As Exception

            Dim iMsgBoxResult As MsgBoxResult
            iMsgBoxResult = MsgBox(ET_Resources.strETS_MsgBoxPrefix & ex.Message)

            Dim strMessage As String = ex.Message & SpatialFunctions.ET_GetVerString()
            Dim strFunc As String = ET_Resources.strETS_DrainageOnSurface_ClickDbl
            Dim bStopTimer As Boolean = Nothing
            LogFile.ET_WriteLogEntry(strMessage, strFunc, bStopTimer)
        End Try
    End Sub
    Public Overrides Sub OnDblClick()
        MyBase.OnDblClick()
        m_pApp = CType(ETHelperFunctions.m_App, ESRI.ArcGIS.Framework.IApplication)
        m_pMxdoc = CType(m_pApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
        m_pMap = m_pMxdoc.FocusMap

        Dim pFeatLayer As IFeatureLayer
        Dim pGeoDataSet As IGeoDataset

        Dim pUID As UID = New UIDClass

        Try

            ' Exiting inside Try still runs the Finally block, which stops and clears the sketch,
            ' so the next click starts a new polygon.
            If WindowInterop.ProfileName = String.Empty Then Exit Sub

            Dim pISpatialRef As ISpatialReference
            Dim pNewPolygon As IPolygon
            Dim pTolPolygon As IPolygon
            Dim pTolPolyline As IPolyline
            Dim pInvalid As IInvalidArea
            Dim pProfile As ZalsaZo.Profile
            ' The surface's spatial reference is taken from a raster, TIN or feature layer; any
            ' other layer type, or a layer that is not found, ends without output.
            Select Case LayerFinder.ET_SurfaceLayerType(WindowInterop.ProfileName)
                Case ET_IRstLayer
                    'Define SpatialReference
                    Dim pLayer As ILayer = LayerFinder.ET_GetRasterLayer(WindowInterop.ProfileName)
                    If pLayer Is Nothing Then Exit Sub

                    pGeoDataSet = pLayer
                    pISpatialRef = pGeoDataSet.SpatialReference
                Case ET_ITinLayer
                    'Define SpatialReference
                    Dim pLayer As ILayer = LayerFinder.ET_GetTinLayer(WindowInterop.ProfileName)
                    If pLayer Is Nothing Then Exit Sub

                    pGeoDataSet = pLayer
                    pISpatialRef = pGeoDataSet.SpatialReference
                Case ET_IFeatLayer
                    'Select Layer
                    pFeatLayer = LayerFinder.ET_getLayer(WindowInterop.ProfileName)
                    If pFeatLayer Is Nothing Then Exit Sub

                    'define spatial reference
                    pGeoDataSet = pFeatLayer
                    pISpatialRef = pGeoDataSet.SpatialReference

                Case Else
                    Exit Sub

            End Select

            m_pActiveView = m_pMap


            ' Finish the sketch
            Dim geometry As ESRI.ArcGIS.Geometry.IGeometry = m_pNewPolyFeedback.Stop()
            ' The feedback is cleared right after Stop so that the Finally block does not stop it
            ' a second time.
            m_pNewPolyFeedback = Nothing

            ' Check the return geometry exists
            Dim pTopOp As ITopologicalOperator2
            If geometry IsNot Nothing Then

                pNewPolygon = geometry

                ' The sketch is in map coordinates; it is tagged with the map's spatial reference
                ' and then projected into the surface's, so the boundary lines up with the surface
                ' data.
                pNewPolygon.SpatialReference = m_pMap.SpatialReference

                pNewPolygon.Project(pISpatialRef)

                pTopOp = pNewPolygon
                pTolPolyline = pTopOp.Boundary

                Dim pMouseC As IMouseCursor = New MouseCursor
                pMouseC.SetCursor(2)

                ' The profile is computed along the polygon's boundary polyline rather than its
                ' area.
                pProfile = SurfaceLayerHelpers.ET_updateChartVC(WindowInterop.ProfileName, pTolPolyline)

            Else
                Exit Sub
            End If
            'Project Polygon
            pTolPolygon = GraphicElementHelpers.ETS_ProfileAsPolygon(pProfile, pTolPolyline)
            pTolPolygon.SpatialReference = pISpatialRef
            pTolPolygon.Project(m_pMap.SpatialReference)

            If boolEditCheck = True Then 'Create Feature if Edit Mode is on
                ' The editor's current layer is treated as a feature layer, and the geometry is
                ' projected into its feature class's spatial reference before insertion.
                Dim pEditLayer As IEditLayers = CType(m_pEditor, IEditLayers)
                pFeatLayer = pEditLayer.CurrentLayer
                'Define FeatureClass of polyline TempLayer
                Dim pFClass As IFeatureClass = pFeatLayer.FeatureClass
                'define spatial reference
                pGeoDataSet = pFClass

                pISpatialRef = pGeoDataSet.SpatialReference
                pTolPolygon.Project(pISpatialRef)
                pInvalid = New InvalidArea
                pInvalid.Display = m_pEditor.Display
                ' The polygon's area is registered before the insert so that the invalidation
                ' after the edit operation redraws the region where the new feature appears.
                pInvalid.Add(pTolPolygon)

                ' The insert happens inside an edit operation, so it becomes one undoable step
                ' named PolygonOnSurface.
                m_pEditor.StartOperation()
                Dim pFeatureBuffer As IFeatureBuffer
                Dim pCursor As IFeatureCursor = pFClass.Insert(True)
                pFeatureBuffer = pFClass.CreateFeatureBuffer
                pFeatureBuffer.Shape = pTolPolygon
                pCursor.InsertFeature(pFeatureBuffer)
                m_pEditor.StopOperation("PolygonOnSurface")
                pInvalid.Invalidate(-2)
            Else
                pInvalid = New InvalidArea
                pInvalid.Display = m_pActiveView.ScreenDisplay
                pInvalid.Add(pTolPolygon)
                ' Outside an edit session, the result goes to a graphic identified by a resource
                ' name instead of a feature class.
                GraphicElementHelpers.ETS_DrawPolygonGraphic(pTolPolygon, ET_Resources.strETS_polyOnSurface_Layer)
                pInvalid.Invalidate(-2)
            End If


        Catch ex As Exception

            Dim iMsgBoxResult As MsgBoxResult
            iMsgBoxResult = MsgBox(ET_Resources.strETS_MsgBoxPrefix & ex.Message)

            Dim strMessage As String = ex.Message & SpatialFunctions.ET_GetVerString()
            Dim strFunc As String = ET_Resources.strETS_PolygonOnSurface_OnMDblClk
            Dim bStopTimer As Boolean = Nothing
            LogFile.ET_WriteLogEntry(strMessage, strFunc, bStopTimer)
        Finally
            ' On an error or an early exit, the sketch may still be running; it is stopped and
            ' cleared so that the next click starts fresh.
            If Not m_pNewPolyFeedback Is Nothing Then
                m_pNewPolyFeedback.Stop()
            End If
            m_pNewPolyFeedback = Nothing
            SpatialFunctions.ETReleaseObject(CObj(m_pMxdoc))
            SpatialFunctions.ETReleaseObject(CObj(m_pMap))
        End Try
    End Sub
    ''' <summary>
    ''' Erases the snap agent by inverting it once more and clears the location so that later code
    ''' does not erase an agent that is no longer on screen.
    ''' </summary>
    Public Overrides Function Deactivate() As Boolean
        Try
            If m_pEditor.EditState = ESRI.ArcGIS.Editor.esriEditState.esriStateEditing Then
                m_pEditor.InvertAgent(m_PLocHelper, 0)
            End If
            m_PLocHelper = Nothing
            Return MyBase.Deactivate
        Catch ex As Exception
            Return MyBase.Deactivate
        End Try
    End Function
    ''' <summary>
    ''' After the base redraw, the snap agent and the rubber-band sketch are drawn again so that
    ''' they reappear after a screen refresh; errors here are ignored.
    ''' </summary>
    Public Overrides Sub Refresh(hDC As Integer)
        Try
            MyBase.Refresh(hDC)

            If m_pEditor.EditState = ESRI.ArcGIS.Editor.esriEditState.esriStateEditing Then
                m_pEditor.InvertAgent(m_PLocHelper, 0)
            End If


            If Not m_pNewPolyFeedback Is Nothing Then
                m_pNewPolyFeedback.Refresh(hDC)
            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Re-evaluates whether the new current layer suits feature creation, but only while an edit
    ''' session is running.
    ''' </summary>
    Private Sub LichEditCheck() Handles m_pEditorEvents.OnCurrentLayerChanged
        Try

            If boolCheckEditDir = True Then
                boolEditCheck = GraphicElementHelpers.ETS_IsSuitableAll(ET_Resources.strFenlaNiaAsLayer)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' At the start of an edit session, marks the session active and checks the current layer
    ''' immediately, because a layer change might never occur.
    ''' </summary>
    Private Sub LichCheckEditDir() Handles m_pEditorEvents.OnStartEditing
        Try
            boolCheckEditDir = True
            boolEditCheck = GraphicElementHelpers.ETS_IsSuitableAll(ET_Resources.strFenlaNiaAsLayer)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Once editing stops, both flags are cleared so that OnDblClick falls back to drawing a
    ''' graphic.
    ''' </summary>
    Private Sub LichNoCheckEditDir(ByVal bCheck As Boolean) Handles m_pEditorEvents.OnStopEditing
        Try
            boolCheckEditDir = False
            boolEditCheck = False
        Catch ex As Exception
        End Try
    End Sub
End Class
