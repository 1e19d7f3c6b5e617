' Named values ETS_GPBuildTIN.vb reads and no file held, written from that file's uses: parameter
' names and labels, field names, markers and messages. Tool names equal the factory's names; the
' raster-name statuses equal what RasterFileUtils.ETG_IsValidRasterName returns.
Public Module ETS_GPBuildTIN_Names

    ' msg, read in ETS_GPBuildTIN.vb:404
    Public Const postMsg_ As String = "Post msg"
    ' msg, read in ETS_GPBuildTIN.vb:404
    Public Const postTailMsg_ As String = "Post tail msg"
    ' msg, read in ETS_GPBuildTIN.vb:394
    Public Const preMsg_ As String = "Pre msg"

End Module
