' The constant set c_GPParamName, written from its callers (read in ETS_GPViewshed.vb).
Public Module c_GPParamName

    ' param, read in ETS_GPViewshed.vb:173
    Public Const BOOL_RAD_INPUT As String = "bool_rad_input"
    ' param, read in ETS_GPViewshed.vb:162
    Public Const CONST_HGT_RSLT As String = "const_hgt_rslt"
    ' param, read in ETS_GPViewshed.vb:148
    Public Const FLD_HEIGHT_IN As String = "fld_height_in"
    ' param, read in ETS_GPViewshed.vb:195
    Public Const MAX_RAD_INPUT As String = "max_rad_input"
    ' param, read in ETS_GPViewshed.vb:184
    Public Const MIN_RAD_INPUT As String = "min_rad_input"
    ' param, read in ETS_GPViewshed.vb:103
    Public Const PNT_LAYER_IN As String = "pnt_layer_in"
    ' param, read in ETS_GPViewshed.vb:206
    Public Const REFRACT_COEF_INPUT As String = "refract_coef_input"
    ' param, read in ETS_GPViewshed.vb:116
    Public Const SRF_RASTER_IN As String = "srf_raster_in"
    ' param, read in ETS_GPViewshed.vb:128
    Public Const SRF_RASTER_OUT As String = "srf_raster_out"

End Module
