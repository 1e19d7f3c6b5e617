' Hosts a layer combo box on an ArcMap toolbar and keeps it, along with any open profile form, in
' step with the map's layers. OnCreate acts only on an ArcMap hook: it stores the application in
' ETHelperFunctions.m_App, hands m_document and the application to the shared
' WindowInterop.Options, and calls ETS_InitializeDocument and then ETS_AddEventHandlers; any other
' hook disables the tool. The hWnd property gives ArcMap the window handle of
' WindowInterop.Options.LayerComboBox to place on the toolbar. The private ET_ handlers all
' rebuild the combo through SurfaceLayerHelpers.ETS_PopulateSurfaceLayersCombo, and the rename and
' delete handlers also rename or drop entries in WindowInterop.ProfileForm's collections so
' profiles keep matching layer names and sources. Failures are logged with the version string
' appended, and most handlers also show a message box.
#Region "Imports"
Imports System.Runtime.InteropServices
Imports App
Imports FenlaNia.ZalsaZo
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
#End Region
<ComClass(ETS_SurfaceLayerCombo.ClassId, ETS_SurfaceLayerCombo.InterfaceId, ETS_SurfaceLayerCombo.EventsId)> _
<ProgId("FenlaNia.ETS_SurfaceLayerCombo")> _
Partial Public NotInheritable Class ETS_SurfaceLayerCombo
    Inherits BaseTool
    Implements IToolControl

#Region "COM GUIDs"
    ''' <summary>
    ''' ComClass ties these ids to the COM class, interface and events of this tool; changing one
    ''' registers a different component and breaks existing toolbar placements.
    ''' </summary>
    Public Const ClassId As String = "BAB7CC82-A434-461a-AE3D-1A16DEDC2123"
    Public Const InterfaceId As String = "5BE1CB5B-787E-40ee-8EF1-E82A29C71893"
    Public Const EventsId As String = "4DE70DB3-2707-4478-99CD-711599AD04AC"
#End Region

#Region "Class Member Variables"
    Dim m_application As IApplication
    Dim m_document As IMxDocument
    Dim m_map As IMap
    Private appEvents As IDocumentEvents_Event
    Private appMapEvents As IMapEvents_Event
    Private appViewEvents As IActiveViewEvents_Event
#End Region

#Region "Construction / Destruction"
    Public Sub New()

        m_category = StringTable.GetLocalizedString(214)
        m_caption = StringTable.GetLocalizedString(49173)
        m_message = StringTable.GetLocalizedString(49214)
        m_toolTip = StringTable.GetLocalizedString(49214)

        m_name = StringTable.GetLocalizedString(49289)       'unique id, non-localizable (e.g. "MyCategory_MyTool")
        ' Help topic 1054 is looked up in the help file named by string 43613.
        m_helpID = 1054

        m_helpFile = StringTable.GetLocalizedString(43613)
    End Sub

#End Region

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
        ' The same category registration as the About command: the type's GUID fills format string
        ' 1, and the resulting key goes to the ArcMap command category.
        Dim regKey As String = String.Format(StringTable.GetLocalizedString(1), registerType.GUID)
        MxCommands.Register(regKey)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format(StringTable.GetLocalizedString(1), registerType.GUID)
        MxCommands.Unregister(regKey)
    End Sub
#End Region

#Region "Overridden IToolControl class methods"

    Public Overrides Sub OnCreate(ByVal hook As Object)
        Try


            ' A Nothing hook leaves the tool's enabled state untouched; only a non-ArcMap hook
            ' disables it.
            If Not hook Is Nothing Then

                If TypeOf hook Is IMxApplication Then


                    ETHelperFunctions.m_App = CType(hook, IMxApplication)
                    WindowInterop.Options.MapDocument = m_document
                    ETS_InitializeDocument()
                    ' Document initialization runs before handlers are attached, and
                    ' WindowInterop.Options.Application is set only after both return; an
                    ' exception in either skips that assignment and is only logged.
                    ETS_AddEventHandlers()

                    WindowInterop.Options.Application = hook

                Else
                    'disable the command
                    MyBase.m_enabled = False

                End If

            End If
        Catch ex As Exception
            ' Creation errors are only written to the log, with the version string appended, and
            ' are never shown to the user.
            Dim ret As Boolean = LogFile.ET_WriteLogEntry(ex.Message & SpatialFunctions.ET_GetVerString(), StringTable.GetLocalizedString(48494), False)

        End Try

    End Sub
    Public ReadOnly Property hWnd() As Integer Implements IToolControl.hWnd

        Get

            Dim hwndLa As Integer = WindowInterop.Options.Handle.ToInt32()
            ' ArcMap embeds the window this handle names into the toolbar, so the value returned
            ' must be the combo box's handle.
            hwndLa = WindowInterop.Options.LayerComboBox.Handle.ToInt32()

            Return hwndLa

        End Get

    End Property

    'Always return true
    Public Overloads Function OnDrop(ByVal barType As esriCmdBarType) As Boolean Implements IToolControl.OnDrop

        ' Returns True only for a toolbar, so the control can be dropped on toolbars but not on
        ' menus or shortcut menus.
        Select Case barType
            Case esriCmdBarType.esriCmdBarTypeToolbar
                Return True
            Case Else
                Return False
        End Select

    End Function

    'We can add more specialization here
    Public Sub OnFocus(ByVal complete As ESRI.ArcGIS.SystemUI.ICompletionNotify) Implements ESRI.ArcGIS.SystemUI.IToolControl.OnFocus
    End Sub

#End Region

#Region "Overridden BaseTool class methods"

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            ' Reports the flag that OnCreate clears for non-ArcMap hooks.
            Return MyBase.m_enabled
        End Get
    End Property

    Private Sub ET_AddSurfaceLayer()

        Try

            ' When a layer is added, this handler just rebuilds the combo list from the map.
            Dim bRet As Boolean = SurfaceLayerHelpers.ETS_PopulateSurfaceLayersCombo(WindowInterop.Options)

        Catch ex As Exception
            ' The message box shows string 48555 followed by the exception message, and each
            ' handler logs under its own caption string.
            MsgBox(StringTable.GetLocalizedString(48555) + ex.Message)
            Dim ret As Boolean = LogFile.ET_WriteLogEntry(ex.Message & SpatialFunctions.ET_GetVerString(), StringTable.GetLocalizedString(48630), False)

        End Try

    End Sub

    Private Sub ET_RenameLayer()

        Try


            ' The combo is rebuilt first, so it shows current layer names even when no profile
            ' form is open.
            Dim bRet As Boolean = SurfaceLayerHelpers.ETS_PopulateSurfaceLayersCombo(WindowInterop.Options)

            Dim pApp As IApplication = ETHelperFunctions.m_App
            Dim pDoc As IMxDocument = pApp.Document
            Dim pMap As IMap
            pMap = pDoc.FocusMap


            If Not WindowInterop.ProfileForm Is Nothing Then


                ' Both a missing and a disposed profile form skip reconciliation, so its
                ' collections are only touched while the form is alive.
                If Not WindowInterop.ProfileForm.IsDisposed Then

                    ' dictMapLayers is used as layer name to source surface, and the profile
                    ' dictionary built next has the same shape so the two can be compared name by
                    ' name.
                    Dim dictMapLayers As Dictionary(Of String, String) = SurfaceLayerHelpers.ETS_GetMapLayers()
                    Dim dictProfiles As New Dictionary(Of String, String)

                    'first check all existing profiles
                    'if the layer is not part of the map then remove profile

                    For Each objVar In WindowInterop.ProfileForm.cControl.ColProfiles
                        ' ColProfiles can hold Profile, pInter and pPoint items; each is reduced
                        ' to its Name and Source, the first item with a given name wins, and items
                        ' of any other type are ignored.
                        Dim ic As Profile = TryCast(objVar, Profile)
                        If ic IsNot Nothing Then

                            If dictProfiles.ContainsKey(ic.Name) = False Then
                                dictProfiles.Add(ic.Name, ic.Source)
                            End If
                        Else
                            Dim ip As pInter = TryCast(objVar, pInter)
                            If ip IsNot Nothing Then

                                If dictProfiles.ContainsKey(ip.Name) = False Then
                                    dictProfiles.Add(ip.Name, ip.Source)
                                End If

                            Else
                                Dim pp As pPoint = TryCast(objVar, pPoint)
                                If pp IsNot Nothing Then
                                    If dictProfiles.ContainsKey(pp.Name) = False Then
                                        dictProfiles.Add(pp.Name, pp.Source)
                                    End If

                                End If
                            End If
                        End If
                    Next

                    'it has to go both ways
                    For Each kvp As KeyValuePair(Of String, String) In dictProfiles
                        ' Worked case: profiles {A: S1, C: S2} against map layers {B: S1, C: S3};
                        ' A is missing from the map but S1 now belongs to B, so A is renamed to B,
                        ' while C is present with a different source, so its profile is removed.
                        Dim ProfName As String = kvp.Key
                        Dim Surface As String = kvp.Value  'source surface

                        If dictMapLayers.ContainsKey(ProfName) Then

                            ' A matching name and source means the profile is current, and nothing
                            ' changes.
                            If Surface = dictMapLayers(ProfName) Then

                            Else
                                'the surface has changed, remove profile
                                Dim retB As Boolean = WindowInterop.ProfileForm.removeProfile(ProfName, True)
                                If retB Then WindowInterop.ProfileForm.Activate()

                            End If


                        Else  'layer name is not part of the map, either deleted or renamed
                            'find the layername by the surface name
                            Dim newLayerName As String = String.Empty
                            ' When several map layers share this source, the first one met while
                            ' enumerating dictMapLayers supplies the new name.
                            If dictMapLayers.ContainsValue(Surface) Then
                                For Each item As KeyValuePair(Of String, String) In dictMapLayers
                                    If item.Value = Surface Then
                                        newLayerName = item.Key
                                        Exit For
                                    End If
                                Next

                                If newLayerName <> String.Empty Then
                                    'align profile with new layer name

                                    Dim pobj As Object = WindowInterop.ProfileForm.cControl.ColProfiles.Item(ProfName)

                                    ' The item is fetched by its old key; each branch below
                                    ' renames it, re-adds it under the new key, updates matching
                                    ' layerDef names in colNames and re-keys its symbology.
                                    If TypeOf pobj Is Profile Then
                                        Dim profl As Profile = CType(pobj, Profile)

                                        profl.Name = newLayerName 'rename profile

                                        ' Removing the item and adding the same object back is how
                                        ' its collection key is changed to the new name.
                                        WindowInterop.ProfileForm.cControl.ColProfiles.Remove(ProfName)
                                        WindowInterop.ProfileForm.cControl.ColProfiles.Add(profl, profl.Name)

                                        For Each lyeDef As ZalsaZo.layerDef In WindowInterop.ProfileForm.cControl.colNames
                                            If lyeDef.pName = ProfName Then
                                                lyeDef.pName = newLayerName   'reset hash to new name
                                            End If
                                        Next

                                        'redo the symbology
                                        If WindowInterop.ProfileForm.cControl.ColSymbology.Contains(ProfName) Then
                                            ' Symbology is keyed by profile name too, so it is
                                            ' renamed and re-added the same way; a profile without
                                            ' symbology is left as it is.
                                            Dim sym As profileSymbology = CType(WindowInterop.ProfileForm.cControl.ColSymbology.Item(ProfName), profileSymbology)
                                            sym.Name = newLayerName
                                            WindowInterop.ProfileForm.cControl.ColSymbology.Remove(ProfName)
                                            WindowInterop.ProfileForm.cControl.ColSymbology.Add(sym, sym.Name)
                                        End If

                                        ' Only a Profile rename runs this pass: pInter and pPoint
                                        ' items whose Surface names the old layer are pointed at
                                        ' the new one.
                                        For Each prof2 As Object In WindowInterop.ProfileForm.cControl.ColProfiles

                                            Dim suif As pInter = TryCast(prof2, pInter)

                                            If suif IsNot Nothing Then
                                                If suif.Surface = ProfName Then
                                                    suif.Surface = newLayerName
                                                End If
                                            Else
                                                Dim pp As pPoint = TryCast(prof2, pPoint)
                                                If pp IsNot Nothing Then
                                                    If pp.Surface = ProfName Then
                                                        pp.Surface = newLayerName
                                                    End If

                                                End If
                                            End If

                                        Next

                                        ' The form is activated after its collections change,
                                        ' which brings it to the front.
                                        WindowInterop.ProfileForm.Activate()

                                    ElseIf TypeOf pobj Is pInter Then
                                        Dim pInt As pInter = CType(pobj, pInter)

                                        pInt.Name = newLayerName 'rename profile

                                        WindowInterop.ProfileForm.cControl.ColProfiles.Remove(ProfName)
                                        WindowInterop.ProfileForm.cControl.ColProfiles.Add(pInt, pInt.Name)

                                        For Each lyeDef As ZalsaZo.layerDef In WindowInterop.ProfileForm.cControl.colNames
                                            If lyeDef.pName = ProfName Then
                                                lyeDef.pName = newLayerName   'reset hash to new name
                                            End If
                                        Next

                                        'redo the symbology
                                        If WindowInterop.ProfileForm.cControl.ColSymbology.Contains(ProfName) Then
                                            Dim sym As profileSymbology = CType(WindowInterop.ProfileForm.cControl.ColSymbology.Item(ProfName), profileSymbology)
                                            sym.Name = newLayerName
                                            WindowInterop.ProfileForm.cControl.ColSymbology.Remove(ProfName)
                                            WindowInterop.ProfileForm.cControl.ColSymbology.Add(sym, sym.Name)
                                        End If

                                        WindowInterop.ProfileForm.Activate()

                                    ElseIf TypeOf pobj Is pPoint Then
                                        Dim pIntP As pPoint = CType(pobj, pPoint)

                                        pIntP.Name = newLayerName 'rename profile

                                        WindowInterop.ProfileForm.cControl.ColProfiles.Remove(ProfName)
                                        WindowInterop.ProfileForm.cControl.ColProfiles.Add(pIntP, pIntP.Name)

                                        For Each lyeDef As ZalsaZo.layerDef In WindowInterop.ProfileForm.cControl.colNames
                                            If lyeDef.pName = ProfName Then
                                                lyeDef.pName = newLayerName   'reset hash to new name
                                            End If
                                        Next

                                        'redo the symbology
                                        If WindowInterop.ProfileForm.cControl.ColSymbology.Contains(ProfName) Then
                                            Dim sym As profileSymbology = CType(WindowInterop.ProfileForm.cControl.ColSymbology.Item(ProfName), profileSymbology)
                                            sym.Name = newLayerName
                                            WindowInterop.ProfileForm.cControl.ColSymbology.Remove(ProfName)
                                            WindowInterop.ProfileForm.cControl.ColSymbology.Add(sym, sym.Name)
                                        End If

                                        WindowInterop.ProfileForm.Activate()


                                    End If

                                End If


                            Else
                                'no layer found, delete the profile
                                Dim retB As Boolean = WindowInterop.ProfileForm.removeProfile(ProfName, True)
                                ' No map layer uses this source any more, so the profile is
                                ' removed; Activate runs only when removeProfile returns True.
                                If retB Then WindowInterop.ProfileForm.Activate()
                            End If


                        End If

                    Next

                End If


            End If

        Catch ex As Exception

            ' Failures while reconciling are only logged, with no message box, unlike the other
            ' handlers.
            Dim ret As Boolean = LogFile.ET_WriteLogEntry(ex.Message & SpatialFunctions.ET_GetVerString(), StringTable.GetLocalizedString(48717), False)

        End Try

    End Sub

    Private Sub ET_MoveDocLayer(ByVal pObj As Object)

        Try

            ' This handler only rebuilds the combo and leaves every profile untouched.
            Dim bRet As Boolean = SurfaceLayerHelpers.ETS_PopulateSurfaceLayersCombo(WindowInterop.Options)

        Catch ex As Exception

            MsgBox(StringTable.GetLocalizedString(48555) & ex.Message)
            Dim ret As Boolean = LogFile.ET_WriteLogEntry(ex.Message & SpatialFunctions.ET_GetVerString(), StringTable.GetLocalizedString(48804), False)

        End Try

    End Sub

    Private Sub ET_DeleteLayer(ByVal pObj As Object)

        Try

            Dim bPopulated As Boolean = SurfaceLayerHelpers.ETS_PopulateSurfaceLayersCombo(WindowInterop.Options)

            ' Only an ILayer can match a profile, which is looked up by the layer's name; any
            ' other object just triggers the rebuild.
            If TypeOf pObj Is ESRI.ArcGIS.Carto.ILayer Then


                If Not WindowInterop.ProfileForm Is Nothing Then


                    If Not WindowInterop.ProfileForm.IsDisposed Then


                        Dim pLayer As ESRI.ArcGIS.Carto.ILayer
                        pLayer = CType(pObj, ESRI.ArcGIS.Carto.ILayer)
                        'call remove profile to remove the plot
                        Dim bRet As Boolean = WindowInterop.ProfileForm.removeProfile(pLayer.Name, True)
                        ' The form is activated only when removeProfile returns True, the same
                        ' rule the rename handler follows.
                        If bRet Then WindowInterop.ProfileForm.Activate()
                    End If

                End If
            End If

        Catch ex As Exception

            MsgBox(StringTable.GetLocalizedString(48555) & ex.Message)
            Dim ret As Boolean = LogFile.ET_WriteLogEntry(ex.Message & SpatialFunctions.ET_GetVerString(), StringTable.GetLocalizedString(48879), False)

        End Try

    End Sub

    Private Sub ET_AddGroupLayer()

        Try

            Dim bRet As Boolean = SurfaceLayerHelpers.ETS_PopulateSurfaceLayersCombo(WindowInterop.Options)

            ' Unlike the add, move and delete handlers, this one, ET_AddGeneric and
            ' ET_RefreshLayers call ETS_AddEventHandlers again once the combo has been rebuilt.
            ETS_AddEventHandlers()

        Catch ex As Exception

            MsgBox(StringTable.GetLocalizedString(48555) & ex.Message)
            Dim ret As Boolean = LogFile.ET_WriteLogEntry(ex.Message & SpatialFunctions.ET_GetVerString(), StringTable.GetLocalizedString(48958), False)

        End Try


    End Sub

    Private Sub ET_AddGeneric()

        Try

            ' Follows the same sequence as ET_AddGroupLayer, but logs under string 49029.
            Dim bRet As Boolean = SurfaceLayerHelpers.ETS_PopulateSurfaceLayersCombo(WindowInterop.Options)

            ETS_AddEventHandlers()

        Catch ex As Exception

            MsgBox(StringTable.GetLocalizedString(48555) & ex.Message)
            Dim ret As Boolean = LogFile.ET_WriteLogEntry(ex.Message & SpatialFunctions.ET_GetVerString(), StringTable.GetLocalizedString(49029), False)

        End Try

    End Sub

    Private Sub ET_RefreshLayers()

        Try

            ' Rebuilds the combo and then re-attaches handlers; an exception during the rebuild
            ' skips the re-attach.
            Dim bRet As Boolean = SurfaceLayerHelpers.ETS_PopulateSurfaceLayersCombo(WindowInterop.Options)

            ETS_AddEventHandlers()

        Catch ex As Exception

            MsgBox(StringTable.GetLocalizedString(48555) & ex.Message)
            Dim ret As Boolean = LogFile.ET_WriteLogEntry(ex.Message & SpatialFunctions.ET_GetVerString(), StringTable.GetLocalizedString(49102), False)

        End Try

    End Sub


#End Region

End Class
