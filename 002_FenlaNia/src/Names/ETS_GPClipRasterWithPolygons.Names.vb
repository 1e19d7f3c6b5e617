' Named values ETS_GPClipRasterWithPolygons.vb reads and no file held, written from that file's uses: parameter
' names and labels, field names, markers and messages. Tool names equal the factory's names; the
' raster-name statuses equal what RasterFileUtils.ETG_IsValidRasterName returns.
Public Module ETS_GPClipRasterWithPolygons_Names

    ' msg, read in ETS_GPClipRasterWithPolygons.vb:147
    Public Const Geodatabase As String = "Geodatabase"

End Module
