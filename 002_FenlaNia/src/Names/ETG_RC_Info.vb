' The constant set ETG_RC_Info, written from its callers (read in ETS_GPCostAllocationSource.vb).
Public Module ETG_RC_Info

    ' case, read in ETS_GPCostAllocationSource.vb:343
    Public ReadOnly Property ETG_ISOK As String
        Get
            Return LocalData.STE_RasterOK
        End Get
    End Property
    ' case, read in ETS_GPCostAllocationSource.vb:346
    Public ReadOnly Property ETG_SAMENAME As String
        Get
            Return LocalData.STE_TempDatasetExists
        End Get
    End Property
    ' msg, read in ETS_GPCostAllocationSource.vb:347
    Public Const ETG_SAME_IMG As String = "Same img"

End Module
