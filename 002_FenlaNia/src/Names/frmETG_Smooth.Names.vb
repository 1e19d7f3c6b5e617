' Named values frmETG_Smooth.vb reads and no file held, written from that file's uses: its two
' modes (the launcher's "@conETG_Smooth" / "@conETG_Generalize" keys), neighbourhood names the
' engine's SmoothRaster reads, the layer-list filter ETG_GetRasterLayers knows, the change-type
' name GridUtilities knows, the raster-name status RasterFileUtils.ETG_IsValidRasterName returns,
' format labels, log lines and messages.
Public Module frmETG_Smooth_Names

    Public Const conETG_Smooth As String = "Smooth"
    Public Const conETG_Generalize As String = "Generalize"
    Public Const conETG_Neighbor_3 As String = "3x3"
    Public Const conETG_Neighbor_5 As String = "5x5"
    Public ReadOnly conETRasterFilter As String = gETAllLayerType
    Public ReadOnly conETFeatLay As String = gETAllLayerType

    Public ReadOnly Property conSubOK As String
        Get
            Return App.StringTable.sw(30084)
        End Get
    End Property

    Public ReadOnly Property conFGDBRasterType As String
        Get
            Return My.Resources.Floating_Point_Decimal
        End Get
    End Property

    Public Const conGRIDFormat As String = "ESRI Grid"
    Public Const conIMAGINEFormat As String = "IMAGINE Image"
    Public Const conASCIIFormat As String = "ASCII Grid"
    Public Const conIMAGINEExtension As String = ".img"

    Public Const conETLogTab_1 As String = vbTab
    Public Const conETLineSeparator As String = "----------------------------------------"
    Public Const conApplicationStarted As String = "Process started."
    Public Const conProcComplete As String = "Process completed successfully."
    Public Const conProcError As String = "Process failed."
    Public Const conOverallResults As String = "See the results window."
    Public Const conOPtrGeoBE As String = "Changing the raster type"
    Public Const conOPtrComplete As String = "The raster was created successfully."
    Public Const conEzErrorMsg As String = "The raster could not be created."

    Public Const conProcNoRasterLayer As String = "There are no raster layers in the map."
    Public Const conProcNoRasterLayerTitle As String = "Raster layers"
    Public Const conMsgMultilayer As String = "Some raster layers of the map are not valid and are not listed."
    Public Const conProcNoRasterSelected As String = "Please select an input raster layer first."
    Public Const conProcSaveName As String = "Save output raster"
    Public Const conMsgTitle As String = "Raster"
    Public Const conMsgWouldYouStop As String = "Are you sure you want to cancel?"
    Public Const conMsgTitleStop As String = "Warning"

End Module
