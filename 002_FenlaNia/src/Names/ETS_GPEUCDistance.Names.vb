' Named values ETS_GPEUCDistance.vb reads and no file held, written from that file's uses: parameter
' names and labels, field names, markers and messages. Tool names equal the factory's names; the
' raster-name statuses equal what RasterFileUtils.ETG_IsValidRasterName returns.
Public Module ETS_GPEUCDistance_Names

    ' toolname, read in ETS_GPEUCDistance.vb:65
    Public Const STE_MEDistance As String = "EUCDistance"

End Module
