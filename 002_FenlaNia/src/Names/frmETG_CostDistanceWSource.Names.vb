' Named values frmETG_CostDistanceWSource.vb reads and no file held, written from that file's uses:
' its three mode keys (the launcher passes them by name), labels, help and messages, the layer type
' LayerFinder.ET_GetProjectedFL knows, the raster formats and the name check's success text.
Public Module frmETG_CostDistanceWSource_Names

    ' mode keys, read in frmETG_CostDistanceWSource.vb:71, 92, 108 (App.WizardForm passes them by name)
    Public Const ET_TagCostDistanceSource As String = "CostDistanceSource"
    Public Const ET_TagCostAllocationSource As String = "CostAllocationSource"
    Public Const ET_TagWeightedVoronoiDiagram As String = "WeightedVoronoi"
    ' layer type, read in frmETG_CostDistanceWSource.vb:31 (source points)
    Public ReadOnly ET_MsgSourcePoints As String = LayerFinderConstants.gETSpotLayerType_CNA
    ' msg, read in frmETG_CostDistanceWSource.vb:35, 41, 465, 189
    Public Const ET_MsgNoLayerProj As String = "Some point layers are not in a projected coordinate system and are not listed."
    Public Const ET_MsgNoLay As String = "There are no point layers in the map."
    Public Const ET_MsgError As String = "Error"
    Public Const ET_ErrorNoInBLayer As String = "Choose an input layer first."
    Public Const ET_WarningMessage As String = "Warning"
    Public Const ET_MsgSureQuit As String = "Do you want to quit?"
    Public Const ET_MsgQuit As String = "Quit"
    ' formats, read in frmETG_CostDistanceWSource.vb:63-65, 490
    Public ReadOnly Property ET_ERDASIMAGINGFORMAT As String
        Get
            Return App.StringTable.sw(85885)
        End Get
    End Property
    Public ReadOnly Property ET_GridFormat As String
        Get
            Return App.StringTable.sw(85894)
        End Get
    End Property
    Public ReadOnly Property ET_TIFFFormat As String
        Get
            Return App.StringTable.sw(30896)
        End Get
    End Property
    ' extension, read in frmETG_CostDistanceWSource.vb:485: the one ETG_ChangeRasterFormat gives the image format
    Public ReadOnly Property ET_dotGRD As String
        Get
            Return App.StringTable.sw(69698)
        End Get
    End Property
    ' extension, read in frmETG_CostDistanceWSource.vb:276
    Public Const ET_ASCIIGridExtension As String = ".asc"
    ' titles and help, read in frmETG_CostDistanceWSource.vb:73-121
    Public Const ET_MsgCDS As String = "Cost Distance from Sources"
    Public Const ET_MsgCAS As String = "Cost Allocation from Sources"
    Public Const ET_MsgWVD As String = "Weighted Voronoi"
    Public Const ET_WizardHelpCDS As String = "Accumulated distance from the source points over the cells."
    Public Const ET_WizardHelpCAS As String = "Each cell is given the value of the source point it is reached from at least cost."
    Public Const ET_WizardHelpWVD As String = "Each cell is given to the point with the least distance divided by its weight."
    Public Const ET_LabelCDS2 As String = "Priority field:"
    Public Const ET_LabelCAS2 As String = "Weight field:"
    Public Const ET_LabelCDS0 As String = "Cell size:"
    Public Const ET_LabelCommonMaxDistance As String = "Maximum distance:"
    Public Const ET_LabelWVD1 As String = "Cell size:"
    Public Const ET_LabelWVD2 As String = "Weight power:"
    ' help topics, read in frmETG_CostDistanceWSource.vb:148-181
    Public Const ET_HelpCDS As String = "HIT_CostDistanceSource.htm"
    Public Const ET_HelpCAS As String = "HIT_CostAllocationSource.htm"
    Public Const ET_HelpWVD As String = "HIT_WeightedVoronoi.htm"
    ' case, read in frmETG_CostDistanceWSource.vb:259, 475: the name check's success text
    Public ReadOnly Property ET_MsgValid As String
        Get
            Return LocalData.STE_RasterOK
        End Get
    End Property
    ' title, read in frmETG_CostDistanceWSource.vb:471
    Public Const ET_MsgSaveRaster As String = "Output raster"
    ' log, read in frmETG_CostDistanceWSource.vb:282, 370, 372, 388
    Public Const ET_LogLine2 As String = "Start"
    Public Const ET_LogLine As String = "Finish"
    Public Const ET_LogLine3 As String = "----------------------------------------"
    Public Const ET_LogLine4 As String = "Failed"
    ' msg, read in frmETG_CostDistanceWSource.vb:368, 380
    Public Const ET_MsgSuccess As String = "A new raster was created."
    Public Const ET_MsgFalse As String = "The raster could not be created."

End Module
