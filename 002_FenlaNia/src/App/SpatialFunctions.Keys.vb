Namespace Global.App
' The key filter of the dialogs' number boxes (no file held it), written from its callers: it is
' called from a text box's KeyPress with the key and whether a minus sign may be typed, and its
' answer goes to e.Handled (True = the key is refused).
Partial Module SpatialFunctions

    ''' <summary>True (refuse) for a key that would not keep the box a number: digits and control
    ''' keys pass, the current culture's decimal sign once, a minus sign only at the start and only
    ''' when bAllowNegative.</summary>
    Public Function FilterNumericKey(ByVal tBox As System.Windows.Forms.TextBox, ByVal ch As Char, ByVal bAllowNegative As Boolean) As Boolean
        If Char.IsControl(ch) OrElse Char.IsDigit(ch) Then Return False
        Dim sDec As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        If ch.ToString() = sDec Then Return tBox.Text.Contains(sDec)
        If ch = "-"c Then Return Not bAllowNegative OrElse tBox.SelectionStart <> 0 OrElse tBox.Text.Contains("-")
        Return True
    End Function

End Module
End Namespace
