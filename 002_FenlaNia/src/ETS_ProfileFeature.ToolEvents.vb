' Implements the ArcMap tool's events: picking a feature with a click, turning its shape into a
' single-part polyline, and passing that line to SurfaceLayerHelpers.newVisibilityProfile.
' OnCreate stores the application in ETHelperFunctions.m_App only when the hook is an
' IMxApplication, and Enabled and every handler read it back from there, so nothing works until
' OnCreate has run. The profile layer is named by WindowInterop.ProfileName and must match a fixed
' layer-type string from StringTable. Errors are written through LogFile with the version string
' appended instead of being rethrown.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports App

#Region "Class Methods"
Partial Public NotInheritable Class ETS_ProfileFeature

    Public Overrides Sub OnCreate(ByVal hook As Object)
        Try
            If hook Is Nothing Then Exit Sub
            If TypeOf hook Is IMxApplication Then
                ' Later handlers take the application from this shared field rather than from the
                ' hook.
                ETHelperFunctions.m_App = hook
                ' Disable if it is not ArcMap
                MyBase.m_enabled = blnEnabled
                m_application = ETHelperFunctions.m_App
                m_Doc = m_application.Document
                m_pActiveView = m_Doc.ActiveView
                m_pViewEvents = m_pActiveView
            Else
                ' Any host other than ArcMap leaves the tool permanently disabled.
                MyBase.m_enabled = False
            End If
        Catch ex As Exception
            Dim sMsg As String = ex.Message & SpatialFunctions.ET_GetVerString()
            Dim sTitle As String = StringTable.sw(47075)
            Dim bPmode As Boolean = False
            Dim bxXML As Boolean = LogFile.ET_WriteLogEntry(sMsg, sTitle, bPmode)
            Exit Sub
        End Try
    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            ' The document and view are read again on every query, so switching documents or views
            ' takes effect at once.
            m_application = ETHelperFunctions.m_App
            m_Doc = m_application.Document
            m_pActiveView = m_Doc.ActiveView
            Dim activeMap As IMap = TryCast(m_pActiveView, IMap)
            ' The active view is a map only in data view, so the tool is disabled in layout view.
            If activeMap Is Nothing Then
                Return False
            End If
            If WindowInterop.ProfileName <> String.Empty Then
                If LayerFinder.ET_GetLayerType(WindowInterop.ProfileName) = StringTable.sw(47130) Then
                    Dim pLayer As IFeatureLayer = LayerFinder.ET_getLayer(WindowInterop.ProfileName)
                    Dim lfc As IFeatureClass = pLayer.FeatureClass
                    ' A feature class with Z values is enough on its own; otherwise the tool stays
                    ' enabled only if ET_GfenlaNiaLayers returns a non-empty collection.
                    If SpatialFunctions.ET_FCHasZ(lfc) Then
                        blnEnabled = True
                    Else
                        Dim sLayers As New Collection
                        sLayers = LayerFinder.ET_GfenlaNiaLayers(StringTable.sw(43214), True, 0)
                        If sLayers Is Nothing Then
                            blnEnabled = False
                        Else
                            If sLayers.Count = 0 Then
                                blnEnabled = False
                            Else
                                blnEnabled = True
                            End If
                        End If
                    End If
                Else
                    blnEnabled = False
                End If
            Else
                blnEnabled = False
            End If
            Return blnEnabled
        End Get
    End Property

    Public Overrides Sub OnClick()
        Try
            m_application = ETHelperFunctions.m_App
            m_Doc = m_application.Document
            m_pActiveView = m_Doc.FocusMap
            ' Stores the display transformation and screen display of the focus map for later use;
            ' the refresh then redraws the view when the tool is picked.
            m_DT = m_pActiveView.ScreenDisplay.DisplayTransformation
            m_pViewEvents = m_pActiveView
            m_screenDisplay = m_pActiveView.ScreenDisplay
            m_pActiveView.Refresh()
        Catch ex As Exception
            MsgBox(StringTable.sw(47145) & ex.Message)
            Dim sMsg As String = ex.Message & SpatialFunctions.ET_GetVerString()
            Dim sTitle As String = StringTable.sw(47214)
            Dim bPmode As Boolean = False
            Dim bxXML As Boolean = LogFile.ET_WriteLogEntry(sMsg, sTitle, bPmode)
            Exit Sub
        Finally
            ' m_Doc is passed to ETReleaseObject after each handler, which is why every handler
            ' fetches the document again from the application first.
            SpatialFunctions.ETReleaseObject(CObj(m_Doc))
        End Try
    End Sub

    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        m_application = ETHelperFunctions.m_App
        m_Doc = m_application.Document
        pMAp = m_Doc.FocusMap
        Dim v As IActiveView = pMAp
        Dim fcur As IFeatureCursor = Nothing
        Try
            ' An empty profile name or a layer of the wrong type makes the click do nothing.
            If WindowInterop.ProfileName = "" Then Exit Sub
            If LayerFinder.ET_GetLayerType(WindowInterop.ProfileName) <> StringTable.sw(47130) Then Exit Sub
            Dim pFE As IFeatureLayer = LayerFinder.ET_getLayer(WindowInterop.ProfileName)
            If pFE Is Nothing Then Exit Sub
            Dim gds As IGeoDataset = pFE
            Dim fsr As ISpatialReference = gds.SpatialReference
            Dim fc As IFeatureClass = pFE.FeatureClass
            ' The pixel position is converted to map coordinates and tagged with the map's spatial
            ' reference, so the search envelope has a known source frame before projection.
            Dim ptt As IPoint = v.ScreenDisplay.DisplayTransformation.ToMapPoint(X, Y)
            ptt.SpatialReference = pMAp.SpatialReference
            Dim searchEnv As IEnvelope = ptt.Envelope
            ' The point's zero-size envelope grows by the document search tolerance as an absolute
            ' amount, because asRatio is False.
            searchEnv.Expand(m_Doc.SearchTolerance, m_Doc.SearchTolerance, False)
            searchEnv.SpatialReference = pMAp.SpatialReference
            ' Project needs the envelope's source reference, set just above, to move it into the
            ' layer's coordinates for the query.
            searchEnv.Project(fsr)
            ' Counting first lets an empty hit end with a beep, without opening a cursor.
            Dim count As Integer = SpatialFunctions.ET_CountFeaturesSpatialy(searchEnv, fc, fsr, StringTable.sw(47267))
            If count = 0 Then
                Beep()
                Exit Sub
            End If
            fcur = SpatialFunctions.ET_FindFeaturesSpatialy(searchEnv, fc, fsr, StringTable.sw(47267))
            ' Only the first feature returned is used, even if several lie within the tolerance.
            Dim pFeature As IFeature = fcur.NextFeature
            ' ShapeCopy is used so the boundary and projection steps below do not alter the
            ' feature's own geometry.
            Dim pGeom As IGeometry = pFeature.ShapeCopy

            Dim pPL As IPolyline
            If pGeom.GeometryType = esriGeometryType.esriGeometryPolygon Then
                Dim pTopO As ITopologicalOperator2 = pGeom
                ' A polygon with a hole has a boundary made of two paths (outer ring plus hole),
                ' so GeometryCount is 2 and the click is rejected.
                pPL = pTopO.Boundary
                Dim CC As IGeometryCollection = pPL
                If CC.GeometryCount > 1 Then
                    MsgBox(StringTable.sw(47288))
                    Return
                End If
            ElseIf pGeom.GeometryType = esriGeometryType.esriGeometryPolyline Then
                pPL = CType(pGeom, IPolyline)
                Dim CC As IGeometryCollection = pPL
                ' Multipart polylines are rejected the same way; the profile needs one continuous
                ' path.
                If CC.GeometryCount > 1 Then
                    Dim k As MsgBoxResult
                    k = MsgBox(StringTable.sw(47288))
                    Return
                End If
            Else
                Dim m As MsgBoxResult
                ' Points, multipoints and any other geometry type are refused with a message.
                m = MsgBox(StringTable.sw(47373))
                Exit Sub
            End If

            ' The line is tagged with the feature's reference and projected to the layer's, so the
            ' profile receives it in layer coordinates.
            pPL.SpatialReference = pFeature.Shape.SpatialReference
            pPL.Project(fsr)

            'Create the profile
            GraphicElementHelpers.ETS_DeleteGraphicElements(StringTable.sw(43355), True, False)
            SurfaceLayerHelpers.newVisibilityProfile(pPL, StringTable.sw(43445))
        Catch ex As Exception
            Dim j As MsgBoxResult
            j = MsgBox(StringTable.sw(47145) & ex.Message)
            Dim sMsg As String = ex.Message & SpatialFunctions.ET_GetVerString()
            Dim sTitle As String = StringTable.sw(47464)
            Dim bPmode As Boolean = False
            Dim bxXML As Boolean = LogFile.ET_WriteLogEntry(sMsg, sTitle, bPmode)
            Exit Sub
        Finally
            SpatialFunctions.ETReleaseObject(CObj(m_Doc))
            SpatialFunctions.ETReleaseObject(CObj(pMAp))
            ' fcur stays Nothing when the count was zero, so the cursor is released only if one
            ' was opened.
            If fcur IsNot Nothing Then SpatialFunctions.ETReleaseObject(CObj(fcur))
        End Try
    End Sub

End Class
#End Region
