' Named values ETS_GPPolygonToMultipatchEsriTIN.vb reads and no file held, written from that file's uses: parameter
' names and labels, field names, markers and messages. Tool names equal the factory's names; the
' raster-name statuses equal what RasterFileUtils.ETG_IsValidRasterName returns.
Public Module ETS_GPPolygonToMultipatchEsriTIN_Names

    ' msg, read in ETS_GPPolygonToMultipatchEsriTIN.vb:395
    Public Const ET_ErrExecute As String = " err execute "
    ' field, read in ETS_GPPolygonToMultipatchEsriTIN.vb:266
    Public Const ET_FieldName_BldHeight As String = "BLDHEIGHT"
    ' field, read in ETS_GPPolygonToMultipatchEsriTIN.vb:258
    Public Const ET_FieldName_RelHeight As String = "RELHEIGHT"
    ' field, read in ETS_GPPolygonToMultipatchEsriTIN.vb:242
    Public Const ET_FieldName_Z_Max As String = "ZMAX"
    ' field, read in ETS_GPPolygonToMultipatchEsriTIN.vb:274
    Public Const ET_FieldName_Z_Mean As String = "ZMEAN"
    ' field, read in ETS_GPPolygonToMultipatchEsriTIN.vb:250
    Public Const ET_FieldName_Z_Min As String = "ZMIN"
    ' label, read in ETS_GPPolygonToMultipatchEsriTIN.vb:36
    Public Const ET_Functions As String = "Functions"
    ' msg, read in ETS_GPPolygonToMultipatchEsriTIN.vb:369
    Public Const ET_Functions_AlreadyExists As String = " functions already exists"
    ' dtype, read in ETS_GPPolygonToMultipatchEsriTIN.vb:200
    Public ReadOnly Property ET_Functions_GPTinLayerType As String
        Get
            Return g_ETS_GPTypeTinLayer
        End Get
    End Property
    ' dtype, read in ETS_GPPolygonToMultipatchEsriTIN.vb:200
    Public ReadOnly Property ET_Functions_GPTinType As String
        Get
            Return g_ETS_GPTypeTin
        End Get
    End Property
    ' help, read in ETS_GPPolygonToMultipatchEsriTIN.vb:54
    Public Const ET_Functions_HelpFile As String = "\Help\PolygonToMultipatchEsriTIN.htm"
    ' msg, read in ETS_GPPolygonToMultipatchEsriTIN.vb:350
    Public Const ET_Functions_InputMustBeATin As String = " functions input must be atin"
    ' msg, read in ETS_GPPolygonToMultipatchEsriTIN.vb:382
    Public Const ET_Functions_Module As String = "Functions module"
    ' msg, read in ETS_GPPolygonToMultipatchEsriTIN.vb:366
    Public Const ET_Functions_Overwriting As String = " functions overwriting"
    ' meta, read in ETS_GPPolygonToMultipatchEsriTIN.vb:60
    Public Const ET_Functions_Poly2TIN_MetadataFile As String = "PolygonToMultipatchEsriTIN.xml"
    ' toolname, read in ETS_GPPolygonToMultipatchEsriTIN.vb:66
    Public Const ET_Functions_PolygonToMultipatchEsriTIN As String = "PolygonToMultipatchEsriTIN"
    ' param, read in ETS_GPPolygonToMultipatchEsriTIN.vb:113
    Public Const ET_Functions_PolygonToMultipatchEsriTIN_in_features As String = "functions_polygon_to_multipatch_esri_tin_in_features"
    ' label, read in ETS_GPPolygonToMultipatchEsriTIN.vb:112
    Public Const ET_Functions_PolygonToMultipatchEsriTIN_in_features_DisplayName As String = "Functions polygon to multipatch esri tin in features"
    ' param, read in ETS_GPPolygonToMultipatchEsriTIN.vb:125
    Public Const ET_Functions_PolygonToMultipatchEsriTIN_in_tin As String = "functions_polygon_to_multipatch_esri_tin_in_tin"
    ' label, read in ETS_GPPolygonToMultipatchEsriTIN.vb:123
    Public Const ET_Functions_PolygonToMultipatchEsriTIN_in_tin_DisplayName As String = "Functions polygon to multipatch esri tin in tin"
    ' param, read in ETS_GPPolygonToMultipatchEsriTIN.vb:135
    Public Const ET_Functions_PolygonToMultipatchEsriTIN_out_file As String = "functions_polygon_to_multipatch_esri_tin_out_file"
    ' label, read in ETS_GPPolygonToMultipatchEsriTIN.vb:133
    Public Const ET_Functions_PolygonToMultipatchEsriTIN_out_file_DisplayName As String = "Functions polygon to multipatch esri tin out file"
    ' msg, read in ETS_GPPolygonToMultipatchEsriTIN.vb:201
    Public Const ET_Functions_TinTypeMsg As String = " functions tin type msg"
    ' msg, read in ETS_GPPolygonToMultipatchEsriTIN.vb:380
    Public Const ET_GPError As String = "Gperror: "
    ' msg, read in ETS_GPPolygonToMultipatchEsriTIN.vb:375
    Public Const ET_LogCalled As String = "Log called"
    ' msg, read in ETS_GPPolygonToMultipatchEsriTIN.vb:388
    Public Const ET_LogDone As String = "Log done"
    ' msg, read in ETS_GPPolygonToMultipatchEsriTIN.vb:385
    Public Const ET_LogError As String = "Log error"
    ' msg, read in ETS_GPPolygonToMultipatchEsriTIN.vb:385
    Public Const ET_LogTitle As String = "Log title"
    ' msg, read in ETS_GPPolygonToMultipatchEsriTIN.vb:302
    Public Const ET_MsgCatch1 As String = "Msg catch1: "
    ' msg, read in ETS_GPPolygonToMultipatchEsriTIN.vb:302
    Public Const ET_MsgCatch2 As String = " msg catch2"
    ' msg, read in ETS_GPPolygonToMultipatchEsriTIN.vb:231
    Public Const ET_VALIDATIONMSG As String = " validationmsg"
    ' marker, read in ETS_GPPolygonToMultipatchEsriTIN.vb:184
    Public Const ET_dbname As String = ".gdb"
    ' case, read in ETS_GPPolygonToMultipatchEsriTIN.vb:228
    Public Const ET_shpext_polyclass As String = "MultipatchPolygons"
    ' case, read in ETS_GPPolygonToMultipatchEsriTIN.vb:226
    Public Const ET_shpext_ptclass As String = "MultipatchPoints"

End Module
