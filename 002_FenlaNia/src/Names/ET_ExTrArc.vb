' The constant set ET_ExTrArc, written from its callers (read in ET_GPReleaseLicense.vb).
Public Module ET_ExTrArc

    ' param, read in ET_GPReleaseLicense.vb:108
    Public Const c_ETGPTreeOUT As String = "out_message"

End Module
