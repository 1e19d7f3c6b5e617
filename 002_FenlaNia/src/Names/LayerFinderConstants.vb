' The layer-type keys, the feature-layer interface id and the TIN surface field names that
' App.LayerFinder selects and returns. A key that the callers also name by a hidden text id is that
' id's marker (StringTable.sw); the others only need to differ from each other.
Public Module LayerFinderConstants
    ''' <summary>The interface id of a feature layer (IFeatureLayer), for IMap.Layers.</summary>
    Public Const BASELAYER_GUID As String = "{40A9E885-5533-11d0-98BE-00805F7CED21}"
    Public ReadOnly gETBreakLineLayerType_CNA As String = App.StringTable.sw(41308)
    Public ReadOnly gETBreakAreaLayerType_CNA As String = App.StringTable.sw(50994)
    Public ReadOnly gETSpotLayerType_CNA As String = App.StringTable.sw(41281)
    Public ReadOnly gETSpotPolyLayerType_CNA As String = App.StringTable.sw(94257)
    Public Const gETSpotMPolyLayerType_CNA As String = "SpotMultiPatch"
    Public Const gETEventLayerType_CNA As String = "Event"
    Public Const gETPipeLayerType_CNA As String = "Pipe"
    Public Const gETVPointsLayerType_CNA As String = "VPoints"
    Public Const gETMultiPointLayerType_CNA As String = "MultiPoint"
    ''' <summary>The key under which a lookup lists every layer of its kind.</summary>
    Public ReadOnly gETAllLayerType As String = App.StringTable.sw(28743)
    Public ReadOnly gETPointType As String = App.StringTable.sw(45294)
    Public ReadOnly gETBreakDelineateType As String = App.StringTable.sw(45307)
    Public ReadOnly gETOverviewBreakType As String = App.StringTable.sw(94148)
    Public Const gETOverviewTinType As String = "OverviewTin"
    Public ReadOnly gETISurfaceType As String = App.StringTable.sw(43214)
    Public Const gETVPointsTinType As String = "VPointsTin"
    Public ReadOnly gETPolylineType As String = App.StringTable.sw(47130)
    Public ReadOnly gETTINBREAKAREA As String = App.StringTable.sw(45314)
    Public ReadOnly gETNotValid As String = App.StringTable.sw(42688)
    ''' <summary>IFeatureLayer.DataSourceType of a CAD layer.</summary>
    Public Const gCADDataType As String = "CAD Feature Class"
    ''' <summary>The fields a polygon Z TIN surface carries.</summary>
    Public Const ET_DEFAULT_ID_FIELDNAME As String = "ID"
    Public Const ET_DEFAULT_POINT_RASTERVALUE_NAME As String = "RASTERVALU"
    Public Const ET_DEFAULT_POINT_IS_USED_NAME As String = "IS_USED"
    ''' <summary>The caller name the raster helpers log under.</summary>
    Public Const sER_TOOLNAME As String = "RasterHelpers"
End Module
