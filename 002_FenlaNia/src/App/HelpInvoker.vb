Imports FenlaNia

Namespace Global.App

    ''' <summary>
    ''' Opens a topic of the program's compiled help (FenlaNia.chm in the application folder) through
    ''' the HTML Help control (WindowInterop.HtmlHelp). That control exists only on Windows: elsewhere
    ''' the call fails and the failure is written to the log.
    ''' </summary>
    Public NotInheritable Class HelpInvoker

        Private Sub New()
        End Sub

        ''' <summary>The help file opened.</summary>
        Public Shared ReadOnly Property HelpFile() As String
            Get
                Return My.Application.Info.DirectoryPath & "\FenlaNia.chm"
            End Get
        End Property

        ''' <summary>Shows topic (a page of the help file) in a help window owned by hWnd.</summary>
        Public Shared Function ET_ShowHelp(ByVal hWnd As Integer, ByVal topic As String) As Boolean
            Try
                WindowInterop.HtmlHelp(hWnd, HelpFile & "::/" & topic, WindowInterop.HH_DISPLAY_TOPIC, Nothing)
                Return True
            Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
                LogFile.ET_WriteLogEntry("The HTML Help control is not available: " & ex.Message, "ET_ShowHelp " & topic, True)
                Return False
            End Try
        End Function

    End Class

End Namespace
