' Named values frmETG_ClipRasterEnvelope.vb reads and no file held, written from that file's uses:
' the polygon layer type LayerFinder.ET_GetProjectedFL knows, the raster-name status
' RasterFileUtils.ETG_IsValidRasterName returns, the change-type and temporary-raster names
' GridUtilities and RasterFileUtils know, format labels, help topic, log lines and messages.
Public Module frmETG_ClipRasterEnvelope_Names

    ''' <summary>
    ''' Set to the value of gETBreakAreaLayerType_CNA when the module is first used, so the polygon
    ''' filter always equals that value; change the filter there, not here.
    ''' </summary>
    Public ReadOnly cET_PolygonFeature As String = gETBreakAreaLayerType_CNA

    ''' <summary>
    ''' Read from the string table on every access rather than stored, so it always matches the
    ''' table's current entry for that id.
    ''' </summary>
    Public ReadOnly Property cETSuccess As String
        Get
            Return App.StringTable.sw(30084)
        End Get
    End Property

    ''' <summary>
    ''' Taken from the project resources on each read, so the text can follow the resource culture
    ''' in effect at that moment.
    ''' </summary>
    Public ReadOnly Property cET_32BitFloat As String
        Get
            Return My.Resources.Floating_Point_Decimal
        End Get
    End Property

    Public ReadOnly Property cET_FileGDBFormat As String
        Get
            Return My.Resources.Text_Type
        End Get
    End Property

    ''' <summary>
    ''' Plain format labels; any code that compares a chosen format with these must use the same
    ''' spelling, since the comparison is by exact text.
    ''' </summary>
    Public Const cET_GridFormat As String = "ESRI Grid"
    Public Const cET_ArcInfoBinaryFormat As String = "ArcInfo Binary Grid"
    Public Const cET_Grid As String = "."

    Public Const cETClipRasterEnvelope As String = "Clip raster with an envelope"
    Public Const cETClipRasterEnvelopeTitle As String = "Clip raster"
    Public Const cETClipRasterEnvHelp As String = "Clips the raster to the rectangle given by its X and Y limits, typed or taken from a layer's extent."
    Public Const cET_ClipRaster As String = "Clip raster"
    Public Const cET_ClipRasterExtentsHelpTopic As String = "Clip_Raster_Envelope.htm"
    Public Const cET_ResultRasterfName As String = "Save output raster"

    Public Const cETGPolygonFeatureMessage As String = "Some polygon layers have no valid coordinate system and are not listed."
    Public Const cETGNoRasterLayer As String = "There are no raster layers in the map."
    Public Const cETGRasterMoreInfo As String = "Some raster layers of the map are not valid and are not listed."
    Public Const cETGCancel As String = "Are you sure you want to cancel?"
    ''' <summary>
    ''' Shown when an entered minimum X or Y is not below its maximum.
    ''' </summary>
    Public Const cETGWizardPage2Error As String = "The extent is not valid: the minimum values must be less than the maximum values."
    Public Const cETGSpatialRefNothing As String = "No spatial reference is set."
    Public Const cETGSpatialRefNoLayer As String = "It is recommended to use a projected coordinate system: take the extent from a layer with one."

    Public Const cET_SummaryMessage As String = "The raster was clipped successfully."
    Public Const cET_NoResult As String = "The raster could not be clipped."
    Public Const cETGMessage As String = "Process completed successfully."
    Public Const cETGErrorMessage As String = "Process failed."
    Public Const cETGExitMessage As String = "End of process."

End Module
