' The constant set eLinearUnitCode, written from its callers (read in ETS_GPContoursFromPolygonZTIN.vb).
Public Module eLinearUnitCode

    ' msg, read in ETS_GPContoursFromPolygonZTIN.vb:426
    Public Const CELLSIZE_AS_IS As Integer = 0

End Module
