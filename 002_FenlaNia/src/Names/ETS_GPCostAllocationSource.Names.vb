' Named values ETS_GPCostAllocationSource.vb reads and no file held, written from that file's uses: parameter
' names and labels, field names, markers and messages. Tool names equal the factory's names; the
' raster-name statuses equal what RasterFileUtils.ETG_IsValidRasterName returns.
Public Module ETS_GPCostAllocationSource_Names

    ' version, read in ETS_GPCostAllocationSource.vb:551
    Public Const ETG_ArcGIS_10 As String = "10"
    ' msg, read in ETS_GPCostAllocationSource.vb:350
    Public Const ETG_ERROR_OUT_RASTER As String = " error out raster "
    ' msg, read in ETS_GPCostAllocationSource.vb:378
    Public Const ETG_ERROR_VALUENUM As String = " error valuenum"
    ' msg, read in ETS_GPCostAllocationSource.vb:568
    Public Const ETG_MSGERROR As String = " msgerror "
    ' msg, read in ETS_GPCostAllocationSource.vb:466
    Public Const ETG_MSGERROR_DELETE As String = "Msgerror delete: "
    ' msg, read in ETS_GPCostAllocationSource.vb:544
    Public Const ETG_MSGERROR_PROCESS As String = "Msgerror process: "
    ' msg, read in ETS_GPCostAllocationSource.vb:545
    Public Const ETG_MSGERROR_PROCESSCLEANUP As String = "Msgerror processcleanup"
    ' msg, read in ETS_GPCostAllocationSource.vb:396
    Public Const ETG_STEXT1 As String = "Stext1: "
    ' msg, read in ETS_GPCostAllocationSource.vb:396
    Public Const ETG_STEXT2 As String = " stext2"
    ' marker, read in ETS_GPCostAllocationSource.vb:308
    Public Const ETG_STEXT3 As String = "'"
    ' msg, read in ETS_GPCostAllocationSource.vb:546
    Public Const ETS_CleaningUp As String = "Cleaning up"
    ' msg, read in ETS_GPCostAllocationSource.vb:562
    Public Const ETS_INBuild As String = "Inbuild: "
    ' msg, read in ETS_GPCostAllocationSource.vb:546
    Public Const ETS_STOP As String = "Stop"
    ' msg, read in ETS_GPCostAllocationSource.vb:562
    Public Const ETS_TagPyr As String = " tag pyr"
    ' msg, read in ETS_GPCostAllocationSource.vb:534
    Public Const ET_INWrite As String = "Inwrite"

End Module
