' The constant set ETbarr, written from its callers (read in frmETG_RasterVolumePg.vb): layer and
' raster kinds equal the values the App modules compare them with, the raster-name status equals
' what RasterFileUtils.ETG_IsValidRasterName returns; the rest are the dialog's labels and messages.
Public Module ETbarr

    ' layer type of the pad polygons for LayerFinder.ET_GetProjectedFL (polygons only)
    Public ReadOnly head As String = gETBreakAreaLayerType_CNA
    ' pixel-type filter of LayerFinder.ETG_GetRasterLayers
    Public ReadOnly KeyRasterLayer As String = gETAllLayerType
    ' the raster-name check's success text
    Public ReadOnly Property ProgramStart As String
        Get
            Return App.StringTable.sw(30084)
        End Get
    End Property
    ' raster formats as RasterFileUtils.ETG_IsValidRasterName names them (native, image, grid)
    Public ReadOnly Property RasterNative As String
        Get
            Return App.StringTable.sw(30896)
        End Get
    End Property
    Public ReadOnly Property ImgRaster As String
        Get
            Return App.StringTable.sw(85885)
        End Get
    End Property
    Public ReadOnly Property GridRaster As String
        Get
            Return App.StringTable.sw(85894)
        End Get
    End Property
    ' data type of the surface copy (as ETS_GPRasterCutFill passes it)
    Public ReadOnly Property RasterGranger As String
        Get
            Return App.StringTable.GetString(35737)
        End Get
    End Property

    Public Const CutFillRaster As String = "Cut / Fill Raster"
    Public Const KeyCF_RasterVolume As String = "Compute the cut and fill between a surface raster and pad polygons at the levels of a field."
    Public Const SRnoProjected As String = "A layer has no projected coordinate system."
    Public Const RasterNoOpenMxd As String = "No suitable layers in the map."
    Public Const NoRasterL As String = "No raster layers in the map."
    Public Const WarningCap As String = "Warning"
    Public Const ABORT As String = "Cancel this wizard?"
    Public Const UserAbort As String = "Cancel"
    Public Const RasterCom As String = "CutFillRaster"
    Public Const relation As String = "Start"
    Public Const Done As String = "Done"
    Public Const Failed As String = "Failed"
    Public Const FILE_CREATED As String = "End"
    Public Const RasterOK As String = "The cut/fill raster was created."
    Public Const RasterError As String = "The cut/fill raster could not be created."
    Public Const SelectLayerRaster As String = "Select a raster layer first."
    Public Const TurningBandResult As String = "Output cut/fill raster"

End Module
