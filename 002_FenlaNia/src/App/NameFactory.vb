Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing

Namespace Global.App

    ''' <summary>
    ''' The names of the GP tools, by the index the factory gives each tool (0 to 68, the order of
    ''' ETS_GPFactory.GetFunctionNames). Every tool's FullName and the factory's name list come
    ''' from bd.
    ''' </summary>
    Public Module NameFactory

        Private ReadOnly ToolNames() As String = {"BuildTIN","EsriTINToPolygonZ","AnalyzeTIN","ContoursFromPolygonZTIN","ContoursFromEsriTIN","CleanBoundaries","SmoothRaster","ChangeRasterType","ClipRasterWithPolygons","EraseRasterWithPolygons","ConstantRaster","RandomRaster","ClipRasterWithEnvelope","ContourToRaster","IDW","EdgesEsriTIN","PeaksAndSinksEsriTIN","NodesEsriTIN","EdgesPolygonZTIN","PeaksAndSinksPolygonZTIN","NodesPolygonZTIN","EsriTINToRaster","MultipatchToPolygon","Polygon3dCharsEsriTIN","Polygon3dCharsPolygonZTIN","PolygonToMultipatchEsriTIN","PolygonToMultipatchPolygonZTIN","FeaturesTo3DEsriTIN","FeaturesTo3DPolygonZTIN","FeaturesTo3DRaster","FeaturesToRaster","PolylineZChars","CleanContourGaps","SplitPolylineBySlope","CleanPolylineZSpikes","OffsetZs","MultiplyZs","AspectFromEsriTIN","AspectFromPolygonZTIN","SlopeFromEsriTIN","SlopeFromPolygonZTIN","VolumeOfEsriTIN","VolumeOfPolygonZTIN","VolumeOfPolygonsEsriTIN","VolumeOfPolygonsPolygonZTIN","CutFillEsriTIN","CutFillPolygonZTIN","VisibilityEsriTIN","VisibilityPolygonZTIN","RasterSlope","RasterAspect","RasterHillshade","ContoursFromRaster","RasterVolume","RasterCutFill","Viewshed","EUCDistance","EUCDirection","Voronoi","CostDistanceSource","CostAllocationSource","WeightedVoronoi","CostAllocationRaster","CostDistanceRaster","ZonalStatistics","Density","RasterCalculator","ReplaceNoData","ReleaseLicense"}

        ''' <summary>The function name of tool number index, in the FenlaNia category.</summary>
        Public Function bd(ByVal index As Integer) As IName
            Dim fn As New GPFunctionName
            fn.Name = ToolNames(index)
            fn.DisplayName = ToolNames(index)
            fn.Category = "FenlaNia"
            fn.Description = ToolNames(index)
            Return fn
        End Function

    End Module

End Namespace
