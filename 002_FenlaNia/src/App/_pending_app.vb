' TEMPORARY (app helper): minimal pieces of names that other helpers own, so the App raster
' modules build before those land. The lead reconciles them with the owners' versions and drops
' this file.

Namespace My.Resources
    ' TEMPORARY: FenlaNia's resource strings the raster modules read (the names helper writes the
    ' whole set). The five pixel type names are the values the change-type dialog offers and the
    ' tools pass (frmETG_ChangeRasterType's list: byte, 16-bit, 32-bit integer, float, double); the
    ' temporary raster format is the one RasterFileUtils.ETG_GetTempRasterName knows.
    Partial Friend Module Resources
        Friend ReadOnly Property Byte_Unsigned() As String
            Get
                Return Global.App.StringTable.GetString(35717)
            End Get
        End Property
        Friend ReadOnly Property Signed_Integer() As String
            Get
                Return Global.App.StringTable.GetString(35726)
            End Get
        End Property
        Friend ReadOnly Property Floating_Point() As String
            Get
                Return Global.App.StringTable.GetString(30923)
            End Get
        End Property
        Friend ReadOnly Property Floating_Point_Decimal() As String
            Get
                Return Global.App.StringTable.GetString(35737)
            End Get
        End Property
        Friend ReadOnly Property Floating_Point_Double() As String
            Get
                Return Global.App.StringTable.GetString(35750)
            End Get
        End Property
        Friend ReadOnly Property Text_Type() As String
            Get
                Return Global.App.StringTable.GetString(30896)
            End Get
        End Property
        Friend ReadOnly Property Cannot_change_type() As String
            Get
                Return "Cannot change the data type"
            End Get
        End Property
        Friend ReadOnly Property ET_ChangeBlock() As String
            Get
                Return " - block "
            End Get
        End Property
        Friend ReadOnly Property ET_ChangeBlockEnd() As String
            Get
                Return "."
            End Get
        End Property
        Friend ReadOnly Property ET_of() As String
            Get
                Return " of "
            End Get
        End Property
        Friend ReadOnly Property ET_finaliseRaster1() As String
            Get
                Return "Changing band "
            End Get
        End Property
        Friend ReadOnly Property ET_East() As String
            Get
                Return "East"
            End Get
        End Property
        Friend ReadOnly Property ET_Flat() As String
            Get
                Return "Flat"
            End Get
        End Property
        Friend ReadOnly Property ET_NorthEast() As String
            Get
                Return "North"
            End Get
        End Property
        Friend ReadOnly Property ET_NorthNorthwest() As String
            Get
                Return "North"
            End Get
        End Property
        Friend ReadOnly Property ET_South() As String
            Get
                Return "South"
            End Get
        End Property
        Friend ReadOnly Property ET_SouthEast() As String
            Get
                Return "Southeast"
            End Get
        End Property
        Friend ReadOnly Property ET_Southwest() As String
            Get
                Return "Southwest"
            End Get
        End Property
        Friend ReadOnly Property ET_West() As String
            Get
                Return "West"
            End Get
        End Property
        Friend ReadOnly Property ET_WestNorthwest() As String
            Get
                Return "Northwest"
            End Get
        End Property
        Friend ReadOnly Property ET_Westsouthwest() As String
            Get
                Return "Southwest"
            End Get
        End Property
        Friend ReadOnly Property ET_ErrorCheckingDataType() As String
            Get
                Return "Error checking the data type"
            End Get
        End Property
        Friend ReadOnly Property ET_ErrorCheckingNeedToChangeType() As String
            Get
                Return "Error checking the need to change the type"
            End Get
        End Property
        Friend ReadOnly Property ET_ErrorGetingGridParamsFromEnv() As String
            Get
                Return "Error getting grid parameters from the envelope"
            End Get
        End Property
        Friend ReadOnly Property ET_ErrorGettingCellsizeRaster() As String
            Get
                Return "Error getting the raster cell size"
            End Get
        End Property
        Friend ReadOnly Property ET_ErrorGettingRasterStats() As String
            Get
                Return "Error getting raster statistics"
            End Get
        End Property
        Friend ReadOnly Property ET_GridParametersNotFound() As String
            Get
                Return "Grid parameters not found"
            End Get
        End Property
        Friend ReadOnly Property ET_OutputTypeNotSupported() As String
            Get
                Return "Output type not supported"
            End Get
        End Property
        Friend ReadOnly Property ET_PixelTypeNotSupported() As String
            Get
                Return "Pixel type not supported"
            End Get
        End Property
        Friend ReadOnly Property ET_RasterNotSquaredCellsize() As String
            Get
                Return "The raster cells are not square"
            End Get
        End Property
        Friend ReadOnly Property ET_RasterNotSquaredCellsize1() As String
            Get
                Return "Grid parameters"
            End Get
        End Property
        Friend ReadOnly Property ET_RawPixelsNotFound() As String
            Get
                Return "Raw pixels not found"
            End Get
        End Property
        Friend ReadOnly Property ET_SubChangeDataType() As String
            Get
                Return "ETG_ChangeDataType"
            End Get
        End Property
        Friend ReadOnly Property ET_errSubro() As String
            Get
                Return "Error in ETG_ChangeDataType at step "
            End Get
        End Property
        Friend ReadOnly Property cancelled_by_user() As String
            Get
                Return "Cancelled by user"
            End Get
        End Property
    End Module
End Namespace
' TEMPORARY (app helper): the layer-type keys, the feature-layer interface id and the TIN surface
' field names that App.LayerFinder selects and returns (constant sets the names helper writes).
' The keys only need to differ from each other: callers pass these names back.
Public Module LayerFinderConstants_Pending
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
