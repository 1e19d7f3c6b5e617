' PENDING (cmds helper): the GP helper's part of the host example, written minimal so the host
' builds: opening a layer from a path and running the GP factory. The lead replaces this file with
' the GP helper's GPHost.

Module GPHost

    ''' <summary>A plain layer named after the file (the data is not read here).</summary>
    Function OpenLayer(ByVal path As String) As ESRI.ArcGIS.Carto.ILayer
        Dim layer As New ESRI.ArcGIS.Carto.PlainLayer()
        layer.Name = IO.Path.GetFileNameWithoutExtension(path.TrimEnd("/"c, "\"c))
        Return layer
    End Function

    Function RunFactory(ByVal args() As String) As Integer
        Console.WriteLine("the GP factory is not in the build yet")
        Return 1
    End Function

End Module
