Namespace Global.App

    ' The coordinate-system test App.LayerFinder applies to every layer it lists (no file held it):
    ' a layer is usable when it has no coordinate system, or one that matches the focus map's.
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

    End Module

End Namespace
