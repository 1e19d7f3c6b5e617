Imports System.Reflection
Imports System.Runtime.InteropServices

''' <summary>
''' Plays ArcMap's part: creates a class of FenlaNia by its ProgId or full name, as ArcMap does.
''' Usage: FenlaNiaHost [--layer PATH]... CLASS [ARG]...
''' </summary>
Module Program

    Function Main(ByVal args() As String) As Integer
        Dim layers As New List(Of String)
        Dim i As Integer = 0
        While i < args.Length - 1 AndAlso args(i) = "--layer"
            layers.Add(args(i + 1))
            i += 2
        End While
        If i >= args.Length Then
            Console.Error.WriteLine("usage: FenlaNiaHost [--layer PATH]... CLASS [ARG]...")
            Return 2
        End If
        Dim className As String = args(i)
        Dim classType As Type = FindClass(className)
        If classType Is Nothing Then
            Console.Error.WriteLine("no class " & className)
            Return 1
        End If
        Dim instance As Object = Activator.CreateInstance(classType)
        Console.WriteLine("created " & classType.FullName)
        Return 0
    End Function

    ''' <summary>The class of FenlaNia whose ProgId attribute or full name is the given name.</summary>
    Function FindClass(ByVal name As String) As Type
        For Each t As Type In Assembly.Load("FenlaNia").GetTypes()
            Dim progId As ProgIdAttribute = t.GetCustomAttribute(Of ProgIdAttribute)()
            If (progId IsNot Nothing AndAlso progId.Value = name) OrElse t.FullName = name Then Return t
        Next
        Return Nothing
    End Function

End Module
