' SpatialFunctions, key filters of the result-name boxes of frmETG_Smooth and frmETG_ChangeRasterType.

Namespace Global.App
Partial Module SpatialFunctions

    ''' <summary>Key filter that lets no typed key through (True marks it handled); control keys pass.</summary>
    Public Function KeyCancel(ByVal tBox As System.Windows.Forms.TextBox, ByVal ch As Char, ByVal bPositiveOnly As Boolean) As Boolean
        Return Not Char.IsControl(ch)
    End Function

    ''' <summary>Key filter of a file-name box: True rejects a character no file name may hold; control keys pass.</summary>
    Public Function ValidateNameFileKeyPress(ByVal tBox As System.Windows.Forms.TextBox, ByVal ch As Char, ByVal bPositiveOnly As Boolean) As Boolean
        If Char.IsControl(ch) Then Return False
        Return System.IO.Path.GetInvalidFileNameChars().Contains(ch)
    End Function

End Module
End Namespace
