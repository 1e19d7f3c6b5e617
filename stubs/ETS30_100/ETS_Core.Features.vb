' Replacement for the missing core engine assembly ETS30_100: the engine methods of job group Features (JOBS.md),
' declared with the signatures their GP callers imply. Not written yet: each returns Nothing and
' says so in its ByRef message.

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Partial Public Interface _ETS_Core
    Function IDW(ByVal pInputFeatureClass As IFeatureClass, ByVal sLongDatasetName As String, ByVal sFilename As String, ByVal sOutput As String, ByVal sCellSize As String, ByVal dCellsize As Double, ByVal dRadius As Double, ByVal iPoints As Short, ByVal dPower As Double, ByRef sErrMsg As String) As IRaster
    Function FeaturesToRaster(ByVal pFeatureClass As IFeatureClass, ByVal strdatadesc As String, ByVal strargdir As String, ByVal strrasterdesc As String, ByVal strValueField As String, ByVal dblCellSize As Double, ByVal strzValueField As String, ByVal pInputrasterdataset As IRaster, ByRef strOutput As String) As IRasterDataset2
    Function ContoursToRaster(ByVal pFeatureClass As IFeatureClass, ByVal strpath As String, ByVal strDataset As String, ByVal strname As String, ByVal strZValuesField As String, ByVal dPixelSize As Double, ByRef strOutRaster As String) As IRasterDataset2
    Function Density(ByVal inFeatureClass As IFeatureClass, ByVal outputRasterPath As String, ByVal outputRasterName_NoPath As String, ByVal outputRaster As IRaster, ByVal zField As String, ByVal pSearchRadius As Double, ByVal pAreaMult As Double, ByVal pArea_Fix As Double, ByRef ETLayerFile As String) As IRasterDataset2
    Function EUCDistance(ByVal pFeatureClass As IFeatureClass, ByVal sGDBName As String, ByVal sRasterPath As String, ByVal sRasterName As String, ByVal dCellSize As Double, ByRef sFailMessage As String) As IRasterDataset2
    Function EUCDirection(ByVal pFeatClass As IFeatureClass, ByVal sWorkspaceName As String, ByVal sRasterName As String, ByVal sRasterFormat As String, ByVal dCell_size As Double, ByRef sPath As String) As IRasterDataset2
    Function Voronoi(ByVal pFC As IFeatureClass, ByVal strVoronoiWork As String, ByVal strVoronoiNa As String, ByVal strResponse As String, ByVal strField As String, ByVal dCell As Double, ByRef strTempName As String) As IRasterDataset2
    Function CostDistanceSource(ByVal pInputFeatureClass As IFeatureClass, ByVal sLongFileName2 As String, ByVal sWorkSpace2 As String, ByVal sBandNum2 As String, ByVal sInputValueField As String, ByVal dMaxDistance As Double, ByVal dOutputCellSize As Double, ByRef sBaseName As String) As IRasterDataset2
    Function CostAllocationSource(ByVal pFeatureClass As IFeatureClass, ByVal sFolderName As String, ByVal sFileNameA As String, ByVal sDataTypeA As String, ByVal sValueField As String, ByVal sAccField As String, ByVal fixedZ As Double, ByVal noDataV As Double, ByRef sRasterFile As String) As IRasterDataset2
    Function WeightedVoronoi(ByVal inPoints As IFeatureClass, ByVal filePath As String, ByVal filename As String, ByVal extension As String, ByVal weightField As String, ByVal barrierField As String, ByVal weightPow As Double, ByVal cellSize As Double, ByRef filePrefix As String) As IRasterDataset2
    Function CostDistanceRaster(ByVal pRasterSource As IRaster, ByVal pFc As IFeatureClass, ByVal OutWorkspacePath As String, ByVal OutDatasetName As String, ByVal vErrstr As String, ByVal value As Double, ByRef sProgressText As String) As IRasterDataset2
    Function FeaturesTo3DRaster(ByVal pInputFeatures As IFeatureClass, ByVal pInputRaster As IRaster, ByVal strOutFeat As String, ByVal dDefRasterValue As Double, ByRef strOutRasterUsed As String) As IDETable
End Interface

Partial Public Class ETS_CoreClass

    ''' <summary>Called by ETS_GPIDW.vb.</summary>
    Public Function IDW(ByVal pInputFeatureClass As IFeatureClass, ByVal sLongDatasetName As String, ByVal sFilename As String, ByVal sOutput As String, ByVal sCellSize As String, ByVal dCellsize As Double, ByVal dRadius As Double, ByVal iPoints As Short, ByVal dPower As Double, ByRef sErrMsg As String) As IRaster Implements _ETS_Core.IDW
        sErrMsg = ETS_CoreClass.NotWritten("IDW")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPFeaturesToRaster.vb.</summary>
    Public Function FeaturesToRaster(ByVal pFeatureClass As IFeatureClass, ByVal strdatadesc As String, ByVal strargdir As String, ByVal strrasterdesc As String, ByVal strValueField As String, ByVal dblCellSize As Double, ByVal strzValueField As String, ByVal pInputrasterdataset As IRaster, ByRef strOutput As String) As IRasterDataset2 Implements _ETS_Core.FeaturesToRaster
        strOutput = ETS_CoreClass.NotWritten("FeaturesToRaster")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPContourToRaster.vb.</summary>
    Public Function ContoursToRaster(ByVal pFeatureClass As IFeatureClass, ByVal strpath As String, ByVal strDataset As String, ByVal strname As String, ByVal strZValuesField As String, ByVal dPixelSize As Double, ByRef strOutRaster As String) As IRasterDataset2 Implements _ETS_Core.ContoursToRaster
        strOutRaster = ETS_CoreClass.NotWritten("ContoursToRaster")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPDensity.vb.</summary>
    Public Function Density(ByVal inFeatureClass As IFeatureClass, ByVal outputRasterPath As String, ByVal outputRasterName_NoPath As String, ByVal outputRaster As IRaster, ByVal zField As String, ByVal pSearchRadius As Double, ByVal pAreaMult As Double, ByVal pArea_Fix As Double, ByRef ETLayerFile As String) As IRasterDataset2 Implements _ETS_Core.Density
        ETLayerFile = ETS_CoreClass.NotWritten("Density")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPEUCDistance.vb.</summary>
    Public Function EUCDistance(ByVal pFeatureClass As IFeatureClass, ByVal sGDBName As String, ByVal sRasterPath As String, ByVal sRasterName As String, ByVal dCellSize As Double, ByRef sFailMessage As String) As IRasterDataset2 Implements _ETS_Core.EUCDistance
        sFailMessage = ETS_CoreClass.NotWritten("EUCDistance")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPEUCDirection.vb.</summary>
    Public Function EUCDirection(ByVal pFeatClass As IFeatureClass, ByVal sWorkspaceName As String, ByVal sRasterName As String, ByVal sRasterFormat As String, ByVal dCell_size As Double, ByRef sPath As String) As IRasterDataset2 Implements _ETS_Core.EUCDirection
        sPath = ETS_CoreClass.NotWritten("EUCDirection")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPVoronoi.vb.</summary>
    Public Function Voronoi(ByVal pFC As IFeatureClass, ByVal strVoronoiWork As String, ByVal strVoronoiNa As String, ByVal strResponse As String, ByVal strField As String, ByVal dCell As Double, ByRef strTempName As String) As IRasterDataset2 Implements _ETS_Core.Voronoi
        strTempName = ETS_CoreClass.NotWritten("Voronoi")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPCostDistanceSource.vb.</summary>
    Public Function CostDistanceSource(ByVal pInputFeatureClass As IFeatureClass, ByVal sLongFileName2 As String, ByVal sWorkSpace2 As String, ByVal sBandNum2 As String, ByVal sInputValueField As String, ByVal dMaxDistance As Double, ByVal dOutputCellSize As Double, ByRef sBaseName As String) As IRasterDataset2 Implements _ETS_Core.CostDistanceSource
        sBaseName = ETS_CoreClass.NotWritten("CostDistanceSource")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPCostAllocationSource.vb.</summary>
    Public Function CostAllocationSource(ByVal pFeatureClass As IFeatureClass, ByVal sFolderName As String, ByVal sFileNameA As String, ByVal sDataTypeA As String, ByVal sValueField As String, ByVal sAccField As String, ByVal fixedZ As Double, ByVal noDataV As Double, ByRef sRasterFile As String) As IRasterDataset2 Implements _ETS_Core.CostAllocationSource
        sRasterFile = ETS_CoreClass.NotWritten("CostAllocationSource")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPWeightedVoronoi.vb.</summary>
    Public Function WeightedVoronoi(ByVal inPoints As IFeatureClass, ByVal filePath As String, ByVal filename As String, ByVal extension As String, ByVal weightField As String, ByVal barrierField As String, ByVal weightPow As Double, ByVal cellSize As Double, ByRef filePrefix As String) As IRasterDataset2 Implements _ETS_Core.WeightedVoronoi
        filePrefix = ETS_CoreClass.NotWritten("WeightedVoronoi")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPCostDistanceRaster.vb.</summary>
    Public Function CostDistanceRaster(ByVal pRasterSource As IRaster, ByVal pFc As IFeatureClass, ByVal OutWorkspacePath As String, ByVal OutDatasetName As String, ByVal vErrstr As String, ByVal value As Double, ByRef sProgressText As String) As IRasterDataset2 Implements _ETS_Core.CostDistanceRaster
        sProgressText = ETS_CoreClass.NotWritten("CostDistanceRaster")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPFeaturesTo3DRaster.vb.</summary>
    Public Function FeaturesTo3DRaster(ByVal pInputFeatures As IFeatureClass, ByVal pInputRaster As IRaster, ByVal strOutFeat As String, ByVal dDefRasterValue As Double, ByRef strOutRasterUsed As String) As IDETable Implements _ETS_Core.FeaturesTo3DRaster
        strOutRasterUsed = ETS_CoreClass.NotWritten("FeaturesTo3DRaster")
        Return Nothing
    End Function

End Class
