' The constant set ETGlobals, written from its callers (read in ETS_GPPeaksAndSinksPolygonZTIN.vb).
Public Module ETGlobals

    ' marker, read in ETS_GPPeaksAndSinksPolygonZTIN.vb:179
    Public Const esriDETextDiv As String = "|"

End Module
