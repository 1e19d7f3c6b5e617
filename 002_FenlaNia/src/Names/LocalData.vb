' The constant set LocalData, written from its callers (read in ETS_GPEUCDistance.vb).
Public Module LocalData

    ' version, read in ETS_GPEUCDistance.vb:406
    Public Const STE_ArcMapVersion_10 As String = "10"
    ' msg, read in ETS_GPEUCDistance.vb:398
    Public Const STE_GDB_Function_Failed As String = "Gdb function failed: "
    ' msg, read in ETS_GPEUCDistance.vb:422
    Public Const STE_GDB_Function_OK As String = "Gdb function ok"
    ' marker, read in ETS_GPEUCDistance.vb:209
    Public Const STE_InMemPrefix As String = "in_memory\"
    ' msg, read in ETS_GPEUCDistance.vb:356
    Public Const STE_OpenExistingRasterFailed As String = "Open existing raster failed: "
    ' case, read in ETS_GPEUCDistance.vb:245
    Public ReadOnly Property STE_RasterOK As String
        Get
            Return App.StringTable.sw(30084)
        End Get
    End Property
    ' case, read in ETS_GPEUCDistance.vb:247
    Public ReadOnly Property STE_TempDatasetExists As String
        Get
            Return App.StringTable.sw(30089)
        End Get
    End Property

End Module
