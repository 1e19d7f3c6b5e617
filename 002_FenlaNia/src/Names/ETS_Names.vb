' The constant set ETS_Names, written from its callers (read in ETS_GPZonalStatistics.vb).
Public Module ETS_Names

    ' msg, read in ETS_GPZonalStatistics.vb:48
    Public Const ETSGPZonalStatistics_enum As Integer = 64

End Module
