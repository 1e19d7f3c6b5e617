' The constant set c_MinVersion, written from its callers (read in ETS_GPViewshed.vb).
Public Module c_MinVersion

    ' version, read in ETS_GPViewshed.vb:560
    Public Const TENPOINT_TWO As String = "10"

End Module
