' Named values frmETG_RasterVolumePg.vb reads and no file held, written from that file's uses.
Public Module frmETG_RasterVolumePg_Names

    ' help topic, read in frmETG_RasterVolumePg.vb:89 and :93
    Public Const KeyFrameWork As String = "CutFillRaster.htm"
    ' message caption, read in frmETG_RasterVolumePg.vb:269
    Public Const ERR_HEADER As String = "Error"

End Module
