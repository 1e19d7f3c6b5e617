' Named values ETS_GPEsriTINToRaster.vb reads and no file held, written from that file's uses: parameter
' names and labels, field names, markers and messages. Tool names equal the factory's names; the
' raster-name statuses equal what RasterFileUtils.ETG_IsValidRasterName returns.
Public Module ETS_GPEsriTINToRaster_Names

    ' msg, read in ETS_GPEsriTINToRaster.vb:389
    Public Const cEnd As String = "End"
    ' msg, read in ETS_GPEsriTINToRaster.vb:389
    Public Const cEndMark As String = General.LogSeparator
    ' msg, read in ETS_GPEsriTINToRaster.vb:388
    Public Const cFailed As String = "Failed"
    ' msg, read in ETS_GPEsriTINToRaster.vb:383
    Public Const cProcess As String = "Process"
    ' msg, read in ETS_GPEsriTINToRaster.vb:409
    Public Const cSucceed As String = "Succeed"
    ' case, read in ETS_GPEsriTINToRaster.vb:247
    Public ReadOnly Property rsInvalidRasterName As String
        Get
            Return LocalData.STE_TempDatasetExists
        End Get
    End Property
    ' case, read in ETS_GPEsriTINToRaster.vb:246
    Public ReadOnly Property rsValidRasterName As String
        Get
            Return LocalData.STE_RasterOK
        End Get
    End Property

End Module
