Imports Microsoft.VisualBasic
Imports System
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports App

''' <summary>
''' This command opens the raster calculator form.
''' </summary>
<ProgId("FenlaNia.ETSRasterCalc"), _
ComClass(ETSRasterCalc.ClassId, ETSRasterCalc.InterfaceId, ETSRasterCalc.EventsId)> _
Public NotInheritable Class ETSRasterCalc
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand


#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "22fd84f5-afa1-45e5-8865-f324542b0515"
    Public Const InterfaceId As String = "11a465f3-ae99-4ef9-883b-7cf46dba254a"
    Public Const EventsId As String = "5cef6fc7-a9cd-4344-856c-d177f441236f"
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
        m_caption = "ET Raster Calculator" 'localizable text 
        m_message = "ET Raster Calculator"  ' localizable text.
        m_toolTip = "ET Raster Calculator" '  localizable text
        m_name = "ETG_RasterCalc"  ' unique id, non-localizable (e.g. "MyCategory_MyCommand")

        ' This is the only command here that sets a button image.
        m_bitmap = ImageResources.calc4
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
    ''' A new form is built on each click and shown modally, so no state carries over between runs.
    ''' </summary>
    Public Overrides Sub OnClick()
        Dim frm As New frmETG_RasterCalc
        frm.ShowDialog()
        frm.Dispose()
    End Sub

End Class
