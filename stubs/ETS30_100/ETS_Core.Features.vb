' Replacement for the missing core engine assembly ETS30_100: the engine methods of group Features,
' with the signatures their GP callers and dialogs imply, computed through the kernels of
' Kernels/RasterKernelsFeatures.vb on the stand-in's data (EngineData.Features.vb). Each writes its result
' where the caller names it (folder and name; an ASCII grid or a shapefile) and returns the new
' dataset, or Nothing with the reason in its ByRef message.

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Partial Public Interface _ETS_Core
    Function IDW(ByVal pInputFeatureClass As IFeatureClass, ByVal sLongDatasetName As String, ByVal sFilename As String, ByVal sOutput As String, ByVal sCellSize As String, ByVal dCellsize As Double, ByVal dRadius As Double, ByVal iPoints As Short, ByVal dPower As Double, ByRef sErrMsg As String) As IRasterDataset2
    Function FeaturesToRaster(ByVal pFeatureClass As IFeatureClass, ByVal strdatadesc As String, ByVal strargdir As String, ByVal strrasterdesc As String, ByVal strValueField As String, ByVal dblCellSize As Double, ByVal strzValueField As String, ByVal pInputrasterdataset As IRaster, ByRef strOutput As String) As IRasterDataset2
    Function ContoursToRaster(ByVal pFeatureClass As IFeatureClass, ByVal strpath As String, ByVal strDataset As String, ByVal strname As String, ByVal strZValuesField As String, ByVal dPixelSize As Double, ByRef strOutRaster As String) As IRasterDataset2
    Function Density(ByVal inFeatureClass As IFeatureClass, ByVal outputRasterPath As String, ByVal outputRasterName_NoPath As String, ByVal outputRaster As String, ByVal zField As String, ByVal pSearchRadius As Double, ByVal pAreaMult As Double, ByVal pArea_Fix As Double, ByRef ETLayerFile As String) As IRasterDataset2
    Function EUCDistance(ByVal pFeatureClass As IFeatureClass, ByVal sGDBName As String, ByVal sRasterPath As String, ByVal sRasterName As String, ByVal dCellSize As Double, ByRef sFailMessage As String) As IRasterDataset2
    Function EUCDirection(ByVal pFeatClass As IFeatureClass, ByVal sWorkspaceName As String, ByVal sRasterName As String, ByVal sRasterFormat As String, ByVal dCell_size As Double, ByRef sPath As String) As IRasterDataset2
    Function Voronoi(ByVal pFC As IFeatureClass, ByVal strVoronoiWork As String, ByVal strVoronoiNa As String, ByVal strResponse As String, ByVal strField As String, ByVal dCell As Double, ByRef strTempName As String) As IRasterDataset2
    Function CostDistanceSource(ByVal pInputFeatureClass As IFeatureClass, ByVal sLongFileName2 As String, ByVal sWorkSpace2 As String, ByVal sBandNum2 As String, ByVal sInputValueField As String, ByVal dMaxDistance As Double, ByVal dOutputCellSize As Double, ByRef sBaseName As String) As IRasterDataset2
    Function CostAllocationSource(ByVal pFeatureClass As IFeatureClass, ByVal sFolderName As String, ByVal sFileNameA As String, ByVal sDataTypeA As String, ByVal sValueField As String, ByVal sAccField As String, ByVal fixedZ As Double, ByVal noDataV As Double, ByRef sRasterFile As String) As IRasterDataset2
    Function WeightedVoronoi(ByVal inPoints As IFeatureClass, ByVal filePath As String, ByVal filename As String, ByVal extension As String, ByVal weightField As String, ByVal barrierField As String, ByVal weightPow As Double, ByVal cellSize As Double, ByRef filePrefix As String) As IRasterDataset2
    Function CostDistanceRaster(ByVal pRasterSource As IRaster, ByVal pFc As IFeatureClass, ByVal OutWorkspacePath As String, ByVal OutDatasetName As String, ByVal vErrstr As String, ByVal value As Double, ByRef sProgressText As String) As IRasterDataset2
    Function FeaturesTo3DRaster(ByVal pInputFeatures As IFeatureClass, ByVal pInputRaster As IRaster, ByVal strOutFeat As String, ByVal dDefRasterValue As Double, ByRef strOutRasterUsed As String) As IFeatureClass
    ' the forms the dialogs call (frmETG_CostDistanceWSource, frmETG_CostDistanceWRaster)
    Function CostDistanceSource(ByVal pFeatureClass As IFeatureClass, ByVal sFolder As String, ByVal sName As String, ByVal sFormat As String, ByVal sSourceField As String, ByVal sPriorityField As String, ByVal dCellSize As Double, ByVal dMaxDistance As Double, ByRef sMessage As String) As IRasterDataset2
    Function WeightedVoronoi(ByVal inPoints As IFeatureClass, ByVal sFolder As String, ByVal sName As String, ByVal sFormat As String, ByVal weightField As String, ByVal cellSize As Double, ByVal weightPow As Double, ByRef sMessage As String) As IRasterDataset2
    Function CostDistanceRaster(ByVal pCostRaster As IRaster, ByVal pFc As IFeatureClass, ByVal sFolder As String, ByVal sName As String, ByVal sFormat As String, ByVal sSourceField As String, ByVal dMaxCost As Double, ByRef sMessage As String) As IRasterDataset2
    Function CostAllocationRaster(ByVal pCostRaster As IRaster, ByVal pFc As IFeatureClass, ByVal sFolder As String, ByVal sName As String, ByVal sFormat As String, ByVal sAllocationField As String, ByVal dMaxCost As Double, ByRef sMessage As String) As IRasterDataset2
    Function CostAllocationRaster(ByVal pCostRaster As IRaster, ByVal pFc As IFeatureClass, ByVal sFolder As String, ByVal sName As String, ByVal sFormat As String, ByVal dMaxCost As Double, ByRef sMessage As String) As IRasterDataset2
End Interface

Partial Public Class ETS_CoreClass

    '------------------------------------------------------------------ shared steps

    ''' <summary>Writes the grid at folder\name (integer raster when every value is whole) and opens
    ''' it; Nothing with the reason in msg when it cannot.</summary>
    Private Function SaveGridE(ByVal g As KGrid, ByVal folder As String, ByVal name As String, ByVal srcData As Object,
                               ByRef msg As String) As IRasterDataset2
        If g Is Nothing Then Return Nothing
        If String.IsNullOrEmpty(folder) OrElse String.IsNullOrEmpty(name) Then
            msg = "no output raster folder and name given" : Return Nothing
        End If
        Dim whole As Boolean = True
        For r As Integer = 0 To g.NRows - 1
            For c As Integer = 0 To g.NCols - 1
                If Not g.IsNoData(r, c) AndAlso g.Values(r, c) <> Math.Floor(g.Values(r, c)) Then whole = False
            Next
        Next
        Try
            Return RasterData.WriteGrid(g, folder, name, whole, EngineData.SpatialReferenceOf(srcData))
        Catch ex As Exception
            msg = "cannot write " & System.IO.Path.Combine(folder, name) & ": " & ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>Shapes of the class and the grid over them; Nothing with the reason in msg.</summary>
    Private Function ShapesAndGridE(ByVal fc As IFeatureClass, ByVal valueField As String, ByVal cellSize As Double,
                                    ByRef shapes As List(Of KShape), ByRef msg As String,
                                    Optional ByVal weightField As String = "", Optional ByVal priorityField As String = "",
                                    Optional ByVal snap As KGrid = Nothing) As KGrid
        If fc Is Nothing Then
            msg = "no input feature class" : Return Nothing
        End If
        shapes = FeatureData.ShapesOf(fc, valueField, weightField, priorityField)
        If cellSize <= 0 AndAlso shapes.Count > 0 Then
            ' no cell size given: the longer side of the features' extent in 250 cells
            Dim x0, y0, x1, y1 As Double
            RasterKernelsCore.ShapesEnvelope(shapes, x0, y0, x1, y1)
            cellSize = Math.Max(x1 - x0, y1 - y0) / 250
            If cellSize <= 0 Then cellSize = 1
        End If
        Return FeatureData.TemplateFor(shapes, cellSize, msg, snap)
    End Function

    ''' <summary>Least accumulated cost from the features over the cost raster (a grid of 1s over
    ''' the features when there is none); the distance or the allocation grid.</summary>
    Private Function CostGridE(ByVal costRaster As IRaster, ByVal fc As IFeatureClass, ByVal valueField As String, ByVal priorityField As String,
                               ByVal cellSize As Double, ByVal maxCost As Double, ByVal wantAllocation As Boolean, ByRef msg As String) As KGrid
        Dim shapes As List(Of KShape) = Nothing
        Dim cost As KGrid
        If costRaster Is Nothing Then
            cost = ShapesAndGridE(fc, valueField, cellSize, shapes, msg, "", priorityField)
            If cost Is Nothing Then Return Nothing
            cost = RasterKernelsSurface.ConstantGrid(cost, 1)
        Else
            If fc Is Nothing Then
                msg = "no source feature class" : Return Nothing
            End If
            cost = AnalysisData.GridOfRaster(costRaster)
            shapes = FeatureData.ShapesOf(fc, valueField, "", priorityField)
        End If
        Dim alloc As KGrid = Nothing
        Dim dist As KGrid = RasterKernelsFeatures.CostDistanceGrid(cost, shapes, maxCost, alloc)
        Return If(wantAllocation, alloc, dist)
    End Function

    '------------------------------------------------------------------ the methods

    ''' <summary>Inverse distance weighting of the value field (the Z of the points where the class
    ''' has no such field) with the cell size, search radius (0: all), point count (0: all) and power.</summary>
    Public Function IDW(ByVal pInputFeatureClass As IFeatureClass, ByVal sLongDatasetName As String, ByVal sFilename As String, ByVal sOutput As String, ByVal sCellSize As String, ByVal dCellsize As Double, ByVal dRadius As Double, ByVal iPoints As Short, ByVal dPower As Double, ByRef sErrMsg As String) As IRasterDataset2 Implements _ETS_Core.IDW
        Dim shapes As List(Of KShape) = Nothing
        Dim t As KGrid = ShapesAndGridE(pInputFeatureClass, sCellSize, dCellsize, shapes, sErrMsg)
        If t Is Nothing Then Return Nothing
        Return SaveGridE(RasterKernelsFeatures.IdwGrid(t, shapes, dPower, iPoints, dRadius), sLongDatasetName, sFilename, pInputFeatureClass, sErrMsg)
    End Function

    ''' <summary>The value field burnt into the cells the features cover; where features overlap the
    ''' one with the higher Z-value field wins. A snap raster sets the cell origin and clips the extent.</summary>
    Public Function FeaturesToRaster(ByVal pFeatureClass As IFeatureClass, ByVal strdatadesc As String, ByVal strargdir As String, ByVal strrasterdesc As String, ByVal strValueField As String, ByVal dblCellSize As Double, ByVal strzValueField As String, ByVal pInputrasterdataset As IRaster, ByRef strOutput As String) As IRasterDataset2 Implements _ETS_Core.FeaturesToRaster
        Dim shapes As List(Of KShape) = Nothing
        Dim snap As KGrid = If(pInputrasterdataset Is Nothing, Nothing, AnalysisData.GridOfRaster(pInputrasterdataset))
        Dim t As KGrid = ShapesAndGridE(pFeatureClass, strValueField, dblCellSize, shapes, strOutput, "", strzValueField, snap)
        If t Is Nothing Then Return Nothing
        Return SaveGridE(RasterKernelsFeatures.FeaturesToGrid(t, shapes), strdatadesc, strargdir, pFeatureClass, strOutput)
    End Function

    ''' <summary>A surface read linearly from the triangulated contour lines at their height field.</summary>
    Public Function ContoursToRaster(ByVal pFeatureClass As IFeatureClass, ByVal strpath As String, ByVal strDataset As String, ByVal strname As String, ByVal strZValuesField As String, ByVal dPixelSize As Double, ByRef strOutRaster As String) As IRasterDataset2 Implements _ETS_Core.ContoursToRaster
        Dim shapes As List(Of KShape) = Nothing
        Dim t As KGrid = ShapesAndGridE(pFeatureClass, strZValuesField, dPixelSize, shapes, strOutRaster)
        If t Is Nothing Then Return Nothing
        Return SaveGridE(RasterKernelsFeatures.TinLinearGrid(t, shapes), strpath, strDataset, pFeatureClass, strOutRaster)
    End Function

    ''' <summary>Field-weighted density of points or lines within the search radius, per output area
    ''' unit. Both callers pass the cell size, the search radius and the area factor in this order.</summary>
    Public Function Density(ByVal inFeatureClass As IFeatureClass, ByVal outputRasterPath As String, ByVal outputRasterName_NoPath As String, ByVal outputRaster As String, ByVal zField As String, ByVal pSearchRadius As Double, ByVal pAreaMult As Double, ByVal pArea_Fix As Double, ByRef ETLayerFile As String) As IRasterDataset2 Implements _ETS_Core.Density
        Dim shapes As List(Of KShape) = Nothing
        Dim t As KGrid = ShapesAndGridE(inFeatureClass, "", pSearchRadius, shapes, ETLayerFile, zField)
        If t Is Nothing Then Return Nothing
        If pAreaMult <= 0 Then
            ETLayerFile = "the search radius must be greater than 0" : Return Nothing
        End If
        Return SaveGridE(RasterKernelsFeatures.DensityGrid(t, shapes, pAreaMult, pArea_Fix), outputRasterPath, outputRasterName_NoPath, inFeatureClass, ETLayerFile)
    End Function

    ''' <summary>Straight-line distance of each cell to the nearest feature cell.</summary>
    Public Function EUCDistance(ByVal pFeatureClass As IFeatureClass, ByVal sGDBName As String, ByVal sRasterPath As String, ByVal sRasterName As String, ByVal dCellSize As Double, ByRef sFailMessage As String) As IRasterDataset2 Implements _ETS_Core.EUCDistance
        Return NearestE(pFeatureClass, sGDBName, sRasterPath, "", dCellSize, 0, sFailMessage)
    End Function

    ''' <summary>Direction from each cell to the nearest feature cell, degrees clockwise from north (0 on a feature).</summary>
    Public Function EUCDirection(ByVal pFeatClass As IFeatureClass, ByVal sWorkspaceName As String, ByVal sRasterName As String, ByVal sRasterFormat As String, ByVal dCell_size As Double, ByRef sPath As String) As IRasterDataset2 Implements _ETS_Core.EUCDirection
        Return NearestE(pFeatClass, sWorkspaceName, sRasterName, "", dCell_size, 1, sPath)
    End Function

    ''' <summary>Each cell takes the field value of its nearest feature.</summary>
    Public Function Voronoi(ByVal pFC As IFeatureClass, ByVal strVoronoiWork As String, ByVal strVoronoiNa As String, ByVal strResponse As String, ByVal strField As String, ByVal dCell As Double, ByRef strTempName As String) As IRasterDataset2 Implements _ETS_Core.Voronoi
        Return NearestE(pFC, strVoronoiWork, strVoronoiNa, strField, dCell, 2, strTempName)
    End Function

    ''' <summary>One pass of the nearest-source kernel; which = 0 distance, 1 direction, 2 allocation.</summary>
    Private Function NearestE(ByVal fc As IFeatureClass, ByVal folder As String, ByVal name As String, ByVal field As String,
                              ByVal cellSize As Double, ByVal which As Integer, ByRef msg As String) As IRasterDataset2
        Dim shapes As List(Of KShape) = Nothing
        Dim t As KGrid = ShapesAndGridE(fc, field, cellSize, shapes, msg)
        If t Is Nothing Then Return Nothing
        Dim dist As KGrid = Nothing, dir As KGrid = Nothing, alloc As KGrid = Nothing
        RasterKernelsFeatures.NearestSource(t, shapes, dist, dir, alloc)
        Return SaveGridE({dist, dir, alloc}(which), folder, name, fc, msg)
    End Function

    ''' <summary>Accumulated cost from the source features over a grid of 1s (no cost surface is
    ''' given), up to the maximum distance (0: no limit).</summary>
    Public Function CostDistanceSource(ByVal pInputFeatureClass As IFeatureClass, ByVal sLongFileName2 As String, ByVal sWorkSpace2 As String, ByVal sBandNum2 As String, ByVal sInputValueField As String, ByVal dMaxDistance As Double, ByVal dOutputCellSize As Double, ByRef sBaseName As String) As IRasterDataset2 Implements _ETS_Core.CostDistanceSource
        Return SaveGridE(CostGridE(Nothing, pInputFeatureClass, sInputValueField, "", dOutputCellSize, dMaxDistance, False, sBaseName), sLongFileName2, sWorkSpace2, pInputFeatureClass, sBaseName)
    End Function

    ''' <summary>The dialog's form: source and priority fields, cell size, maximum distance.</summary>
    Public Function CostDistanceSource(ByVal pFeatureClass As IFeatureClass, ByVal sFolder As String, ByVal sName As String, ByVal sFormat As String, ByVal sSourceField As String, ByVal sPriorityField As String, ByVal dCellSize As Double, ByVal dMaxDistance As Double, ByRef sMessage As String) As IRasterDataset2 Implements _ETS_Core.CostDistanceSource
        Return SaveGridE(CostGridE(Nothing, pFeatureClass, sSourceField, sPriorityField, dCellSize, dMaxDistance, False, sMessage), sFolder, sName, pFeatureClass, sMessage)
    End Function

    ''' <summary>Each cell gets the value field of the source it is reached from at least cost (a
    ''' grid of 1s); the accumulation field decides between overlapping sources; the third number is
    ''' the cell size, the fourth the maximum distance (0: no limit) beyond which cells are NoData.
    ''' Both callers pass them in this order.</summary>
    Public Function CostAllocationSource(ByVal pFeatureClass As IFeatureClass, ByVal sFolderName As String, ByVal sFileNameA As String, ByVal sDataTypeA As String, ByVal sValueField As String, ByVal sAccField As String, ByVal fixedZ As Double, ByVal noDataV As Double, ByRef sRasterFile As String) As IRasterDataset2 Implements _ETS_Core.CostAllocationSource
        Return SaveGridE(CostGridE(Nothing, pFeatureClass, sValueField, sAccField, fixedZ, noDataV, True, sRasterFile), sFolderName, sFileNameA, pFeatureClass, sRasterFile)
    End Function

    ''' <summary>Weighted Voronoi: each cell the value (barrier field; the OID without one) of the
    ''' point with the least distance / weight^power.</summary>
    Public Function WeightedVoronoi(ByVal inPoints As IFeatureClass, ByVal filePath As String, ByVal filename As String, ByVal extension As String, ByVal weightField As String, ByVal barrierField As String, ByVal weightPow As Double, ByVal cellSize As Double, ByRef filePrefix As String) As IRasterDataset2 Implements _ETS_Core.WeightedVoronoi
        Dim shapes As List(Of KShape) = Nothing
        If inPoints IsNot Nothing AndAlso Not String.IsNullOrEmpty(barrierField) AndAlso inPoints.FindField(barrierField) < 0 Then
            filePrefix = "no field " & barrierField : Return Nothing
        End If
        If inPoints IsNot Nothing AndAlso inPoints.FindField(weightField) < 0 Then
            filePrefix = "no weight field " & weightField : Return Nothing
        End If
        Dim t As KGrid = ShapesAndGridE(inPoints, If(String.IsNullOrEmpty(barrierField), "#", barrierField), cellSize, shapes, filePrefix, weightField)
        If t Is Nothing Then Return Nothing
        Return SaveGridE(RasterKernelsFeatures.WeightedVoronoiGrid(t, shapes, weightPow), filePath, filename, inPoints, filePrefix)
    End Function

    ''' <summary>The dialog's form: weight field, cell size, power; cells take the point's OID.</summary>
    Public Function WeightedVoronoi(ByVal inPoints As IFeatureClass, ByVal sFolder As String, ByVal sName As String, ByVal sFormat As String, ByVal weightField As String, ByVal cellSize As Double, ByVal weightPow As Double, ByRef sMessage As String) As IRasterDataset2 Implements _ETS_Core.WeightedVoronoi
        Return WeightedVoronoi(inPoints, sFolder, sName, sFormat, weightField, "", weightPow, cellSize, sMessage)
    End Function

    ''' <summary>Accumulated cost from the features over the cost raster, up to the maximum cost (0: no limit).</summary>
    Public Function CostDistanceRaster(ByVal pRasterSource As IRaster, ByVal pFc As IFeatureClass, ByVal OutWorkspacePath As String, ByVal OutDatasetName As String, ByVal vErrstr As String, ByVal value As Double, ByRef sProgressText As String) As IRasterDataset2 Implements _ETS_Core.CostDistanceRaster
        Return CostDistanceRaster(pRasterSource, pFc, OutWorkspacePath, OutDatasetName, vErrstr, "", value, sProgressText)
    End Function

    ''' <summary>The dialog's form with the source field.</summary>
    Public Function CostDistanceRaster(ByVal pCostRaster As IRaster, ByVal pFc As IFeatureClass, ByVal sFolder As String, ByVal sName As String, ByVal sFormat As String, ByVal sSourceField As String, ByVal dMaxCost As Double, ByRef sMessage As String) As IRasterDataset2 Implements _ETS_Core.CostDistanceRaster
        Return SaveGridE(CostGridE(pCostRaster, pFc, sSourceField, "", 0, dMaxCost, False, sMessage), sFolder, sName, If(pCostRaster, CObj(pFc)), sMessage)
    End Function

    ''' <summary>Each cell of the cost raster gets the allocation field of the feature it is reached
    ''' from at least cost (the OID without a field), up to the maximum cost (0: no limit).</summary>
    Public Function CostAllocationRaster(ByVal pCostRaster As IRaster, ByVal pFc As IFeatureClass, ByVal sFolder As String, ByVal sName As String, ByVal sFormat As String, ByVal sAllocationField As String, ByVal dMaxCost As Double, ByRef sMessage As String) As IRasterDataset2 Implements _ETS_Core.CostAllocationRaster
        If pFc IsNot Nothing AndAlso Not String.IsNullOrEmpty(sAllocationField) AndAlso pFc.FindField(sAllocationField) < 0 Then
            sMessage = "no field " & sAllocationField : Return Nothing
        End If
        Return SaveGridE(CostGridE(pCostRaster, pFc, If(String.IsNullOrEmpty(sAllocationField), "#", sAllocationField), "", 0, dMaxCost, True, sMessage), sFolder, sName, If(pCostRaster, CObj(pFc)), sMessage)
    End Function

    ''' <summary>The dialog's form without a field: cells take the feature's OID.</summary>
    Public Function CostAllocationRaster(ByVal pCostRaster As IRaster, ByVal pFc As IFeatureClass, ByVal sFolder As String, ByVal sName As String, ByVal sFormat As String, ByVal dMaxCost As Double, ByRef sMessage As String) As IRasterDataset2 Implements _ETS_Core.CostAllocationRaster
        Return CostAllocationRaster(pCostRaster, pFc, sFolder, sName, sFormat, "", dMaxCost, sMessage)
    End Function

    ''' <summary>The features copied to a new Z-aware shapefile at strOutFeat, every vertex given its
    ''' Z from the raster surface (bilinear), dDefRasterValue where the surface has no data.</summary>
    Public Function FeaturesTo3DRaster(ByVal pInputFeatures As IFeatureClass, ByVal pInputRaster As IRaster, ByVal strOutFeat As String, ByVal dDefRasterValue As Double, ByRef strOutRasterUsed As String) As IFeatureClass Implements _ETS_Core.FeaturesTo3DRaster
        If pInputFeatures Is Nothing OrElse pInputRaster Is Nothing Then
            strOutRasterUsed = "no input features or surface raster" : Return Nothing
        End If
        If String.IsNullOrEmpty(strOutFeat) Then
            strOutRasterUsed = "no output feature class given" : Return Nothing
        End If
        Try
            Dim surface As KGrid = AnalysisData.GridOfRaster(pInputRaster)
            Dim extra As New List(Of IField), srcIdx As New List(Of Integer)
            For i As Integer = 0 To pInputFeatures.Fields.FieldCount - 1
                Dim f As IField = pInputFeatures.Fields.Field(i)
                If f.Type = esriFieldType.esriFieldTypeOID OrElse f.Type = esriFieldType.esriFieldTypeGeometry Then Continue For
                extra.Add(f) : srcIdx.Add(i)
            Next
            Dim outFc As IFeatureClass = AnalysisData.NewFeatureClass(strOutFeat, pInputFeatures.ShapeType, True, EngineData.SpatialReferenceOf(pInputFeatures), extra)
            Dim cur As IFeatureCursor = pInputFeatures.Search(Nothing, False)
            Dim feat As IFeature = cur.NextFeature()
            While feat IsNot Nothing
                If feat.Shape IsNot Nothing Then
                    Dim o As IFeature = outFc.CreateFeature()
                    o.Shape = FeatureData.Draped(feat.Shape, surface, dDefRasterValue)
                    For k As Integer = 0 To srcIdx.Count - 1
                        o.Value(outFc.FindField(extra(k).Name)) = feat.Value(srcIdx(k))
                    Next
                    o.Store()
                End If
                feat = cur.NextFeature()
            End While
            Return outFc
        Catch ex As Exception
            strOutRasterUsed = "cannot write " & strOutFeat & ": " & ex.Message
            Return Nothing
        End Try
    End Function

End Class
