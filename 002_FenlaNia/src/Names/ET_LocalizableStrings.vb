' The constant set ET_LocalizableStrings, written from its callers (read in ETS_GPEUCDirection.vb).
Public Module ET_LocalizableStrings

    ' label, read in ETS_GPEUCDirection.vb:83
    Public Const GPFUNCTION_PARAM_DISPLAYNAME_INPUTFEATURECLASS As String = "Gpfunction param displayname inputfeatureclass"

End Module
