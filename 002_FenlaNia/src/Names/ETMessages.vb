' The named values frmMultipatchToFromPolygon reads (imported there as ETM), written from their
' callers: the layer-list keys and surface types it passes to and compares with App.LayerFinder's
' answers (LayerFinder's own values), its captions, messages, help topics and log lines.
Public Module ETMessages

    ''' <summary>Input-list keys for LayerFinder.ET_GetProjectedFL: multipatch and polygon layers.</summary>
    Public Const ET_OBJ_MULTIPATCH As String = gETSpotMPolyLayerType_CNA
    Public ReadOnly ET_OBJ_POLYGON As String = gETBreakAreaLayerType_CNA
    ''' <summary>TIN list key of ET_GfenlaNiaLayers: Esri TINs and ET TINs, the two surfaces Finish takes.</summary>
    Public ReadOnly ET_OBJ_TINS As String = gETOverviewBreakType
    ''' <summary>Surface type of an Esri TIN layer.</summary>
    Public ReadOnly ET_OBJ_GTIN As String = gETBreakDelineateType
    ''' <summary>Surface type of an ET TIN (polygon Z TIN) layer.</summary>
    Public ReadOnly ET_OBJ_GFCTIN As String = gETTINBREAKAREA

    Public Const ET_ERR_NO_INPUTFEATURE_DATA As String = "There is no suitable input layer in the map."
    Public Const ET_TITLE_INPUTDATA As String = "Input data"
    Public Const ET_ERR_PROJECTEDWITHENV As String = "Some layers have no suitable coordinate system and are not listed."
    Public Const ET_WAR_NO_SELECTED_FOR_MULTIPLE As String = "Some surface layers have no suitable coordinate system and are not listed."
    Public Const ET_ERR_NO_INPUT_LAYER As String = "Choose an input layer first."
    Public Const ET_ERR_FCEXISTS1 As String = "The existing version of file ["
    Public Const ET_ERR_FCEXISTS2 As String = "] is locked. Please remove the layer from the map and re-run."
    Public Const ET_ERR_OP_NOT_COMPLETED_1 As String = "The operation was not completed."
    Public Const ET_ERR_BLANK As String = ""
    Public Const ET_QUE_EXIT As String = "Do you want to cancel?"
    Public Const ET_TITLE_EXIT As String = "Cancel"
    Public Const ET_PATH_POLYGON As String = "Output feature class"
    Public Const ET_LOG_SUCCESS As String = "Done."
    Public Const ET_LOG_FAILED_FORM As String = "Failed "
    Public Const ET_INF_LOG_OK As String = "Done "
    Public Const ET_INF_LOG_ENTER_FUNC As String = "Starting "

    Public Const ET_CPTN_MULTIPATCH_LAYER As String = "Multipatch layer"
    Public Const ET_CPTN_MULTIPATCH_POLYGON As String = "Multipatch to Polygon"
    Public Const ET_CPTN_POLY_TIN_MULTP As String = "Polygon to Multipatch"
    Public Const ET_CPTN_POLY_TIN_MULTP_3D As String = "Polygon 3D Characteristics"
    Public Const ET_HELP_MULTIPATCH_TO_POLYGON As String = "Writes the footprint of each multipatch as a polygon."
    Public Const ET_HELP_POLY_TIN_MULTP As String = "Drapes each polygon on the TIN as a multipatch."
    Public Const ET_HELP_POLY_TIN_MULTP_3D As String = "Computes the 3D characteristics of each polygon on the TIN."
    Public Const ET_TOPICID_MULTIPATCH_POLYGON As String = "MultipatchToPolygon.htm"
    Public Const ET_TOPICID_MULTPATCH_PTIN As String = "PolygonToMultipatch.htm"
    Public Const ET_TOPICID_MULTPATCH_PTIN_3D As String = "Polygon3DChars.htm"

End Module
