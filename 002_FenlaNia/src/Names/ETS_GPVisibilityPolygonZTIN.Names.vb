' Named values ETS_GPVisibilityPolygonZTIN.vb reads and no file held, written from that file's uses: parameter
' names and labels, field names, markers and messages. Tool names equal the factory's names; the
' raster-name statuses equal what RasterFileUtils.ETG_IsValidRasterName returns.
Public Module ETS_GPVisibilityPolygonZTIN_Names

    ' msg, read in ETS_GPVisibilityPolygonZTIN.vb:530
    Public Const profhead As String = "Profhead"

End Module
