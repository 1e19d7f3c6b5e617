Namespace Global.App
' The key filter of the dialogs' number boxes (no file held it), written from its callers: it is
' called from a text box's KeyPress with the key and whether a minus sign may be typed, and its
' answer goes to e.Handled (True = the key is refused). Numbers are checked by ET_CheckReal.
Partial Module SpatialFunctions

    ''' <summary>True (refuse) for a key that would not keep the box a number (ET_CheckReal); a minus
    ''' sign passes only at the start and only when bAllowNegative.</summary>
    Public Function FilterNumericKey(ByVal tBox As System.Windows.Forms.TextBox, ByVal ch As Char, ByVal bAllowNegative As Boolean) As Boolean
        If ch = "-"c Then Return Not bAllowNegative OrElse tBox.SelectionStart <> 0 OrElse tBox.Text.Contains("-")
        Return ET_CheckReal(tBox, ch)
    End Function

End Module
End Namespace
