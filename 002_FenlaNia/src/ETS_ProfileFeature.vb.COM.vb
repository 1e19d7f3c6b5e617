' Registers and unregisters the tool in ArcMap's command category when the assembly is registered
' for COM. Both paths build the same key by formatting StringTable.sw(1) with the type's GUID, so
' unregistration removes exactly the entry that registration added.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports App

#Region "COM Registration Function(s)"
Partial Public NotInheritable Class ETS_ProfileFeature

    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)

    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)

    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' registerType.GUID comes from the ClassId given in ComClass, so the key follows that
        ' constant.
        Dim sKey As String = String.Format(StringTable.sw(1), registerType.GUID)
        MxCommands.Register(sKey)

    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim sKey As String = String.Format(StringTable.sw(1), registerType.GUID)
        MxCommands.Unregister(sKey)

    End Sub

#End Region
End Class
#End Region
