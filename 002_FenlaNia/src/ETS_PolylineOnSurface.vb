' An ArcMap tool that lets the user sketch a polyline with rubber-band feedback and turns it into
' a profile on the chosen surface when the user double-clicks. On double-click the sketch is
' projected into the surface's spatial reference, and a profile is computed along it. The profile
' is converted back to a polyline, which is either inserted into the editor's current layer inside
' an edit operation or only drawn as a graphic, depending on _IsSuitable. OnClick must run before
' the mouse handlers, because it caches the display transformation, screen display and snap
' environment that they use. Editor event handlers keep _IsSuitable in step with the edit session,
' and pressing S opens a dialog that changes the sample distance.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports parserClass
Imports App


''' <summary>
''' ComClass exposes the tool to COM under the three fixed GUIDs below, and ProgId is the name used
''' to create it.
''' </summary>
<ComClass(ETS_PolylineOnSurface.ClassId, ETS_PolylineOnSurface.InterfaceId, ETS_PolylineOnSurface.EventsId), _
    Runtime.InteropServices.ProgId("FenlaNia.ETS_PolylineOnSurface")> _
    Public NotInheritable Class ETS_PolylineOnSurface
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseTool
#Region "COM GUIDs"
    ''' <summary>
    ''' These GUIDs identify the class, its interface and its events interface in the registry, so
    ''' changing them breaks existing registrations.
    ''' </summary>
    Public Const ClassId As String = "27E01936-6AEF-47cb-A670-5FB2068E2131"
    Public Const InterfaceId As String = "93F9F4B7-0789-4178-B118-BEB21C8E3221"
    Public Const EventsId As String = "3D7A139D-E07D-419a-862A-323FD2EFBE99"
#End Region

#Region "class members"
    Private m_application As IApplication
    Private m_mxdoc As IMxDocument
    Private pMap As IMap
    ''' <summary>
    ''' Holds the last result of the Enabled property; it starts True so OnCreate enables the tool
    ''' under an ArcMap hook before Enabled is first evaluated.
    ''' </summary>
    Private _enabled As Boolean = True
    ''' <summary>
    ''' Decides in OnDblClick whether the result is written to the current edit layer or only drawn
    ''' as a graphic; only the editor event handlers set it.
    ''' </summary>
    Private _IsSuitable As Boolean
    ''' <summary>
    ''' True between OnStartEditing and OnStopEditing, so a current-layer change recomputes
    ''' suitability only during an edit session whose start this class received.
    ''' </summary>
    Private _invokedfromETS As Boolean
    Private pActiveView As IActiveView

    'pointers
    Private m_editor As IEditor
    ''' <summary>
    ''' Declared WithEvents so the three handlers at the end of the class receive editor events;
    ''' OnCreate assigns it from the editor extension.
    ''' </summary>
    Private WithEvents m_pEditorEvents As Editor
    Private m_pDispTrans As IDisplayTransformation
    ''' <summary>
    ''' Nothing means no sketch is in progress; the first mouse-down creates it, and OnDblClick or
    ''' Deactivate stops it and clears it.
    ''' </summary>
    Private m_pPolylineFeedback As INewLineFeedback
    Private m_pScreenDisplay As IScreenDisplay
    ''' <summary>
    ''' Last map point under the cursor, set by OnMouseMove and snapped while editing; OnMouseDown
    ''' adds this point as the vertex instead of converting its own X and Y.
    ''' </summary>
    Private m_pLastPoint As IPoint = New PointClass()
    ''' <summary>
    ''' Becomes True after the first mouse move, so that first move skips erasing an agent that was
    ''' never drawn.
    ''' </summary>
    Private m_inUse As Boolean
    Private m_pSnap As ISnapEnvironment
#End Region

    Public Sub New()
        MyBase.New()

        MyBase.m_category = et_msgs.ETS_ETS
        MyBase.m_caption = et_msgs.id_64111
        MyBase.m_message = et_msgs.id_64111
        MyBase.m_toolTip = et_msgs.id_64111
        MyBase.m_name = et_msgs.id_64204

        Me.m_helpID = 1054
        Me.m_helpFile = et_msgs.ETS_HelpFileName
        Me.m_bitmap = ImageResources.polyline_on_surface

        ' A failure to load the cursor resource is only logged, and construction continues.
        Try
            Dim ms As New System.IO.MemoryStream(ImageResources.cursorCross)

            '.BaseTool class defines its own Cursor property. Therefore, though VB.NET compiler does not force us to override it
            '(i.e. add the Shadows), we need to explicitly tell that we want to hide the original cursor with a designated one
            m_cursor = New System.Windows.Forms.Cursor(ms)
        Catch ex As Exception
            Dim errStr As String = ex.Message & ET_GetVerString()
            Dim msgNo As String = et_msgs.ETS_CreateCursor
            Dim ErrorLog As Boolean = False
            Call ET_WriteLogEntry(errStr, msgNo, ErrorLog)
        End Try
    End Sub

#Region "COM Registration Function(s)"
    <Runtime.InteropServices.ComRegisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)

        'Add any COM registration code after the ArcGISCategoryRegistration() call

    End Sub

    <Runtime.InteropServices.ComUnregisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)

        'Add any COM unregistration code after the ArcGISCategoryUnregistration() call

    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The registry key is built by formatting the class GUID into a resource pattern;
        ' MxCommands registers the tool in the ArcMap commands category.
        Dim regKey As String = System.String.Format(et_msgs.id_63957, registerType.GUID)
        MxCommands.Register(regKey)

    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = System.String.Format(et_msgs.id_63957, registerType.GUID)
        MxCommands.Unregister(regKey)

    End Sub

#End Region
#End Region

    ''' <summary>
    ''' Stores the hook in the shared ETHelperFunctions.m_App, which the other members read back,
    ''' then finds the editor extension by a CLSID from resources and keeps it both as IEditor and
    ''' as the Editor event source.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        Try
            If hook IsNot Nothing Then
                If TypeOf hook Is IMxApplication Then
                    ETHelperFunctions.m_App = CType(hook, IMxApplication)

                    MyBase.m_enabled = _enabled
                Else
                    MyBase.m_enabled = False
                End If

                Dim pUID As New UIDClass
                pUID.Value = et_msgs.id_64205
                m_application = CType(ETHelperFunctions.m_App, IApplication)
                m_editor = CType(m_application.FindExtensionByCLSID(pUID), IEditor)
                m_pEditorEvents = CType(m_editor, Editor)
            End If
        Catch ex As Exception
            Dim errStr As String = ex.Message & ET_GetVerString()
            Dim msgNo As String = et_msgs.id_64206
            Dim ErrorLog As Boolean = False
            Call ET_WriteLogEntry(errStr, msgNo, ErrorLog)
        End Try
    End Sub
    ''' <summary>
    ''' The framework polls this property, so it is recomputed on each call from the active view and
    ''' ProfileName instead of being cached.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            m_application = CType(ETHelperFunctions.m_App, IApplication)
            m_mxdoc = CType(m_application.Document, IMxDocument)

            pActiveView = m_mxdoc.ActiveView
            ' In layout view the active view is not a map, so the tool is disabled.
            If TypeOf pActiveView Is IMap = False Then
                _enabled = False
                Return _enabled
            End If

            ' The tool is disabled in layout view, when no profile surface is chosen, and when the
            ' surface type is gETNotValid (no surface).
            Select Case ProfileName
                Case String.Empty
                    _enabled = False
                Case Else
                    ' Only gETNotValid disables the tool here, but OnDblClick still exits for any
                    ' surface type other than the three it handles.
                    Select Case ET_SurfaceLayerType(ProfileName)
                        Case gETNotValid
                            _enabled = False
                        Case Else
                            _enabled = True
                    End Select
            End Select

            Return _enabled
        End Get
    End Property

    ''' <summary>
    ''' Caches the focus map's display transformation and screen display for the mouse handlers, and
    ''' uses the editor as the snap environment.
    ''' </summary>
    Public Overrides Sub OnClick()
        Try
            m_application = CType(ETHelperFunctions.m_App, IApplication)
            m_mxdoc = CType(m_application.Document, IMxDocument)
            pActiveView = CType(m_mxdoc.FocusMap, IActiveView)

            m_pDispTrans = pActiveView.ScreenDisplay.DisplayTransformation

            m_pScreenDisplay = pActiveView.ScreenDisplay
            m_pSnap = CType(m_editor, ISnapEnvironment)


        Catch ex As Exception
            MsgBox(et_msgs.id_64207 & ex.Message)
            Dim errStr As String = ex.Message & ET_GetVerString()
            Dim msgNo As String = et_msgs.id_64208
            Dim ErrorLog As Boolean = False
            Call ET_WriteLogEntry(errStr, msgNo, ErrorLog)
            Exit Sub
        Finally
            ' The Finally block also runs after the Exit Sub in Catch, so the document reference
            ' is released on both paths; later calls fetch it again from the application.
            SpatialFunctions.ETReleaseObject(m_mxdoc)
            SpatialFunctions.ETReleaseObject(pMap)
        End Try
    End Sub

    ''' <summary>
    ''' Only the S key is handled; other keys do nothing.
    ''' </summary>
    Public Overrides Sub OnKeyDown(keyCode As Integer, Shift As Integer)

        Dim dSampleDistance As Double
        dSampleDistance = AppConfig.Settings.SampleDistance

        Try
            Select Case keyCode
                Case System.Windows.Forms.Keys.S
                    Using dlgSampleDistance As New frmETS_SampleDistance()
                    With dlgSampleDistance
                        .lblETsurfLayer.Visible = False
                        .lblETSurfPath.Text = ProfileName
                        .lblETSurfPath.Visible = False
                        ' The dialog's surface labels are hidden, and its box is prefilled with
                        ' the current setting.
                        .txtSampleDistance.Text = AppConfig.Settings.SampleDistance.ToString()

                        If .ShowDialog() = DialogResult.OK Then
                            ' CDbl throws on non-numeric text; the Catch logs it and leaves the
                            ' setting unchanged. Entering "10.0" when the setting is 10 compares
                            ' equal, so nothing is written.
                            Dim curSampleDistance As Double = CDbl(.txtSampleDistance.Text)
                            If curSampleDistance <> AppConfig.Settings.SampleDistance Then
                                AppConfig.Settings.SampleDistance = curSampleDistance
                            End If
                        End If
                    End With
                    End Using
            End Select
        Catch ex As Exception
            Dim errStr As String = ex.Message & ET_GetVerString()
            Dim msgNo As String = et_msgs.id_64209
            Dim ErrorLog As Boolean = False
            Call ET_WriteLogEntry(errStr, msgNo, ErrorLog)
        End Try

    End Sub

    ''' <summary>
    ''' The first click starts the feedback at the last mouse-move point, and each later click adds
    ''' that point as a vertex.
    ''' </summary>
    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Try
            If m_pPolylineFeedback Is Nothing Then
                m_pPolylineFeedback = New NewLineFeedback()
                m_pPolylineFeedback.Display = m_pScreenDisplay
                m_pPolylineFeedback.Start(m_pLastPoint)
            Else
                m_pPolylineFeedback.AddPoint(m_pLastPoint)
            End If
        Catch ex As Exception
            MsgBox(et_msgs.id_64207 & ex.Message)
            Dim errStr As String = ex.Message & ET_GetVerString()
            Dim msgNo As String = et_msgs.id_64211
            Dim ErrorLog As Boolean = False
            Dim bRes As Boolean = ET_WriteLogEntry(errStr, msgNo, ErrorLog)
        End Try

    End Sub
    Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Try
            Dim shiftTool As Boolean
            ' The snap agent is drawn and snapped only while an edit session is active.
            shiftTool = If(m_editor.EditState = esriEditState.esriStateEditing, True, False)

            If shiftTool And m_inUse Then
                If Not m_pLastPoint Is Nothing Then
                    ' InvertAgent draws in invert mode, so calling it at the old point erases the
                    ' agent drawn by the previous move; this must happen before m_pLastPoint is
                    ' replaced, or the old agent stays on screen.
                    m_editor.InvertAgent(m_pLastPoint, 0)
                End If
            End If
            m_inUse = True
            ' Converts the pixel position to map coordinates through the transformation cached in
            ' OnClick.
            m_pLastPoint = m_pDispTrans.ToMapPoint(X, Y)

            If shiftTool Then

                '*************** new - magnet
                Dim bSnapped As Boolean = m_pSnap.SnapPoint(m_pLastPoint)

                m_editor.InvertAgent(m_pLastPoint, 0)
            End If

            If m_pPolylineFeedback IsNot Nothing Then
                m_pPolylineFeedback.MoveTo(m_pLastPoint)
            End If
        Catch ex As Exception
            MsgBox(et_msgs.id_64207 & ex.Message)
            Dim errStr As String = ex.Message & ET_GetVerString()
            Dim msgNo As String = et_msgs.id_64213
            Dim ErrorLog As Boolean = False
            Call ET_WriteLogEntry(errStr, msgNo, ErrorLog)
        End Try

    End Sub
    ''' <summary>
    ''' Any Exit Sub inside the Try still runs the Finally block, which stops and discards the
    ''' sketch, so an early exit always leaves the tool ready for a new line.
    ''' </summary>
    Public Overrides Sub OnDblClick()
        MyBase.OnDblClick()

        m_application = CType(ETHelperFunctions.m_App, IApplication)
        m_mxdoc = CType(m_application.Document, IMxDocument)
        pMap = m_mxdoc.FocusMap

        Dim pFLayer As IFeatureLayer
        Dim pGeoDS As IGeoDataset
        Dim pUID As New UIDClass
        Dim bOpStarted As Boolean = False

        Try
            Select Case ProfileName
                Case String.Empty
                    Exit Sub
            End Select

            Dim pSpatRef As ISpatialReference
            'used by Z-aware PLs
            Dim pPolyline As IPolyline
            Dim pSelectedPolyline As IPolyline
            Dim pIA As IInvalidArea
            Dim pProfile As FenlaNia.ZalsaZo.Profile
            Dim pLayer As ILayer
            Dim sLayerType As String

            sLayerType = ET_SurfaceLayerType(ProfileName)

            ' The surface's spatial reference comes from a raster layer, a TIN layer or a feature
            ' layer, depending on its type; any other type ends the operation.
            Select Case sLayerType
                Case gETPointType
                    pLayer = ET_GetRasterLayer(ProfileName)
                    If pLayer Is Nothing Then Exit Sub
                    pGeoDS = CType(pLayer, IGeoDataset)
                    pSpatRef = pGeoDS.SpatialReference

                Case gETBreakDelineateType
                    pLayer = ET_GetTinLayer(ProfileName)
                    If pLayer Is Nothing Then Exit Sub
                    pGeoDS = CType(pLayer, IGeoDataset)
                    pSpatRef = pGeoDS.SpatialReference

                Case gETTINBREAKAREA
                    pFLayer = ET_getLayer(ProfileName)
                    If pFLayer Is Nothing Then Exit Sub
                    pGeoDS = CType(pFLayer, IGeoDataset)
                    pSpatRef = pGeoDS.SpatialReference
                Case Else
                    Exit Sub

            End Select

            pActiveView = CType(pMap, IActiveView)

            'project it in the layer's SR as you're probably already is his since it's selected in TOC
            Dim pGeometry As IGeometry = m_pPolylineFeedback.Stop()
            ' The feedback is cleared right after Stop so that the Finally block does not stop it
            ' a second time.
            m_pPolylineFeedback = Nothing

            If pGeometry Is Nothing Then
                Exit Sub
            Else
                pSelectedPolyline = CType(pGeometry, IPolyline)
                ' The map's spatial reference is assigned so that Project knows the source system
                ' before converting the sketch into the surface's system.
                pSelectedPolyline.SpatialReference = pMap.SpatialReference
                pSelectedPolyline.Project(pSpatRef)
            End If

            Dim pMouseCursor As IMouseCursor
            pMouseCursor = New MouseCursorClass()
            pMouseCursor.SetCursor(2)

            ' The profile is computed along the line in surface coordinates; the polyline built
            ' from it is tagged with the surface reference and projected back to the map.
            pProfile = ET_updateChartVC(ProfileName, pSelectedPolyline)

            pPolyline = ETS_ProfileAsPolyline(pProfile, pSelectedPolyline)
            pPolyline.SpatialReference = pSpatRef
            'Do this only if they pick to write them to the layer at the start of editing session
            pPolyline.Project(pMap.SpatialReference)

            If Me._IsSuitable Then
                ' The suitable branch inserts the profile polyline into the editor's current layer
                ' after projecting it into that feature class's spatial reference.
                Dim editLayer As ESRI.ArcGIS.Editor.IEditLayers = CType(m_editor, IEditLayers)

                pFLayer = editLayer.CurrentLayer
                Dim pFC As IFeatureClass = pFLayer.FeatureClass

                'Get the datasets
                pGeoDS = CType(pFC, IGeoDataset)
                pSpatRef = pGeoDS.SpatialReference
                'Project the stacked profile results to the layer's SR
                pPolyline.Project(pSpatRef)

                pIA = New InvalidArea
                pIA.Display = m_editor.Display
                pIA.Add(pPolyline)

                ' StartOperation and StopOperation bracket the insert so that it becomes one
                ' undoable edit labelled from resources; bOpStarted lets the Catch abort an
                ' operation left open.
                m_editor.StartOperation()
                bOpStarted = True

                With pFC
                    Dim updateCursor As IFeatureCursor = .Insert(True)
                    Dim featBuf As IFeatureBuffer = .CreateFeatureBuffer

                    featBuf.Shape = pPolyline

                    updateCursor.InsertFeature(featBuf)
                    ' Flush writes the buffered insert before the cursor is released.
                    updateCursor.Flush()
                    SpatialFunctions.ETReleaseObject(CObj(updateCursor))
                End With

                m_editor.StopOperation(et_msgs.id_64214)
                bOpStarted = False

                ' The area covering the polyline is redrawn only after the operation completes.
                pIA.Invalidate(esriScreenCache.esriAllScreenCaches)
            Else
                ' The unsuitable branch only draws a graphic and invalidates the polyline's extent
                ' on the map's screen display.
                pIA = New InvalidArea
                'here pActiveView = m_pMxDoc.FocusMap(As IActiveView )
                pIA.[Display] = pActiveView.ScreenDisplay

                pIA.Add(pPolyline)
                'to invalidate the bbox, we don't need to expand it
                ETS_DrawPolylineGraphic(pPolyline, et_msgs.id_64219)
                pIA.Invalidate(esriScreenCache.esriAllScreenCaches)
            End If


        Catch ex As Exception
            ' AbortOperation runs only when an operation was started and not yet stopped.
            If bOpStarted Then m_editor.AbortOperation()
            MsgBox(et_msgs.id_64207 & ex.Message)
            Dim errStr As String = ex.Message & ET_GetVerString()
            Dim msgNo As String = et_msgs.id_64216
            Dim ErrorLog As Boolean = False
            Call ET_WriteLogEntry(errStr, msgNo, ErrorLog)
        Finally
            If m_pPolylineFeedback IsNot Nothing Then
                m_pPolylineFeedback.Stop()
            End If
            m_pPolylineFeedback = Nothing
            SpatialFunctions.ETReleaseObject(m_mxdoc)
            SpatialFunctions.ETReleaseObject(pMap)
        End Try
    End Sub

    Public Overrides Function Deactivate() As Boolean
        Try
            ' A sketch in progress is stopped, which erases it, and the agent is erased before
            ' another tool takes over. m_pLastPoint is set to Nothing, which the check in
            ' OnMouseMove guards against on the next move.
            If m_pPolylineFeedback IsNot Nothing Then
                m_pPolylineFeedback.Stop()
                m_pPolylineFeedback = Nothing
            End If
            ' The agent is erased only while editing, since only then was it drawn.
            If m_editor.EditState = esriEditState.esriStateEditing Then
                m_editor.InvertAgent(m_pLastPoint, 0)
            End If
            m_pLastPoint = Nothing
            Return MyBase.Deactivate()
        Catch ex As Exception
            ' A failure during cleanup still lets the base class deactivate, so switching tools is
            ' not blocked.
            Return MyBase.Deactivate()
        End Try
    End Function

    ''' <summary>
    ''' After the display repaints with the given device context, the invert-drawn agent and the
    ''' rubber band are drawn again on it. Errors are ignored.
    ''' </summary>
    Public Overrides Sub Refresh(ByVal hDC As Integer)
        Try
            MyBase.Refresh(hDC)
            If m_editor.EditState = esriEditState.esriStateEditing Then
                m_editor.InvertAgent(m_pLastPoint, hDC)
            End If
            If m_pPolylineFeedback IsNot Nothing Then
                m_pPolylineFeedback.Refresh(hDC)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes suitability for the new current layer, but only during an edit session whose
    ''' start this class received.
    ''' </summary>
    Private Sub SetEnabled() Handles m_pEditorEvents.OnCurrentLayerChanged
        Try
            If _invokedfromETS Then
                _IsSuitable = ETS_IsSuitableAll(et_msgs.id_64420)
            End If
        Catch ex As Exception
            'dummy catch all
        End Try
    End Sub

    ''' <summary>
    ''' At the start of editing, the class marks the session and checks whether the current layer
    ''' can take the result.
    ''' </summary>
    Private Sub SetSuitability() Handles m_pEditorEvents.OnStartEditing
        Try
            _invokedfromETS = True

            _IsSuitable = ETS_IsSuitableAll(et_msgs.id_64420)
        Catch ex As Exception
            'dummy catch all
        End Try

    End Sub

    ''' <summary>
    ''' Stopping editing clears both flags, so later double-clicks draw graphics until editing
    ''' starts again.
    ''' </summary>
    Private Sub SetSuitabilityFromParser(ByVal bCurSuit As Boolean) Handles m_pEditorEvents.OnStopEditing
        Try
            _invokedfromETS = False
            _IsSuitable = False 'should go thru from parser only if not ET Suitable already
        Catch ex As Exception
            'dummy catch all
        End Try
    End Sub
End Class
