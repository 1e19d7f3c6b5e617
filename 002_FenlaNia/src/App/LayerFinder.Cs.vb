Namespace Global.App

    ' The coordinate-system test App.LayerFinder applies to every layer it lists (no file held it):
    ' a layer is usable when it has no coordinate system, or one that matches the focus map's; and
    ' the data behind a map layer the dialogs' layer lists name.
    Partial Module LayerFinder

        ''' <summary>True when pLayer's data has no (or an unknown) coordinate system, or the same one
        ''' as the focus map (SpatialFunctions.ET_CompareSrefs); False otherwise and on error.</summary>
        Public Function ETG_IsValidRasterCS(ByVal pLayer As ESRI.ArcGIS.Carto.ILayer) As Boolean
            Try
                Dim pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = FenlaNia.ETHelperFunctions.m_App.Document
                Dim pGeo As ESRI.ArcGIS.Geodatabase.IGeoDataset = TryCast(pLayer, ESRI.ArcGIS.Geodatabase.IGeoDataset)
                If pGeo Is Nothing Then Return True
                Return SpatialFunctions.ET_CompareSrefs(pGeo.SpatialReference, pDoc.FocusMap.SpatialReference)
            Catch
                Return False
            End Try
        End Function

        ''' <summary>The data of the map layer named sName, a feature layer's class or a raster
        ''' layer's raster, as an IGeoDataset (extent and spatial reference); Nothing when there is
        ''' no such layer.</summary>
        Public Function ET_GetLayerGeoDataset(ByVal sName As String) As ESRI.ArcGIS.Geodatabase.IGeoDataset
            If sName = "" Then Return Nothing
            Dim pFLayer As ESRI.ArcGIS.Carto.IFeatureLayer = ET_getLayer(sName)
            If pFLayer IsNot Nothing Then Return TryCast(pFLayer.FeatureClass, ESRI.ArcGIS.Geodatabase.IGeoDataset)
            Dim pRLayer As ESRI.ArcGIS.Carto.IRasterLayer = ET_GetRasterLayer(sName)
            If pRLayer Is Nothing Then Return Nothing
            Return TryCast(RasterHelpers.ETG_OpenRasterFromLayer(pRLayer), ESRI.ArcGIS.Geodatabase.IGeoDataset)
        End Function

    End Module

End Namespace
