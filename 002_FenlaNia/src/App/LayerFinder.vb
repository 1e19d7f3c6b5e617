' Looks up layers in the focus map of the running ArcMap application, which it reaches through
' ETHelperFunctions.m_App. Layers can be matched by geometry type, Z or M awareness, CAD data
' source, coordinate-system validity, or raster and TIN kind. Most functions return a Collection
' of layer names. The others resolve one name to a layer or classify a name into a type string.
' Each walks IMap.Layers with a UID filter and recursion on, and passes the document and map to
' ETReleaseObject in a Finally block. Most swallow exceptions and return Nothing.
' ET_GfenlaNiaLayers merges in the results of ETS_GetETTINLayers, and ET_SurfaceLayerType repeats
' that function's field test.
Imports FenlaNia
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Editor

Namespace Global.App

Partial Module LayerFinder

    'house not-so-common methods in this module
    Public Function ET_GetFeatureLayers(ByRef pTyp As String, Optional ByVal bVis As Boolean = False) As Collection
        'responsible for returning a collection of all FeatureLayers in the
        'current ArcMap TOC of either polyline, polygon, multipoint or point
        '03.09.2007 added check for invisible featurelayers
        Dim pApp As IApplication = ETHelperFunctions.m_App
        ' The document and map are read before the Try, so a failure to reach them propagates to
        ' the caller instead of turning into Nothing. FocusMap is the data frame that currently
        ' has focus, not necessarily the only map in the document.
        Dim pDocument As IMxDocument = pApp.Document
        Dim pMap As IMap = pDocument.FocusMap
        Dim pFeatureLayer As IFeatureLayer = Nothing
        Dim pFeatureLayers As Collection = New Collection
        Dim pEnumLayer As IEnumLayer = Nothing
        Dim pUID As ESRI.ArcGIS.esriSystem.UID = Nothing
        Try
            ' An empty map returns Nothing, not an empty collection. Callers must handle both
            ' Nothing and an empty collection; the latter comes back when layers exist but none
            ' match, or when pTyp matches no Case below.
            If pMap.LayerCount = 0 Then Return Nothing
            pUID = New ESRI.ArcGIS.esriSystem.UID
            pUID.Value = BASELAYER_GUID
            ' The second argument True makes the enumeration descend into group layers, so layers
            ' nested inside groups are tested exactly like top-level ones.
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()
            pFeatureLayer = pEnumLayer.Next
            While Not pFeatureLayer Is Nothing
                ' Valid is False when the layer's data source cannot be reached. Skipping it here
                ' keeps the filters below from reading FeatureClass on a broken layer, which could
                ' throw and make the whole call return Nothing.
                If pFeatureLayer.Valid = False Then GoTo NextLayer
                ' Names are added without a key, so two layers sharing a name both appear.
                ' ET_getLayer, when given such a name, resolves to whichever comes first in
                ' enumeration order.
                Select Case pTyp
                    Case gETBreakLineLayerType_CNA 'Break Line = Polyline
                        ' Example: a visible polyline layer is added whatever bVis is, while a
                        ' hidden one is added only when bVis is False. A polyline annotation class
                        ' is never added in this case.
                        If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline And Not pFeatureLayer.FeatureClass.FeatureType = ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                            If bVis Then
                                If pFeatureLayer.Visible Then pFeatureLayers.Add(pFeatureLayer.Name)
                            Else
                                pFeatureLayers.Add(pFeatureLayer.Name)
                            End If
                        End If
                    Case gETBreakAreaLayerType_CNA 'Break Area = Polygon
                        If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon And Not pFeatureLayer.FeatureClass.FeatureType = esriFeatureType.esriFTAnnotation Then
                            If bVis Then
                                If pFeatureLayer.Visible Then pFeatureLayers.Add(pFeatureLayer.Name)
                            Else
                                pFeatureLayers.Add(pFeatureLayer.Name)
                            End If
                        End If

                    Case gETSpotLayerType_CNA 'Spot = Point
                        If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPoint And Not pFeatureLayer.FeatureClass.FeatureType = esriFeatureType.esriFTAnnotation Then
                            If bVis Then
                                If pFeatureLayer.Visible Then pFeatureLayers.Add(pFeatureLayer.Name)
                            Else
                                pFeatureLayers.Add(pFeatureLayer.Name)
                            End If
                        End If
                    ' The event type applies no shape or annotation test, so every valid feature
                    ' layer passes, subject only to the bVis visibility rule.
                    Case gETEventLayerType_CNA 'all featureclasses
                        If bVis Then
                            If pFeatureLayer.Visible Then pFeatureLayers.Add(pFeatureLayer.Name)
                        Else
                            pFeatureLayers.Add(pFeatureLayer.Name)
                        End If
                    ' Accepts either line or area geometry. Point and multipoint layers, and
                    ' annotation classes, are left out.
                    Case gETPipeLayerType_CNA 'Polyline or Polygon
                        If (pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline Or _
                            pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon) And Not pFeatureLayer.FeatureClass.FeatureType = esriFeatureType.esriFTAnnotation Then
                            If bVis Then
                                If pFeatureLayer.Visible Then
                                    pFeatureLayers.Add(pFeatureLayer.Name)
                                End If
                            Else
                                pFeatureLayers.Add(pFeatureLayer.Name)
                            End If
                        End If
                    ' Widens the pipe case to also take multipoint layers; annotation is still
                    ' excluded.
                    Case gETVPointsLayerType_CNA 'Polyline, Polygon or MultiPoint
                        If (pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline Or _
                            pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon Or _
                            pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryMultipoint) And Not pFeatureLayer.FeatureClass.FeatureType = esriFeatureType.esriFTAnnotation Then
                            If bVis Then
                                If pFeatureLayer.Visible Then pFeatureLayers.Add(pFeatureLayer.Name)
                            Else
                                pFeatureLayers.Add(pFeatureLayer.Name)
                            End If
                        End If
                    ' Multipoint only. This is the one shape that gETAllLayerType below leaves
                    ' out.
                    Case gETMultiPointLayerType_CNA 'MultiPoint
                        If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryMultipoint And Not pFeatureLayer.FeatureClass.FeatureType = esriFeatureType.esriFTAnnotation Then
                            If bVis Then
                                If pFeatureLayer.Visible Then
                                    pFeatureLayers.Add(pFeatureLayer.Name)
                                End If
                            Else
                                pFeatureLayers.Add(pFeatureLayer.Name)
                            End If
                        End If
                    ' gETAllLayerType drops only multipoint. Annotation classes are still included.
                    Case gETAllLayerType 'For cases where we need list of All Featureclasses except MultiPoint
                        If Not pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryMultipoint Then
                            If bVis Then
                                If pFeatureLayer.Visible Then
                                    pFeatureLayers.Add(pFeatureLayer.Name)
                                End If
                            Else
                                pFeatureLayers.Add(pFeatureLayer.Name)
                            End If
                        End If
                End Select
' Both the invalid-layer jump and the normal fall-through from the Select arrive here. The
' enumerator therefore advances exactly once per layer, and the loop ends when Next yields
' Nothing.
NextLayer:
                pFeatureLayer = pEnumLayer.Next
            End While
            Return pFeatureLayers
        Catch ex As System.Exception
            ' Any exception part-way through the loop throws away the names already collected, and
            ' the caller gets Nothing.
            Return Nothing
        Finally
            ' The Finally runs on every exit path, including the early Return Nothing for an empty
            ' map. Only the document and map are handed to ETReleaseObject; the enumerator is not.
            ETReleaseObject(pDocument)
            ETReleaseObject(pMap)
        End Try
    End Function

    ''' <summary>
    ''' Returns names of valid layers whose shape field is M-aware, filtered by shape; Z awareness
    ''' is ignored. There is no visibility option. There is no LayerCount guard either, so an empty
    ''' map depends on what Layers yields, and any exception becomes Nothing. Only four pTyp values
    ''' are recognised; any other gives an empty collection.
    ''' </summary>
    Public Function ET_GetMFeatureLayers(ByVal pTyp As String) As Collection
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pDocument As IMxDocument = pApp.Document
        Dim pMap As IMap = pDocument.FocusMap
        Dim pFeatureLayer As IFeatureLayer = Nothing
        Dim pGeometryDef As IGeometryDef = Nothing
        Dim pFC As IFeatureClass = Nothing
        Dim pFeatureLayers As Collection = New Collection
        Dim pFields As IFields = Nothing
        Dim pField As IField = Nothing
        Dim pEnumLayer As IEnumLayer = Nothing
        Dim pUID As ESRI.ArcGIS.esriSystem.UID = Nothing

        Try
            pUID = New ESRI.ArcGIS.esriSystem.UID
            pUID.Value = BASELAYER_GUID
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()
            pFeatureLayer = pEnumLayer.Next
            While Not pFeatureLayer Is Nothing
                If pFeatureLayer.Valid = False Then GoTo NextLayer
                pFC = pFeatureLayer.FeatureClass
                ' The geometry definition is read from the field named by ShapeFieldName. It is
                ' read for every valid layer before the Select, even when pTyp will reject the
                ' layer.
                Dim pShapeFieldName As String = pFC.ShapeFieldName
                pFields = pFC.Fields
                Dim iIndex As Integer = pFields.FindField(pShapeFieldName)
                pField = pFields.Field(iIndex)
                pGeometryDef = pField.GeometryDef
                Select Case pTyp
                    Case gETBreakLineLayerType_CNA
                        If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline And Not pFeatureLayer.FeatureClass.FeatureType = esriFeatureType.esriFTAnnotation Then
                            ' Example: a PolylineM or PolylineZM class passes, while a plain
                            ' Polyline or a PolylineZ without M does not.
                            If pGeometryDef.HasM Then
                                pFeatureLayers.Add(pFeatureLayer.Name)
                            End If
                        End If

                    Case gETBreakAreaLayerType_CNA
                        If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon And Not pFeatureLayer.FeatureClass.FeatureType = esriFeatureType.esriFTAnnotation Then
                            If pGeometryDef.HasM Then
                                pFeatureLayers.Add(pFeatureLayer.Name)
                            End If
                        End If

                    Case gETSpotLayerType_CNA
                        If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPoint And Not pFeatureLayer.FeatureClass.FeatureType = esriFeatureType.esriFTAnnotation Then
                            If pGeometryDef.HasM Then
                                pFeatureLayers.Add(pFeatureLayer.Name)
                            End If
                        End If

                    ' Here All means any M-aware class except multipoint. Annotation classes are
                    ' not excluded in this case.
                    Case gETAllLayerType
                        If pGeometryDef.HasM Then
                            If Not pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryMultipoint Then
                                pFeatureLayers.Add(pFeatureLayer.Name)
                            End If
                        End If
                End Select
NextLayer:
                pFeatureLayer = pEnumLayer.Next
            End While
            Return pFeatureLayers
        Catch ex As System.Exception
            Return Nothing
        Finally
            ETReleaseObject(pDocument)
            ETReleaseObject(pMap)
        End Try
    End Function

    ''' <summary>
    ''' Returns the first layer in enumeration order whose Name equals etLayName, or Nothing if
    ''' there is none or on error. Valid is not checked, so a layer whose data source is broken can
    ''' still be returned.
    ''' </summary>
    Public Function ET_getLayer(ByRef etLayName As String) As IFeatureLayer
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pDocument As IMxDocument = pApp.Document
        Dim pMap As IMap = pDocument.FocusMap
        Dim pFeatureLayer As IFeatureLayer = Nothing
        Dim pReturnLayer As IFeatureLayer = Nothing
        Dim pEnumLayer As IEnumLayer = Nothing
        Dim pUID As ESRI.ArcGIS.esriSystem.UID = Nothing
        Try
            pUID = New ESRI.ArcGIS.esriSystem.UIDClass
            pUID.Value = BASELAYER_GUID
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()
            pFeatureLayer = pEnumLayer.Next
            While Not pFeatureLayer Is Nothing
                ' Layers that are not feature layers are skipped, so a raster or TIN layer with
                ' the same name is never returned from here.
                If Not TypeOf pFeatureLayer Is IFeatureLayer Then GoTo NextLayer
                If pFeatureLayer.Name = etLayName Then
                    pReturnLayer = pFeatureLayer
                    ' The Return is inside the Try, so the Finally still passes the document and
                    ' map to ETReleaseObject before the layer reaches the caller.
                    Return pReturnLayer
                End If
NextLayer:
                pFeatureLayer = pEnumLayer.Next
            End While
            Return pReturnLayer
        Catch ex As System.Exception
            Return Nothing
        Finally
            ETReleaseObject(pDocument)
            ETReleaseObject(pMap)
        End Try
    End Function
    ''' <summary>
    ''' The map comes from the caller rather than from FocusMap, and it is not passed to
    ''' ETReleaseObject here. Ownership of pMap stays with the caller.
    ''' </summary>
    Public Sub ET_AddLayerToMap(ByVal pFeatureClass As IFeatureClass, ByVal pMap As IMap)
        'Adds a feature layer to the current map
        Try
            Dim pAV As IActiveView 'refresh the display
            ' The map is cast to IActiveView so the whole view can be redrawn once the layer has
            ' been added.
            pAV = pMap
            Dim pFL As IFeatureLayer 'define feature layer 
            pFL = New FeatureLayer
            pFL.FeatureClass = pFeatureClass 'set featureclass of layer
            ' The name can only be read from the class's AliasName after FeatureClass has been
            ' assigned on the line above. Swapping those two lines would read through a layer with
            ' no class.
            pFL.Name = pFL.FeatureClass.AliasName 'set name of layer
            pMap.AddLayer(pFL) 'add the layer to the map
            pAV.Refresh() 'refresh the display
        Catch ex As System.Exception
            ' Failures are only logged, with Err.Description and the version string. Nothing is
            ' rethrown or returned, so the caller cannot tell whether the layer was added.
            ET_WriteLogEntry(Err.Description & ET_GetVerString(), "Adding Layer to Map", False)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps valid layers whose shape field has Z or M or both. For example, a PolylineZ without M
    ''' passes, while a plain Polyline fails. An empty map returns Nothing, and exceptions also give
    ''' Nothing.
    ''' </summary>
    Public Function ET_GetZMFeatureLayers(ByVal pTyp As String) As Collection
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pDocument As IMxDocument = pApp.Document
        Dim pMap As IMap = pDocument.FocusMap
        Dim pFeatureLayer As IFeatureLayer = Nothing
        Dim pGeometryDef As IGeometryDef = Nothing
        Dim pFC As IFeatureClass = Nothing
        Dim pFeatureLayers As Collection = New Collection
        Dim pFields As IFields = Nothing
        Dim pField As IField = Nothing
        Dim pEnumLayer As IEnumLayer = Nothing
        Dim pUID As ESRI.ArcGIS.esriSystem.UID = Nothing

        Try
            If pMap.LayerCount = 0 Then Return Nothing
            pUID = New ESRI.ArcGIS.esriSystem.UID
            pUID.Value = BASELAYER_GUID
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()
            pFeatureLayer = pEnumLayer.Next
            While Not pFeatureLayer Is Nothing
                ' Invalid layers are skipped by nesting everything inside this If, not with a
                ' GoTo. The Next call below is therefore reached on every path.
                If pFeatureLayer.Valid Then
                    pFC = pFeatureLayer.FeatureClass
                    Dim pShapeFieldName As String = pFC.ShapeFieldName
                    pFields = pFC.Fields
                    Dim iIndex As Integer = pFields.FindField(pShapeFieldName)
                    pField = pFields.Field(iIndex)
                    pGeometryDef = pField.GeometryDef
                    Select Case pTyp
                        Case gETBreakLineLayerType_CNA
                            If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline And Not pFeatureLayer.FeatureClass.FeatureType = esriFeatureType.esriFTAnnotation Then
                                If pGeometryDef.HasZ Or pGeometryDef.HasM Then
                                    pFeatureLayers.Add(pFeatureLayer.Name)
                                End If
                            End If

                        Case gETBreakAreaLayerType_CNA
                            If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon And Not pFeatureLayer.FeatureClass.FeatureType = esriFeatureType.esriFTAnnotation Then
                                If pGeometryDef.HasZ Or pGeometryDef.HasM Then
                                    pFeatureLayers.Add(pFeatureLayer.Name)
                                End If
                            End If

                        Case gETSpotLayerType_CNA
                            If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPoint And Not pFeatureLayer.FeatureClass.FeatureType = esriFeatureType.esriFTAnnotation Then
                                If pGeometryDef.HasZ Or pGeometryDef.HasM Then
                                    pFeatureLayers.Add(pFeatureLayer.Name)
                                End If
                            End If

                        ' gETAllLayerType here keeps multipoint and annotation classes, unlike that
                        ' case in ET_GetMFeatureLayers and ET_GetNoZMFeatureLayers.
                        Case gETAllLayerType
                            If pGeometryDef.HasZ Or pGeometryDef.HasM Then
                                pFeatureLayers.Add(pFeatureLayer.Name)
                            End If
                    End Select
                End If
                pFeatureLayer = pEnumLayer.Next
            End While
            Return pFeatureLayers
        Catch ex As System.Exception
            Return Nothing
        Finally
            ETReleaseObject(pDocument)
            ETReleaseObject(pMap)
        End Try
    End Function

    ''' <summary>
    ''' Keeps valid layers whose shape field has Z; M is ignored. For example, PolylineZ and
    ''' PolylineZM pass, while PolylineM does not. Unlike the M and ZM variants, this one also hands
    ''' the enumerator to ETReleaseObject.
    ''' </summary>
    Public Function ET_GetZFeatureLayers(ByVal pTyp As String, Optional ByVal bSilent As Boolean = False) As Collection
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pDocument As IMxDocument = pApp.Document
        Dim pMap As IMap = pDocument.FocusMap
        Dim pFeatureLayer As IFeatureLayer = Nothing
        Dim pGeometryDef As IGeometryDef = Nothing
        Dim pFC As IFeatureClass = Nothing
        Dim pFeatureLayers As Collection = New Collection
        Dim pFields As IFields = Nothing
        Dim pField As IField = Nothing
        Dim pEnumLayer As IEnumLayer = Nothing
        Dim pUID As ESRI.ArcGIS.esriSystem.UID = Nothing
        Try
            If pMap.LayerCount = 0 Then Return Nothing
            pUID = New ESRI.ArcGIS.esriSystem.UID
            pUID.Value = BASELAYER_GUID
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()
            pFeatureLayer = pEnumLayer.Next
            While Not pFeatureLayer Is Nothing
                If pFeatureLayer.Valid Then
                    pFC = pFeatureLayer.FeatureClass
                    Dim pShapeFieldName As String = pFC.ShapeFieldName
                    pFields = pFC.Fields
                    Dim iIndex As Integer = pFields.FindField(pShapeFieldName)
                    pField = pFields.Field(iIndex)
                    pGeometryDef = pField.GeometryDef
                    Select Case pTyp
                        Case gETBreakLineLayerType_CNA 'Break Line = PolylineZ or PolylineMZ
                            If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline And Not pFeatureLayer.FeatureClass.FeatureType = ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                                If pGeometryDef.HasZ Then
                                    pFeatureLayers.Add(pFeatureLayer.Name)
                                End If
                            End If

                        Case gETBreakAreaLayerType_CNA 'Break Area = PolygonZ
                            If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon And Not pFeatureLayer.FeatureClass.FeatureType = ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                                If pGeometryDef.HasZ Then
                                    pFeatureLayers.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case gETSpotLayerType_CNA 'Spot = PointZ
                            If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPoint And Not pFeatureLayer.FeatureClass.FeatureType = ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                                If pGeometryDef.HasZ Then
                                    pFeatureLayers.Add(pFeatureLayer.Name)
                                End If
                            End If
                        ' Here All takes any Z-aware class, including multipoint and annotation
                        ' classes.
                        Case gETAllLayerType 'any featureclass with Z
                            If pGeometryDef.HasZ Then
                                pFeatureLayers.Add(pFeatureLayer.Name)
                            End If
                    End Select
                End If
                pFeatureLayer = pEnumLayer.Next
            End While
            Return pFeatureLayers
        Catch ex As System.Exception
            Return Nothing
        Finally
            ETReleaseObject(pDocument)
            ETReleaseObject(pMap)
            ETReleaseObject(pEnumLayer)
        End Try
    End Function
    ''' <summary>
    ''' The complement of the Z and M filters: a layer passes only when its shape field has neither
    ''' Z nor M. For example, a plain Polygon passes, while a PolygonM is dropped. Like
    ''' ET_GetMFeatureLayers, it has no empty-map guard.
    ''' </summary>
    Public Function ET_GetNoZMFeatureLayers(ByVal pTyp As String) As Collection
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pDocument As IMxDocument = pApp.Document
        Dim pMap As IMap = pDocument.FocusMap
        Dim pFeatureLayer As IFeatureLayer = Nothing
        Dim pGeometryDef As IGeometryDef = Nothing
        Dim pFC As IFeatureClass = Nothing
        Dim pFeatureLayers As Collection = New Collection
        Dim pFields As IFields = Nothing
        Dim pField As IField = Nothing
        Dim pEnumLayer As IEnumLayer = Nothing
        Dim pUID As ESRI.ArcGIS.esriSystem.UID = Nothing
        Try
            pUID = New ESRI.ArcGIS.esriSystem.UID
            pUID.Value = BASELAYER_GUID
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()
            pFeatureLayer = pEnumLayer.Next
            While Not pFeatureLayer Is Nothing
                If pFeatureLayer.Valid = False Then GoTo NextLayer
                pFC = pFeatureLayer.FeatureClass
                Dim pShapeFieldName As String = pFC.ShapeFieldName
                pFields = pFC.Fields
                Dim iIndex As Integer = pFields.FindField(pShapeFieldName)
                pField = pFields.Field(iIndex)
                pGeometryDef = pField.GeometryDef
                Select Case pTyp
                    Case gETBreakLineLayerType_CNA
                        If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline And Not pFeatureLayer.FeatureClass.FeatureType = esriFeatureType.esriFTAnnotation Then
                            ' Not binds tighter than And, so this reads (Not HasZ) And (Not HasM).
                            ' Both flags must be False.
                            If Not pGeometryDef.HasZ And Not pGeometryDef.HasM Then
                                pFeatureLayers.Add(pFeatureLayer.Name)
                            End If
                        End If

                    Case gETBreakAreaLayerType_CNA
                        If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon And Not pFeatureLayer.FeatureClass.FeatureType = esriFeatureType.esriFTAnnotation Then
                            If Not pGeometryDef.HasZ And Not pGeometryDef.HasM Then
                                pFeatureLayers.Add(pFeatureLayer.Name)
                            End If
                        End If

                    Case gETSpotLayerType_CNA
                        If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPoint And Not pFeatureLayer.FeatureClass.FeatureType = esriFeatureType.esriFTAnnotation Then
                            If Not pGeometryDef.HasZ And Not pGeometryDef.HasM Then
                                pFeatureLayers.Add(pFeatureLayer.Name)
                            End If
                        End If

                    Case gETAllLayerType
                        ' All again excludes multipoint but keeps annotation classes, as long as
                        ' they carry neither Z nor M.
                        If Not pGeometryDef.HasZ And Not pGeometryDef.HasM Then
                            If Not pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryMultipoint Then
                                pFeatureLayers.Add(pFeatureLayer.Name)
                            End If
                        End If
                End Select
NextLayer:
                pFeatureLayer = pEnumLayer.Next
            End While
            Return pFeatureLayers
        Catch ex As System.Exception
            Return Nothing
        Finally
            ETReleaseObject(pDocument)
            ETReleaseObject(pMap)
            ETReleaseObject(pEnumLayer)
        End Try
    End Function

    ''' <summary>
    ''' Builds a name list of raster and TIN layers. For some pTyp values it also adds the polygon-Z
    ''' feature layers that ETS_GetETTINLayers recognises. Names are used as keys, so each name
    ''' appears at most once. Nothing comes back for an empty map or on error.
    ''' </summary>
    Public Function ET_GfenlaNiaLayers(ByVal pTyp As String, Optional ByVal bVis As Boolean = False, Optional ByVal lInvalidCount As Integer = 0) As Collection
        'returns either type RasterLayer or TinLayer
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pDocument As IMxDocument = pApp.Document
        Dim pMap As IMap = pDocument.FocusMap
        ' pRasterLayers holds every result, TIN names included. pTinLayers is replaced later by
        ' the collection from ETS_GetETTINLayers.
        Dim pRasterLayers As Collection = New Collection, pTinLayers As Collection = New Collection
        Dim pEnumLayer As IEnumLayer = Nothing
        Dim pUID As ESRI.ArcGIS.esriSystem.UID = Nothing
        Dim pLayer As ILayer
        Dim bIsVisible As Boolean, bIsValid As Boolean
        Dim i As Integer
        Try
            If pMap.LayerCount = 0 Then Return Nothing
            pUID = New ESRI.ArcGIS.esriSystem.UID
            ' This UID filter differs from BASELAYER_GUID. The layers it yields are sorted
            ' afterwards by the TypeOf tests into raster and TIN layers; everything else is
            ' ignored.
            pUID.Value = "{34C20002-4D3C-11D0-92D8-00805F7C28B0}"
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()
            pLayer = pEnumLayer.Next
            lInvalidCount = 0
            While Not pLayer Is Nothing
                ' With bVis False every layer counts as visible. With bVis True a hidden layer is
                ' passed over without being counted as invalid.
                If bVis Then
                    If pLayer.Visible Then bIsVisible = True Else bIsVisible = False
                Else
                    bIsVisible = True
                End If
                If bIsVisible Then
                    ' Only layers considered visible reach the coordinate-system check, so
                    ' lInvalidCount counts just the visible layers that fail ETG_IsValidRasterCS.
                    If ETG_IsValidRasterCS(pLayer) Then
                        bIsValid = True
                    Else
                        lInvalidCount += 1
                        bIsValid = False
                    End If
                Else
                    bIsValid = False
                End If
                If bIsValid Then
                    ' gETPointType takes rasters only. gETBreakDelineateType and
                    ' gETOverviewBreakType take TINs only. gETOverviewTinType and gETISurfaceType
                    ' take both. gETVPointsTinType has no Case here, so its result comes only from
                    ' the TIN feature-layer step below.
                    Select Case pTyp
                        Case gETPointType
                            If (TypeOf pLayer Is IRasterLayer) Then
                                ' The name is both the item and the key. Contains tests the key,
                                ' so a second layer with the same name is skipped instead of
                                ' making Add throw.
                                If pRasterLayers.Contains(pLayer.Name.ToString()) = False Then
                                    pRasterLayers.Add(pLayer.Name.ToString, pLayer.Name.ToString)
                                End If
                            End If
                        Case gETBreakDelineateType
                            If TypeOf pLayer Is ITinLayer Then
                                If pRasterLayers.Contains(pLayer.Name.ToString()) = False Then
                                    pRasterLayers.Add(pLayer.Name.ToString, pLayer.Name.ToString)
                                End If
                            End If
                        Case gETOverviewBreakType
                            If TypeOf pLayer Is ITinLayer Then
                                If pRasterLayers.Contains(pLayer.Name.ToString()) = False Then
                                    pRasterLayers.Add(pLayer.Name.ToString, pLayer.Name.ToString)
                                End If
                            End If
                        Case gETOverviewTinType
                            If (TypeOf pLayer Is IRasterLayer) Or (TypeOf pLayer Is ITinLayer) Then
                                If pRasterLayers.Contains(pLayer.Name.ToString()) = False Then
                                    pRasterLayers.Add(pLayer.Name.ToString, pLayer.Name.ToString)
                                End If
                            End If
                        Case gETISurfaceType
                            If (TypeOf pLayer Is IRasterLayer) Or (TypeOf pLayer Is ITinLayer) Then
                                If pRasterLayers.Contains(pLayer.Name.ToString()) = False Then
                                    pRasterLayers.Add(pLayer.Name.ToString, pLayer.Name.ToString)
                                End If
                            End If
                    End Select
                End If
                pLayer = pEnumLayer.Next
            End While
            ' Example: for gETISurfaceType with raster "dem", TIN "t1" and a qualifying polygon
            ' layer "a1", the result is dem, t1, a1 in that order. If "a1" were also the name of a
            ' raster, it would appear once.
            If pTyp = gETISurfaceType Or pTyp = gETVPointsTinType Or pTyp = gETOverviewBreakType Then
                ' bVis is passed through, so the same visibility rule applies to the feature
                ' layers. If ETS_GetETTINLayers returns Nothing, for an empty map or on error,
                ' this merge is skipped.
                pTinLayers = ETS_GetETTINLayers(bVis, 0) 'overview tin layers
                If Not pTinLayers Is Nothing Then
                    If pTinLayers.Count > 0 Then 'add to raster layer collection
                        ' Collection indices start at 1, so the loop runs from 1 to Count
                        ' inclusive.
                        For i = 1 To pTinLayers.Count
                            If pRasterLayers.Contains(pTinLayers(i).ToString()) = False Then
                                pRasterLayers.Add(pTinLayers(i).ToString, pTinLayers(i).ToString)
                            End If
                        Next
                    End If
                End If
            End If
            Return pRasterLayers
        Catch ex As System.Exception
            Return Nothing
        Finally
            ETReleaseObject(pDocument)
            ETReleaseObject(pMap)
            ETReleaseObject(pEnumLayer)
        End Try
    End Function

    ''' <summary>
    ''' Classifies a layer name in two passes. The first match among raster or TIN layers wins.
    ''' Otherwise a qualifying polygon-Z feature layer gives gETTINBREAKAREA. gETNotValid means no
    ''' match, and Nothing means an exception occurred.
    ''' </summary>
    Public Function ET_SurfaceLayerType(ByVal sName As String) As String
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pDocument As IMxDocument = pApp.Document
        Dim pMap As IMap = pDocument.FocusMap
        Dim pEnumLayer As IEnumLayer = Nothing
        Dim pLayer As ILayer = Nothing
        Dim pFeatureLayer As IFeatureLayer = Nothing
        Dim pFC As IFeatureClass
        Dim pUID As ESRI.ArcGIS.esriSystem.UID = Nothing
        Dim pFields As IFields = Nothing
        Dim pField As IField = Nothing
        Dim pGeometryDef As IGeometryDef = Nothing
        Dim iIndex As Integer = 0, iIDIndex As Integer = 0
        Try
            pUID = New ESRI.ArcGIS.esriSystem.UID
            pUID.Value = "{34C20002-4D3C-11D0-92D8-00805F7C28B0}"
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()
            pLayer = pEnumLayer.Next
            While Not pLayer Is Nothing
                ' This pass does not check Valid. A matching name on a layer that is neither
                ' raster nor TIN falls through, and the search continues into the feature-layer
                ' pass.
                If pLayer.Name = sName Then
                    If TypeOf pLayer Is IRasterLayer Then
                        Return gETPointType
                    ElseIf TypeOf pLayer Is ITinLayer Then
                        Return gETBreakDelineateType
                    End If
                End If
                pLayer = pEnumLayer.Next
            End While
            ' A fresh UID and enumerator replace the first ones. The first enumerator is not
            ' handed to ETReleaseObject; only the last value of pEnumLayer is.
            pUID = New ESRI.ArcGIS.esriSystem.UID
            pUID.Value = BASELAYER_GUID
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()
            pFeatureLayer = pEnumLayer.Next
            While Not pFeatureLayer Is Nothing
                ' AndAlso short-circuits, so the type test and the FeatureClass read happen only
                ' for valid layers.
                If pFeatureLayer.Valid AndAlso TypeOf pFeatureLayer Is IFeatureLayer Then
                    pFC = pFeatureLayer.FeatureClass
                    If pFC.ShapeType = esriGeometryType.esriGeometryPolygon And Not pFC.FeatureType = esriFeatureType.esriFTAnnotation Then
                        If pFeatureLayer.Name = sName Then
                            Dim pShapeFieldName As String = pFC.ShapeFieldName
                            pFields = pFC.Fields
                            iIndex = pFields.FindField(pShapeFieldName)
                            pField = pFields.Field(iIndex)
                            pGeometryDef = pField.GeometryDef
                            If pGeometryDef.HasZ Then
                                Dim iNumIndex As Integer = -1, iPtsIndex As Integer = -1
                                ' FindField returns -1 for a missing field. Example: ID at index
                                ' 2, value field missing (-1), used-flag at 4 gives (True Or
                                ' False) And True, so the layer qualifies. With the used-flag
                                ' missing it fails whatever the other two are.
                                iIDIndex = pFC.FindField(ET_DEFAULT_ID_FIELDNAME)
                                iNumIndex = pFC.FindField(ET_DEFAULT_POINT_RASTERVALUE_NAME)
                                iPtsIndex = pFC.FindField(ET_DEFAULT_POINT_IS_USED_NAME)
                                ' On failure, control jumps to the label and the scan moves on. A
                                ' later layer with the same name can still qualify.
                                If Not ((iIDIndex > -1 Or iNumIndex > -1) And iPtsIndex > -1) Then GoTo FoundOutFunction
                                ' This is the same field test as ETS_GetETTINLayers, but without
                                ' its visibility and coordinate-system checks. A name can
                                ' therefore classify here without appearing in that list.
                                Return gETTINBREAKAREA ' Assuming that there is no TIN for manual polygons
                            End If
                        End If
                    End If
                End If
FoundOutFunction:
                pFeatureLayer = pEnumLayer.Next
            End While
            ' No match gives gETNotValid, while an exception gives Nothing. Callers comparing
            ' against gETNotValid will not catch the error case.
            Return gETNotValid
        Catch ex As System.Exception
            Return Nothing
        Finally
            ETReleaseObject(pDocument)
            ETReleaseObject(pMap)
            ETReleaseObject(pEnumLayer)
        End Try
    End Function

    ''' <summary>
    ''' Uses the same shape cases as ET_GetFeatureLayers. Each also requires DataSourceType to equal
    ''' gCADDataType, so layers from any other source type are dropped. There is no visibility
    ''' option.
    ''' </summary>
    Public Function ET_GetEventLayers(ByVal pTyp As String) As Collection
        'returns CAD feature layers of the requested type
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pDocument As IMxDocument = pApp.Document
        Dim pMap As IMap = pDocument.FocusMap
        Dim pFeatureLayer As IFeatureLayer = Nothing
        Dim pFeatureLayers As Collection = New Collection
        Dim pEnumLayer As IEnumLayer = Nothing
        Dim pUID As ESRI.ArcGIS.esriSystem.UID = Nothing
        Try
            If pMap.LayerCount = 0 Then Return Nothing
            pUID = New ESRI.ArcGIS.esriSystem.UID
            pUID.Value = BASELAYER_GUID
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()
            pFeatureLayer = pEnumLayer.Next
            While Not pFeatureLayer Is Nothing
                If pFeatureLayer.Valid Then
                    Select Case pTyp
                        Case gETBreakLineLayerType_CNA
                            If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline And Not pFeatureLayer.FeatureClass.FeatureType = esriFeatureType.esriFTAnnotation Then
                                ' Example: a polyline layer with the wrong data source type is
                                ' skipped even though its shape matches.
                                If (pFeatureLayer.DataSourceType = gCADDataType) Then
                                    pFeatureLayers.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case gETBreakAreaLayerType_CNA
                            If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon And Not pFeatureLayer.FeatureClass.FeatureType = esriFeatureType.esriFTAnnotation Then
                                If (pFeatureLayer.DataSourceType = gCADDataType) Then
                                    pFeatureLayers.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case gETSpotLayerType_CNA
                            If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPoint And Not pFeatureLayer.FeatureClass.FeatureType = esriFeatureType.esriFTAnnotation Then
                                If (pFeatureLayer.DataSourceType = gCADDataType) Then
                                    pFeatureLayers.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case gETEventLayerType_CNA
                            ' Event type means any valid CAD layer, whatever its shape, annotation
                            ' classes included.
                            If (pFeatureLayer.DataSourceType = gCADDataType) Then
                                pFeatureLayers.Add(pFeatureLayer.Name)
                            End If
                        Case gETPipeLayerType_CNA
                            If (pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline Or _
                                pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon) And Not pFeatureLayer.FeatureClass.FeatureType = esriFeatureType.esriFTAnnotation Then
                                If (pFeatureLayer.DataSourceType = gCADDataType) Then
                                    pFeatureLayers.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case gETVPointsLayerType_CNA
                            If (pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline Or _
                                pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon Or _
                                pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryMultipoint) And Not pFeatureLayer.FeatureClass.FeatureType = esriFeatureType.esriFTAnnotation Then
                                If (pFeatureLayer.DataSourceType = gCADDataType) Then
                                    pFeatureLayers.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case gETMultiPointLayerType_CNA
                            If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryMultipoint And Not pFeatureLayer.FeatureClass.FeatureType = esriFeatureType.esriFTAnnotation Then
                                If (pFeatureLayer.DataSourceType = gCADDataType) Then
                                    pFeatureLayers.Add(pFeatureLayer.Name)
                                End If
                            End If
                        ' All means every valid CAD layer except multipoint; annotation is not
                        ' excluded here.
                        Case gETAllLayerType
                            If Not pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryMultipoint Then
                                If (pFeatureLayer.DataSourceType = gCADDataType) Then
                                    pFeatureLayers.Add(pFeatureLayer.Name)
                                End If
                            End If
                    End Select
                End If
                pFeatureLayer = pEnumLayer.Next
            End While
            Return pFeatureLayers
        Catch ex As System.Exception
            Return Nothing
        Finally
            ETReleaseObject(pDocument)
            ETReleaseObject(pMap)
        End Try
    End Function

    ''' <summary>
    ''' Returns the first TIN layer in enumeration order with the given name, or Nothing. Valid is
    ''' not checked. Unlike most finders here, the document and map are fetched inside the Try, so a
    ''' failure to reach them also yields Nothing instead of propagating.
    ''' </summary>
    Public Function ET_GetTinLayer(ByVal sTLName As String) As ITinLayer
        Dim pTinLayer As ITinLayer = Nothing
        Dim pEnumLayer As IEnumLayer
        Dim pLayer As ILayer
        Dim pDocument As IMxDocument = Nothing
        Dim pMap As IMap = Nothing
        Dim pUID As ESRI.ArcGIS.esriSystem.UID = Nothing
        Try
            Dim pApp As IApplication = ETHelperFunctions.m_App
            pDocument = pApp.Document
            pMap = pDocument.FocusMap
            pUID = New ESRI.ArcGIS.esriSystem.UID
            pUID.Value = "{34C20002-4D3C-11D0-92D8-00805F7C28B0}"
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()
            pLayer = pEnumLayer.Next
            While Not pLayer Is Nothing
                If TypeOf pLayer Is ITinLayer Then
                    If pLayer.Name = sTLName Then
                        ' The layer has already passed TypeOf ITinLayer, so this conversion
                        ' matches the test above it.
                        pTinLayer = pLayer
                        Return pTinLayer
                    End If
                End If
                pLayer = pEnumLayer.Next
            End While
            Return Nothing
        Catch
            Return Nothing
        Finally
            ETReleaseObject(pDocument)
            ETReleaseObject(pMap)
        End Try
    End Function

    ''' <summary>
    ''' Returns names of valid feature layers of the requested shape that pass ETG_IsValidRasterCS.
    ''' The ByRef bInvalid is set to True when at least one layer of a matching shape fails that
    ''' check, so callers can tell that layers were dropped as well as which were kept.
    ''' </summary>
    Public Function ET_GetProjectedFL(ByVal pTyp As String, ByRef bInvalid As Boolean) As Collection
        'returns feature layers of the requested type with a valid coordinate system
        Dim pFeatureLayers As Collection = New Collection
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pDocument As IMxDocument = pApp.Document
        Dim pMap As IMap = pDocument.FocusMap
        Dim pFeatureLayer As IFeatureLayer = Nothing
        Dim pEnumLayer As IEnumLayer = Nothing
        Dim pUID As ESRI.ArcGIS.esriSystem.UID = Nothing
        Try
            ' With an empty map this returns before bInvalid is reset, so the caller's value is
            ' left as it was passed in.
            If pMap.LayerCount = 0 Then Return Nothing
            pUID = New ESRI.ArcGIS.esriSystem.UID
            pUID.Value = BASELAYER_GUID
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()
            pFeatureLayer = pEnumLayer.Next
            bInvalid = False
            While Not pFeatureLayer Is Nothing
                If pFeatureLayer.Valid = True Then
                    If TypeOf pFeatureLayer Is IFeatureLayer Then
                        'either no CS or matching CS
                        Select Case pTyp
                            Case gETBreakLineLayerType_CNA 'Break Line = Polyline only
                                If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline And Not pFeatureLayer.FeatureClass.FeatureType = esriFeatureType.esriFTAnnotation Then
                                    ' Example: two polyline layers, one passing the coordinate
                                    ' check and one failing, give a one-name collection with
                                    ' bInvalid True.
                                    If ETG_IsValidRasterCS(pFeatureLayer) Then
                                        pFeatureLayers.Add(pFeatureLayer.Name)
                                    Else
                                        bInvalid = True
                                    End If
                                End If
                            Case gETBreakAreaLayerType_CNA 'Break Area = Polygon only
                                If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon And Not pFeatureLayer.FeatureClass.FeatureType = esriFeatureType.esriFTAnnotation Then
                                    If ETG_IsValidRasterCS(pFeatureLayer) Then
                                        pFeatureLayers.Add(pFeatureLayer.Name)
                                    Else
                                        bInvalid = True
                                    End If
                                End If
                            Case gETSpotLayerType_CNA 'Spot = Point only
                                If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPoint And Not pFeatureLayer.FeatureClass.FeatureType = esriFeatureType.esriFTAnnotation Then
                                    If ETG_IsValidRasterCS(pFeatureLayer) Then
                                        pFeatureLayers.Add(pFeatureLayer.Name)
                                    Else
                                        bInvalid = True
                                    End If
                                End If
                            Case gETSpotPolyLayerType_CNA 'Spots As Points or Polylines
                                ' And binds tighter than Or. A point layer therefore passes on
                                ' shape alone, and only the polyline branch is tested for
                                ' annotation.
                                If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPoint Or _
                                  pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline And Not pFeatureLayer.FeatureClass.FeatureType = esriFeatureType.esriFTAnnotation Then
                                    If ETG_IsValidRasterCS(pFeatureLayer) Then
                                        pFeatureLayers.Add(pFeatureLayer.Name)
                                    Else
                                        bInvalid = True
                                    End If
                                End If
                            Case gETSpotMPolyLayerType_CNA 'Spots As MultiPatch
                                If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryMultiPatch And Not pFeatureLayer.FeatureClass.FeatureType = esriFeatureType.esriFTAnnotation Then
                                    If ETG_IsValidRasterCS(pFeatureLayer) Then
                                        pFeatureLayers.Add(pFeatureLayer.Name)
                                    Else
                                        bInvalid = True
                                    End If
                                End If
                            Case gETEventLayerType_CNA  ' all featureclasses
                                ' Event type applies the coordinate check to every valid feature
                                ' layer whatever its shape. Any failure sets bInvalid.
                                If ETG_IsValidRasterCS(pFeatureLayer) Then
                                    pFeatureLayers.Add(pFeatureLayer.Name)
                                Else
                                    bInvalid = True
                                End If
                            Case gETMultiPointLayerType_CNA 'MultiPoint
                                If (pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryMultiPoint) And Not pFeatureLayer.FeatureClass.FeatureType = esriFeatureType.esriFTAnnotation Then
                                    If ETG_IsValidRasterCS(pFeatureLayer) Then
                                        pFeatureLayers.Add(pFeatureLayer.Name)
                                    Else
                                        bInvalid = True
                                    End If
                                End If
                            Case gETAllLayerType 'all but MultiPoint and MultiPatch
                                If Not (pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryMultipoint Or _
                                    pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryMultiPatch) Then
                                    If ETG_IsValidRasterCS(pFeatureLayer) Then
                                        pFeatureLayers.Add(pFeatureLayer.Name)
                                    Else
                                        bInvalid = True
                                    End If
                                End If

                        End Select
                    End If
                End If
                pFeatureLayer = pEnumLayer.Next
            End While
            Return pFeatureLayers
        Catch ex As System.Exception
            ' Unlike the other finders, a failure here is logged before Nothing is returned.
            ' bInvalid keeps whatever value it had reached when the exception occurred.
            ET_WriteLogEntry(Err.Description & ET_GetVerString(), "Getting Projected Feature Layers", False)
            Return Nothing
        Finally
            ETReleaseObject(pDocument)
            ETReleaseObject(pMap)
        End Try
    End Function
    ''' <summary>
    ''' A layer qualifies when it is valid, is a feature layer, is visible if bVis is set, passes
    ''' ETG_IsValidRasterCS, and is a non-annotation polygon class with Z. It must also carry the
    ''' used-flag field plus the ID field or the value field. ET_GfenlaNiaLayers merges this list
    ''' into its own.
    ''' </summary>
    Public Function ETS_GetETTINLayers(Optional ByVal bVis As Boolean = False, Optional ByVal lInvalidCount As Integer = 0) As Collection
        'returns polygon Z feature layers that carry the TIN surface fields
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pDocument As IMxDocument = pApp.Document
        Dim pMap As IMap = pDocument.FocusMap
        Dim pFCLayer As IFeatureClass, pLayer As IFeatureLayer
        Dim pTinLayers As Collection = New Collection
        Dim pEnumLayer As IEnumLayer = Nothing
        Dim pUID As ESRI.ArcGIS.esriSystem.UID = Nothing
        Dim bIsVisible As Boolean, bIsValid As Boolean
        Try
            If pMap.LayerCount = 0 Then Return Nothing
            pUID = New ESRI.ArcGIS.esriSystem.UID
            pUID.Value = BASELAYER_GUID
            ' Layers is called once only to check that it returns something; an enumerator is then
            ' fetched again for the scan. Nothing comes back if Layers gives Nothing.
            Dim pTempLayers As IEnumLayer = pMap.Layers(pUID, True)
            If pTempLayers Is Nothing Then Return Nothing
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()
            pLayer = pEnumLayer.Next
            lInvalidCount = 0
            While Not pLayer Is Nothing
                If pLayer.Valid Then
                    If TypeOf pLayer Is IFeatureLayer Then
                        If bVis Then
                            If pLayer.Visible Then bIsVisible = True Else bIsVisible = False
                        Else
                            bIsVisible = True
                        End If
                        ' Hidden layers skipped under bVis are not counted. lInvalidCount grows
                        ' only for layers considered visible that fail the coordinate check.
                        If bIsVisible Then
                            If ETG_IsValidRasterCS(pLayer) Then
                                bIsValid = True
                            Else
                                lInvalidCount += 1
                                bIsValid = False
                            End If
                        Else
                            bIsValid = False
                        End If
                        If bIsValid Then
                            pFCLayer = pLayer.FeatureClass
                            If pFCLayer.ShapeType = esriGeometryType.esriGeometryPolygon And Not pFCLayer.FeatureType = esriFeatureType.esriFTAnnotation Then
                                Dim pShapeFieldName As String = pFCLayer.ShapeFieldName
                                Dim pFields As IFields = pFCLayer.Fields
                                Dim iIndex As Integer = pFields.FindField(pShapeFieldName)
                                Dim pField As IField = pFields.Field(iIndex)
                                Dim pGeometryDef As IGeometryDef = pField.GeometryDef
                                If pGeometryDef.HasZ Then
                                    Dim iNumIndex As Integer = -1, iPtsIndex As Integer = -1
                                    Dim iIDIndex As Integer = pFCLayer.FindField(ET_DEFAULT_ID_FIELDNAME) ' tin breakline
                                    iNumIndex = pFCLayer.FindField(ET_DEFAULT_POINT_RASTERVALUE_NAME)
                                    iPtsIndex = pFCLayer.FindField(ET_DEFAULT_POINT_IS_USED_NAME)
                                    ' Example: ID field missing (-1), value field at 3, used-flag
                                    ' at 5 gives (False Or True) And True, so the name is added.
                                    ' With the used-flag missing the layer is left out.
                                    If (iIDIndex > -1 Or iNumIndex > -1) And iPtsIndex > -1 Then 'find tinsurfaces only
                                        pTinLayers.Add(pLayer.Name)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                pLayer = pEnumLayer.Next
            End While
            Return pTinLayers
        Catch ex As System.Exception
            Return Nothing
        Finally
            ETReleaseObject(pDocument)
            ETReleaseObject(pMap)
            ETReleaseObject(pEnumLayer)

        End Try
    End Function
    ''' <summary>
    ''' Returns names of valid raster layers whose coordinate system passes and whose pixel type can
    ''' be read. These are filtered by the sType pixel class and, if bSingle is set, by having
    ''' exactly one band. lInvalidCount is ByRef and reports how many layers were rejected as
    ''' invalid.
    ''' </summary>
    Public Function ETG_GetRasterLayers(Optional ByVal bSingle As Boolean = False, Optional ByRef lInvalidCount As Integer = 0, Optional ByVal sType As String = "All") As Collection
        'returns valid raster layers, optionally single band only, filtered by pixel type
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pDocument As IMxDocument = pApp.Document
        Dim pMap As IMap = pDocument.FocusMap
        Dim pRasterLayer As IRasterLayer, pRaster As IRaster, pRasterBands As ESRI.ArcGIS.DataSourcesRaster.IRasterBandCollection, pLayer As ILayer
        Dim sPixelType As String, pRasterLayers As Collection = New Collection
        Dim pEnumLayer As IEnumLayer = Nothing
        Dim pUID As ESRI.ArcGIS.esriSystem.UID = Nothing
        Dim iPixelType As Short
        Dim iError As Long
        Try
            ' An empty map returns before lInvalidCount is reset, so the caller's previous value
            ' survives.
            If pMap.LayerCount = 0 Then Return Nothing
            pUID = New ESRI.ArcGIS.esriSystem.UID
            ' This UID filter differs from the one the TIN and mixed finders use. Non-raster
            ' layers that still come through are skipped by the TypeOf test below.
            pUID.Value = "{D02371C7-35F7-11D2-B1F2-00C04F8EDEFF}"
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()
            pLayer = pEnumLayer.Next
            lInvalidCount = 0
            While Not pLayer Is Nothing
                If pLayer.Valid Then
                    If Not TypeOf pLayer Is IRasterLayer Then GoTo NextLayer
                    ' A failed coordinate check counts toward lInvalidCount and skips the layer
                    ' before the raster is opened.
                    If ETG_IsValidRasterCS(pLayer) Then
                        pRasterLayer = pLayer
                    Else
                        lInvalidCount += 1
                        GoTo NextLayer
                    End If
                    pRaster = ETG_OpenRasterFromLayer(pRasterLayer)
                    ' ETG_GetPixelType returns the type as a string and fills iPixelType with its
                    ' number. A Nothing string marks an unreadable raster, which is counted as
                    ' invalid.
                    sPixelType = ETG_GetPixelType(pRaster, iPixelType)
                    If sPixelType Is Nothing Then
                        lInvalidCount += 1
                        GoTo NextLayer
                    End If
                    If bSingle Then
                        ' The raster is read through its band collection to count bands. A
                        ' multiband raster is skipped when bSingle is set, but it is not counted
                        ' as invalid.
                        pRasterBands = pRaster
                        If pRasterBands.Count = 1 Then
                            Select Case sType
                                Case gETAllLayerType
                                    pRasterLayers.Add(pLayer.Name)
                                Case "Float"
                                    ' ETG_GetPixelType numbers the integer types 1 to 9 and the
                                    ' float types 10 (F32) and 11 (F64). Any other sType adds
                                    ' nothing.
                                    If iPixelType > 9 And iPixelType <= 11 Then pRasterLayers.Add(pLayer.Name)
                                Case "Integer"
                                    ' Integer takes every pixel-type number up to 9, which matches
                                    ' the numbering the comment above describes.
                                    If iPixelType <= 9 Then pRasterLayers.Add(pLayer.Name)
                            End Select
                        End If
                    Else
                        Select Case sType
                            Case gETAllLayerType
                                pRasterLayers.Add(pLayer.Name)
                            Case "Float"
                                ' The same split as above, without the single-band filter.
                                If iPixelType > 9 And iPixelType <= 11 Then pRasterLayers.Add(pLayer.Name)
                            Case "Integer"
                                If iPixelType <= 9 Then pRasterLayers.Add(pLayer.Name)
                        End Select
                    End If
                End If
NextLayer:
                pLayer = pEnumLayer.Next
            End While
            iError = 5
            Return pRasterLayers
        Catch ex As System.Exception
            ' The failure is logged with the iError value and Nothing is returned. Any names
            ' collected so far are lost.
            ET_WriteLogEntry(Err.Description & ET_GetVerString(), "Getting Raster Layers : " & iError, False)
            Return Nothing
        Finally
            ETReleaseObject(pDocument)
            ETReleaseObject(pMap)
            ETReleaseObject(pEnumLayer)
        End Try
    End Function

    ''' <summary>
    ''' Valid is not checked, so a raster layer with a broken data source can still be returned by
    ''' name. Nothing comes back when no raster layer has that name or on error, and only the error
    ''' case is logged.
    ''' </summary>
    Public Function ET_GetRasterLayer(ByVal sRLName As String) As IRasterLayer
        'responsible for getting the Named Raster Layer
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pDocument As IMxDocument = pApp.Document
        Dim pMap As IMap = pDocument.FocusMap
        Dim pEnumLayer As IEnumLayer
        Dim pLayer As ILayer
        Dim pRasterLayer As IRasterLayer = Nothing
        Try
            Dim pUID As New ESRI.ArcGIS.esriSystem.UID
            pUID.Value = "{D02371C7-35F7-11D2-B1F2-00C04F8EDEFF}"
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()
            pLayer = pEnumLayer.Next
            While Not pLayer Is Nothing
                ' Layers that are not rasters are skipped. A feature or TIN layer with the same
                ' name is never returned from here.
                If Not TypeOf pLayer Is IRasterLayer Then GoTo NextLayer
                If pLayer.Name = sRLName Then
                    pRasterLayer = pLayer
                    Return pRasterLayer
                End If
NextLayer:
                pLayer = pEnumLayer.Next
            End While
            Return pRasterLayer
        Catch ex As System.Exception
            ET_WriteLogEntry(Err.Description & ET_GetVerString(), "Error Attempting Raster Layer Acquisition..", False)
            Return Nothing
        Finally
            ETReleaseObject(pDocument)
            ETReleaseObject(pMap)
        End Try
    End Function
    ''' <summary>
    ''' Classifies a name in two passes, checking Valid in both. A raster gives gETPointType and a
    ''' TIN gives gETBreakDelineateType. Otherwise, any valid feature layer with that name gives
    ''' gETPolylineType, whatever its shape type. gETNotValid is returned both when nothing matches
    ''' and on error.
    ''' </summary>
    Public Function ET_GetLayerType(ByVal sName As String) As String
        'returns FC type or type Raster, not valid on error
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pDocument As IMxDocument = pApp.Document
        Dim pMap As IMap = pDocument.FocusMap
        Dim pEnumLayer As IEnumLayer
        Dim pLayer As ILayer
        Dim pFeatureLayer As IFeatureLayer
        Dim pUID As ESRI.ArcGIS.esriSystem.UID = Nothing
        Try
            pUID = New ESRI.ArcGIS.esriSystem.UID
            pUID.Value = "{34C20002-4D3C-11D0-92D8-00805F7C28B0}"
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()
            pLayer = pEnumLayer.Next
            ' The first matching name decides. A valid layer with that name that is neither raster
            ' nor TIN lets the search continue into the feature-layer pass.
            While Not pLayer Is Nothing
                If pLayer.Valid = True Then
                    If pLayer.Name = sName Then
                        If TypeOf pLayer Is IRasterLayer Then
                            Return gETPointType
                        ElseIf TypeOf pLayer Is ITinLayer Then
                            Return gETBreakDelineateType
                        End If
                    End If
                End If
                pLayer = pEnumLayer.Next
            End While
            pUID = New ESRI.ArcGIS.esriSystem.UID
            pUID.Value = BASELAYER_GUID
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()
            pFeatureLayer = pEnumLayer.Next
            While Not pFeatureLayer Is Nothing
                If pFeatureLayer.Valid Then
                    ' No shape, Z or annotation test is applied, so a point or polygon layer also
                    ' yields gETPolylineType.
                    If TypeOf pFeatureLayer Is IFeatureLayer AndAlso pFeatureLayer.Name = sName Then
                        Return gETPolylineType 'esriGeometryPolyline
                    End If
                End If
                pFeatureLayer = pEnumLayer.Next
            End While
            Return gETNotValid
        Catch ex As System.Exception
            ' The locals are cleared before the Finally runs. The Finally therefore passes Nothing
            ' for pMap, while pDocument is still passed as fetched.
            pMap = Nothing
            pLayer = Nothing
            pEnumLayer = Nothing
            pUID = Nothing
            Return gETNotValid
        Finally
            ETReleaseObject(pDocument)
            ETReleaseObject(pMap)
        End Try
    End Function


End Module
End Namespace
