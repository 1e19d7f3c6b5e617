' Named values ETS_GPPolylineZChars.vb reads and no file held, written from that file's uses: parameter
' names and labels, field names, markers and messages. Tool names equal the factory's names; the
' raster-name statuses equal what RasterFileUtils.ETG_IsValidRasterName returns.
Public Module ETS_GPPolylineZChars_Names

    ' label, read in ETS_GPPolylineZChars.vb:29
    Public Const COMPLIANT_CAPTION_01 As String = "Compliant"
    ' msg, read in ETS_GPPolylineZChars.vb:524
    Public Const ERR_RETURN_ESTRING As String = " err return estring"
    ' msg, read in ETS_GPPolylineZChars.vb:524
    Public Const ERR_RETURN_SSTRING As String = "Err return sstring: "
    ' help, read in ETS_GPPolylineZChars.vb:53
    Public Const ETTEHSHelpFile As String = "\Help\PolylineZChars.htm"
    ' msg, read in ETS_GPPolylineZChars.vb:292
    Public Const ET_HASZ_ERROR As String = " hasz error"
    ' msg, read in ETS_GPPolylineZChars.vb:574
    Public Const ET_OVERWRITE_WARNING As String = " overwrite warning"
    ' msg, read in ETS_GPPolylineZChars.vb:578
    Public Const FILE_EXISTS_MSG As String = " file exists msg"
    ' toolname, read in ETS_GPPolylineZChars.vb:69
    Public Const NAME_OF_TOOL_11 As String = "PolylineZChars"
    ' label, read in ETS_GPPolylineZChars.vb:150
    Public Const PARAM_CAPTION_101 As String = "Param"
    ' label, read in ETS_GPPolylineZChars.vb:138
    Public Const PARAM_CAPTION_291 As String = "Param"
    ' label, read in ETS_GPPolylineZChars.vb:161
    Public Const PARAM_CAPTION_292 As String = "Param"
    ' label, read in ETS_GPPolylineZChars.vb:184
    Public Const PARAM_CAPTION_293 As String = "Param"
    ' label, read in ETS_GPPolylineZChars.vb:207
    Public Const PARAM_CAPTION_294 As String = "Param"
    ' param, read in ETS_GPPolylineZChars.vb:152
    Public Const PARAM_NAME_101 As String = "param_name_101"
    ' param, read in ETS_GPPolylineZChars.vb:139
    Public Const PARAM_NAME_291 As String = "param_name_291"
    ' param, read in ETS_GPPolylineZChars.vb:163
    Public Const PARAM_NAME_292 As String = "param_name_292"
    ' param, read in ETS_GPPolylineZChars.vb:186
    Public Const PARAM_NAME_293 As String = "param_name_293"
    ' param, read in ETS_GPPolylineZChars.vb:209
    Public Const PARAM_NAME_294 As String = "param_name_294"
    ' case, read in ETS_GPPolylineZChars.vb:343
    Public Const STR_FC_Characteristics As String = "Characteristics"
    ' case, read in ETS_GPPolylineZChars.vb:347
    Public Const STR_FC_Max As String = "MaxZ"
    ' msg, read in ETS_GPPolylineZChars.vb:353
    Public Const S_ADD_ERROR_1 As String = " s add error"
    ' field, read in ETS_GPPolylineZChars.vb:436
    Public Const S_FN_BaseZ As String = "BASEZ"
    ' field, read in ETS_GPPolylineZChars.vb:370
    Public Const S_FN_CNT As String = "CNT"
    ' field, read in ETS_GPPolylineZChars.vb:409
    Public Const S_FN_FID As String = "FID"
    ' field, read in ETS_GPPolylineZChars.vb:400
    Public Const S_FN_ID As String = "ID"
    ' field, read in ETS_GPPolylineZChars.vb:427
    Public Const S_FN_MINMAX As String = "MINMAX"
    ' field, read in ETS_GPPolylineZChars.vb:463
    Public Const S_FN_MaxBoxX As String = "MAXBOXX"
    ' field, read in ETS_GPPolylineZChars.vb:391
    Public Const S_FN_MaxX As String = "MAXX"
    ' field, read in ETS_GPPolylineZChars.vb:418
    Public Const S_FN_MeanZ As String = "MEANZ"
    ' field, read in ETS_GPPolylineZChars.vb:454
    Public Const S_FN_MinBoxX As String = "MINBOXX"
    ' field, read in ETS_GPPolylineZChars.vb:472
    Public Const S_FN_MinBoxY As String = "MINBOXY"
    ' field, read in ETS_GPPolylineZChars.vb:382
    Public Const S_FN_MinX As String = "MINX"
    ' field, read in ETS_GPPolylineZChars.vb:445
    Public Const S_FN_SLOPE As String = "SLOPE"
    ' msg, read in ETS_GPPolylineZChars.vb:630
    Public Const TOOLBOXNAME_10 As String = "Toolboxname"
    ' msg, read in ETS_GPPolylineZChars.vb:644
    Public Const TOOLNAME_HEADLINE As String = "Toolname headline"
    ' msg, read in ETS_GPPolylineZChars.vb:644
    Public Const TOOLNAME_LOGEND As String = General.LogSeparator
    ' msg, read in ETS_GPPolylineZChars.vb:642
    Public Const TOOLNAME_NOPROCESSED As String = "Toolname noprocessed: "
    ' msg, read in ETS_GPPolylineZChars.vb:643
    Public Const TOOLNAME_NOSUCCESS As String = "Toolname nosuccess"
    ' msg, read in ETS_GPPolylineZChars.vb:651
    Public Const TOOLNAME_SUCCESS As String = "Toolname success"
    ' msg, read in ETS_GPPolylineZChars.vb:659
    Public Const TOOL_ERROR_TEXT As String = " tool error text "
    ' marker, read in ETS_GPPolylineZChars.vb:280
    Public Const c_ArgNoteChar As String = "'"

End Module
