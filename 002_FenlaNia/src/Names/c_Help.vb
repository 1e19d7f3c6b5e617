' The constant set c_Help, written from its callers (read in ETS_GPViewshed.vb).
Public Module c_Help

    ' meta, read in ETS_GPViewshed.vb:56
    Public Const GUIDE_MAKE_VIEWSHED_ANALYST_ASSETS_FROM_RASTER As String = "Viewshed.xml"

End Module
