Imports System.IO
Imports ESRI.ArcGIS.Geodatabase

''' <summary>Small ESRI ASCII grids the tests write: cell size 10, lower-left corner at the origin.</summary>
Friend Module TestGrids

    ''' <summary>Writes rows (one text line a row, values split by spaces) as folder\name; returns the path.</summary>
    Public Function WriteAsciiGrid(ByVal folder As String, ByVal name As String, ByVal rows As String) As String
        Dim lines() As String = rows.Split(ControlChars.Lf)
        Dim p As String = Path.Combine(folder, name)
        File.WriteAllText(p, "ncols " & lines(0).Split(" "c).Length & vbLf & "nrows " & lines.Length & vbLf &
                          "xllcorner 0" & vbLf & "yllcorner 0" & vbLf & "cellsize 10" & vbLf & "NODATA_value -9999" & vbLf & rows)
        Return p
    End Function

    ''' <summary>The grid folder\name opened through the raster workspace, as the tools open it.</summary>
    Public Function OpenRaster(ByVal folder As String, ByVal name As String) As IRaster
        Dim ws As ESRI.ArcGIS.DataSourcesRaster.IRasterWorkspace = New ESRI.ArcGIS.DataSourcesRaster.RasterWorkspaceFactory().OpenFromFile(folder, 0)
        Return CType(ws.OpenRasterDataset(name), IRasterDataset2).CreateFullRaster()
    End Function

End Module
