Imports System.Runtime.InteropServices

Namespace Global.App
Partial Module SpatialFunctions

    ''' <summary>The folder of the running .NET Framework (where regasm.exe lies), or
    ''' "{API_NOT_SUPPORTED}" when the runtime does not tell it.</summary>
    Public Function getFrameworkPath() As String
        Try
            Dim dir As String = RuntimeEnvironment.GetRuntimeDirectory()
            If String.IsNullOrEmpty(dir) Then Return "{API_NOT_SUPPORTED}"
            Return dir.TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar)
        Catch ex As Exception
            Return "{API_NOT_SUPPORTED}"
        End Try
    End Function

    ''' <summary>True when pSref is the same system (ET_CompareSrefs) as the focus map's.</summary>
    Public Function ET_CompareSrefWithMapSref(ByVal pSref As ESRI.ArcGIS.Geometry.ISpatialReference) As Boolean
        Dim pApp As ESRI.ArcGIS.Framework.IApplication = FenlaNia.ETHelperFunctions.m_App
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = pApp.Document
        Return ET_CompareSrefs(pSref, pMxDoc.FocusMap.SpatialReference)
    End Function

End Module
End Namespace
