' Named values ETS_GPMultiplyZs.vb reads and no file held, written from that file's uses: parameter
' names and labels, field names, markers and messages. Tool names equal the factory's names; the
' raster-name statuses equal what RasterFileUtils.ETG_IsValidRasterName returns.
Public Module ETS_GPMultiplyZs_Names

    ' msg, read in ETS_GPMultiplyZs.vb:398
    Public Const COMPLETED_LOG_TEXT As String = "Completed log text"
    ' marker, read in ETS_GPMultiplyZs.vb:201
    Public Const ORIGINAL_GP_VAR As String = "%"
    ' msg, read in ETS_GPMultiplyZs.vb:258
    Public Const OUTPUT_MULTIPART_POINT_FILE As String = "Output multipart point file"
    ' msg, read in ETS_GPMultiplyZs.vb:261
    Public Const OUTPUT_POINT_FILE As String = "Output point file"

End Module
