' Defines the FenlaNia toolbar for ArcMap, listing its commands by their registered names.
' Registration files it in the ArcMap command-bar category rather than the command category used
' by the individual commands. The constructor adds items in display order, and each BeginGroup
' call puts a separator before the next item. Caption gives the displayed title and Name gives the
' internal identifier.
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs

<ProgId("FenlaNia.FenlaNiaToolbar3"), _
ComClass("fed437a1-27fd-4249-9591-220da72a719c", "ca5faad5-cad2-45d5-b320-70d8efed6e30", "dbf13d04-f51c-44c6-aeeb-84930244264a")> _
Public NotInheritable Class FenlaNiaToolbar3
    Inherits BaseToolbar

#Region "COM GUIDs"
    Public Const ClassId As String = "fed437a1-27fd-4249-9591-220da72a719c"
    Public Const InterfaceId As String = "ca5faad5-cad2-45d5-b320-70d8efed6e30"
    Public Const EventsId As String = "dbf13d04-f51c-44c6-aeeb-84930244264a"
#End Region

#Region "COM Registration Function(s)"
    <ComVisible(False)> _
    <ComRegisterFunction()> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)

        'Add any COM registration code after the ArcGISCategoryRegistration() call

    End Sub

    <ComVisible(False)> _
    <ComUnregisterFunction()> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)

        'Add any COM unregistration code after the ArcGISCategoryUnregistration() call

    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ' The key is built the same way as for the commands, here
        ' HKEY_CLASSES_ROOT\CLSID\{fed437a1-27fd-4249-9591-220da72a719c}. It is filed under
        ' MxCommandBars so that ArcMap lists the class as a toolbar.
        MxCommandBars.Register(regKey)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommandBars.Unregister(regKey)
    End Sub
#End Region

    Public Sub New()
        MyBase.New()

        ' Each string must equal the name of a registered command. Of the commands defined
        ' alongside this toolbar, only FASS_DataRequest, the ETSRequest command, appears in this
        ' list.
        AddItem("FAS_ParcelDelineation")
        AddItem("FAS_BuildingFunctionFootprint")
        BeginGroup() 'Separator 
        AddItem("FAS_GenerateEasements")
        AddItem("SMTK_MapLotAdjacency")
        AddItem("SMTK_ZoningAdjFt")
        AddItem("SMTK_QualifiedFarmland")
        AddItem("SMTK_OwnerOccupied")
        AddItem("FASS_ConservationRestriction")
        AddItem("FASS_QualifiedForest")
        AddItem("SMTK_Easements")
        AddItem("SMTK_ContRestriction")
        AddItem("SMTK_DraftDevelopment")
        AddItem("SMTK_PendingDevelopment")
        BeginGroup()
        ' The last group holds only the data request command, set apart from the other items by
        ' the separator just above.
        AddItem("FASS_DataRequest")
    End Sub

#Region "Overridden Class Methods"
    ''' <summary>
    ''' Caption of toolbar
    ''' </summary>
    Public Overrides ReadOnly Property Caption() As String
        Get
            ' This is the title shown on the toolbar, distinct from the Name used to identify it.
            Return "FenlaNia Toolbar"
        End Get
    End Property

    ''' <summary>
    ''' Name of toolbar
    ''' </summary>
    Public Overrides ReadOnly Property Name() As String
        Get
            ' "FenlaNiaToolbar" differs from both the class name and the Caption.
            Return "FenlaNiaToolbar"
        End Get
    End Property

#End Region
End Class
