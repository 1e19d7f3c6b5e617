' Named values ETS_GPContoursFromEsriTIN.vb reads and no file held, written from that file's uses: parameter
' names and labels, field names, markers and messages. Tool names equal the factory's names; the
' raster-name statuses equal what RasterFileUtils.ETG_IsValidRasterName returns.
Public Module ETS_GPContoursFromEsriTIN_Names

    ' field, read in ETS_GPContoursFromEsriTIN.vb:217
    Public Const g_cInt_Level As String = "LEVEL"

End Module
