Option Explicit On

Imports FenlaNia
Imports System.Math
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices

Imports System.IO

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI

Namespace Global.App
Module SurfaceLayerHelpers

#Region "Surface Layer functions"

    ''' <summary>
    ''' Fills the picker with surface layers of ET_DRY_SURFACE_LAYER_TYPES, then point feature
    ''' layers. Entries are deduplicated by display text, and the first one is kept. Returns False
    ''' on any exception, which can leave the list partly filled.
    ''' </summary>
    Public Function ETS_PopulateSurfaceLayersCombo(ByVal frmSLCombo As LayerComboForm) As Boolean
        'Populate the passed comboBox with surface layers from the toc

        Dim allSurfaceLayers As New Collection
        Dim cbCurrentLayers As ComboBox = frmSLCombo.cboAvailLayers
        Dim sCurrVal As String ' current value of the combo
        Dim bValueFound As Boolean
        Dim ii As Integer
        Dim sLayersAdded As New List(Of String)

        Try
            ' The text is read before Clear so the choice can be restored if it is still offered.
            sCurrVal = Trim(cbCurrentLayers.Text)
            cbCurrentLayers.Items.Clear()


            'DOQs
            allSurfaceLayers = ET_GfenlaNiaLayers(ET_DRY_SURFACE_LAYER_TYPES, True, 0)
            bValueFound = False

            If Not allSurfaceLayers Is Nothing AndAlso allSurfaceLayers.Count > 0 Then
                ' Collection indexes start at 1.
                For ii = 1 To allSurfaceLayers.Count


                    'check all layers, even though grids come up before TINs when looping through toc
                    If allSurfaceLayers.Item(ii).ToString = sCurrVal Then
                        bValueFound = True
                    End If
                    ' A name found in both lists appears once, at its surface-layer position.
                    If Not sLayersAdded.Contains(allSurfaceLayers.Item(ii).ToString) Then
                        cbCurrentLayers.Items.Add(allSurfaceLayers.Item(ii))
                        sLayersAdded.Add(allSurfaceLayers.Item(ii).ToString)
                    End If


                Next
            End If


            'also add Point feature layers
            allSurfaceLayers = ET_GetFeatureLayers(esriGeometryPoint, True)
            If Not allSurfaceLayers Is Nothing Then
                If allSurfaceLayers.Count > 0 Then

                    For ii = 1 To allSurfaceLayers.Count

                        'check all layers, even though grids come up before TINs when looping through toc
                        If allSurfaceLayers.Item(ii).ToString = sCurrVal Then
                            bValueFound = True
                        End If
                        If Not sLayersAdded.Contains(allSurfaceLayers.Item(ii).ToString) Then
                            cbCurrentLayers.Items.Add(allSurfaceLayers.Item(ii))
                            sLayersAdded.Add(allSurfaceLayers.Item(ii).ToString)
                        End If


                    Next

                End If
            End If

            ' An empty previous text leaves Text untouched. A previous choice that is no longer
            ' listed is cleared.
            If Len(sCurrVal) Then
                If bValueFound Then
                    cbCurrentLayers.Text = sCurrVal
                Else
                    cbCurrentLayers.Text = String.Empty
                End If
            End If

            ETS_PopulateSurfaceLayersCombo = True
        Catch ex As Exception
            ETS_PopulateSurfaceLayersCombo = False
        Finally
            allSurfaceLayers = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Maps layer name to data path for the focus map's top-level layers. Layers that are not
    ''' raster, TIN or feature layers are skipped, and a repeated name keeps its first path. Returns
    ''' Nothing, not an empty dictionary, when the map has no layers or a call throws.
    ''' </summary>
    Public Function ETS_GetMapLayers() As Dictionary(Of String, String)
        'creates a collection of file names of all layers in the toc
        Dim layers As New Dictionary(Of String, String)
        Dim pApp As IApplication = FenlaNia.ETHelperFunctions.m_App
        Dim pDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pDoc.FocusMap
        Dim ii As Integer
        Dim sFN As String
        Dim layer As ILayer
        Dim sName As String

        Try

            If pMap.LayerCount = 0 Then Return Nothing

            For ii = 0 To pMap.LayerCount - 1
                layer = pMap.Layer(ii)
                sName = layer.Name
                sFN = String.Empty

                If TypeOf layer Is IRasterLayer Then
                    Dim pLayer As IRasterLayer = layer
                    sFN = pLayer.FilePath
                    If Not layers.ContainsKey(sName) Then
                        layers.Add(sName, sFN)
                    End If
                ElseIf TypeOf layer Is ITinLayer Then
                    Dim pLayer As ITinLayer2 = layer
                    Dim pGDS As IDataset = pLayer.Dataset
                    Dim pWS As IWorkspace = pGDS.Workspace
                    ' Workspace path P and dataset name N give "P\N".
                    sFN = pWS.PathName & "\" & pGDS.Name
                    If Not layers.ContainsKey(sName) Then
                        layers.Add(sName, sFN)
                    End If
                ElseIf TypeOf layer Is IFeatureLayer Then
                    Dim pLayer As IFeatureLayer = layer
                    Dim pFC As IFeatureClass = pLayer.FeatureClass
                    Dim pGDS As IDataset = pFC
                    Dim pWS As IWorkspace = pGDS.Workspace
                    sFN = pWS.PathName & "\" & pGDS.Name
                    If Not layers.ContainsKey(sName) Then
                        layers.Add(sName, sFN)
                    End If
                End If

            Next

            Return layers
        Catch ex As Exception
            Return Nothing
        Finally
            ' This runs on every exit, including the early Return Nothing.
            ETReleaseObject(pDoc)
            ETReleaseObject(pMap)
        End Try

    End Function


    Public Structure profStruct
        Dim station As Double
        Dim height As Double
        Dim typ As Integer
    End Structure

#End Region

End Module
End Namespace
