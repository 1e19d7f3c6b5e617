' The constant set c_General, written from its callers (read in ETS_GPViewshed.vb).
Public Module c_General

    ' msg, read in ETS_GPViewshed.vb:532
    Public Const FUNCTION_CHANGE_TYPE As String = "ETG_ChangeDataType"
    ' msg, read in ETS_GPViewshed.vb:552
    Public Const FUNCTION_INTERNAL_NAME As String = "ViewshedRaster"
    ' marker, read in ETS_GPViewshed.vb:254
    Public Const GROUP_LAYER_TOKEN As String = "\"

End Module
