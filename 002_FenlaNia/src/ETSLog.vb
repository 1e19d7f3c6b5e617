Imports Microsoft.VisualBasic
Imports System
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports App

''' <summary>
''' This command shows the log viewer as a modal dialog.
''' </summary>
<ProgId("FenlaNia.ETSLog"), _
ComClass(ETSLog.ClassId, ETSLog.InterfaceId, ETSLog.EventsId)> _
Public NotInheritable Class ETSLog
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "c0968067-2b91-4e45-a604-ef8c03eee848"
    Public Const InterfaceId As String = "adea9939-7dc6-4339-a9b8-9f5d6102f94f"
    Public Const EventsId As String = "335f22dd-dc14-4c71-9763-6f32537b07e1"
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
        m_caption = "ET GeoWorks Log" 'localizable text 
        m_message = "ET GeoWorks Log"
        m_toolTip = "ET GeoWorks Log" 'localizable text
        m_name = "ETG_Log" 'unique id, non-localizable (e.g. "MyCategory_MyCommand")


    End Sub
    ''' <summary>
    ''' A null hook leaves the command untouched. Otherwise it writes the shared m_App like the
    ''' other commands.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then Exit Sub

        ETHelperFunctions.m_App = CType(hook, IMxApplication)

        If TypeOf hook Is IMxApplication Then
            m_enabled = True
        Else
            m_enabled = False
        End If
    End Sub

    ''' <summary>
    ''' A new LogForm is built on each click and shown modally, which blocks ArcMap until it closes.
    ''' "And" evaluates both tests.
    ''' </summary>
    Public Overrides Sub OnClick()
        Dim frmLog As New LogForm
        If Not frmLog Is Nothing And Not frmLog.Disposing Then
            frmLog.ShowDialog()
        End If
        frmLog.Dispose()
    End Sub

End Class
