' Named values ETS_GPEdgesEsriTIN.vb reads and no file held, written from that file's uses: parameter
' names and labels, field names, markers and messages. Tool names equal the factory's names; the
' raster-name statuses equal what RasterFileUtils.ETG_IsValidRasterName returns.
Public Module ETS_GPEdgesEsriTIN_Names

    ' code, read in ETS_GPEdgesEsriTIN.vb:160
    Public Const g_ETS_EdgeMethodBoth As String = "Edge method both"
    ' code, read in ETS_GPEdgesEsriTIN.vb:158
    Public Const g_ETS_EdgeMethodHard As String = "Edge method hard"
    ' code, read in ETS_GPEdgesEsriTIN.vb:157
    Public Const g_ETS_EdgeMethodNone As String = "Edge method none"
    ' code, read in ETS_GPEdgesEsriTIN.vb:159
    Public Const g_ETS_EdgeMethodSoft As String = "Edge method soft"
    ' msg, read in ETS_GPEdgesEsriTIN.vb:225
    Public Const g_ETS_ErrorInvalidInputTinFormat As String = " error invalid input tin format"
    ' msg, read in ETS_GPEdgesEsriTIN.vb:417
    Public Const g_ETS_ErrorSimplifyEdgesFailure As String = "Error simplify edges failure: "
    ' msg, read in ETS_GPEdgesEsriTIN.vb:417
    Public Const g_ETS_FunctionFailure As String = " function failure "
    ' dtype, read in ETS_GPEdgesEsriTIN.vb:223
    Public Const g_ETS_GPTypeTin As String = "DETin"
    ' dtype, read in ETS_GPEdgesEsriTIN.vb:223
    Public Const g_ETS_GPTypeTinLayer As String = "GPTinLayer"
    ' field, read in ETS_GPEdgesEsriTIN.vb:270
    Public Const g_ETS_H_FaceIndex As String = "FACEINDEX"
    ' field, read in ETS_GPEdgesEsriTIN.vb:256
    Public Const g_ETS_H_IncreaseEdgeFields As String = "INCRSDGFLD"
    ' field, read in ETS_GPEdgesEsriTIN.vb:263
    Public Const g_ETS_H_ShapeIndex As String = "SHAPEINDEX"
    ' field, read in ETS_GPEdgesEsriTIN.vb:277
    Public Const g_ETS_H_Z_Average As String = "ZAVERAGE"
    ' toolname, read in ETS_GPEdgesEsriTIN.vb:69
    Public Const g_FnEsriTINToEdges As String = "EdgesEsriTIN"
    ' help, read in ETS_GPEdgesEsriTIN.vb:57
    Public Const g_FnEsriTINToEdges_HelpFile As String = "\Help\EdgesEsriTIN.htm"
    ' meta, read in ETS_GPEdgesEsriTIN.vb:63
    Public Const g_FnEsriTINToEdges_MetadataFile As String = "EdgesEsriTIN.xml"
    ' msg, read in ETS_GPEdgesEsriTIN.vb:382
    Public Const g_OverwriteErrorMessage As String = " overwrite error message"
    ' msg, read in ETS_GPEdgesEsriTIN.vb:379
    Public Const g_OverwriteWarningMessage As String = " overwrite warning message"
    ' msg, read in ETS_GPEdgesEsriTIN.vb:313
    Public Const g_PossibleGeoprocessorLimitation As String = " possible geoprocessor limitation"
    ' msg, read in ETS_GPEdgesEsriTIN.vb:313
    Public Const g_UnexpectedError As String = "Unexpected error: "
    ' msg, read in ETS_GPEdgesEsriTIN.vb:225
    Public Const g_errorCode As Integer = 2
    ' msg, read in ETS_GPEdgesEsriTIN.vb:362
    Public Const g_invalidInput As String = " invalid input"
    ' marker, read in ETS_GPEdgesEsriTIN.vb:218
    Public Const g_strRelPath As String = "\"

End Module
