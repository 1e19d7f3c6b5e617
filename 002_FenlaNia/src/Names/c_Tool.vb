' The constant set c_Tool, written from its callers (read in ETS_GPViewshed.vb).
Public Module c_Tool

    ' msg, read in ETS_GPViewshed.vb:518
    Public Const SURF_TOOLS_VIEWSHED As String = "Viewshed"

End Module
