' The constant set c_GPFile, written from its callers (read in ETS_GPViewshed.vb).
Public Module c_GPFile

    ' msg, read in ETS_GPViewshed.vb:528
    Public Const HOLD_RASTER_NAME As String = "vshold"

End Module
