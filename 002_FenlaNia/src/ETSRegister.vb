Imports Microsoft.VisualBasic
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports App


''' <summary>
''' This command registers a licence or releases it, depending on bFloating.
''' </summary>
<ProgId("FenlaNia.ETSRegister"), _
ComClass(ETSRegister.ClassId, ETSRegister.InterfaceId, ETSRegister.EventsId)> _
Public NotInheritable Class ETSRegister
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand
#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "6fee51ea-7df2-432f-b16b-279de30440c7"
    Public Const InterfaceId As String = "7cf3d939-3853-44a5-92ae-8b6da781b892"
    Public Const EventsId As String = "8c28f93e-af03-4e92-8c0d-568897119e7f"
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

    ''' <summary>
    ''' The key is "CLSID\{...}" built from the class GUID and registered in the ArcMap commands
    ''' category.
    ''' </summary>
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        Dim sKeyName As String = String.Format("CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(sKeyName)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim sKeyName As String = String.Format("CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(sKeyName)
    End Sub


#End Region

    Public Sub New()
        MyBase.New()
        m_category = "ET GeoWorks"

        ' bFloating is read once at construction to pick the caption. It is the same flag
        ' ETSHelpMenu reads.
        If ETHelperFunctions.bFloating Then
            'Set properties for the RegisterMenu
            m_caption = "Register with Editor Toolbar"
            m_message = "Register with Editor Toolbar"
            m_toolTip = "Register with Editor Toolbar"
        Else
            m_caption = "Register..." 'localizable text 
            m_message = "Register ET GeoWorks" ' localizable text.
            m_toolTip = "Register ET GeoWorks" ' localizable text
        End If

        ' The name stays the same in both modes, so only the visible texts differ.
        m_name = "ETG_Register"  'unique id, non-localizable (e.g. "MyCategory_MyCommand")
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then Exit Sub

        ETHelperFunctions.m_App = CType(hook, IMxApplication)

        'Disable if it is not the ArcMap application
        If TypeOf hook Is IMxApplication Then
            m_enabled = True
        Else
            m_enabled = False
        End If
    End Sub

    ''' <summary>
    ''' When bFloating is True, the licence is released through GeneratorForm. That form is created
    ''' once and kept in WindowInterop for later clicks. A False result shows no message. Otherwise
    ''' LicenseForm is shown modally. Any exception ends the click without a message.
    ''' </summary>
    Public Overrides Sub OnClick()
        Try
            Dim Ninfo As String = String.Empty
            Dim password As String = String.Empty
            If ETHelperFunctions.bFloating = True Then
                If WindowInterop.GeneratorForm Is Nothing Then
                    WindowInterop.GeneratorForm = New ETS30_100.STE_GenFR
                End If
                'Uninstall license
                Dim s As Boolean = WindowInterop.GeneratorForm.ETFReleaseLicense()
                If s = True Then
                    MsgBox("Your product has been released and now can be used on another computer.")
                    Exit Sub
                End If
            Else 'ET GeoWorks
                Dim formETGReg As New LicenseForm
                If Not formETGReg Is Nothing And Not formETGReg.Disposing Then
                    formETGReg.ShowDialog()
                End If
            End If
        Catch

        End Try
    End Sub


End Class
