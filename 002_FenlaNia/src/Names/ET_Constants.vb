' The constant set ET_Constants, written from its callers (read in ETS_GPEUCDirection.vb, frmETS_OpenProject.vb).
Public Module ET_Constants

    ' msg, read in frmETS_OpenProject.vb:176
    Public Const errorCatalogLoading As String = " error catalog loading"
    ' case, read in ETS_GPEUCDirection.vb:203
    Public ReadOnly Property pETEmpty As String
        Get
            Return LocalData.STE_TempDatasetExists
        End Get
    End Property
    ' help, read in ETS_GPEUCDirection.vb:33
    Public Const pETHlpSubDir As String = "\Help\"
    ' case, read in ETS_GPEUCDirection.vb:202
    Public ReadOnly Property pETSuccess As String
        Get
            Return LocalData.STE_RasterOK
        End Get
    End Property

End Module
