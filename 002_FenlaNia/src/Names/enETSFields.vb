' The constant set enETSFields, written from its callers (read in ETS_GPBuildTIN.vb).
Public Module enETSFields

    ' msg, read in ETS_GPBuildTIN.vb:271
    Public Const ETmaxZ As String = "ET_MaxZ"
    ' msg, read in ETS_GPBuildTIN.vb:276
    Public Const ETminZ As String = "ET_MinZ"

End Module
