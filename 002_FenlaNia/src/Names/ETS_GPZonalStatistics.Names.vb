' Named values ETS_GPZonalStatistics.vb reads and no file held, written from that file's uses: parameter
' names and labels, field names, markers and messages. Tool names equal the factory's names; the
' raster-name statuses equal what RasterFileUtils.ETG_IsValidRasterName returns.
Public Module ETS_GPZonalStatistics_Names

    ' msg, read in ETS_GPZonalStatistics.vb:278
    Public Const CmdEnd As String = "Cmd end"
    ' msg, read in ETS_GPZonalStatistics.vb:279
    Public Const CmdSep As String = General.LogSeparator
    ' msg, read in ETS_GPZonalStatistics.vb:245
    Public Const CmdStart As String = "Cmd start"
    ' marker, read in ETS_GPZonalStatistics.vb:383
    Public Const TrimChar As String = """"
    ' msg, read in ETS_GPZonalStatistics.vb:427
    Public Const gMsgGPERROR_NOT_INT38_TYPE As String = " g msg gperror not int38 type"

    ' msg, read in ETS_GPZonalStatistics.vb:282
    Public Const CmdOK As String = "Completed"

End Module
