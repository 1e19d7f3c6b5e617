' Places the first observer with a single click and, once a second observer already exists, opens
' a line-of-sight profile from the click to it. It shares the StartPoint and EndPoint values and
' the observer tag with the drag tool, so that tool's graphics event handlers track the symbol
' placed here. Enabled applies the same rule as the drag tool, but returns False when no
' application hook has been stored and does not subscribe to graphics events. OnMouseDown fetches
' the document, map and display transformation again on each press instead of relying on OnClick.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports App

''' <summary>
''' COM-visible tool with fixed GUIDs and ProgId; its registration functions add it to the ArcMap
''' command category.
''' </summary>
<ComClass(ETS_DrawVisObserver.ClassId, ETS_DrawVisObserver.InterfaceId, ETS_DrawVisObserver.EventsId), _
   ProgId("FenlaNia.ETS_DrawVisObserver")> _
Public NotInheritable Class ETS_DrawVisObserver
    Inherits BaseTool

#Region "COM GUIDs"
    Public Const ClassId As String = "D17A402D-739E-4fb7-9703-C10543F2BB73"
    Public Const InterfaceId As String = "B79A2CF8-60AE-4163-81A5-E7CB1B83D6D5"
    Public Const EventsId As String = "E0B71CA8-6FBE-4420-BB2C-D9FD50E5DD85"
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
        ' The doubled braces are escapes for literal braces, giving HKEY_CLASSES_ROOT\CLSID\{guid}
        ' for MxCommands.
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
    ''' tool before the first poll.
    ''' </summary>
    Private m_bEnable As Boolean = True

    ' Form data
    Private m_pActiveView As IActiveView

    Public Sub New()
        MyBase.New()
        m_category = "FenlaNia"
        m_caption = "ETS_DrawObserver"
        m_message = m_caption
        m_toolTip = m_caption
        m_name = "FenlaNia_setVisObserver"
        m_helpID = 1054

        ' A failing image or cursor resource is only logged, and the tool is still created.
        Try
            m_helpFile = "FenlaNiaHelp.chm"
            m_bitmap = ImageResources.visObserver

            Dim pCursorProfile As New IO.MemoryStream(ImageResources.cursorObserver)
            m_cursor = New Windows.Forms.Cursor(pCursorProfile)
        Catch ex As Exception
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), LogTypes.Error_Log, False)
        End Try
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        Try
            If hook Is Nothing Then Exit Sub

            ' Only an ArcMap hook enables the tool, and storing it in ETHelperFunctions.m_App
            ' makes it visible to both observer tools.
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
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            ' Control for enabling or grayed
            If ETHelperFunctions.m_App IsNot Nothing Then m_App = CType(ETHelperFunctions.m_App, IApplication)
            ' Returning False here keeps polls that run before OnCreate from dereferencing a
            ' missing application.
            If m_App Is Nothing Then Return False
            m_Document = CType(m_App.Document, IMxDocument)
            m_pActiveView = m_Document.ActiveView
            If TypeOf m_pActiveView Is IMap Then
                If ProfileName <> String.Empty Then
                    If ET_SurfaceLayerType(ProfileName) = LayerTypes.Imagery_Layer Then
                        m_bEnable = False
                    ElseIf ProfileForm IsNot Nothing Then
                        If Not ProfileForm.IsDisposed Then
                            ' Tests the same display type that OnMouseDown passes to
                            ' newVisibilityProfile, so the tool stays enabled while its own
                            ' profile is the one shown.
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
            Return m_bEnable
        End Get
    End Property

    Public Overrides Sub OnClick()
        Try
            ' These fields are cached here, but OnMouseDown fetches them again itself, so a press
            ' does not depend on this having run.
            m_App = CType(ETHelperFunctions.m_App, IApplication)
            m_Document = CType(m_App.Document, IMxDocument)
            m_pActiveView = CType(m_Document.FocusMap, IActiveView)
        Catch ex As Exception
            MsgBox("Error setting up map: " & ex.Message)
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), LogTypes.Error_Log, False)
        Finally
            ETReleaseObject(m_Document)
        End Try

    End Sub
    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Try
            ' Event Overrides
            m_App = CType(ETHelperFunctions.m_App, IApplication)
            m_Document = CType(m_App.Document, IMxDocument)
            m_Map = m_Document.FocusMap
            ' Coordinates come from the focus map's display even when the document shows a layout.
            m_pActiveView = CType(m_Map, IActiveView)
            Dim pPt As IPoint
            Dim dXYRes As Double

            ' Check the surface resolution at the clicked point
            pPt = m_pActiveView.ScreenDisplay.DisplayTransformation.ToMapPoint(X, Y)
            ' Resolution is looked up on the surface named by the text of Options.LayerComboBox at
            ' the clicked point.
            dXYRes = ET_Get_XY_Resolution(Options.LayerComboBox.Text, pPt)
            ' The code treats -1000000000.0 as a failure and stops before any graphic changes.
            If dXYRes = -1000000000.0 Then
                MsgBox("Cannot compute surface resolution.", MsgBoxStyle.Critical)
                Exit Sub
            End If

            ' Set up the symbol
            ETS_DeleteGraphicElements(CUSTPROPERTY_PROFOBSERVER1, True, False)
            StartPoint = m_pActiveView.ScreenDisplay.DisplayTransformation.ToMapPoint(X, Y)
            ' The map's spatial reference goes onto the point, so the profile line built from it
            ' carries that reference.
            StartPoint.SpatialReference = m_Map.SpatialReference
            ETS_DrawVisibilitySymbol(StartPoint, CUSTPROPERTY_PROFOBSERVER1)
            ' With no second observer yet, only the symbol is placed; the profile waits until
            ' EndPoint exists.
            If EndPoint IsNot Nothing Then
                Dim pLine As IPolyline
                pLine = New Polyline
                pLine.FromPoint = StartPoint
                pLine.ToPoint = EndPoint
                If pLine IsNot Nothing Then
                    ' A click on exactly the EndPoint location gives a length of 0 and opens no
                    ' profile.
                    If pLine.Length > 0 Then
                        ' The line-of-sight display type keeps both tools enabled while this profile
                        ' is open.
                        newVisibilityProfile(pLine, StringTable.sw(42539))
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox("Error drawing observer: " & ex.Message)
            ET_WriteLogEntry(ex.Message & ET_GetVerString(), LogTypes.Error_Log, False)
        Finally
            ' The document and map references are released after every press; the next press
            ' fetches them again.
            ETReleaseObject(m_Document)
            ETReleaseObject(m_Map)
        End Try

    End Sub
End Class
