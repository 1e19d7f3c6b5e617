' SpatialFunctions, key filter of a box that only a file dialog fills (frmETG_Smooth's result name).

Namespace Global.App
Partial Module SpatialFunctions

    ''' <summary>Key filter that lets no typed key through (True marks it handled); control keys pass.</summary>
    Public Function KeyCancel(ByVal tBox As System.Windows.Forms.TextBox, ByVal ch As Char, ByVal bPositiveOnly As Boolean) As Boolean
        Return Not Char.IsControl(ch)
    End Function

End Module
End Namespace
