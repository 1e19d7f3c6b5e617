' ETtranslater, read in ET_GPReleaseLicense.vb: gives a plain English message text in the user's
' language. The program carries no translations of these plain texts, so the text is given as
' written.
Public Module ETtranslater
    Public Function ET_Translater(ByVal sText As String) As String
        Return sText
    End Function
End Module
