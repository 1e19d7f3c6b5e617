' StringTable, one more of its accessor names: ReadINIString (frmCleanContoursWizard reads its
' texts through it, under the name ET_Language, a project-wide alias of StringTable).

Namespace Global.App

    Partial Public Class StringTable

        ''' <summary>The marker of one id, as every accessor gives it.</summary>
        Public Shared Function ReadINIString(ByVal id As Integer) As String
            Return sw(id)
        End Function

    End Class

End Namespace
