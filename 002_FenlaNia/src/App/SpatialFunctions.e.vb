' The numeric key filter the wizard dialogs' text boxes share (KeyPress: True drops the key),
' written once from its callers; they called it under several names.
Namespace Global.App
Partial Module SpatialFunctions

    ''' <summary>True (drop the key) unless it keeps the box's text a number or is a control key;
    ''' bIntegerOnly refuses the decimal separator.</summary>
    Public Function ET_Validate_Key_TextBox(ByVal tBox As System.Windows.Forms.TextBox, ByVal ch As Char, ByVal bIntegerOnly As Boolean) As Boolean
        If bIntegerOnly Then Return ET_CheckInteger(tBox, ch)
        Return ET_CheckReal(tBox, ch)
    End Function

End Module
End Namespace
