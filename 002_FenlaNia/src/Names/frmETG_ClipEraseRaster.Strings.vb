' The string holder frmETG_ClipEraseRaster.vb reads (pStrings.GetString(key)) and no file held,
' written from that file's uses: its two modes (the launcher's "=Clip" / "=Erase" keys), the
' raster-name status RasterFileUtils.ETG_IsValidRasterName returns, the layer-list filter
' LayerFinder.ETG_GetRasterLayers knows, format labels, log lines and messages.
Public Module frmETG_ClipEraseRaster_Strings

    Public ReadOnly pStrings As New ClipEraseRasterStrings

End Module

Public Class ClipEraseRasterStrings

    Private ReadOnly m_texts As New Dictionary(Of String, String) From {
        {"str_ClipText", "Clip"},
        {"str_EraseText", "Erase"},
        {"str_BS29", gETAllLayerType},
        {"str_ImgName", "IMAGINE Image"},
        {"str_GridNameGrid", "ESRI Grid"},
        {"str_TifName", "TIFF"},
        {"str_BS11", "Process started."},
        {"str_BS30", "The raster was created successfully."},
        {"str_Msg1", "Process completed successfully."},
        {"msg_TIN_GE_7", "The raster could not be created."},
        {"str_ErrorFC", "Process failed."},
        {"str_WantToStop", "Are you sure you want to cancel?"},
        {"str_Stop", "Warning"}}

    ''' <summary>The text under a key; str_NoError is the success status of the raster-name check.</summary>
    Public Function GetString(ByVal key As String) As String
        If key = "str_NoError" Then Return App.StringTable.sw(30084)
        Return m_texts(key)
    End Function

End Class
