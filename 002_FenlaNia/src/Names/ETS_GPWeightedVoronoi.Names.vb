' Named values ETS_GPWeightedVoronoi.vb reads and no file held, written from that file's uses: parameter
' names and labels, field names, markers and messages. Tool names equal the factory's names; the
' raster-name statuses equal what RasterFileUtils.ETG_IsValidRasterName returns.
Public Module ETS_GPWeightedVoronoi_Names

    ' msg, read in ETS_GPWeightedVoronoi.vb:488
    Public Const ETS_ACTION_EXECUTE As String = "Action execute"
    ' msg, read in ETS_GPWeightedVoronoi.vb:500
    Public Const ETS_ACTION_EXECUTE_NOK As String = "Action execute nok"
    ' msg, read in ETS_GPWeightedVoronoi.vb:518
    Public Const ETS_ACTION_EXECUTE_OK As String = "Action execute ok"
    ' msg, read in ETS_GPWeightedVoronoi.vb:524
    Public Const ETS_EXEC_TERMINATE As String = " exec terminate "
    ' help, read in ETS_GPWeightedVoronoi.vb:49
    Public Const ETS_HELP_FILE As String = "\Help\WeightedVoronoi.htm"
    ' label, read in ETS_GPWeightedVoronoi.vb:119
    Public Const ETS_INPUT_SURFACE_POINT_DISPLAY As String = "Input surface point"
    ' param, read in ETS_GPWeightedVoronoi.vb:120
    Public Const ETS_INPUT_SURFACE_POINT_NAME As String = "input_surface_point"
    ' meta, read in ETS_GPWeightedVoronoi.vb:55
    Public Const ETS_METADATA_WEIGHTEDVORONOI As String = "WeightedVoronoi.xml"
    ' label, read in ETS_GPWeightedVoronoi.vb:181
    Public Const ETS_OUTPUT_BARRIER_POINT_WEIGHT_FIELD_DISPLAY As String = "Output barrier point weight field"
    ' param, read in ETS_GPWeightedVoronoi.vb:184
    Public Const ETS_OUTPUT_BARRIER_POINT_WEIGHT_FIELD_NAME As String = "output_barrier_point_weight_field"
    ' label, read in ETS_GPWeightedVoronoi.vb:215
    Public Const ETS_OUTPUT_CELL_SIZE_DISPLAY As String = "Output cell size"
    ' param, read in ETS_GPWeightedVoronoi.vb:217
    Public Const ETS_OUTPUT_CELL_SIZE_NAME As String = "output_cell_size"
    ' label, read in ETS_GPWeightedVoronoi.vb:157
    Public Const ETS_OUTPUT_POINT_WEIGHT_FIELD_DISPLAY As String = "Output point weight field"
    ' param, read in ETS_GPWeightedVoronoi.vb:162
    Public Const ETS_OUTPUT_POINT_WEIGHT_FIELD_NAME As String = "output_point_weight_field"
    ' label, read in ETS_GPWeightedVoronoi.vb:136
    Public Const ETS_OUTPUT_RASTER_VORONOI_DISPLAY As String = "Output raster voronoi"
    ' param, read in ETS_GPWeightedVoronoi.vb:138
    Public Const ETS_OUTPUT_RASTER_VORONOI_NAME As String = "output_raster_voronoi"
    ' label, read in ETS_GPWeightedVoronoi.vb:199
    Public Const ETS_OUTPUT_WEIGHT_POWER_DISPLAY As String = "Output weight power"
    ' param, read in ETS_GPWeightedVoronoi.vb:201
    Public Const ETS_OUTPUT_WEIGHT_POWER_NAME As String = "output_weight_power"
    ' msg, read in ETS_GPWeightedVoronoi.vb:498
    Public Const ETS_SPACE_RCLC_ERROR As String = "Space rclc error: "
    ' msg, read in ETS_GPWeightedVoronoi.vb:426
    Public Const ETS_SRFC_OUTFILES As String = "Srfc outfiles: "
    ' msg, read in ETS_GPWeightedVoronoi.vb:365
    Public Const ETS_VALIDATE_ERROR_0 As String = "Validate error: "
    ' msg, read in ETS_GPWeightedVoronoi.vb:365
    Public Const ETS_VALIDATE_ERROR_1 As String = " validate error"
    ' msg, read in ETS_GPWeightedVoronoi.vb:436
    Public Const ETS_VALID_PATH As String = "Valid path"
    ' label, read in ETS_GPWeightedVoronoi.vb:30
    Public Const ETS_WEIGHTEDVORONOI_DISPLAY As String = "Weightedvoronoi"
    ' toolname, read in ETS_GPWeightedVoronoi.vb:61
    Public Const ETS_WEIGHTEDVORONOI_NAME As String = "WeightedVoronoi"

End Module
