' Lets the user drag a line on the focus map in ArcMap to place two observer symbols and open a
' line-of-sight profile between them. OnClick caches the focus map's view and display
' transformation, and the mouse handlers rely on those fields, so the tool must be selected before
' it is pressed. A press starts a rubber-line feedback and records the first point, each move
' stretches it, and the release stops it. The release then checks the surface resolution, replaces
' both observer graphics and stores the shared StartPoint and EndPoint before calling
' newVisibilityProfile. Enabled also subscribes to the focus map's graphics events, so deleting a
' tagged observer clears its point and updating one redraws the profile on the open ProfileForm.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports App

''' <summary>
''' COM-visible tool whose fixed GUIDs and ProgId let ArcMap create it by identity; the registration
''' functions file it under the ArcMap command category.
''' </summary>
<ComClass(ETS_DrawVisLine.ClassId, ETS_DrawVisLine.InterfaceId, ETS_DrawVisLine.EventsId), _
 ProgId("FenlaNia.ETS_DrawVisLine")> _
Public NotInheritable Class ETS_DrawVisLine
    Inherits BaseTool

#Region "COM GUIDs"
    ''' <summary>
    ''' ComClass takes the class GUID from ClassId, and registerType.GUID in the registration
    ''' functions reads that same value back.
    ''' </summary>
    Public Const ClassId As String = "744FC2D5-9403-406e-B3D4-8D2F09335A97"
    Public Const InterfaceId As String = "EDCD6BDE-C779-482c-8857-56BB3D2FC45E"
    Public Const EventsId As String = "7EA138CA-335A-400b-AA3F-B8C04888568C"
#End Region

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)

    End Sub

    <ComUnregisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)

    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces are escapes for literal braces, so the key takes the form
        ' HKEY_CLASSES_ROOT\CLSID\{guid}, which MxCommands.Register uses to add the class to the
        ' ArcMap commands category.
        Dim sKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(sKey)

    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim sKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(sKey)

    End Sub

#End Region

    Private m_App As IApplication
    Private m_Document As IMxDocument
    Private m_Map As IMap
    ''' <summary>
    ''' Holds the last result computed by Enabled; it starts as True so that OnCreate enables the
    ''' tool for an ArcMap hook before Enabled has ever run.
    ''' </summary>
    Private m_bEnable As Boolean = True

    ' Form data
    Private m_pActiveView As IActiveView
    ''' <summary>
    ''' Set in OnClick and used by every mouse handler to turn screen pixels into map coordinates.
    ''' </summary>
    Private m_pDispTrans As IDisplayTransformation
    ''' <summary>
    ''' Is non-Nothing only between a press and its release, so OnMouseMove and OnMouseUp treat it
    ''' as the "drag in progress" flag.
    ''' </summary>
    Private m_pFeedback As INewLineFeedback ' New line feedback
    ''' <summary>
    ''' First end of the drag in map coordinates; the release also uses it as the place where the
    ''' surface resolution is looked up.
    ''' </summary>
    Private m_pPoint1 As IPoint
    Private m_pPoint2 As IPoint

    ''' <summary>
    ''' Declared WithEvents so the two handlers below attach to it; each Enabled poll reassigns it,
    ''' which moves the handlers to the focus map's current basic graphics layer.
    ''' </summary>
    Private WithEvents m_pGraphicsContainerEvents As IGraphicsContainerEvents_Event

    Public Sub New()
        MyBase.New()
        m_category = "FenlaNia"
        m_caption = "ETS_DrawObserver"
        m_message = m_caption
        m_toolTip = m_caption
        m_name = "FenlaNia_DrawVisLine"
        m_helpID = 1054

        ' Resources load inside Try, so a bad image or cursor is only logged and the tool is still
        ' created, without them.
        Try
            m_helpFile = "FenlaNiaHelp.chm"
            m_bitmap = ImageResources.draw_VisTool

            Dim pCursorProfile As New IO.MemoryStream(ImageResources.cursorProfile)
            ' The cursor is read from embedded bytes through a memory stream.
            m_cursor = New Windows.Forms.Cursor(pCursorProfile)
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), LogTypes.Error_Log, False)
        End Try
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        Try
            If hook Is Nothing Then Exit Sub

            ' Only an ArcMap application hook enables the tool; it is stored in the shared
            ' ETHelperFunctions.m_App field, which every other member reads.
            If TypeOf hook Is IMxApplication Then
                ETHelperFunctions.m_App = DirectCast(hook, IMxApplication)
                m_enabled = m_bEnable
            Else
                m_enabled = False
            End If

        Catch ex As Exception
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), LogTypes.Error_Log, False)
        End Try

    End Sub
    ''' <summary>
    ''' Enabled only when the active view is a map rather than a layout, a profile surface is named,
    ''' that surface is not imagery, and any open profile form is showing a line-of-sight profile.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            ' Control for enabling or grayed
            Dim pApp As IApplication
            Dim pDoc As IMxDocument
            Dim pMap As IActiveView
            pApp = CType(ETHelperFunctions.m_App, IApplication)
            pDoc = CType(pApp.Document, IMxDocument)
            pMap = pDoc.ActiveView
            If TypeOf pMap Is IMap Then
                If ProfileName <> String.Empty Then
                    If ET_SurfaceLayerType(ProfileName) = LayerTypes.Imagery_Layer Then
                        m_bEnable = False
                    ElseIf ProfileForm IsNot Nothing Then
                        If Not ProfileForm.IsDisposed Then
                            If ProfileForm.DisplayType = StringTable.sw(42539) Then
                                m_bEnable = True
                            Else
                                m_bEnable = False
                            End If
                        Else
                            m_bEnable = True
                        End If
                    Else
                        m_bEnable = True
                    End If
                Else
                    m_bEnable = False
                End If
            Else
                m_bEnable = False
            End If
            ' This runs on every poll as a side effect, so the graphics event handlers follow
            ' whichever map currently has focus.
            m_pGraphicsContainerEvents = pDoc.FocusMap.BasicGraphicsLayer
            Return m_bEnable
        End Get
    End Property

    Public Overrides Sub OnClick()
        Try
            m_App = CType(ETHelperFunctions.m_App, IApplication)

            m_Document = CType(m_App.Document, IMxDocument)

            ' The focus map is used instead of the document's ActiveView, so coordinates are map
            ' coordinates even when a layout is shown.
            m_pActiveView = CType(m_Document.FocusMap, IActiveView)

            m_pDispTrans = m_pActiveView.ScreenDisplay.DisplayTransformation

        Catch ex As Exception
            MsgBox("Error setting up map: " & ex.Message)
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), LogTypes.Error_Log, False)
        Finally
            ETReleaseObject(m_Document)
        End Try

    End Sub
    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        ' Event Overrides
        m_App = CType(ETHelperFunctions.m_App, IApplication)
        m_Document = CType(m_App.Document, IMxDocument)
        m_Map = m_Document.FocusMap
        Dim pRbb As IRubberBand = New RubberLine
        Dim bOnLeft As Boolean = True
        Try

            ' Set up the feedback
            m_pFeedback = New NewLineFeedback
            m_pFeedback.Display = m_pActiveView.ScreenDisplay
            ' The feedback and m_pPoint1 get separate point objects from the same pixel; only
            ' m_pPoint1 is given the map's spatial reference, which the profile line then carries.
            m_pFeedback.Start(m_pDispTrans.ToMapPoint(X, Y))

            ' Set up the symbol
            m_pPoint1 = m_pDispTrans.ToMapPoint(X, Y)
            m_pPoint1.SpatialReference = m_Map.SpatialReference

        Catch ex As Exception
            MsgBox("Error setting up Observer 2 symbol: " & ex.Message)
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), LogTypes.Error_Log, False)

        Finally
            ETReleaseObject(m_Document)

        End Try

    End Sub

    Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Try
            ' A move with no press in progress is ignored.
            If m_pFeedback Is Nothing Then Exit Sub

            m_pFeedback.MoveTo(m_pDispTrans.ToMapPoint(X, Y))

        Catch ex As Exception
            MsgBox("Error drawing overlays: " & ex.Message)
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), LogTypes.Error_Log, False)

        End Try
    End Sub

    Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Try

            ' A release without a press (the second release of a double click) has no feedback
            ' and is ignored. Stopping it first removes the rubber line even when a later check exits.
            If m_pFeedback Is Nothing Then Exit Sub
            ' The final MoveTo makes the rubber line end at the release pixel before Stop erases
            ' it.
            m_pFeedback.MoveTo(m_pDispTrans.ToMapPoint(X, Y))
            m_pFeedback.Stop()
            m_pFeedback = Nothing

            'Make sure line is within the TIN
            Dim pLine As IPolyline
            Dim dXYRes As Double
            ' The resolution comes from the surface named by ProfileName at the start point; the
            ' code treats the value -1000000000.0 as a failure and stops with a message, leaving
            ' the old observers in place.
            dXYRes = ET_Get_XY_Resolution(ProfileName, m_pPoint1)
            If dXYRes = -1000000000.0 Then
                MsgBox("Cannot compute surface resolution.", MsgBoxStyle.Critical)
                Exit Sub
            End If

            ' Did the cursor move off the TIN to outer space?
            m_pPoint2 = m_pDispTrans.ToMapPoint(X, Y)
            m_pPoint2.SpatialReference = m_Map.SpatialReference

            pLine = New Polyline
            pLine.FromPoint = m_pPoint1
            pLine.ToPoint = m_pPoint2
            If pLine Is Nothing Then
                Exit Sub
            End If

            ' A press and release on the same pixel gives equal end points and a length of 0, so
            ' the release exits and the existing observers and profile stay as they were.
            If pLine.Length > 0 Then
                ' The old observers are deleted before StartPoint and EndPoint are assigned, so
                ' any clearing that OnDeleteGraphicElements does for the removed elements cannot
                ' erase the new points.
                ETS_DeleteGraphicElements(CUSTPROPERTY_PROFOBSERVER1, True, False)
                ETS_DeleteGraphicElements(CUSTPROPERTY_PROFOBSERVER2, True, False)
                StartPoint = m_pPoint1
                EndPoint = m_pPoint2
                ' Each symbol is tagged with its custom property, which is how the event handlers
                ' below tell the two observers apart from other graphics.
                ETS_DrawVisibilitySymbol(StartPoint, CUSTPROPERTY_PROFOBSERVER1)
                ETS_DrawVisibilitySymbol(EndPoint, CUSTPROPERTY_PROFOBSERVER2)
            Else
                Exit Sub
            End If
            ' The line-of-sight display type is the one Enabled checks on ProfileForm.
            newVisibilityProfile(pLine, StringTable.sw(42539))

        Catch ex As Exception
            MsgBox("Error setting symbol: " & ex.Message)
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), LogTypes.Error_Log, False)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the shared observer point whose tagged graphic was removed, so draw2ndProfile stops
    ''' drawing until both observers exist again.
    ''' </summary>
    Private Sub OnDeleteGraphicElements(ByVal pElement As IElement) Handles m_pGraphicsContainerEvents.ElementDeleted

        Dim pElementProperties As IElementProperties2
        Dim sType As String
        Dim oSource As Object
        Try
            ' The implicit cast requires IElementProperties2; an element that lacks it throws, and
            ' the exception is logged.
            pElementProperties = pElement
            oSource = pElementProperties.CustomProperty
            If oSource IsNot Nothing Then
                sType = oSource.ToString
            Else
                Exit Sub
            End If
            Select Case sType
                Case CUSTPROPERTY_PROFOBSERVER1
                    StartPoint = Nothing

                Case CUSTPROPERTY_PROFOBSERVER2
                    EndPoint = Nothing
                Case Else
                    'do nothing
            End Select

        Catch ex As Exception
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), LogTypes.Error_Log, False)
        End Try
    End Sub

    ''' <summary>
    ''' When a tagged observer element is updated, its current geometry replaces the matching shared
    ''' point and the profile is redrawn; elements with other tags or no tag are ignored.
    ''' </summary>
    Private Sub OnFinishedDraw(ByVal pElement As IElement) Handles m_pGraphicsContainerEvents.ElementUpdated
        Dim pElementProperties As IElementProperties2
        Dim sType As String
        Dim oSource As Object
        Try
            pElementProperties = pElement
            oSource = pElementProperties.CustomProperty
            If oSource Is Nothing Then
                Exit Sub
            End If
            sType = oSource.ToString
            Select Case sType
                Case CUSTPROPERTY_PROFOBSERVER1
                    ' The element's geometry is stored as the observer point, which assumes
                    ' observer graphics are point elements.
                    StartPoint = pElement.Geometry
                    draw2ndProfile()

                Case CUSTPROPERTY_PROFOBSERVER2
                    EndPoint = pElement.Geometry
                    draw2ndProfile()

                Case Else
                    'do nothing
            End Select

        Catch ex As Exception
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), LogTypes.Error_Log, False)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the line from the shared StartPoint and EndPoint and has the open ProfileForm
    ''' redraw it in place, instead of opening a new profile the way OnMouseUp does.
    ''' </summary>
    Private Sub draw2ndProfile()

        Dim pProfLine As IPolyline

        Try
            If StartPoint IsNot Nothing And EndPoint IsNot Nothing Then
                pProfLine = New Polyline
                pProfLine.FromPoint = StartPoint
                pProfLine.ToPoint = EndPoint
                If pProfLine Is Nothing Then
                    Exit Sub
                End If
                ' A zero-length line, meaning both observers are at the same spot, is skipped, the
                ' same way OnMouseUp skips one.
                If pProfLine.Length > 0 Then
                    If Not ProfileForm.IsDisposed Then
                        ProfileForm.newVisibilityProfile(pProfLine)
                    End If
                End If
            End If
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), LogTypes.Error_Log, False)
        End Try
    End Sub

End Class
