' The constant set ETS_Constants, written from its callers (read in ETS_GPSplitPolylineBySlope.vb).
Public Module ETS_Constants

    ' field, read in ETS_GPSplitPolylineBySlope.vb:328
    Public Const AssignedArea As String = "ASSGNDR"
    ' field, read in ETS_GPSplitPolylineBySlope.vb:377
    Public Const BGT1_MSK1 As String = "BGT1MSK1"
    ' field, read in ETS_GPSplitPolylineBySlope.vb:384
    Public Const BGT2_MSK2 As String = "BGT2MSK2"
    ' field, read in ETS_GPSplitPolylineBySlope.vb:361
    Public Const BGT_MSK0 As String = "BGTMSK0"
    ' msg, read in ETS_GPSplitPolylineBySlope.vb:657
    Public Const BlankLine As String = ""
    ' msg, read in ETS_GPSplitPolylineBySlope.vb:316
    Public Const CannotBeCreated As String = " cannot be created"
    ' msg, read in ETS_GPSplitPolylineBySlope.vb:661
    Public Const Completed_Sub_Execute As String = "Completed sub execute"
    ' field, read in ETS_GPSplitPolylineBySlope.vb:391
    Public Const DableLineCalc As String = "DBLLNCLC"
    ' case, read in ETS_GPSplitPolylineBySlope.vb:313
    Public Const ETErrorPoint As String = "ETErrorPoint"
    ' help, read in ETS_GPSplitPolylineBySlope.vb:56
    Public Const ETS_GPHelpFile As String = "\Help\SplitPolylineBySlope.htm"
    ' field, read in ETS_GPSplitPolylineBySlope.vb:344
    Public Const ETSoilMSKEnd As String = "ETSLMSKND"
    ' field, read in ETS_GPSplitPolylineBySlope.vb:336
    Public Const ETSoilMSKStart As String = "ETSLMSKSTR"
    ' field, read in ETS_GPSplitPolylineBySlope.vb:352
    Public Const ETSoilMSKVbl As String = "ETSLMSKVBL"
    ' label, read in ETS_GPSplitPolylineBySlope.vb:147
    Public Const ETStringBySlopeParameter As String = "Etstring by slope parameter"
    ' field, read in ETS_GPSplitPolylineBySlope.vb:431
    Public Const ET_BasisID As String = "BASISID"
    ' field, read in ETS_GPSplitPolylineBySlope.vb:455
    Public Const ET_FCHasHeadSlopePercent As String = "HDSLPPRCNT"
    ' field, read in ETS_GPSplitPolylineBySlope.vb:447
    Public Const ET_FCHasNodeKID As String = "NODEKID"
    ' field, read in ETS_GPSplitPolylineBySlope.vb:439
    Public Const ET_FCHasStartEndID As String = "STARTENDID"
    ' msg, read in ETS_GPSplitPolylineBySlope.vb:643
    Public Const ET_Function As String = "Function"
    ' meta, read in ETS_GPSplitPolylineBySlope.vb:63
    Public Const ET_GPMetaDataFile As String = "SplitPolylineBySlope.xml"
    ' toolname, read in ETS_GPSplitPolylineBySlope.vb:70
    Public Const ET_GPSplitPlineBySlope As String = "SplitPolylineBySlope"
    ' param, read in ETS_GPSplitPolylineBySlope.vb:166
    Public Const ET_LowSlopeAreaResult As String = "low_slope_area_result"
    ' param, read in ETS_GPSplitPolylineBySlope.vb:179
    Public Const ET_MinSlopeDistance As String = "min_slope_distance"
    ' param, read in ETS_GPSplitPolylineBySlope.vb:197
    Public Const ET_MinSlopeLength As String = "min_slope_length"
    ' param, read in ETS_GPSplitPolylineBySlope.vb:214
    Public Const ET_MinSlopePercent As String = "min_slope_percent"
    ' param, read in ETS_GPSplitPolylineBySlope.vb:139
    Public Const ET_OutLine As String = "out_line"
    ' field, read in ETS_GPSplitPolylineBySlope.vb:398
    Public Const ET_SlopeClassID As String = "SLPCLSSD"
    ' field, read in ETS_GPSplitPolylineBySlope.vb:405
    Public Const ET_SlopeSegmentNo As String = "SLPSGMNTN"
    ' param, read in ETS_GPSplitPolylineBySlope.vb:149
    Public Const ET_StringBySlopeParameter As String = "string_by_slope_parameter"
    ' msg, read in ETS_GPSplitPolylineBySlope.vb:666
    Public Const FailedMSGExec As String = " failed msgexec "
    ' msg, read in ETS_GPSplitPolylineBySlope.vb:655
    Public Const FailedMSG_Execute As String = "Failed msg execute: "
    ' label, read in ETS_GPSplitPolylineBySlope.vb:34
    Public Const GPSplitPolylineBySlopeDisplayName As String = "Gpsplit polyline by slope"
    ' msg, read in ETS_GPSplitPolylineBySlope.vb:548
    Public Const GP_FCAlreadyExists As String = " fcalready exists"
    ' msg, read in ETS_GPSplitPolylineBySlope.vb:545
    Public Const GP_UpdateExisting As String = " update existing"
    ' msg, read in ETS_GPSplitPolylineBySlope.vb:479
    Public Const GP_ValidateFailed As String = "Validate failed: "
    ' code, read in ETS_GPSplitPolylineBySlope.vb:156
    Public Const Greater As String = "GREATER"
    ' code, read in ETS_GPSplitPolylineBySlope.vb:155
    Public Const Less As String = "LESS"
    ' marker, read in ETS_GPSplitPolylineBySlope.vb:274
    Public Const Lft As String = "["
    ' msg, read in ETS_GPSplitPolylineBySlope.vb:657
    Public Const LogSeparatorLine As String = General.LogSeparator
    ' label, read in ETS_GPSplitPolylineBySlope.vb:164
    Public Const LowSlopeAreaResultShapeFileDisplayName As String = "Low slope area result shape file"
    ' field, read in ETS_GPSplitPolylineBySlope.vb:369
    Public Const MSK_Distance As String = "MSKDSTNC"
    ' label, read in ETS_GPSplitPolylineBySlope.vb:177
    Public Const MinSlopeDistance As String = "Min slope distance"
    ' label, read in ETS_GPSplitPolylineBySlope.vb:195
    Public Const MinSlopeLength As String = "Min slope length"
    ' label, read in ETS_GPSplitPolylineBySlope.vb:212
    Public Const MinSlopePercentParameter As String = "Min slope percent parameter"
    ' msg, read in ETS_GPSplitPolylineBySlope.vb:283
    Public Const NumberIsMandatory As String = " number is mandatory"
    ' label, read in ETS_GPSplitPolylineBySlope.vb:137
    Public Const OutLineShapeFileDisplayName As String = "Out line shape file"
    ' param, read in ETS_GPSplitPolylineBySlope.vb:127
    Public Const ParInFCLine As String = "par_in_fcline"
    ' label, read in ETS_GPSplitPolylineBySlope.vb:126
    Public Const ParInFCLineDisplayName As String = "Par in fcline"
    ' msg, read in ETS_GPSplitPolylineBySlope.vb:656
    Public Const WriteLineData As String = "Write line data"

End Module
