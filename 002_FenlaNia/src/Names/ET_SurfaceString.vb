' The constant set ET_SurfaceString, written from its callers (read in ETS_GPSmoothRaster.vb).
Public Module ET_SurfaceString

    ' msg, read in ETS_GPSmoothRaster.vb:421
    Public Const com21 As String = "Com21"
    ' case, read in ETS_GPSmoothRaster.vb:266
    Public ReadOnly Property com23 As String
        Get
            Return LocalData.STE_RasterOK
        End Get
    End Property
    ' case, read in ETS_GPSmoothRaster.vb:268
    Public ReadOnly Property com25 As String
        Get
            Return LocalData.STE_TempDatasetExists
        End Get
    End Property
    ' version, read in ETS_GPSmoothRaster.vb:430
    Public Const com27 As String = "10"
    ' msg, read in ETS_GPSmoothRaster.vb:296
    Public Const com28 As String = " com28"
    ' marker, read in ETS_GPSmoothRaster.vb:208
    Public Const com31 As String = "\"
    ' label, read in ETS_GPSmoothRaster.vb:41
    Public Const serg42 As String = "Serg42"
    ' help, read in ETS_GPSmoothRaster.vb:62
    Public Const serg43 As String = "\Help\SmoothRaster.htm"
    ' meta, read in ETS_GPSmoothRaster.vb:68
    Public Const serg44 As String = "SmoothRaster.xml"
    ' toolname, read in ETS_GPSmoothRaster.vb:74
    Public Const serg45 As String = "SmoothRaster"
    ' label, read in ETS_GPSmoothRaster.vb:120
    Public Const serg48 As String = "Serg48"
    ' param, read in ETS_GPSmoothRaster.vb:122
    Public Const serg49 As String = "serg49"
    ' label, read in ETS_GPSmoothRaster.vb:131
    Public Const serg50 As String = "Serg50"
    ' param, read in ETS_GPSmoothRaster.vb:133
    Public Const serg51 As String = "serg51"
    ' label, read in ETS_GPSmoothRaster.vb:142
    Public Const serg52 As String = "Serg52"
    ' code, read in ETS_GPSmoothRaster.vb:150
    Public Const serg53 As String = "Serg53"
    ' code, read in ETS_GPSmoothRaster.vb:151
    Public Const serg54 As String = "Serg54"
    ' dtype, read in ETS_GPSmoothRaster.vb:215
    Public ReadOnly Property serg55 As String
        Get
            Return ESRI_RasterLayerName
        End Get
    End Property
    ' dtype, read in ETS_GPSmoothRaster.vb:219
    Public ReadOnly Property serg56 As String
        Get
            Return ESRI_RasterDatasetName
        End Get
    End Property
    ' msg, read in ETS_GPSmoothRaster.vb:235
    Public Const serg57 As String = " serg57"
    ' msg, read in ETS_GPSmoothRaster.vb:269
    Public Const serg58 As String = "Serg58"
    ' msg, read in ETS_GPSmoothRaster.vb:271
    Public Const serg59 As String = " serg59 "
    ' msg, read in ETS_GPSmoothRaster.vb:296
    Public Const serg60 As String = "Serg60: "
    ' msg, read in ETS_GPSmoothRaster.vb:330
    Public Const serg61 As String = " serg61"
    ' msg, read in ETS_GPSmoothRaster.vb:360
    Public Const serg62 As String = "Serg62: "
    ' msg, read in ETS_GPSmoothRaster.vb:394
    Public Const serg63 As String = "Serg63"
    ' msg, read in ETS_GPSmoothRaster.vb:399
    Public Const serg64 As String = "Serg64"
    ' msg, read in ETS_GPSmoothRaster.vb:414
    Public Const serg65 As String = "Serg65: "
    ' msg, read in ETS_GPSmoothRaster.vb:416
    Public Const serg66 As String = "Serg66"
    ' msg, read in ETS_GPSmoothRaster.vb:422
    Public Const serg67 As String = "Serg67"
    ' msg, read in ETS_GPSmoothRaster.vb:448
    Public Const serg68 As String = "Serg68"
    ' msg, read in ETS_GPSmoothRaster.vb:462
    Public Const serg69 As String = " serg69 "

End Module
