' The constant set goUtility, written from its callers (read in ETS_GPEsriTINToRaster.vb).
Public Module goUtility

    ' marker, read in ETS_GPEsriTINToRaster.vb:210
    Public Const sDefaultGeodatabasePath As String = "Default.gdb"

End Module
