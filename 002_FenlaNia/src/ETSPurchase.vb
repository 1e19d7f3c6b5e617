Imports Microsoft.VisualBasic
Imports System
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Diagnostics
Imports App

''' <summary>
''' This command opens the purchase page in the default browser.
''' </summary>
<ProgId("FenlaNia.ETSPurchase"), _
ComClass(ETSPurchase.ClassId, ETSPurchase.InterfaceId, ETSPurchase.EventsId)> _
Public NotInheritable Class ETSPurchase
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand



#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "06d5d7cb-222d-420a-a1c0-a911661445b1"
    Public Const InterfaceId As String = "1fe1accd-2be9-4b72-8cdb-ed3892bda3db"
    Public Const EventsId As String = "70972679-c3ab-40f3-a084-69b005050a1f"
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
        m_caption = "Purchase ET GeoWorks" 'localizable text 
        m_message = "Purchase ET GeoWorks" 'localizable text
        m_toolTip = "Purchase ET GeoWorks" 'localizable text
        m_name = "BraviLixs_Purchase" 'unique id, non-localizable (e.g. "MyCategory_MyCommand")
    End Sub

    ''' <summary>
    ''' A null hook leaves the command untouched. Otherwise it writes the shared m_App like the
    ''' other commands.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then Exit Sub

        ETHelperFunctions.m_App = CType(hook, IMxApplication)

        'Disable if it is not a IMxApplication
        If TypeOf hook Is IMxApplication Then
            m_enabled = True
        Else
            m_enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The browser executable from GetDefaultBrowser is started with the page address as its
    ''' argument. The address is not opened through the shell.
    ''' </summary>
    Public Overrides Sub OnClick()
        'open the purchase website
        Dim p As New Process
        p.StartInfo.FileName = SpatialFunctions.GetDefaultBrowser()
        p.StartInfo.Arguments = "http://www.purchase-portal.example"
        ' The result of Start is kept but never tested, so a failed launch gives no message.
        Dim s As Boolean = p.Start()
    End Sub

End Class
