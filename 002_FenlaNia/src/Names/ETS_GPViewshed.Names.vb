' Named values ETS_GPViewshed.vb reads and no file held, written from that file's uses: parameter
' names and labels, field names, markers and messages. Tool names equal the factory's names; the
' raster-name statuses equal what RasterFileUtils.ETG_IsValidRasterName returns.
Public Module ETS_GPViewshed_Names

    ' case, read in ETS_GPViewshed.vb:320
    Public ReadOnly Property ERR_RASTER_EXISTS As String
        Get
            Return LocalData.STE_TempDatasetExists
        End Get
    End Property
    ' case, read in ETS_GPViewshed.vb:316
    Public ReadOnly Property ET_OK As String
        Get
            Return LocalData.STE_RasterOK
        End Get
    End Property
    ' help, read in ETS_GPViewshed.vb:50
    Public Const FILE_GUIDE_IMAGE_ANALYST As String = "\Help\Viewshed.htm"
    ' msg, read in ETS_GPViewshed.vb:351
    Public Const TERMINATE_PERIOD As String = " terminate period"

End Module
