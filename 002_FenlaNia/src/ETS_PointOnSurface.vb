' Provides an ArcMap tool that reads a surface value at a clicked map location and either labels
' the point on screen or stores it as a new Z-aware point feature. OnCreate stores the application
' hook in the shared ETHelperFunctions.m_App, finds the editor extension and subscribes to its
' events. Enabled and OnMouseDown read the current profile name from WindowInterop and choose
' their path by the surface layer type that LayerFinder reports for it. The editor event handlers
' keep bSuitableAll up to date, and OnMouseDown reads that flag on each click to decide between
' inserting a feature and drawing graphics.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports App


<ComClass(ETS_PointOnSurface.ClassId, ETS_PointOnSurface.InterfaceId, ETS_PointOnSurface.EventsId), _
 ProgId("FenlaNia.ETS_PointOnSurface")> _
Public NotInheritable Class ETS_PointOnSurface
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseTool

    ''' <summary>
    ''' ComClass uses these GUIDs as the COM identity, and the registration functions below build
    ''' their category key from the class GUID, so changing one means registering the tool again.
    ''' </summary>
    Public Const ClassId As String = "B8CD02EE-80CC-4ef9-ABDC-B64166175C68"
    Public Const InterfaceId As String = "A79A149E-4D6C-4bc4-AA89-B5AAF6136F2C"
    Public Const EventsId As String = "F7E41C86-FB40-4233-AFA7-D3554A81FD5D"

    Private m_Application As IApplication
    Private m_mxdoc As IMxDocument
    Private m_map As IMap
    ''' <summary>
    ''' Caches the last result of Enabled and gives OnCreate its initial enabled state, which is
    ''' True until Enabled is first evaluated.
    ''' </summary>
    Private m_en As Boolean = True
    ''' <summary>
    ''' When True, a click inserts a feature into the editor's current layer; when False, it only
    ''' draws graphics. Only the editor event handlers below assign it.
    ''' </summary>
    Private bSuitableAll As Boolean
    ''' <summary>
    ''' True only between OnStartEditing and OnStopEditing, so layer changes are re-checked only
    ''' during an edit session.
    ''' </summary>
    Private bCheckSuitability As Boolean
    Private m_activeView As IActiveView

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)
    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The registry key is a resource format string filled with the class GUID, so the same key
        ' is built on registration and on unregistration.
        Dim strRegKey As String = String.Format(StringTable.ET_StrRes(1), registerType.GUID)
        MxCommands.Register(strRegKey)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim strRegKey As String = String.Format(StringTable.ET_StrRes(1), registerType.GUID)
        MxCommands.Unregister(strRegKey)
    End Sub


#End Region


#Region "Constructor"
    Public Sub New()
        MyBase.New()

        ' Define the properties of the menu item
        m_category = StringTable.ET_StrRes(214)            'localizable text
        m_caption = StringTable.ET_StrRes(45591)           'localizable text
        m_message = StringTable.ET_StrRes(45591)           'localizable text 
        m_toolTip = StringTable.ET_StrRes(45591)           'localizable text 
        m_name = StringTable.ET_StrRes(45678)              'unique id, non-localizable (e.g. "MxDocument_command_ClassName")
        m_helpID = 1054
        m_helpFile = StringTable.ET_StrRes(43613)

        ' Define the image 
        m_bitmap = ImageResources.point_on_surface

        ' Define the cursor
        Try
            ' The cursor is built from an embedded resource; if that fails, the error is logged
            ' and m_cursor stays unassigned, so construction still succeeds.
            Dim tmpStream As New System.IO.MemoryStream(ImageResources.cursorCross)
            Me.m_cursor = New System.Windows.Forms.Cursor(tmpStream)
        Catch ex As Exception
            LogFile.ET_WriteLogEntry(ex.Message & SpatialFunctions.ET_GetVerString(), StringTable.ET_StrRes(45715), False)
        End Try
    End Sub

#End Region

#Region "Overriden Class Methods"


    Private _pEditor As IEditor
    Private WithEvents m_pEditorEvents As ESRI.ArcGIS.Editor.Editor


    ''' <summary>
    ''' Occurs when this command is created
    ''' </summary>
    ''' <param name="hook">Instance of the application</param>
    ''' <remarks></remarks>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        Try
            If hook Is Nothing Then Exit Sub

            ' When the hook is not an ArcMap application, the tool is disabled, but the editor
            ' lookup below still runs and any failure there is only logged.
            Dim app = TryCast(hook, IMxApplication)
            If app Is Nothing Then
                m_enabled = False
            Else
                ' Later members read the application from this shared field, not from the hook, so
                ' OnCreate must run before Enabled, OnClick or OnMouseDown.
                ETHelperFunctions.m_App = CType(hook, IMxApplication)
                Me.m_enabled = m_en
            End If

            Dim id As New UIDClass
            id.Value = StringTable.ET_StrRes(45082)
            m_Application = CType(ETHelperFunctions.m_App, IApplication)

            _pEditor = CType(m_Application.FindExtensionByCLSID(id), ESRI.ArcGIS.Editor.IEditor)

            ' Assigning the editor to the WithEvents field connects the Handles methods at the end
            ' of this class, which maintain bSuitableAll.
            m_pEditorEvents = _pEditor

        Catch ex As Exception
            Dim add As Boolean = LogFile.ET_WriteLogEntry(ex.Message & SpatialFunctions.ET_GetVerString(), StringTable.ET_StrRes(45117), False)
        End Try
    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            m_Application = CType(ETHelperFunctions.m_App, IApplication)
            m_mxdoc = CType(m_Application.Document, IMxDocument)
            m_activeView = m_mxdoc.ActiveView

            ' The tool is enabled only when the active view is a map (not a page layout), a
            ' profile name is set, and its surface layer type differs from one specific resource
            ' value.
            Dim pM = TryCast(m_activeView, IMap)
            If pM Is Nothing Then
                m_en = False
            Else
                Select Case WindowInterop.ProfileName
                    Case String.Empty
                        m_en = False
                    Case Else
                        Select Case LayerFinder.ET_SurfaceLayerType(WindowInterop.ProfileName)
                            Case StringTable.ET_StrRes(42688)
                                m_en = False
                            Case Else
                                m_en = True
                        End Select
                End Select
            End If
            ' Assigning to the property name sets the value the getter returns.
            Enabled = m_en
        End Get
    End Property


    Public Overrides Sub OnClick()
        Try
            m_Application = CType(ETHelperFunctions.m_App, IApplication)
            m_mxdoc = CType(m_Application.Document, IMxDocument)
            m_activeView = CType(m_mxdoc.FocusMap, IActiveView)
        Catch ex As Exception
            MsgBox(StringTable.ET_StrRes(45172) & ex.Message)
            Dim add As Boolean = LogFile.ET_WriteLogEntry(ex.Message & SpatialFunctions.ET_GetVerString(), StringTable.ET_StrRes(45241), False)
        Finally
            ' Releases the COM references taken here; on a first click m_map has not yet been set
            ' by OnMouseDown.
            SpatialFunctions.ETReleaseObject(CObj(m_mxdoc))
            SpatialFunctions.ETReleaseObject(CObj(m_map))
        End Try
    End Sub


    ''' <summary>
    ''' Occurs when a mouse button is pressed
    ''' </summary>
    ''' <param name="Button">left or right button</param>
    ''' <param name="Shift">Shift state</param>
    ''' <param name="X">X (horizontal screen coordinate)</param>
    ''' <param name="Y">Y (vertical screen coordinate)</param>
    ''' <remarks>usually used by Zoom in, Zoom out and Pan</remarks>
    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Dim bOperationOpen As Boolean = False
        Try
            ' With no profile name there is no surface to query, so the click is ignored.
            If WindowInterop.ProfileName = String.Empty Then Return
            Dim pAv As IActiveView
            Dim pFL As IFeatureLayer
            Dim pGeoDS As IGeoDataset
            Dim pSpRef As ISpatialReference

            ' Each known surface type is looked up through its own LayerFinder method, and the
            ' click is ignored when that layer is missing or the type is not recognized.
            Select Case LayerFinder.ET_SurfaceLayerType(WindowInterop.ProfileName)
                Case StringTable.ET_StrRes(45294)
                    Dim pRstrLayer As ILayer = LayerFinder.ET_GetRasterLayer(WindowInterop.ProfileName)
                    If pRstrLayer Is Nothing Then Exit Sub
                    pGeoDS = CType(pRstrLayer, IGeoDataset)
                    pSpRef = pGeoDS.SpatialReference
                Case StringTable.ET_StrRes(45307)
                    Dim pTinLayer As ILayer = LayerFinder.ET_GetTinLayer(WindowInterop.ProfileName)
                    If pTinLayer Is Nothing Then Exit Sub
                    pGeoDS = CType(pTinLayer, IGeoDataset)
                    pSpRef = pGeoDS.SpatialReference
                Case StringTable.ET_StrRes(45314)
                    pFL = LayerFinder.ET_getLayer(WindowInterop.ProfileName)
                    If pFL Is Nothing Then Exit Sub
                    pGeoDS = CType(pFL, IGeoDataset)
                    pSpRef = pGeoDS.SpatialReference
                Case Else
                    Exit Sub
            End Select

            m_Application = CType(ETHelperFunctions.m_App, IApplication)
            m_mxdoc = CType(m_Application.Document, IMxDocument)
            m_map = m_mxdoc.FocusMap
            pAv = CType(m_map, IActiveView)

            ' Save current point as the last map measure point

            Dim LastMapMeasurePoint As IPoint
            ' Converts the pixel position of the click into map units using the focus map's
            ' display transformation.
            LastMapMeasurePoint = pAv.ScreenDisplay.DisplayTransformation.ToMapPoint(X, Y)
            LastMapMeasurePoint.SpatialReference = m_map.SpatialReference

            Dim eventPoint As IPoint
            ' A separate point carries the Z value and any projection, so LastMapMeasurePoint
            ' keeps the coordinates taken from the screen and is what the surface query and the
            ' label use.
            eventPoint = New ESRI.ArcGIS.Geometry.Point
            eventPoint.PutCoords(LastMapMeasurePoint.X, LastMapMeasurePoint.Y)
            eventPoint.SpatialReference = m_map.SpatialReference

            Dim pMouseCursor As IMouseCursor
            pMouseCursor = New MouseCursor
            pMouseCursor.SetCursor(2)

            Dim dz As Double
            dz = SurfaceLayerHelpers.ETdirectChargeInfo(WindowInterop.ProfileName, LastMapMeasurePoint)

            ' The surface query returns this value when it fails; for example, a click outside the
            ' surface shows the error message, and nothing is drawn or inserted.
            If dz = -1000000000.0# Then
                MsgBox(StringTable.ET_StrRes(45325), MsgBoxStyle.Critical)
                Exit Sub
            End If

            eventPoint.Z = dz

            If bSuitableAll = True Then
                Dim pIEditLayers As IEditLayers = CType(_pEditor, IEditLayers)
                Dim pEnv As IEnvelope = LastMapMeasurePoint.Envelope

                'Get the edit layer
                pFL = pIEditLayers.CurrentLayer
                Dim pFClass As IFeatureClass = pFL.FeatureClass

                'Get the spatial reference of the edit layer and project the insert data to it
                pGeoDS = CType(pFClass, IGeoDataset)
                pSpRef = pGeoDS.SpatialReference
                ' The point is projected from the map's spatial reference into the edit layer's,
                ' so the stored coordinates match the feature class.
                eventPoint.Project(pSpRef)

                ' Without ZAware the geometry would ignore the Z value assigned above, and the
                ' feature would be stored without a height.
                Dim izAware As IZAware = eventPoint
                izAware.ZAware = True

                ' Collects the envelope of the new point so that, after the edit, only that area
                ' of the editor display is redrawn.
                Dim pIA As IInvalidArea = New InvalidArea
                pIA.Display = _pEditor.Display
                pIA.Add(eventPoint.Envelope)

                Dim pFeatureBuffer As IFeatureBuffer
                Dim pFeatureCursor As IFeatureCursor
                ' bOperationOpen is set right after StartOperation and cleared after
                ' StopOperation, so the Catch block aborts only an edit operation that is still
                ' open.
                _pEditor.StartOperation()
                bOperationOpen = True
                ' Insert(True) opens a buffered insert cursor; Flush writes the buffered feature
                ' before the cursor is released and the operation is closed under its resource
                ' name.
                pFeatureCursor = pFClass.Insert(True)
                pFeatureBuffer = pFClass.CreateFeatureBuffer
                pFeatureBuffer.Shape = eventPoint
                Dim foid As Object
                foid = pFeatureCursor.InsertFeature(pFeatureBuffer)
                pFeatureCursor.Flush()
                SpatialFunctions.ETReleaseObject(CObj(pFeatureCursor))
                _pEditor.StopOperation(StringTable.ET_StrRes(45380))
                bOperationOpen = False
                pIA.Invalidate(CType(esriScreenCache.esriNoScreenCache, Short))
            Else
                Dim pIA As IInvalidArea = New InvalidArea
                pIA.Display = pAv.ScreenDisplay
                ' Labels the click location with the surface value rounded to two decimals by
                ' FormatNumber (for example, 123.456 becomes 123.46) and draws a marker symbol at
                ' the same point.
                GraphicElementHelpers.ETS_DrawText(LastMapMeasurePoint, FormatNumber(dz, 2), True, StringTable.ET_StrRes(45465), 0, StringTable.ET_StrRes(41436), 10, True, False, False)
                GraphicElementHelpers.ETS_DrawSymbol(eventPoint, StringTable.ET_StrRes(45498))
            End If
        Catch ex As Exception
            ' Rolls back a half-finished insert so that a failure does not leave an open edit
            ' operation in the editor.
            If bOperationOpen Then _pEditor.AbortOperation()
            MsgBox(StringTable.ET_StrRes(45172) & ex.Message)
            Dim add As Boolean = LogFile.ET_WriteLogEntry(ex.Message & SpatialFunctions.ET_GetVerString(), StringTable.ET_StrRes(45521), False)
        Finally
            SpatialFunctions.ETReleaseObject(CObj(m_mxdoc))
            SpatialFunctions.ETReleaseObject(CObj(m_map))
        End Try
    End Sub

    Private Sub m_pEditorEvents_OnCurrentLayerChanged() Handles m_pEditorEvents.OnCurrentLayerChanged
        Try
            ' Re-evaluates suitability for the new current layer only during an edit session; any
            ' exception is swallowed and the previous value is kept.
            If bCheckSuitability Then bSuitableAll = GraphicElementHelpers.ETS_IsSuitableAll(StringTable.ET_StrRes(45582))
        Catch ex As Exception
        End Try
    End Sub


    Private Sub m_pEditorEvents_OnStartEditing() Handles m_pEditorEvents.OnStartEditing
        Try
            ' Checking is switched on before the first evaluation, so that later layer changes in
            ' this session are re-evaluated as well.
            bCheckSuitability = True
            bSuitableAll = GraphicElementHelpers.ETS_IsSuitableAll(StringTable.ET_StrRes(45582))
        Catch ex As Exception
        End Try
    End Sub

    Private Sub m_pEditorEvents_OnStopEditing(ByVal Save As Boolean) Handles m_pEditorEvents.OnStopEditing
        Try
            ' Once editing stops, clicks fall back to drawing graphics until the next edit session
            ' starts.
            bCheckSuitability = False
            bSuitableAll = False
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
