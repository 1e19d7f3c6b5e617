' ETS_SurfaceLayerCombo's wiring to the document (written for the build from its callers in
' ETS_SurfaceLayerCombo.vb: OnCreate and the layer handlers call these two).
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports App

Partial Public NotInheritable Class ETS_SurfaceLayerCombo

    ''' <summary>Takes the application's document and focus map and fills the combo with their
    ''' surfaces.</summary>
    Private Sub ETS_InitializeDocument()
        m_application = ETHelperFunctions.m_App
        m_document = CType(m_application.Document, IMxDocument)
        m_map = m_document.FocusMap
        WindowInterop.Options.MapDocument = m_document
        SurfaceLayerHelpers.ETS_PopulateSurfaceLayersCombo(WindowInterop.Options)
    End Sub

    ''' <summary>
    ''' Listens to the document (new or opened: layers refreshed), the map (a layer renamed) and the
    ''' view (layers added, deleted, moved). Called again after every add and refresh, so each
    ''' handler is first removed and then added, and the map of a new document is taken.
    ''' </summary>
    Private Sub ETS_AddEventHandlers()
        m_document = CType(ETHelperFunctions.m_App.Document, IMxDocument)
        m_map = m_document.FocusMap
        If appEvents IsNot Nothing Then
            RemoveHandler appEvents.NewDocument, AddressOf ET_RefreshLayers
            RemoveHandler appEvents.OpenDocument, AddressOf ET_RefreshLayers
        End If
        If appMapEvents IsNot Nothing Then RemoveHandler appMapEvents.LayerNameChanged, AddressOf OnLayerNameChanged
        If appViewEvents IsNot Nothing Then
            RemoveHandler appViewEvents.ItemAdded, AddressOf OnItemAdded
            RemoveHandler appViewEvents.ItemDeleted, AddressOf ET_DeleteLayer
            RemoveHandler appViewEvents.ItemReordered, AddressOf OnItemReordered
        End If
        appEvents = TryCast(m_document, IDocumentEvents_Event)
        appMapEvents = TryCast(m_map, IMapEvents_Event)
        appViewEvents = TryCast(m_map, IActiveViewEvents_Event)
        If appEvents IsNot Nothing Then
            AddHandler appEvents.NewDocument, AddressOf ET_RefreshLayers
            AddHandler appEvents.OpenDocument, AddressOf ET_RefreshLayers
        End If
        If appMapEvents IsNot Nothing Then AddHandler appMapEvents.LayerNameChanged, AddressOf OnLayerNameChanged
        If appViewEvents IsNot Nothing Then
            AddHandler appViewEvents.ItemAdded, AddressOf OnItemAdded
            AddHandler appViewEvents.ItemDeleted, AddressOf ET_DeleteLayer
            AddHandler appViewEvents.ItemReordered, AddressOf OnItemReordered
        End If
    End Sub

    ''' <summary>A group layer, a surface (raster or TIN) or any other layer added.</summary>
    Private Sub OnItemAdded(ByVal Item As Object)
        If TypeOf Item Is ICompositeLayer Then
            ET_AddGroupLayer()
        ElseIf TypeOf Item Is IRasterLayer OrElse TypeOf Item Is ITinLayer Then
            ET_AddSurfaceLayer()
        Else
            ET_AddGeneric()
        End If
    End Sub

    Private Sub OnItemReordered(ByVal Item As Object, ByVal toIndex As Integer)
        ET_MoveDocLayer(Item)
    End Sub

    Private Sub OnLayerNameChanged(ByVal Layer As Object)
        ET_RenameLayer()
    End Sub

End Class
