' Named values ETS_GPEUCDirection.vb reads and no file held, written from that file's uses: parameter
' names and labels, field names, markers and messages. Tool names equal the factory's names; the
' raster-name statuses equal what RasterFileUtils.ETG_IsValidRasterName returns.
Public Module ETS_GPEUCDirection_Names

    ' marker, read in ETS_GPEUCDirection.vb:172
    Public ReadOnly Property pETGDBName As String
        Get
            Return ET_dbname
        End Get
    End Property
    ' msg, read in ETS_GPEUCDirection.vb:239
    Public Const pErrMsg1 As String = "Err msg1: "
    ' msg, read in ETS_GPEUCDirection.vb:348
    Public Const pErrMsg10 As String = "Err msg10: "
    ' msg, read in ETS_GPEUCDirection.vb:313
    Public Const pErrMsg12 As String = "Err msg12: "
    ' msg, read in ETS_GPEUCDirection.vb:239
    Public Const pErrMsg2 As String = " err msg2"
    ' msg, read in ETS_GPEUCDirection.vb:371
    Public Const pErrMsg5 As String = " err msg5 "
    ' msg, read in ETS_GPEUCDirection.vb:230
    Public Const pErrMsg8 As String = " err msg8"
    ' msg, read in ETS_GPEUCDirection.vb:349
    Public Const pLogEndTool As String = "Log end tool"
    ' msg, read in ETS_GPEUCDirection.vb:342
    Public Const pLogStartTool As String = "Log start tool"
    ' msg, read in ETS_GPEUCDirection.vb:350
    Public Const pLogTableCol1 As String = "Log table col1"
    ' msg, read in ETS_GPEUCDirection.vb:350
    Public Const pLogTableFoot1 As String = "Log table foot1"

    ' msg, read in ETS_GPEUCDirection.vb:206 (the output raster exists)
    Public Const pError As String = " already exists."

End Module
