' SpatialFunctions, key filter part: the check the dialogs' number boxes run on each key press.

Namespace Global.App
Partial Module SpatialFunctions

    ''' <summary>
    ''' Key filter of a box holding a real number: True rejects the key (as a KeyPress Handled
    ''' flag). Digits and the decimal separator pass while the text stays a number, control keys
    ''' pass, and a minus sign passes at the start of the text unless bPositiveOnly.
    ''' </summary>
    Public Function ET_CheckDouble(ByVal tBox As System.Windows.Forms.TextBox, ByVal ch As Char, ByVal bPositiveOnly As Boolean) As Boolean
        Dim sDecSep As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        If Char.IsControl(ch) Then Return False
        Dim sNew As String = tBox.Text.Remove(tBox.SelectionStart, tBox.SelectionLength).Insert(tBox.SelectionStart, ch)
        If ch = "-"c Then Return bPositiveOnly OrElse tBox.SelectionStart <> 0 OrElse sNew.IndexOf("-"c, 1) >= 0
        If Char.IsDigit(ch) OrElse sDecSep.Contains(ch) Then
            Dim sTest As String = sNew
            If sTest.StartsWith("-") Then sTest = sTest.Substring(1)
            If sTest.EndsWith(sDecSep) Then sTest &= "0"
            Return Not (sTest = "" OrElse IsNumeric(sTest))
        End If
        Return True
    End Function

End Module
End Namespace
