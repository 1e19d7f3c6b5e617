' The message ids frmFeaturesTo3D reads through ET_messages (a StringTable accessor: numbered ids,
' each giving its marker). The ids themselves are not in the sources: the layer kinds it asks
' LayerFinder for and the surface kinds it compares with LayerFinder's answer are the ids of those
' keys (LayerFinderConstants); the others are numbered here only so that each name is its own id.
Public Module frmFeaturesTo3D_Names
    Public Const ID_TOOL As Integer = 28743
    Public Const ID_TIN As Integer = 43214
    Public Const ID_NO_LAYERS As Integer = 3
    Public Const ID_NO_LAYERS_TITLE As Integer = 4
    Public Const ID_NOUNIT_LAYERS As Integer = 5
    Public Const ID_NOSPATIAL_SURFACE As Integer = 6
    Public Const ID_FEATURES_TO_3D_TITLE As Integer = 7
    Public Const ID_FEATURES_TO_3D_MSG As Integer = 8
    Public Const ID_STOP_MSG As Integer = 9
    Public Const ID_STOP_MSG_TITLE As Integer = 10
    Public Const ID_LOG_OPERATION As Integer = 11
    Public Const ID_LOG_OPERATION_STATUS As Integer = 12
    Public Const ID_LOG_MESSAGES As Integer = 13
    Public Const ID_DONE_MSG As Integer = 14
    Public Const ID_FAILED_MSG As Integer = 15
    Public Const ID_TEMP_RASTER As Integer = 16
    Public Const ID_INTEGER As Integer = 17
    Public Const ID_NO_INPUT_LAYER As Integer = 18
    Public Const ID_WARNING_TITLE As Integer = 19
    Public Const ID_RES_SHAPE As Integer = 20
    ''' <summary>The surface kinds compared with LayerFinder.ET_SurfaceLayerType's answer.</summary>
    Public Const LAY_TIN As Integer = 45307
    Public Const LAY_FCTIN As Integer = 45314
    Public Const LAY_RASTER As Integer = 45294
End Module
