' The constant set ET_Description, written from its callers (read in ETS_GPPeaksAndSinksPolygonZTIN.vb).
Public Module ET_Description

    ' msg, read in ETS_GPPeaksAndSinksPolygonZTIN.vb:317
    Public Const DebugMode_ERRORheader As String = "Debug mode errorheader"
    ' msg, read in ETS_GPPeaksAndSinksPolygonZTIN.vb:323
    Public Const DebugMode_PassedheaderShort As String = "Debug mode passedheader short"
    ' msg, read in ETS_GPPeaksAndSinksPolygonZTIN.vb:318
    Public Const DebugMode_PathGP As String = "Debug mode path gp"
    ' msg, read in ETS_GPPeaksAndSinksPolygonZTIN.vb:318
    Public Const DebugMode_PathText As String = "Debug mode path text"
    ' msg, read in ETS_GPPeaksAndSinksPolygonZTIN.vb:310
    Public Const DebugMode_RunningProcess As String = "Debug mode running process"
    ' msg, read in ETS_GPPeaksAndSinksPolygonZTIN.vb:253
    Public Const GP_Common_Polygons As String = "Common polygons"
    ' field, read in ETS_GPPeaksAndSinksPolygonZTIN.vb:211
    Public Const GP_Common_VertexZ_Field As String = "GPCMMNVRTX"
    ' msg, read in ETS_GPPeaksAndSinksPolygonZTIN.vb:285
    Public Const GP_Error_FC_Exists As String = " error fc exists"
    ' msg, read in ETS_GPPeaksAndSinksPolygonZTIN.vb:186
    Public Const GP_Error_NoZ As String = " error no z"
    ' msg, read in ETS_GPPeaksAndSinksPolygonZTIN.vb:329
    Public Const GP_GeneralAdditionalError As String = " general additional error "
    ' msg, read in ETS_GPPeaksAndSinksPolygonZTIN.vb:240
    Public Const GP_GeneralInternalError As String = "General internal error: "
    ' msg, read in ETS_GPPeaksAndSinksPolygonZTIN.vb:240
    Public Const GP_GeneralInternalError2 As String = " general internal error2"
    ' param, read in ETS_GPPeaksAndSinksPolygonZTIN.vb:138
    Public Const GP_Param_Name_Add_ToMap As String = "gp_param_name_add_to_map"
    ' label, read in ETS_GPPeaksAndSinksPolygonZTIN.vb:31
    Public Const GP_PeaksAndSinksFromLinesZTIN_DispName As String = "Peaks and sinks from lines ztin"
    ' meta, read in ETS_GPPeaksAndSinksPolygonZTIN.vb:55
    Public Const GP_PeaksAndSinksFromLinesZTIN_MetadataFile As String = "PeaksAndSinksPolygonZTIN.xml"
    ' toolname, read in ETS_GPPeaksAndSinksPolygonZTIN.vb:61
    Public Const GP_PeaksAndSinksFromLinesZTIN_Name As String = "PeaksAndSinksPolygonZTIN"
    ' param, read in ETS_GPPeaksAndSinksPolygonZTIN.vb:107
    Public Const GP_Peaks_and_Sinks_Param_Name_InputFCPoint As String = "gp_peaks_and_sinks_param_name_input_fcpoint"
    ' param, read in ETS_GPPeaksAndSinksPolygonZTIN.vb:118
    Public Const GP_Peaks_and_Sinks_Param_Name_Out As String = "gp_peaks_and_sinks_param_name_out"
    ' param, read in ETS_GPPeaksAndSinksPolygonZTIN.vb:128
    Public Const GP_Peaks_and_Sinks_Param_Name_ThreeD As String = "gp_peaks_and_sinks_param_name_three_d"
    ' msg, read in ETS_GPPeaksAndSinksPolygonZTIN.vb:316
    Public Const GP_ToolProblemFatalError As String = "Tool problem fatal error: "
    ' msg, read in ETS_GPPeaksAndSinksPolygonZTIN.vb:282
    Public Const GP_Warning_Overwrite As String = " warning overwrite"
    ' help, read in ETS_GPPeaksAndSinksPolygonZTIN.vb:49
    Public Const OnlineHelp_DLL_File As String = "\Help\PeaksAndSinksPolygonZTIN.htm"
    ' label, read in ETS_GPPeaksAndSinksPolygonZTIN.vb:136
    Public Const Param_Add_To_Map As String = "Param add to map"
    ' label, read in ETS_GPPeaksAndSinksPolygonZTIN.vb:106
    Public Const Param_Input_Layer As String = "Param input layer"
    ' label, read in ETS_GPPeaksAndSinksPolygonZTIN.vb:116
    Public Const Param_Output_Feature_Class As String = "Param output feature class"
    ' label, read in ETS_GPPeaksAndSinksPolygonZTIN.vb:126
    Public Const Param_Peaks_And_Sinks_Treat_Flat_As_Peak As String = "Param peaks and sinks treat flat as peak"

End Module
