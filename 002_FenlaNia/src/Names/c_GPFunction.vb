' The constant set c_GPFunction, written from its callers (read in ETS_GPViewshed.vb).
Public Module c_GPFunction

    ' msg, read in ETS_GPViewshed.vb:92
    Public Const Browse_Button As String = "{C8C4F1E6-0000-4000-8000-000000000001}"
    ' msg, read in ETS_GPViewshed.vb:531
    Public ReadOnly Property IntDataType As String
        Get
            Return App.StringTable.GetString(30923)
        End Get
    End Property
    ' label, read in ETS_GPViewshed.vb:31
    Public Const Toolbox_ImageAnalyst As String = "FenlaNia Raster Tools"
    ' toolname, read in ETS_GPViewshed.vb:63
    Public Const Viewshed_Analyst As String = "Viewshed"

End Module
