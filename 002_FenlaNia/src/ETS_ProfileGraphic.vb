' Lets the user click a line or polygon graphic in the focus map and builds a surface profile
' along it. OnClick subscribes to add events of the map's basic graphics layer. OnMouseDown picks
' the clicked element, refuses shapes with more than one path, tags it with a marker custom
' property and passes its polyline to SurfaceLayerHelpers.newVisibilityProfile. When an element
' carrying that marker is later added to the subscribed layer, the AddElement handler rebuilds the
' profile from it, projected into the map's spatial reference. Every entry point reads the
' application from the shared ETHelperFunctions.m_App that OnCreate stores.
Imports System
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.IO

Imports ESRI.ArcGIS.esriSystem

Imports Microsoft.VisualBasic
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Geometry
Imports App

''' <summary>
''' ArcMap tool that marks one clicked line or polygon graphic as the profile graphic and shows its
''' outline as a surface profile.
''' </summary>
<ProgId("FenlaNia.ETS_ProfileGraphic")> _
<ComClass(ETS_ProfileGraphic.ClassId, ETS_ProfileGraphic.InterfaceId, ETS_ProfileGraphic.EventsId)> _
Public NotInheritable Class ETS_ProfileGraphic
    Inherits BaseTool

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Called during COM registration so the class is added to the ArcMap commands category;
    ''' UnregisterFunction below undoes it.
    ''' </summary>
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

#Region "ArcGIS Component Category Registrar generated code"
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The registry key is built by inserting the class GUID into a shared format string, so
        ' each registered class gets its own key under the same category.
        Dim regKey As String = String.Format(ET_SysStrings.Constants.ceREG_ARCGIS_MXTOOLS, registerType.GUID)
        MxCommands.Register(regKey)

    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format(ET_SysStrings.Constants.ceREG_ARCGIS_MXTOOLS, registerType.GUID)
        MxCommands.Unregister(regKey)

    End Sub

#End Region
#End Region
    Public Const ClassId As String = "A4B72F13-A1F9-49be-8414-409523F14EEB"
    Public Const InterfaceId As String = "501D6273-5E5E-4c01-A965-E17FB25ADA90"
    Public Const EventsId As String = "7307CEBD-6ED4-47d7-8702-F67EF5444AC3"
    ''' <summary>
    ''' The application, document, map and view fields are refilled from ETHelperFunctions.m_App at
    ''' the start of each entry point rather than kept between calls; m_pDoc and m_pMap are released
    ''' in Finally blocks after use.
    ''' </summary>
    Dim m_pApplication As IApplication
    Dim m_pDoc As IMxDocument
    Dim m_pMap As IMap
    ''' <summary>
    ''' Starts True so OnCreate enables the tool under ArcMap; afterwards Enabled recomputes it on
    ''' every query.
    ''' </summary>
    Dim m_bEnabled As Boolean = True
    Dim m_pActiveView As IActiveView
    ''' <summary>
    ''' Declared WithEvents so the AddElement handler at the end of the class is wired only once
    ''' OnClick assigns the focus map's basic graphics layer here; before the first click no add
    ''' events are received.
    ''' </summary>
    Private WithEvents m_pGraphicsContainerEvents As IGraphicsContainerEvents_Event

    Public Sub New()
        MyBase.m_category = ET_SysStrings.Constants.ceET_MxET_OBJ_CATEGORY
        MyBase.m_caption = ET_SysStrings.Constants.ceMI_PROFILE_GRAPHIC_CAPTION
        MyBase.m_message = ET_SysStrings.Constants.ceMI_PROFILE_GRAPHIC_CAPTION
        MyBase.m_toolTip = ET_SysStrings.Constants.ceMI_PROFILE_GRAPHIC_CAPTION
        MyBase.m_name = ET_SysStrings.Constants.ceMI_PROFILE_GRAPHIC_NAME
        MyBase.m_helpID = 1054
        MyBase.m_helpFile = ET_SysStrings.Constants.ceET_HelpFileName
        MyBase.m_bitmap = ImageResources.profile_graphic
        Try
            ' The cursor comes from an embedded resource byte array; if loading fails the error is
            ' logged and m_cursor stays unset, so construction still completes.
            Dim memStream As New MemoryStream(ImageResources.cursorSelect)
            m_cursor = New Cursor(memStream)
        Catch ex As Exception
            LogFile.ET_WriteLogEntry(ex.Message & SpatialFunctions.ET_GetVerString(), ET_SysStrings.Constants.ceET_BLANK_STRING, False)
        End Try
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        Try
            ' A Nothing hook leaves m_enabled untouched; only an ArcMap application is stored in
            ' the shared m_App that every other member reads.
            If Not hook Is Nothing Then
                If TypeOf hook Is IMxApplication Then

                    ETHelperFunctions.m_App = CType(hook, IMxApplication)

                    m_enabled = m_bEnabled
                Else
                    m_enabled = False
                End If
            End If


        Catch ex As Exception

            Dim msg As String = ex.Message & SpatialFunctions.ET_GetVerString()

            Dim blnRes As Boolean = LogFile.ET_WriteLogEntry(msg, ET_SysStrings.Constants.ceERR_COMMAND_TOOL, False)
        End Try

    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            ' Depends on OnCreate having stored m_App; the document and view are re-read on every
            ' query because the active view can change between queries.
            m_pApplication = CType(ETHelperFunctions.m_App, IApplication)
            m_pDoc = CType(m_pApplication.Document, IMxDocument)
            m_pActiveView = m_pDoc.ActiveView
            Dim pSurfaceLayers As New Collection
            ' In layout view the active view is a page layout rather than a map, so the cast
            ' yields Nothing and the tool is disabled.
            Dim pMap As IMap = TryCast(m_pActiveView, IMap)
            If Not pMap Is Nothing Then
                ' Looks for surface grid layers; a missing or empty collection means there is no
                ' surface to profile against, so the tool is disabled.
                pSurfaceLayers = LayerFinder.ET_GfenlaNiaLayers(ET_SysStrings.Constants.ceSURFACE_GRID, True, 0)
                If pSurfaceLayers Is Nothing Then
                    m_bEnabled = False
                Else
                    If pSurfaceLayers.Count = 0 Then
                        m_bEnabled = False
                    Else
                        ''if the form is not up then allow the tool to become enabled
                        If WindowInterop.ProfileForm Is Nothing Then
                            m_bEnabled = True
                        Else

                            If WindowInterop.ProfileForm.IsDisposed Then
                                m_bEnabled = True
                            Else
                                ' The tool is disabled only while an open profile form is already
                                ' showing a profile-graphic display; any other display type, or a
                                ' form that is absent or disposed, enables it.
                                Select Case WindowInterop.ProfileForm.DisplayType
                                    Case ET_SysStrings.Constants.ceProfileGraphic
                                        m_bEnabled = False
                                    Case Else
                                        m_bEnabled = True
                                End Select
                            End If
                        End If
                    End If
                End If
            Else
                m_bEnabled = False
            End If
            Return m_bEnabled
        End Get
    End Property

    Public Overrides Sub OnClick()
        Try

            m_pApplication = CType(ETHelperFunctions.m_App, IApplication)
            m_pDoc = CType(m_pApplication.Document, IMxDocument)
            m_pActiveView = CType(m_pDoc.FocusMap, IActiveView)
            ' Subscribes to add events of the focus map's basic graphics layer; assigning a new
            ' object to a WithEvents field detaches the handler from the previous one.
            m_pGraphicsContainerEvents = CType(m_pDoc.FocusMap.BasicGraphicsLayer, IGraphicsContainerEvents_Event)

        Catch ex As Exception
            MsgBox(ET_SysStrings.Constants.ceET_MSGBOX_UNEXPECTED_ERROR_NEW & ex.Message)

            Dim msg As String = ex.Message & SpatialFunctions.ET_GetVerString()

            Dim boolResult As Boolean = LogFile.ET_WriteLogEntry(msg, ET_SysStrings.Constants.ceERR_COMMAND_TOOL, False)
        Finally
            ' Only the document reference is released here; the graphics layer stays referenced by
            ' the event field.
            SpatialFunctions.ETReleaseObject(CObj(m_pDoc))
        End Try

     End Sub


    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, _
                                     ByVal X As Integer, ByVal Y As Integer)
        Try
            m_pApplication = CType(ETHelperFunctions.m_App, IApplication)
            m_pDoc = CType(m_pApplication.Document, IMxDocument)
            m_pMap = m_pDoc.FocusMap
            m_pActiveView = CType(m_pMap, IActiveView)
            ' Converts the click from screen pixels to map coordinates so it can be matched
            ' against graphic geometries.
            Dim pMapPoint As IPoint = m_pActiveView.ScreenDisplay.DisplayTransformation.ToMapPoint(X, Y)
            Dim pGraphicsContainer As IGraphicsContainer = CType(m_pMap, IGraphicsContainer)
            ' The search tolerance comes from the document, so a click near a line still finds it;
            ' when several graphics overlap, only the first one returned by the enumerator is
            ' used.
            Dim pEnumElement As IEnumElement = pGraphicsContainer.LocateElements(pMapPoint, m_pDoc.SearchTolerance)

            If pEnumElement Is Nothing Then
                Beep()
                Exit Sub
            End If
            pEnumElement.Reset()
            Dim pElement As IElement = pEnumElement.Next
            If pElement Is Nothing Then
                Beep()
                Exit Sub
            End If

            Dim pGraphicsSelection As IGraphicsContainerSelect = CType(m_pMap, IGraphicsContainerSelect)
            ' The picked element becomes the sole selection and the graphics phase is redrawn
            ' before its geometry is checked, so an element rejected below stays selected.
            pGraphicsSelection.UnselectAllElements()
            pGraphicsSelection.SelectElement(pElement)
            Dim pExtent As IEnvelope = m_pActiveView.Extent
            m_pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pExtent)

            Dim pGeom As IGeometry = pElement.Geometry
            Dim pPolyLine As IPolyline
            Select Case pGeom.GeometryType
                Case esriGeometryType.esriGeometryPolygon

                    Dim pTopOp2 As ITopologicalOperator2 = CType(pGeom, ITopologicalOperator2)
                    ' A polygon is profiled along its outline; Boundary gives one path per ring,
                    ' so a polygon with one hole yields two paths and is refused below, while a
                    ' plain rectangle yields one path and is accepted.
                    pPolyLine = CType(pTopOp2.Boundary, IPolyline)
                    Dim pgeomcollection2 As IGeometryCollection = CType(pPolyLine, IGeometryCollection)
                    Select Case pgeomcollection2.GeometryCount
                        Case Is <= 1

                        Case Else
                            MsgBox(ET_SysStrings.Constants.ceMSG_NO_HOLES_PROFILE_GRAPHIC)
                            Exit Sub
                    End Select
                Case esriGeometryType.esriGeometryPolyline
                    pPolyLine = CType(pGeom, IPolyline)
                    Dim pgeomcollection2 As IGeometryCollection = CType(pPolyLine, IGeometryCollection)
                    ' A multipart polyline is refused with the same message as a polygon with
                    ' holes, so only single-path lines are profiled.
                    Select Case pgeomcollection2.GeometryCount
                        Case Is <= 1

                        Case Else
                            MsgBox(ET_SysStrings.Constants.ceMSG_NO_HOLES_PROFILE_GRAPHIC)
                            Exit Sub
                    End Select
                Case Else
                    ' Points, text and any other element geometry cannot be profiled.
                    MsgBox(ET_SysStrings.Constants.ceMSG_ONLY_GRAPHICS_TO_BE_PROFILED)
                    Exit Sub

            End Select

            'remove the custom property from the other profile graphics
            Dim pElementProps As IElementProperties2
            ' Walks every element in the map's graphics container and clears the marker from any
            ' that carry it, so after the next steps only the picked element is tagged within this
            ' container.
            pGraphicsContainer.Reset()
            Dim pGraphic As IElement = pGraphicsContainer.Next
            While Not pGraphic Is Nothing
                pElementProps = CType(pGraphic, IElementProperties2)
                Dim pVar As Object = pElementProps.CustomProperty
                If Not pVar Is Nothing Then
                    ' Only the marker value is cleared; other custom property values on elements
                    ' are left as they are.
                    Select Case pVar.ToString
                        Case ET_SysStrings.Constants.ceGRAPHIC
                            pElementProps.CustomProperty = Nothing
                    End Select
                End If
                pGraphic = pGraphicsContainer.Next
            End While
            pElementProps = CType(pElement, IElementProperties2)
            pElementProps.CustomProperty = ET_SysStrings.Constants.ceGRAPHIC
            ' The marker is set before the profile is built, so the AddElement handler can
            ' recognise this element if it is later added to the basic graphics layer.
            SurfaceLayerHelpers.newVisibilityProfile(pPolyLine, ET_SysStrings.Constants.cePROFILE_GRAPHIC)


        Catch ex As Exception
            MsgBox(ET_SysStrings.Constants.ceET_MSGBOX_UNEXPECTED_ERROR_NEW & ex.Message)

            Dim msg As String = ex.Message & SpatialFunctions.ET_GetVerString()

            Dim boolResult As Boolean = LogFile.ET_WriteLogEntry(msg, ET_SysStrings.Constants.ceERR_PROCESSING_INPUT, False)
        Finally
            SpatialFunctions.ETReleaseObject(CObj(m_pDoc))
            SpatialFunctions.ETReleaseObject(CObj(m_pMap))
        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds the profile from an element carrying the marker: polygons use their boundary,
    ''' polylines are used directly, and any other geometry leaves pPolyLine Nothing so nothing
    ''' happens. Unlike OnMouseDown, it does not refuse multipart shapes.
    ''' </summary>
    Private Sub ET_ReverseGraphicInBasicGraphicsLayer(ByRef pElement As IElement)
        Try
            m_pApplication = CType(ETHelperFunctions.m_App, IApplication)
            m_pDoc = CType(m_pApplication.Document, IMxDocument)
            m_pMap = m_pDoc.FocusMap
            Dim pGeom As IGeometry = pElement.Geometry
            Dim pPolyLine As IPolyline = Nothing
            Select Case pGeom.GeometryType
                Case esriGeometryType.esriGeometryPolygon
                    Dim pTopOp2 As ITopologicalOperator3 = CType(pGeom, ITopologicalOperator3)
                    pPolyLine = CType(pTopOp2.Boundary, IPolyline)
                Case esriGeometryType.esriGeometryPolyline
                    pPolyLine = CType(pGeom, IPolyline)
            End Select
            If Not pPolyLine Is Nothing Then


                ' The line first takes the element's spatial reference so Project knows what to
                ' convert from; it is then projected into the focus map's spatial reference before
                ' profiling.
                pPolyLine.SpatialReference = pGeom.SpatialReference
                Dim pSpatialReference As ISpatialReference = m_pMap.SpatialReference
                pPolyLine.Project(pSpatialReference)
                SurfaceLayerHelpers.newVisibilityProfile(pPolyLine, ET_SysStrings.Constants.cePROFILE_GRAPHIC)
            End If


        Catch ex As Exception
            MsgBox(ET_SysStrings.Constants.ceET_MSGBOX_UNEXPECTED_ERROR_NEW & ex.Message)
            Dim msg As String = ex.Message & SpatialFunctions.ET_GetVerString()

            Dim boolResult As Boolean = LogFile.ET_WriteLogEntry(msg, "ETS_ProfileGraphic::ET_ReverseGraphicInBasicGraphicsLayer", False)
        Finally
            SpatialFunctions.ETReleaseObject(CObj(m_pDoc))
            SpatialFunctions.ETReleaseObject(CObj(m_pMap))

        End Try
    End Sub

    ''' <summary>
    ''' Runs for each element added to the basic graphics layer subscribed in OnClick; only an
    ''' element whose custom property equals the marker triggers a new profile, and any exception is
    ''' caught inside this handler.
    ''' </summary>
    Private Sub ET_m_pGraphicsContainerEvents_AddElement(ByVal Element As ESRI.ArcGIS.Carto.IElement) Handles m_pGraphicsContainerEvents.AddElement

        Try
            Dim pElementProps As IElementProperties2 = CType(Element, IElementProperties2)
            Dim pVar As Object = pElementProps.CustomProperty
            If Not pVar Is Nothing Then
                Select Case pVar.ToString
                    Case ET_SysStrings.Constants.ceGRAPHIC
                        ET_ReverseGraphicInBasicGraphicsLayer(Element)
                End Select
            End If

        Catch ex As Exception
        End Try
    End Sub
End Class
