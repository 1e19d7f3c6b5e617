' Adds an ArcMap command whose click behaviour depends on the shared bFloating flag. When the flag
' is True, it runs a license request dialog and then reports the license state; when False, it
' opens SurfaceForm. The shared registration routines put the class in the ArcMap command
' category, and OnCreate enables it only under ArcMap. Its m_name, FASS_DataRequest, is the key
' the FenlaNia toolbar uses to place it.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geoprocessing
Imports System.Windows.Forms
Imports App


<ComClass("8ffeaf71-72c8-4fa3-88c3-6745f661fee7", "a46e4d5e-785f-4409-b572-f3f47ed73a45", "45622fd8-16dc-47bb-b426-b3ed5bc67a07"),
    ProgId("FenlaNia.ETSRequest")>
Public NotInheritable Class ETSRequest
    Inherits BaseCommand

#Region "COM GUIDs"
    ''' <summary>
    ''' These values must stay equal to the ComClass arguments above, or COM
    ''' registration will disagree with the class.
    ''' </summary>
    Public Const ClassId As String = "8ffeaf71-72c8-4fa3-88c3-6745f661fee7"
    Public Const InterfaceId As String = "a46e4d5e-785f-4409-b572-f3f47ed73a45"
    Public Const EventsId As String = "45622fd8-16dc-47bb-b426-b3ed5bc67a07"
#End Region

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComUnregisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ArcGISCategoryUnregistration(registerType)
    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces are escapes, so for this class the key reads
        ' HKEY_CLASSES_ROOT\CLSID\{8ffeaf71-72c8-4fa3-88c3-6745f661fee7}. Unregistration builds
        ' the same string, so it removes exactly the entry that registration added.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)
    End Sub

#End Region

    Public Sub New()
        MyBase.New()
        m_category = "FenlaNia"
        If bFloating = True Then
            m_caption = "Data Request"
            m_message = "Data Request"
            m_toolTip = "Data Request"
        Else
            m_caption = "Data Request"
            m_message = "Data Request"
            m_toolTip = "Data Request"
        End If
        ' This name must equal the string the toolbar passes to AddItem, or the toolbar cannot
        ' find this command.
        m_name = "FASS_DataRequest"
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        ' A null hook leaves m_App and m_enabled untouched; otherwise the command is enabled only
        ' inside ArcMap.
        If Not hook Is Nothing Then
            m_App = hook
            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If
    End Sub

    Public Overrides Sub OnClick()
        Dim lt As Boolean
        Dim sco As String = String.Empty
        Dim cer As String = String.Empty
        Dim frmReq As LicenseForm2
        If bFloating Then
            ' The generator object is created on the first click and kept in WindowInterop for
            ' later clicks.
            If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New ETS30_100.STE_GenFRClass
            frmReq = New LicenseForm2
            Dim res As DialogResult = frmReq.ShowDialog
            ' The dialog result is not consulted, so the license check runs however the dialog was
            ' closed, with sco and cer starting as empty strings.
            lt = WindowInterop.GeneratorForm.IsLicensed(sco, cer)
            If lt Then
                MsgBox(My.Resources.ldate)
            Else
                MsgBox(My.Resources.lnoact)
            End If
        Else
            Dim frmReq2 As New SurfaceForm
            ' This branch only shows the form modally and keeps no result from it.
            frmReq2.ShowDialog()
        End If

    End Sub
End Class
