' The constant set c_GPGeoDatasetName, written from its callers (read in ETS_GPViewshed.vb).
Public Module c_GPGeoDatasetName

    ' dtype, read in ETS_GPViewshed.vb:284
    Public ReadOnly Property RASTER_DATASET_TYPE As String
        Get
            Return ESRI_RasterDatasetName
        End Get
    End Property
    ' dtype, read in ETS_GPViewshed.vb:281
    Public ReadOnly Property RASTER_LAYER_TYPE As String
        Get
            Return ESRI_RasterLayerName
        End Get
    End Property

End Module
