Imports System
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO

Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Display

Imports App

''' <summary>
''' Map tool that tracks a rubber-band line on the map, keeps it as the only graphic under one name,
''' and hands it on with the map's spatial reference.
''' </summary>
<ComClass(ETS_DrawCrossSecLine.ClassId, ETS_DrawCrossSecLine.InterfaceId, ETS_DrawCrossSecLine.EventsId), _
 ProgId("FenlaNia.ETS_DrawCrossSecLine")> _
Public NotInheritable Class ETS_DrawCrossSecLine
    Inherits BaseTool

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "4771015D-CCCA-4366-863D-72ABEC9EA789"
    Public Const InterfaceId As String = "D82A0DA2-1C1A-4290-9283-7226C3EFE4F0"
    Public Const EventsId As String = "2495DDDB-B3DE-489e-AB4A-0263903C70AE"
#End Region

#Region "Class Instance Declarations"
    Private m_Application As IApplication
    Private pMxDoc As IMxDocument
    Private pMap As IMap
    Private m_enbled As Boolean = True
    Private pActiveview As IActiveView
    Private WithEvents m_pGraphicsContainerEvents As IGraphicsContainerEvents_Event
#End Region
    ''' <summary>
    ''' Required method for ArcGIS Component Category registration -
    ''' Do not modify the contents of this method with the code editor.
    ''' </summary>
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)

    End Sub

    ''' <summary>
    ''' Required method for ArcGIS Component Category unregistration -
    ''' Do not modify the contents of this method with the code editor.
    ''' </summary>
    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)

    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    ''' <summary>
    ''' Required method for ArcGIS Component Category registration -
    ''' Do not modify the contents of this method with the code editor.
    ''' </summary>
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' Registration and unregistration both format the class GUID into the same string-table
        ' template, so they stay paired only while both use the same entry.
        Dim regKey As String = String.Format(StringTable.sw(1), registerType.GUID)
        MxCommands.Register(regKey)

    End Sub
    ''' <summary>
    ''' Required method for ArcGIS Component Category unregistration -
    ''' Do not modify the contents of this method with the code editor.
    ''' </summary>
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format(StringTable.sw(1), registerType.GUID)
        MxCommands.Unregister(regKey)

    End Sub

#End Region

    ''' <summary>
    ''' Text and help come from the string table. If the embedded cursor cannot be loaded, the error
    ''' is logged and the tool is still built, keeping the base class cursor.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        MyBase.m_category = StringTable.sw(214)
        MyBase.m_caption = StringTable.sw(43525)
        MyBase.m_message = StringTable.sw(43525)
        MyBase.m_toolTip = StringTable.sw(43525)
        MyBase.m_name = StringTable.sw(43572)
        MyBase.m_helpID = 1054
        MyBase.m_helpFile = StringTable.sw(43613)
        MyBase.m_bitmap = ImageResources.draw_crossSecTool

        'Construct a new cursor from the cursor embedded as a resource
        Try
            Dim myCursorStream As New System.IO.MemoryStream(ImageResources.cursorProfile)
            MyBase.m_cursor = New System.Windows.Forms.Cursor(myCursorStream)
        Catch ex As Exception
            Dim msg As String = ""
            msg = ex.Message & SpatialFunctions.ET_GetVerString()
            Call LogFile.ET_WriteLogEntry(msg, StringTable.sw(43640), False)
        End Try

    End Sub
    ''' <summary>
    ''' Other members cast the shared ETHelperFunctions.m_App to IApplication, so they depend on
    ''' this hook having been an IMxApplication. A Nothing hook leaves m_enabled unchanged.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        Try
            If Not (hook Is Nothing) Then
                If TypeOf hook Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
                    ETHelperFunctions.m_App = CType(hook, ESRI.ArcGIS.ArcMapUI.IMxApplication)
                    MyBase.m_enabled = m_enbled 'With m_enbled=False, the command grays out
                Else
                    MyBase.m_enabled = False 'grays out in TOC
                End If
            End If
            Return
        Catch ex As Exception
            Dim msg As String = ""
            msg = ex.Message & SpatialFunctions.ET_GetVerString()
            Call LogFile.ET_WriteLogEntry(msg, StringTable.sw(43155), False)
        End Try
    End Sub
    ''' <summary>
    ''' The framework polls this repeatedly, so the state is recomputed on every call. It is enabled
    ''' only when the active view is a map, at least one surface layer is found, and the profile
    ''' form is absent, disposed, or not in the display type compared below.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            'Get the enabled state
            m_Application = DirectCast(ETHelperFunctions.m_App, IApplication)
            pMxDoc = DirectCast(m_Application.Document, IMxDocument)
            Dim pActiveview As IActiveView = pMxDoc.ActiveView
            Dim colLayers As New Collection

            If TypeOf pActiveview Is IMap Then
                colLayers = LayerFinder.ET_GfenlaNiaLayers(StringTable.sw(43214), True, 0)
                ' A missing collection and an empty one both disable the tool.
                If colLayers Is Nothing Then
                    m_enbled = False
                Else
                    If colLayers.Count < 1 Then
                        m_enbled = False
                    Else
                        ' With no live profile form there is no display type to conflict with, so
                        ' the tool stays available.
                        If WindowInterop.ProfileForm Is Nothing Then
                            m_enbled = True
                        Else
                            If WindowInterop.ProfileForm.IsDisposed Then
                                m_enbled = True
                            Else
                                If WindowInterop.ProfileForm.DisplayType = StringTable.sw(42539) Then
                                    m_enbled = False
                                Else
                                    m_enbled = True
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                m_enbled = False
            End If

            Return m_enbled
        End Get
    End Property
    ''' <summary>
    ''' Caches the focus map as the active view and hooks its basic graphics layer events through
    ''' the WithEvents field. Failures are shown to the user and logged.
    ''' </summary>
    Public Overrides Sub OnClick()
        Try

            'Get the application handle for communication with ArcMap
            m_Application = DirectCast(ETHelperFunctions.m_App, IApplication)
            pMxDoc = DirectCast(m_Application.Document, IMxDocument)
            pActiveview = DirectCast(pMxDoc.FocusMap, IActiveView)

            'Set up the graphics container events handle
            m_pGraphicsContainerEvents = DirectCast(pMxDoc.FocusMap.BasicGraphicsLayer, IGraphicsContainerEvents_Event)

        Catch ex As Exception
            Dim result As MsgBoxResult = _
            MsgBox(StringTable.sw(43225) & ex.Message)

            Dim msg As String = ""
            msg = ex.Message & SpatialFunctions.ET_GetVerString()
            Call LogFile.ET_WriteLogEntry(msg, StringTable.sw(43298), False)

        Finally
            ' The document reference is released here, so every later member fetches it again from
            ' the application rather than reusing it.
            SpatialFunctions.ETReleaseObject(pMxDoc)
        End Try

    End Sub
    ''' <summary>
    ''' TrackNew returns only when the user finishes or cancels the line. A cancelled or zero-length
    ''' track leaves the existing graphics untouched.
    ''' </summary>
    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        m_Application = DirectCast(ETHelperFunctions.m_App, IApplication)
        pMxDoc = DirectCast(m_Application.Document, IMxDocument)

        'Get the map handle
        pMap = pMxDoc.FocusMap


        Dim pRubber As IRubberBand = New ESRI.ArcGIS.Display.RubberLine
        Dim pPProfileLine As IPolyline
        Dim pMapSpatialRef As ISpatialReference
        Dim success As Boolean = True

        Try

            'Get the profile line and assign NULL to the second parameter
            pPProfileLine = pRubber.TrackNew(pMxDoc.ActiveView.ScreenDisplay, Nothing)

            ' Exit Sub inside the Try still runs the Finally block, so the references are released
            ' on every path.
            If pPProfileLine Is Nothing Then Exit Sub
            If pPProfileLine.Length > 0 Then
                ' Graphics under the same name are deleted before the new line is drawn, so only
                ' one profile line stays on the map.
                Call GraphicElementHelpers.ETS_DeleteGraphicElements(StringTable.sw(43355), True, False)
                'write the line to the graphics layer
                Call GraphicElementHelpers.ETS_DrawPolyline(pPProfileLine, True, StringTable.sw(43355), Color.Red.ToArgb, 1, 0)
            Else
                'Just generating a point - cancel the profile or cross-sec line
                Exit Sub
            End If


            ' The line gets the map's spatial reference before it is passed on, so its coordinates
            ' are read in map units.
            pMapSpatialRef = pMap.SpatialReference
            pPProfileLine.SpatialReference = pMapSpatialRef

            Dim pGraphicContainer As IGraphicsContainer
            pGraphicContainer = pMap
            ' Reset is required before Next so the walk starts at the first element.
            pGraphicContainer.Reset()
            Dim pElement As IElement
            pElement = pGraphicContainer.Next
            While Not pElement Is Nothing
                Dim pProperties As IElementProperties2
                pProperties = pElement
                Dim myValue As Object = pProperties.CustomProperty
                If Not myValue Is Nothing Then
                    Dim myNames As String
                    myNames = myValue.ToString
                    ' Matching elements stay on the map and lose only their custom property tag.
                    If myNames = StringTable.sw(43408) Then
                        pProperties.CustomProperty = Nothing
                    End If
                End If
                pElement = pGraphicContainer.Next
            End While
            ' Called last, after old tags are cleared and the new line carries the map's spatial
            ' reference.
            Call SurfaceLayerHelpers.newVisibilityProfile(pPProfileLine, StringTable.sw(43445))

        Catch ex As Exception
            Dim result As MsgBoxResult = _
            MsgBox(StringTable.sw(43225) & ex.Message)

            Dim msg As String = ""
            msg = ex.Message & SpatialFunctions.ET_GetVerString()
            Call LogFile.ET_WriteLogEntry(msg, StringTable.sw(43460), False)

        Finally
            SpatialFunctions.ETReleaseObject(pMxDoc)
            SpatialFunctions.ETReleaseObject(pMap)
        End Try
    End Sub
End Class
