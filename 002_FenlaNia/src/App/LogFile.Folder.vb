Imports System.IO

Namespace Global.App
Partial Module LogFile

    ''' <summary>The application folder (where FenlaNia.dll lies), ending in a separator.</summary>
    Function ETS_AppFolder() As String
        Return Path.GetDirectoryName(GetType(LogFile).Assembly.Location) & Path.DirectorySeparatorChar
    End Function

End Module
End Namespace
