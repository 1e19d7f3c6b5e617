' Named values frmETG_ContoursToRaster.vb reads and no file held, written from that file's uses:
' labels and messages, the layer type LayerFinder.ET_GetProjectedFL knows, the shape type name
' SpatialFunctions.ET_GetShapeType gives, the raster formats and the name check's success text.
Public Module frmETG_ContoursToRaster_Names

    ' layer type, read in frmETG_ContoursToRaster.vb:36 (contour lines)
    Public ReadOnly ET_Qry As String = LayerFinderConstants.gETBreakLineLayerType_CNA
    ' msg, read in frmETG_ContoursToRaster.vb:38
    Public Const ET_Msg01 As String = "Some contour layers are not in a projected coordinate system and are not listed."
    ' msg, read in frmETG_ContoursToRaster.vb:41
    Public Const ET_Msg15 As String = "There are no polyline layers in the map."
    ' title, read in frmETG_ContoursToRaster.vb:41
    Public Const Title As String = "Contours to Raster"
    ' formats, read in frmETG_ContoursToRaster.vb:60-62 and 241 (ET_TIF is also the ET_tif of line
    ' 240: Visual Basic names are case-insensitive, so the two are one value)
    Public ReadOnly Property ET_GM As String
        Get
            Return App.StringTable.sw(85894)
        End Get
    End Property
    Public ReadOnly Property ET_JPG As String
        Get
            Return App.StringTable.sw(30896)
        End Get
    End Property
    Public ReadOnly Property ET_TIF As String
        Get
            Return App.StringTable.sw(85885)
        End Get
    End Property
    ' help, read in frmETG_ContoursToRaster.vb:68
    Public Const ET_Msg26 As String = "Choose the format and the name of the output raster."
    ' case, read in frmETG_ContoursToRaster.vb:103 and 234: the name check's success text
    Public ReadOnly Property ET_Msg30 As String
        Get
            Return LocalData.STE_RasterOK
        End Get
    End Property
    ' log, read in frmETG_ContoursToRaster.vb:109, 127, 135
    Public Const ET_Msg41 As String = "Start"
    Public Const ET_Msg42 As String = "Finish"
    Public Const ET_Msg43 As String = "Failed"
    ' log, read in frmETG_ContoursToRaster.vb:128
    Public Const ET_Line01 As String = "----------------------------------------"
    ' msg, read in frmETG_ContoursToRaster.vb:126, 133
    Public Const ET_Msg19 As String = "A new raster was created from the contours."
    Public Const ET_Msg47 As String = "The raster could not be created."
    ' msg, read in frmETG_ContoursToRaster.vb:156
    Public Const ET_Msg03 As String = "Do you want to quit?"
    ' msg, read in frmETG_ContoursToRaster.vb:230
    Public Const ET_Msg23 As String = "Choose a contour layer first."
    ' title, read in frmETG_ContoursToRaster.vb:233
    Public Const ET_DefaultRasterName As String = "Output raster"
    ' shape type, read in frmETG_ContoursToRaster.vb:294, as SpatialFunctions.ET_GetShapeType names it
    Public Const ET_Polygon As String = "polygon"
    ' choice, read in frmETG_ContoursToRaster.vb:294: no such field, so the engine takes the lines' Z
    Public Const ET_Length3D As String = "Z of the line"

End Module
