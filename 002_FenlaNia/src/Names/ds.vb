' The string holder ds, written from its callers (frmETG_RasterCalc.vb and its designer): the
' separators the calculator's keypad shows, the codes ExpressionEvaluator.ETUW_CheckRasterFunctionExpression
' returns for an empty and a rejected expression, and the raster format the calculator writes (as
' RasterFileUtils names it).
Public Module ds

    Public Const sETDefaultDecimalSeperator As String = "."
    Public Const sSemicolon As String = ";"
    Public Const sEmpty As String = ""
    Public Const sCancel As String = "Cancel"
    Public ReadOnly Property sRaster As String
        Get
            Return App.StringTable.sw(30896)
        End Get
    End Property

End Module
