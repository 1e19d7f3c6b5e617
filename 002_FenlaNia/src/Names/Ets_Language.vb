' The constant set Ets_Language, written from its callers (read in ETS_GPVolumeOfPolygonZTIN.vb).
Public Module Ets_Language

    ' msg, read in ETS_GPVolumeOfPolygonZTIN.vb:288
    Public Const ETS_LogEntry As String = "Log entry"

End Module
