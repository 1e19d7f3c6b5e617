' The constant set ETShared, written from its callers (read in ETS_GPPeaksAndSinksEsriTIN.vb).
Public Module ETShared

    ' marker, read in ETS_GPPeaksAndSinksEsriTIN.vb:189
    Public Const SmartFilePrefix As String = "file:///"

End Module
