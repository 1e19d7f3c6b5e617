' Named values frmETG_IDW.vb reads and no file held, written from that file's uses. The layer type
' is one LayerFinder.ET_GetProjectedFL knows; texts the code compares with a producer's value are
' that value.
Public Module frmETG_IDW_Names

    ' layer type, read in frmETG_IDW.vb:24 (points or polylines with heights)
    Public ReadOnly FsrInputNbr As String = LayerFinderConstants.gETSpotPolyLayerType_CNA
    ' extension, read in frmETG_IDW.vb:278: the extension ETG_ChangeRasterFormat gives the image format
    Public ReadOnly Property cFileRasterFolder As String
        Get
            Return App.StringTable.sw(69698)
        End Get
    End Property
    ' shape type names as SpatialFunctions.ET_GetShapeType gives them, in its order (read in frmETG_IDW.vb:355)
    Public ReadOnly ET_ShapeTypes() As String = {"multipoint", "point", "polygon", "line"}

    ''' <summary>The dialog's texts by key (read throughout frmETG_IDW.vb): the name check's success
    ''' text and the raster formats are the values RasterFileUtils produces and compares; any other
    ''' key is a plain label made from the key.</summary>
    Public Function ET_GetLanguageString(ByVal key As String) As String
        Select Case key
            Case "Val_OutputGoodToGo" : Return LocalData.STE_RasterOK
            Case "Raster" : Return App.StringTable.sw(30896)
            Case "IMG" : Return App.StringTable.sw(85885)
            Case Else : Return key.Replace("_", " ")
        End Select
    End Function

End Module
