' The host example's GP part: opening a layer from a path, and running the GP factory.

Module GPHost

    ''' <summary>A shapefile gives a feature layer, an ASCII grid a raster layer, a TIN folder a TIN layer.</summary>
    Function OpenLayer(ByVal path As String) As ESRI.ArcGIS.Carto.ILayer
        Return ESRI.ArcGIS.Geodatabase.StandInData.OpenLayer(path)
    End Function

    Function RunFactory(ByVal args() As String) As Integer
        Console.WriteLine("the GP factory is not in the build yet")
        Return 1
    End Function

End Module
