' The layer-type keys, the feature-layer interface id and the TIN surface field names that
' App.LayerFinder selects and returns. The keys only need to differ from each other: callers pass
' these names back.
Public Module LayerFinderConstants
    ''' <summary>The interface id of a feature layer (IFeatureLayer), for IMap.Layers.</summary>
    Public Const BASELAYER_GUID As String = "{40A9E885-5533-11d0-98BE-00805F7CED21}"
    Public Const gETBreakLineLayerType_CNA As String = "BreakLine"
    Public Const gETBreakAreaLayerType_CNA As String = "BreakArea"
    Public Const gETSpotLayerType_CNA As String = "Spot"
    Public Const gETSpotPolyLayerType_CNA As String = "SpotPoly"
    Public Const gETSpotMPolyLayerType_CNA As String = "SpotMultiPatch"
    Public Const gETEventLayerType_CNA As String = "Event"
    Public Const gETPipeLayerType_CNA As String = "Pipe"
    Public Const gETVPointsLayerType_CNA As String = "VPoints"
    Public Const gETMultiPointLayerType_CNA As String = "MultiPoint"
    Public Const gETPointType As String = "Raster"
    Public Const gETBreakDelineateType As String = "Tin"
    Public Const gETOverviewBreakType As String = "OverviewBreak"
    Public Const gETOverviewTinType As String = "OverviewTin"
    Public Const gETISurfaceType As String = "Surface"
    Public Const gETVPointsTinType As String = "VPointsTin"
    Public Const gETPolylineType As String = "Polyline"
    Public Const gETTINBREAKAREA As String = "TinBreakArea"
    Public Const gETNotValid As String = "NotValid"
    ''' <summary>IFeatureLayer.DataSourceType of a CAD layer.</summary>
    Public Const gCADDataType As String = "CAD Feature Class"
    ''' <summary>The fields a polygon Z TIN surface carries.</summary>
    Public Const ET_DEFAULT_ID_FIELDNAME As String = "ID"
    Public Const ET_DEFAULT_POINT_RASTERVALUE_NAME As String = "RASTERVALU"
    Public Const ET_DEFAULT_POINT_IS_USED_NAME As String = "IS_USED"
    ''' <summary>The caller name the raster helpers log under.</summary>
    Public Const sER_TOOLNAME As String = "RasterHelpers"
End Module
