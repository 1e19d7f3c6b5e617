' The constant set ETS_Const, written from its callers (read in ETS_GPClipRasterWithPolygons.vb).
Public Module ETS_Const

    ' case, read in ETS_GPClipRasterWithPolygons.vb:272
    Public ReadOnly Property cDatObj_Inv As String
        Get
            Return LocalData.STE_TempDatasetExists
        End Get
    End Property
    ' case, read in ETS_GPClipRasterWithPolygons.vb:271
    Public ReadOnly Property cDatObj_Ok As String
        Get
            Return LocalData.STE_RasterOK
        End Get
    End Property
    ' marker, read in ETS_GPClipRasterWithPolygons.vb:210
    Public Const cInOutMemory As String = "in_memory"

End Module
