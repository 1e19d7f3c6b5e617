' The constant set g_ET.ETs, written from its callers (read in ETS_GPAspectFromPolygonZTIN.vb).
Namespace g_ET
Public Module ETs

    ' marker, read in ETS_GPAspectFromPolygonZTIN.vb:181
    Public Const ETS As String = "'"

End Module
End Namespace
