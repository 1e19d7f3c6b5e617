' The constant set General, written from its callers (read in ETS_GPRasterSlope.vb).
Public Module General

    ' msg, read in ETS_GPRasterSlope.vb:498
    Public Const LogSeparator As String = "----------------------------------------"

End Module
