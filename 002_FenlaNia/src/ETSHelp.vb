Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.ADF
Imports App


''' <summary>
''' This command opens the help contents page.
''' </summary>
<ProgId("FenlaNia.ETSHelp"), _
ComClass(ETSHelp.ClassId, ETSHelp.InterfaceId, ETSHelp.EventsId)> _
Public NotInheritable Class ETSHelp
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand


#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "924dacf8-27bd-4f1e-a1c0-07aea025da53"
    Public Const InterfaceId As String = "d4ab1f7a-a68a-43ae-a690-53eb78db89bf"
    Public Const EventsId As String = "23f210e2-d438-4bfd-aa9c-f5e2c30ab64b"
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
    ''' The key is "CLSID\{...}" built from the class GUID. Registration puts the command in the
    ''' ArcMap commands category.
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
        m_caption = "ET GeoWorks Help" 'localizable text 
        m_message = "ET GeoWorks Help" '  localizable text.
        m_toolTip = "ET GeoWorks Help" ' localizable text
        ' ETSHelpMenu.Name returns this same string.
        m_name = "BraviLixs_Help" 'unique id, non-localizable (e.g. "MyCategory_MyCommand")
    End Sub
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then Exit Sub

        ' Every command in this assembly writes the hook to the shared m_App, so the last one
        ' created sets it.
        ETHelperFunctions.m_App = CType(hook, IMxApplication)

        'Disable
        If TypeOf hook Is IMxApplication Then
            m_enabled = True
        Else
            m_enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Contents.htm is the page opened; 0 is passed through unchanged to ET_ShowHelp.
    ''' </summary>
    Public Overrides Sub OnClick()
        'open help contents
        HelpInvoker.ET_ShowHelp(0, "Contents.htm")
    End Sub
End Class
