' Guesses the kind of workspace from how its path ends and returns the kind as a display string.
' The tests run in a fixed order, and the first match wins. A trailing "/" means Coverage, and
' ".MDB" or ".GDB" means a geodatabase. ".SDE" and any other ending both give "Shapefile". An
' error is logged and yields "Coverage".
Option Strict On
Option Explicit On


Imports FenlaNia
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Drawing.Drawing2D

Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry 'For envelope
Imports ESRI.ArcGIS.Display
Imports System.Drawing.Printing
Imports ESRI.ArcGIS.Geoprocessing
Imports Microsoft.Win32
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports stdole

Namespace Global.App
Module FileTypeResolver

    ''*********************************************************************
    ''' PURPOSE:  Return type of workspace
    ''' INPUT:    Workspace pathname
    '''
    ''' RETURNS:  Workspace type
    '''*******************************************************************
    ''' <summary>
    ''' Gets the workspace type.
    ''' </summary>
    ''' <param name="sPath">The s path.</param>
    ''' <returns>System.String.</returns>
    Public Function ET_GetWSType(ByVal sPath As String) As String

        Try
            ' The trailing-slash test runs first, so "data.gdb/" is reported as Coverage, not as a
            ' File GeoDatabase. Only a forward slash is recognised.
            If Right(sPath, 1) = "/" Then
                'it's a coverage: might want to check folder contents to be sure
                ET_WriteLogEntry("ETVB805", "W", False)
                ET_GetWSType = "Coverage"
                Exit Function
            End If

            ' UCase makes the extension tests ignore case, so "a.mdb" and "A.MDB" both match.
            If UCase(Right(sPath, 4)) = ".MDB" Then
                ET_GetWSType = "Personal GeoDatabase"
                Exit Function
            End If

            If UCase(Right(sPath, 4)) = ".GDB" Then
                ET_GetWSType = "File GeoDatabase"
                Exit Function
            End If

            If UCase(Right(sPath, 4)) = ".SDE" Then
                ET_GetWSType = "Shapefile"
                Exit Function
            End If

            ' Any path that none of the tests above matched ends here.
            ET_GetWSType = "Shapefile"
            Exit Function

        Catch ex As Exception

            ' The log text is the message code followed by the error description and the version
            ' string.
            ET_WriteLogEntry("ETVB806" & Err.Description & ET_GetVerString(), "W", False)
            ET_GetWSType = "Coverage"

        End Try


    End Function

End Module
End Namespace
