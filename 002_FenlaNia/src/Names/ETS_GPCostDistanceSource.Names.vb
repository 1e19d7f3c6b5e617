' Named values ETS_GPCostDistanceSource.vb reads and no file held, written from that file's uses: parameter
' names and labels, field names, markers and messages. Tool names equal the factory's names; the
' raster-name statuses equal what RasterFileUtils.ETG_IsValidRasterName returns.
Public Module ETS_GPCostDistanceSource_Names

    ' msg, read in ETS_GPCostDistanceSource.vb:470
    Public Const gc_sError As String = "Error"
    ' msg, read in ETS_GPCostDistanceSource.vb:468
    Public Const gc_sFatalError As String = "Fatal error: "
    ' marker, read in ETS_GPCostDistanceSource.vb:233
    Public Const gc_sLayerBackSlash As String = "\"
    ' msg, read in ETS_GPCostDistanceSource.vb:470
    Public Const gc_sLogEnd As String = General.LogSeparator
    ' msg, read in ETS_GPCostDistanceSource.vb:469
    Public Const gc_sLogFailure As String = "Log failure"
    ' msg, read in ETS_GPCostDistanceSource.vb:460
    Public Const gc_sLogInformation As String = "Log information"
    ' label, read in ETS_GPCostDistanceSource.vb:136
    Public Const gc_sParamInField As String = "Param in field"
    ' param, read in ETS_GPCostDistanceSource.vb:140
    Public Const gc_sParamInField01 As String = "param_in_field01"
    ' msg, read in ETS_GPCostDistanceSource.vb:307
    Public Const gc_sParamInFieldCheck As String = " param in field check"
    ' param, read in ETS_GPCostDistanceSource.vb:109
    Public Const gc_sParamInIFC As String = "param_in_ifc"
    ' label, read in ETS_GPCostDistanceSource.vb:151
    Public Const gc_sParamMaxDistance As String = "Param max distance"
    ' param, read in ETS_GPCostDistanceSource.vb:153
    Public Const gc_sParamMaxDistance02 As String = "param_max_distance02"
    ' label, read in ETS_GPCostDistanceSource.vb:162
    Public Const gc_sParamOutCellSize As String = "Param out cell size"
    ' param, read in ETS_GPCostDistanceSource.vb:164
    Public Const gc_sParamOutCellSize02 As String = "param_out_cell_size02"
    ' label, read in ETS_GPCostDistanceSource.vb:119
    Public Const gc_sParamOutRaster As String = "Param out raster"
    ' param, read in ETS_GPCostDistanceSource.vb:121
    Public Const gc_sParamOutRaster02 As String = "param_out_raster02"
    ' msg, read in ETS_GPCostDistanceSource.vb:398
    Public Const gc_sParamRasInRas As String = "Param ras in ras: "
    ' msg, read in ETS_GPCostDistanceSource.vb:319
    Public Const gc_sParamValidateError As String = "Param validate error: "
    ' msg, read in ETS_GPCostDistanceSource.vb:319
    Public Const gc_sParamValidateError02 As String = " param validate error02"
    ' label, read in ETS_GPCostDistanceSource.vb:108
    Public Const gc_sParamrInFC As String = "Paramr in fc"
    ' msg, read in ETS_GPCostDistanceSource.vb:492
    Public Const gc_sProcessGeneralError As String = " process general error "
    ' msg, read in ETS_GPCostDistanceSource.vb:278
    Public Const gc_sRasNameBad As String = "Ras name bad"
    ' case, read in ETS_GPCostDistanceSource.vb:274
    Public ReadOnly Property gc_sRasNameOK As String
        Get
            Return App.StringTable.sw(30084)
        End Get
    End Property
    ' msg, read in ETS_GPCostDistanceSource.vb:281
    Public Const gc_sRasParams As String = " ras params "
    ' case, read in ETS_GPCostDistanceSource.vb:277
    Public ReadOnly Property gc_sRasWorkspaceGood As String
        Get
            Return App.StringTable.sw(30089)
        End Get
    End Property
    ' msg, read in ETS_GPCostDistanceSource.vb:485
    Public Const gc_sSuccess As String = "Success"
    ' version, read in ETS_GPCostDistanceSource.vb:475
    Public Const gc_sVer92 As String = "9."

End Module
