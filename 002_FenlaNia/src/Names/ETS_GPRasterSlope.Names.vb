' Named values ETS_GPRasterSlope.vb reads and no file held, written from that file's uses: parameter
' names and labels, field names, markers and messages. Tool names equal the factory's names; the
' raster-name statuses equal what RasterFileUtils.ETG_IsValidRasterName returns.
Public Module ETS_GPRasterSlope_Names

    ' dtype, read in ETS_GPRasterSlope.vb:254
    Public Const ESRI_RasterDatasetName As String = "DERasterDataset"
    ' dtype, read in ETS_GPRasterSlope.vb:251
    Public Const ESRI_RasterLayerName As String = "GPRasterLayer"
    ' version, read in ETS_GPRasterSlope.vb:507
    Public Const ET_ArcGISVersion93 As String = "9."
    ' msg, read in ETS_GPRasterSlope.vb:311
    Public Const ET_ERROR_RASTER_NAME As String = " error raster name "
    ' msg, read in ETS_GPRasterSlope.vb:309
    Public Const ET_ERROR_RASTER_TEMP_NAME As String = "Error raster temp name"
    ' label, read in ETS_GPRasterSlope.vb:35
    Public Const ET_GPRasterSlope_DisplayName As String = "Gpraster slope"
    ' help, read in ETS_GPRasterSlope.vb:61
    Public Const ET_GPRasterSlope_Help As String = "\Help\RasterSlope.htm"
    ' meta, read in ETS_GPRasterSlope.vb:69
    Public Const ET_GPRasterSlope_Metadata As String = "RasterSlope.xml"
    ' toolname, read in ETS_GPRasterSlope.vb:77
    Public Const ET_GPRasterSlope_Name As String = "RasterSlope"
    ' label, read in ETS_GPRasterSlope.vb:135
    Public Const ET_GRID_2SameValues_TRUE_InGrid As String = "Grid 2same values true in grid"
    ' msg, read in ETS_GPRasterSlope.vb:270
    Public Const ET_GRID_MUST_BE_FLOAT_OR_INTEGER As String = " grid must be float or integer"
    ' help, read in ETS_GPRasterSlope.vb:61
    Public Const ET_Geoprocessing_SubDir As String = "\Help\RasterSlope.htm"
    ' case, read in ETS_GPRasterSlope.vb:303
    Public ReadOnly Property ET_MSG_VALID_RASTER_GRID As String
        Get
            Return LocalData.STE_RasterOK
        End Get
    End Property
    ' case, read in ETS_GPRasterSlope.vb:305
    Public ReadOnly Property ET_MSG_VALID_RASTER_TEMP_GRID As String
        Get
            Return LocalData.STE_TempDatasetExists
        End Get
    End Property
    ' label, read in ETS_GPRasterSlope.vb:146
    Public Const ET_Main_Slope_Slope_Title_Grid As String = "Main slope slope title grid"
    ' code, read in ETS_GPRasterSlope.vb:164
    Public Const ET_Main_Slope_Slope_Unit_Degree As String = "Main slope slope unit degree"
    ' label, read in ETS_GPRasterSlope.vb:157
    Public Const ET_Main_Slope_Slope_Unit_Label As String = "Main slope slope unit label"
    ' code, read in ETS_GPRasterSlope.vb:165
    Public Const ET_Main_Slope_Slope_Unit_Ratio As String = "Main slope slope unit ratio"
    ' msg, read in ETS_GPRasterSlope.vb:480
    Public ReadOnly Property ET_Raster_Conversion_IntegerDescr As String
        Get
            Return c_GPFunction.IntDataType
        End Get
    End Property
    ' msg, read in ETS_GPRasterSlope.vb:481
    Public Const ET_Raster_Conversion_IntegerLog As String = "Raster conversion integer log"
    ' msg, read in ETS_GPRasterSlope.vb:476
    Public Const ET_Raster_Conversion_IntegerPrefix As String = "etslope"
    ' marker, read in ETS_GPRasterSlope.vb:243
    Public ReadOnly Property ET_TempIndicator As String
        Get
            Return My.Resources.strCatalogPath
        End Get
    End Property
    ' msg, read in ETS_GPRasterSlope.vb:524
    Public Const _strMsg_GP_ExecuteError1 As String = " execute error1 "
    ' msg, read in ETS_GPRasterSlope.vb:344
    Public Const _strMsg_GP_ValidateError1 As String = "Validate error1: "
    ' msg, read in ETS_GPRasterSlope.vb:344
    Public Const _strMsg_GP_ValidateError2 As String = " validate error2"
    ' msg, read in ETS_GPRasterSlope.vb:498
    Public Const _strMsg_Generic_LogEnd As String = General.LogSeparator
    ' msg, read in ETS_GPRasterSlope.vb:497
    Public Const _strMsg_Generic_NoOutput As String = "No output"
    ' msg, read in ETS_GPRasterSlope.vb:390
    Public Const _strMsg_Generic_NotBoundToDataObject As String = " not bound to data object"
    ' msg, read in ETS_GPRasterSlope.vb:496
    Public Const _strMsg_Generic_Output_NotCreated2 As String = "Output not created2: "
    ' msg, read in ETS_GPRasterSlope.vb:467
    Public Const _strMsg_Generic_Started As String = "Started"
    ' msg, read in ETS_GPRasterSlope.vb:519
    Public Const _strMsg_Generic_Success As String = "Success: "
    ' msg, read in ETS_GPRasterSlope.vb:424
    Public Const _strMsg_Generic_UnableToOpenDataset As String = "Unable to open dataset: "

End Module
