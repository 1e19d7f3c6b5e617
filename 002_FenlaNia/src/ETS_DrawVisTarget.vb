' Provides an ArcMap tool that places a visibility target where the user clicks and, once a start
' point exists, builds a visibility profile along the line from that start point to the target.
' OnCreate stores the application hook in the shared ETHelperFunctions.m_App, which Enabled,
' OnClick and OnMouseDown each read back before touching the document. The clicked point and the
' start point are shared through WindowInterop, which also holds the profile form and profile name
' that decide whether the tool is available. COM registration adds the class to the ArcMap command
' category so ArcMap can load it.
#Region " Imports "
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports System.Runtime.InteropServices
Imports System.IO
Imports ESRI.ArcGIS.ADF.CATIDs
Imports App
#End Region

<ComClass(ETS_DrawVisTarget.ClassId, ETS_DrawVisTarget.InterfaceId, ETS_DrawVisTarget.EventsId), _
 ProgId("FenlaNia.ETS_DrawVisTarget")> _
Public NotInheritable Class ETS_DrawVisTarget
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseTool

#Region "COM GUIDs"
    ''' <summary>
    ''' ComClass uses these three values as the COM identities, and category registration keys on
    ''' the type's GUID, so changing ClassId changes what is registered.
    ''' </summary>
    Public Const ClassId As String = "F4687366-C8CD-4a0c-A8C5-20ABC2F8F2F9"
    Public Const InterfaceId As String = "957A5C18-9C34-4622-98B9-074D92DB50B5"
    Public Const EventsId As String = "F551AFC4-185A-4d4e-8166-DF09589F47DC"
#End Region

    ''' <summary>
    ''' Application, document, focus map and active view are fetched again from
    ''' ETHelperFunctions.m_App at the start of Enabled, OnClick and OnMouseDown rather than relied
    ''' on between calls.
    ''' </summary>
    Private aag As IApplication
    Private aah As IMxDocument
    Private aai As IMap
    ''' <summary>
    ''' Starts True so that OnCreate enables the tool in ArcMap before Enabled has ever been
    ''' evaluated; Enabled overwrites it on every query.
    ''' </summary>
    Private aaj As Boolean = True
    Private aak As IActiveView

#Region "Component Category Registration"
    ''' <summary>
    ''' Runs during COM registration of the assembly; register and unregister build the same
    ''' category key from the type's GUID, so both act on the same entry.
    ''' </summary>
    <ComRegisterFunction()> _
    <ComVisible(False)> _
    Public Overloads Shared Sub RegisterFunction(ByVal registerType As Type)
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComUnregisterFunction()> _
    <ComVisible(False)> _
    Public Overloads Shared Sub UnregisterFunction(ByVal registerType As Type)
        ArcGISCategoryUnregistration(registerType)
    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        Dim ng As String = String.Format(StringTable.sw(1), registerType.GUID)
        MxCommands.Register(ng)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim ng As String = String.Format(StringTable.sw(1), registerType.GUID)
        MxCommands.Unregister(ng)
    End Sub
#End Region

    Public Sub New()
        ' A descriptive category for your command
        Me.m_category = StringTable.sw(214)

        ' The caption defines the text that will be shown on your command
        ' as either the menu text or tooltip text.
        Me.m_caption = StringTable.sw(44959)
        ' Message and tooltip reuse the caption string, so the status bar and tooltip show the
        ' same text.
        Me.m_message = StringTable.sw(44959)
        Me.m_toolTip = StringTable.sw(44959)
        Me.m_name = StringTable.sw(45004)

        ' The help file and ID used if. 
        ' This file will have to be distributed with your command.
        ' You can look at ArcObjects help to get a help ID for a given object.
        Me.m_helpID = 1054       ' arbitrary number
        Me.m_helpFile = StringTable.sw(43613)

        ' You can use a 16x16 or 32x32 bitmap for the toolbar button.
        ' Set the name of the resource to the name of the bitmap.
        Me.m_bitmap = ImageResources.visTarget
        Try
            ' The cursor is read from embedded bytes through a MemoryStream; if this fails the
            ' error is logged and construction still completes.
            Dim memoryCursor As New MemoryStream(ImageResources.cursorTarget)
            m_cursor = New System.Windows.Forms.Cursor(memoryCursor)
        Catch ex As Exception
            LogFile.ET_WriteLogEntry(ex.Message + SpatialFunctions.ET_GetVerString(), StringTable.sw(45039), False)
        End Try
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        Try
            ' A null hook leaves the enabled flag as it is, while a hook that is not ArcMap
            ' disables the tool and stores nothing.
            If (Not hook Is Nothing) Then
                'Check if the Hook is ArcMap
                Dim pID As ESRI.ArcGIS.ArcMapUI.IMxApplication = TryCast(hook, ESRI.ArcGIS.ArcMapUI.IMxApplication)
                If pID Is Nothing Then
                    Me.m_enabled = False
                    Exit Sub
                End If
                'Load To Global Variables - This is an unmanaged Application Object reference
                ETHelperFunctions.m_App = CType(hook, ESRI.ArcGIS.ArcMapUI.IMxApplication)
                Me.m_enabled = aaj
            End If
        Catch ex As Exception
            LogFile.ET_WriteLogEntry(ex.Message + SpatialFunctions.ET_GetVerString(), StringTable.sw(44839), False)
        End Try
    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            aag = ETHelperFunctions.m_App
            aah = aag.Document
            aak = aah.ActiveView
            ' In layout view the active view is a page layout rather than a map, so the tool is
            ' offered only in data view.
            If Not TypeOf (aak) Is IMap Then
                aaj = False
                Return aaj
            End If

            ' With no profile named the tool is disabled, and a named layer whose surface type
            ' matches the excluded type also disables it.
            If Not WindowInterop.ProfileName = String.Empty Then
                If LayerFinder.ET_SurfaceLayerType(WindowInterop.ProfileName) = StringTable.sw(42688) Then
                    aaj = False
                    Return aaj
                Else
                    ' No profile form, or a disposed one, enables the tool; an open form enables
                    ' it only while its DisplayType equals the value OnMouseDown passes to
                    ' newVisibilityProfile.
                    If WindowInterop.ProfileForm Is Nothing Then
                        aaj = True
                    Else
                        With WindowInterop.ProfileForm
                            If .IsDisposed = True Then
                                aaj = True
                            Else
                                If WindowInterop.ProfileForm.DisplayType = StringTable.sw(42539) Then
                                    aaj = True
                                Else
                                    aaj = False
                                End If
                            End If
                        End With
                    End If
                End If
            Else
                aaj = False
                Return aaj
            End If
            Return aaj
        End Get
    End Property

    Public Overrides Sub OnClick()
        Try
            aag = ETHelperFunctions.m_App
            aah = aag.Document
            ' Only refreshes the focus map as the active view, with drawing left to OnMouseDown;
            ' the document reference is released in Finally whether or not the lookup succeeded.
            aak = aah.FocusMap
        Catch ex As Exception
            MsgBox(StringTable.sw(44892) & ex.Message)
            LogFile.ET_WriteLogEntry(ex.Message + SpatialFunctions.ET_GetVerString(), StringTable.sw(44839), False)
        Finally
            SpatialFunctions.ETReleaseObject(CObj(aah))
        End Try
    End Sub

    Public Overrides Sub OnMouseDown(ByVal Button As Integer, _
       ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Try
            aag = ETHelperFunctions.m_App
            aah = aag.Document
            aai = aah.FocusMap
            aak = aai

            ' Earlier graphics carrying the same tag as the new symbol are removed first, so each
            ' click leaves a single target marker.
            GraphicElementHelpers.ETS_DeleteGraphicElements(StringTable.sw(44072), True, False)
            'get the mouse location and save the map point
            WindowInterop.EndPoint = aak.ScreenDisplay.DisplayTransformation.ToMapPoint(X, Y)
            ' The point from the screen conversion is given the focus map's spatial reference
            ' before it is drawn and used for the profile.
            WindowInterop.EndPoint.SpatialReference = aai.SpatialReference
            GraphicElementHelpers.ETS_DrawVisibilitySymbol(WindowInterop.EndPoint, StringTable.sw(44072))

            'Draw/Update radial
            ''''''''''''''''''''''''''''''''''''
            '   Draw Radial from Tower to Target
            ''''''''''''''''''''''''''''''''''''
            If Not WindowInterop.StartPoint Is Nothing Then
                Dim targRay As IPolyline = New PolylineClass
                targRay.FromPoint = WindowInterop.StartPoint
                targRay.ToPoint = WindowInterop.EndPoint
                If Not targRay Is Nothing Then
                    ' A click exactly on the start point gives a ray of length 0 and no profile is
                    ' built; a click 100 map units away gives a profile 100 units long.
                    If targRay.Length > 0 Then
                        SurfaceLayerHelpers.newVisibilityProfile(targRay, StringTable.sw(42539))
                    End If
                End If
            End If
        Catch ex As Exception
            Dim ignoreResult As MsgBoxResult = MsgBox(StringTable.sw(44892) & ex.Message)
            LogFile.ET_WriteLogEntry(ex.Message + SpatialFunctions.ET_GetVerString(), StringTable.sw(44839), False)
        Finally
            ' The document and focus map references are released after every click, including
            ' failed ones, and the next call fetches them anew.
            SpatialFunctions.ETReleaseObject(CObj(aah))
            SpatialFunctions.ETReleaseObject(CObj(aai))
        End Try
    End Sub
End Class
