' The constant set c_Message, written from its callers (read in ETS_GPViewshed.vb).
Public Module c_Message

    ' msg, read in ETS_GPViewshed.vb:547
    Public Const ERR_EXECUTING_FUNCTION As String = "Err executing function: "
    ' msg, read in ETS_GPViewshed.vb:582
    Public Const ERR_FUNCTION_FAILED As String = " err function failed "
    ' msg, read in ETS_GPViewshed.vb:399
    Public Const ERR_INVALID_GP_PARAMETER As String = " err invalid parameter"
    ' msg, read in ETS_GPViewshed.vb:297
    Public Const ERR_INVALID_PIXEL_TYPE As String = " err invalid pixel type"
    ' msg, read in ETS_GPViewshed.vb:324
    Public Const ERR_INVALID_RASTER_NAME As String = " err invalid raster name "
    ' msg, read in ETS_GPViewshed.vb:427
    Public Const ERR_RASTER_OPEN As String = "Err raster open: "
    ' msg, read in ETS_GPViewshed.vb:351
    Public Const ERR_VALIDATE_TOOL As String = "Err validate tool: "
    ' msg, read in ETS_GPViewshed.vb:551
    Public Const LOG_FUNCTION_FAILED As String = "Log function failed"
    ' msg, read in ETS_GPViewshed.vb:548
    Public Const LOG_TOOL_FAILED As String = "Log tool failed"
    ' msg, read in ETS_GPViewshed.vb:572
    Public Const LOG_TOOL_SUCCEEDED As String = "Log tool succeeded"
    ' msg, read in ETS_GPViewshed.vb:321
    Public Const VERIFY_OVERWRITE_OUTPUT As String = "Verify overwrite output"

End Module
