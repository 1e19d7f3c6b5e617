' Adds an ArcMap command that opens the settings dialog. The shared registration routines put it
' in the ArcMap command category, and OnCreate enables it only under ArcMap. Each click builds a
' new SettingsForm, shows it modally and disposes it once it closes. Its m_name, ETSSettings, is
' not among the items the FenlaNia toolbar adds.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports System.Windows.Forms
Imports App

<ProgId("FenlaNia.ETSSettings"), _
    ComClass("e88961e9-42d5-4931-b11a-958b375a5902", "2b1c14df-0163-49b9-9d5d-9dd1d4529a46", "cb429a14-e775-44a8-85bf-9e45ac8a91f5")> _
   Public NotInheritable Class ETSSettings
    Inherits BaseCommand

#Region "COM GUIDs"
    ''' <summary>
    ''' These values must match the ComClass arguments.
    ''' </summary>
    Public Const ClassId As String = "e88961e9-42d5-4931-b11a-958b375a5902"
    Public Const InterfaceId As String = "2b1c14df-0163-49b9-9d5d-9dd1d4529a46"
    Public Const EventsId As String = "cb429a14-e775-44a8-85bf-9e45ac8a91f5"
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
        ' Escaped braces wrap the class GUID, giving
        ' HKEY_CLASSES_ROOT\CLSID\{e88961e9-42d5-4931-b11a-958b375a5902} for both registration and
        ' unregistration.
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
        m_caption = "Settings"
        m_message = "Settings"
        m_toolTip = "Settings"
        m_name = "ETSSettings"
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        ' With a null hook nothing changes; otherwise m_enabled is True only when the host is an
        ' IMxApplication.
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
        Dim frm As New SettingsForm
        If frm IsNot Nothing And Not frm.IsDisposed Then
            ' The result is discarded, so this command takes no action based on how the dialog was
            ' closed.
            Dim res As DialogResult = frm.ShowDialog
        End If
        ' A form closed after ShowDialog is hidden rather than disposed, so this call releases it,
        ' and every click starts from a fresh form.
        frm.Dispose()
    End Sub

End Class
