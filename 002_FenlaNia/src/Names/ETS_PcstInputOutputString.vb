' The constant set ETS_PcstInputOutputString, written from its callers (read in ETS_GPClipRasterWithPolygons.vb).
Public Module ETS_PcstInputOutputString

    ' param, read in ETS_GPClipRasterWithPolygons.vb:103
    Public Const InputRasterDS As String = "input_raster_ds"
    ' param, read in ETS_GPClipRasterWithPolygons.vb:131
    Public Const OutputRasterDS As String = "output_raster_ds"
    ' msg, read in ETS_GPClipRasterWithPolygons.vb:419
    Public Const TempETGrid As String = "etclip"
    ' param, read in ETS_GPClipRasterWithPolygons.vb:118
    Public Const clipFC As String = "clip_fc"
    ' msg, read in ETS_GPClipRasterWithPolygons.vb:434
    Public Const csNone As String = ""

End Module
