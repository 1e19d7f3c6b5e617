Namespace Global.App

    ''' <summary>
    ''' The code's own texts are hidden as numbered ids into a table that is not in the sources.
    ''' No text is decoded here: every accessor gives, for an id, one marker made from the id alone,
    ''' so two places that name one id agree.
    ''' </summary>
    Public NotInheritable Class StringTable

        Private Sub New()
        End Sub

        ''' <summary>The marker of one id, the same whatever the accessor.</summary>
        Public Shared Function sw(ByVal id As Integer) As String
            Return "[" & id.ToString() & "]"
        End Function

        Public Shared Function GetString(ByVal id As Integer) As String
            Return sw(id)
        End Function

        Public Shared Function GetStringSYS(ByVal id As Integer) As String
            Return sw(id)
        End Function

        Public Shared Function GetStr(ByVal id As Integer) As String
            Return sw(id)
        End Function

        Public Shared Function g_sLanguage(ByVal id As Integer) As String
            Return sw(id)
        End Function

        Public Shared Function ETS_GetLocString(ByVal id As Integer) As String
            Return sw(id)
        End Function

        Public Shared Function sSupport(ByVal id As Integer) As String
            Return sw(id)
        End Function

        Public Shared Function LOADSTRING(ByVal id As Integer) As String
            Return sw(id)
        End Function

        Public Shared Function readString(ByVal id As Integer) As String
            Return sw(id)
        End Function

        Public Shared Function ETSTextRes(ByVal id As Integer) As String
            Return sw(id)
        End Function

        Public Shared Function GetLocalizedString(ByVal id As Integer) As String
            Return sw(id)
        End Function

        Public Shared Function ET_StrRes(ByVal id As Integer) As String
            Return sw(id)
        End Function

        Public Shared Function GetPhrase(ByVal id As Integer) As String
            Return sw(id)
        End Function

        Public Shared Function GetTranslation(ByVal id As Integer) As String
            Return sw(id)
        End Function

        Public Shared Function ET_messages(ByVal id As Integer) As String
            Return sw(id)
        End Function

    End Class

End Namespace
