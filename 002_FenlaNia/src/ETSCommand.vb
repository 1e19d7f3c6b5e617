' Defines the ArcMap command that shows the ET GeoWorks panel as a control on a toolbar. At
' registration it builds a CLSID registry key from the class GUID and files it with the ArcMap
' commands. When ArcMap creates the command, OnCreate stores the application in shared
' ETHelperFunctions state, passes it to the shared formCommand, and sets m_enabled from the
' license checks. hWnd then gives ArcMap the handle of that form's panel to embed. OnDrop allows
' the control only on toolbars, and OnClick does nothing.
Imports Microsoft.VisualBasic
Imports System
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesGDB
Imports App

''' <summary>
''' The ProgId is the string ETSHelpMenu passes to AddItem to put this command first in its menu.
''' </summary>
<ProgId("FenlaNia.ETSCommand"), _
ComClass(ETSCommand.ClassId, ETSCommand.InterfaceId, ETSCommand.EventsId)> _
Public NotInheritable Class ETSCommand
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand
    Implements ESRI.ArcGIS.SystemUI.IToolControl
#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "25210a21-f6c5-4604-bab6-d6b361e0a184"
    Public Const InterfaceId As String = "c53cd2b6-c901-488d-95e2-b0e84af4489e"
    Public Const EventsId As String = "324e825d-3e77-4845-9a56-c412a36e9929"
#End Region

#Region "Class Factory Component Category Registration"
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
        ' The doubled braces in the format string print as literal braces, so a GUID g gives the
        ' key CLSID\{g}.
        Dim sKeyName As String = String.Format("CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(sKeyName)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        ' Unregistration must build the same key string as registration so that MxCommands removes
        ' the entry it added.
        Dim sKeyName As String = String.Format("CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(sKeyName)
    End Sub

#End Region

    Public Sub New()
        MyBase.New()
        m_category = "ET GeoWorks"
        m_caption = "ET GeoWorks" 'localizable text 
        m_message = "ET GeoWorks allows you to pick points using a coordinate string via keyboard entry" & _
        " or text file import used to create graphics and feature classes within ArcMap." ' localizable text.
        m_toolTip = "ET GeoWorks allows you to pick points using a coordinate string via keyboard entry" & _
        " or text file import used to create graphics and feature classes within ArcMap." 'localizable text
        m_name = "BraviLixs" 'unique id, non-localizable (e.g. "MyCategory_MyCommand")
    End Sub
    Public Overrides Sub OnCreate(ByVal hook As Object)
        Try
            'Disable command button if no license
            SpatialFunctions.transfer20to30()
            ' A null hook leaves m_enabled at its base-class value and skips storing the
            ' application.
            If hook Is Nothing Then Exit Sub

            ' A host that is not ArcMap disables the command before any shared state or license
            ' check is touched.
            Dim mxApp As IMxApplication = TryCast(hook, IMxApplication)
            If mxApp Is Nothing Then
                m_enabled = False
                Exit Sub
            End If
            ' ETHelperFunctions.m_App is shared, and the other commands in this assembly overwrite
            ' it with their own hook in their OnCreate.
            ETHelperFunctions.m_App = CType(hook, IMxApplication)
            ' formCommand has to receive the application here because hWnd later returns the
            ' handle of that same form's panel.
            ETHelperFunctions.formCommand.Application = CType(hook, IApplication)

            Dim isCracked As Boolean = False
            Dim s As String = LicenseChecks.GeoWksLicensed()
            ' A non-empty result from GeoWksLicensed enables the command at once. An empty string
            ' falls back to GeoWksValidate, and its Boolean becomes m_enabled.
            Select Case s
                Case String.Empty
                    isCracked = LicenseChecks.GeoWksValidate()
                    If isCracked = True Then
                        m_enabled = True
                    Else
                        m_enabled = False
                    End If

                Case Else
                    m_enabled = True
            End Select
        Catch ex As Exception
            ' Any exception is shown in a dialog, and m_enabled keeps whatever value it had when
            ' the exception was thrown.
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "Error")
        End Try

    End Sub

    'BraviLixs Panel property 
    Public ReadOnly Property hWnd() As Integer Implements ESRI.ArcGIS.SystemUI.IToolControl.hWnd
        'returns the handle for the dockable panel 
        Get
            Dim handle As Integer = ETHelperFunctions.formCommand.Handle.ToInt32
            ' ArcMap embeds the window whose handle is returned, and that is etgPanel, not the
            ' whole form.
            Dim paneHandle As IntPtr = ETHelperFunctions.formCommand.etgPanel.Handle
            Return paneHandle.ToInt32
        End Get
    End Property
    Public Function OnDrop(ByVal barType As esriCmdBarType) As Boolean Implements ESRI.ArcGIS.SystemUI.IToolControl.OnDrop
        'only allow the control on a toolbar
        Select Case barType
            ' Any other bar type leaves the function result at its default False, so ArcMap
            ' refuses the drop on menus and other bars.
            Case esriCmdBarType.esriCmdBarTypeToolbar

                OnDrop = True
        End Select
    End Function
    Public Sub OnFocus(ByVal complete As ESRI.ArcGIS.SystemUI.ICompletionNotify) Implements ESRI.ArcGIS.SystemUI.IToolControl.OnFocus
    End Sub

    Public Overrides Sub OnClick()
    End Sub


    Public Overloads Overrides ReadOnly Property Enabled() As Boolean
        Get
            Return True
        End Get
    End Property
End Class
