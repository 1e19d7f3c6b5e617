Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Runtime.InteropServices
Imports App

''' <summary>
''' This menu groups all the commands. It registers under MxCommandBars, not MxCommands, so ArcMap
''' lists it as a command bar.
''' </summary>
<ProgId("FenlaNia.ETSHelpMenu"), _
ComClass(ETSHelpMenu.ClassId, ETSHelpMenu.InterfaceId, ETSHelpMenu.EventsId)> _
Public NotInheritable Class ETSHelpMenu
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseMenu


#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "6bb4de29-2fc4-47c2-b596-34efab6219e3"
    Public Const InterfaceId As String = "a5359828-9339-4243-aefa-187f8a448aed"
    Public Const EventsId As String = "50d4d95e-57c2-434d-91d8-e2a4ccbe3ee0"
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
    ''' The key is "CLSID\{...}" built from the class GUID, the same form the commands use.
    ''' </summary>
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        Dim sKeyName As String = String.Format("CLSID\{{{0}}}", registerType.GUID)
        MxCommandBars.Register(sKeyName)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim sKeyName As String = String.Format("CLSID\{{{0}}}", registerType.GUID)
        MxCommandBars.Unregister(sKeyName)
    End Sub
#End Region

    ''' <summary>
    ''' Items are added by ProgId, so each string must match the ProgId attribute on its command
    ''' class. Each BeginGroup puts a separator before the next item.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        AddItem("FenlaNia.ETSCommand")
        BeginGroup() ' begin on new group
        AddItem("FenlaNia.ETSLog")
        BeginGroup()
        AddItem("FenlaNia.ETSHelp")
        BeginGroup()
        AddItem("FenlaNia.ETSPurchase")
        BeginGroup() 'register online
        AddItem("FenlaNia.ETSRegister")
        BeginGroup()
        AddItem("FenlaNia.ETSRasterCalc")
        BeginGroup()
        ' bFloating is read only while the menu is constructed, so later changes to it do not
        ' alter an existing menu.
        If ETHelperFunctions.bFloating = False Then
            AddItem("FenlaNia.ETSRegister_Menu")
        End If
    End Sub
    Public Overloads Overrides ReadOnly Property Caption() As String
        Get
            Return "ET GeoWorks Help"
        End Get
    End Property
    ''' <summary>
    ''' This is the same string that ETSHelp uses for m_name.
    ''' </summary>
    Public Overloads Overrides ReadOnly Property Name() As String
        Get
            Return "BraviLixs_Help"
        End Get
    End Property
End Class
