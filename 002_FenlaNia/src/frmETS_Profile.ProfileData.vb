' Drives the actions of the profile window's menus and toolbars. It loads or reloads profile files
' and projects, adds elevation-surface and feature-layer profiles to the chart control, opens
' export dialogs and shows statistics. Most handlers read the profile list in cControl.colNames
' and the shared _profilePolyline, pass them to a helper or a child dialog, and route any new
' profile through addNewProfile. _profileFileName holds the last file that loaded successfully,
' and ReloadProfile only asks for a file while it is empty. Every handler catches all exceptions
' and only logs them, so a failure leaves the form in whatever state it had reached.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports App

Partial Public Class frmETS_Profile
    Inherits System.Windows.Forms.Form

#Region " Windows Form Backbone "

    ''' <summary>
    ''' Set only after a load call returns True. While it is still Nothing, VB treats it as equal to
    ''' String.Empty, so the first reload opens the file dialog instead.
    ''' </summary>
    Private _profileFileName As String 'file name of file storing profiles

#End Region

    ''' <summary>
    ''' Uses only the first entry of the 1-based collection. If that entry is not an
    ''' ZalsaZo.Profile, nothing is rebuilt. An empty collection throws here and the Catch only
    ''' logs it.
    ''' </summary>
    Public Sub updateVisibility()
        Try
            Dim pProfile As Object = cControl.ColProfiles.Item(1)
            If TypeOf pProfile Is ZalsaZo.Profile Then
                Dim p As ZalsaZo.Profile = CType(pProfile, ZalsaZo.Profile)

                ' configChart, BuildVisibilities and configExtent run in this order before the map
                ' drawing. The drawing is then given cControl.visCollection together with the same
                ' _profilePolyline that the profile was built along.
                cControl.configChart()
                cControl.BuildVisibilities(p)
                cControl.configExtent()
                GraphicElementHelpers.ETS_DrawVisibilityOnMap(_profilePolyline, cControl.visCollection)
            End If
        Catch ex As Exception
            ' Every handler in this class logs the same way. The second argument joins the form
            ' name with a string that is different for each handler, so a log entry shows which
            ' action failed.
            LogFile.ET_WriteLogEntry(StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString(), Me.Name & StringTable.sw(68033), False)
        End Try
    End Sub


#Region "Button Actions"
    ''' <summary>
    ''' Shows or hides ProfileTreeList and shifts the layout by 200 pixels. The two branches are
    ''' exact inverses, so toggling twice gives back the original geometry. _isReady records which
    ''' state is current.
    ''' </summary>
    Private Sub TogglePanel(ByVal e As Object, ByVal g As System.EventArgs) Handles EditMenuItem.Click

        Try
            ' True means the tree panel is currently shown, so this branch collapses it.
            If (_isReady = True) Then
                Me.ProfileTreeList.Visible = False
                ' Moving Left and shrinking Width by the same amount keeps the right edge fixed.
                ' For example, Left 100 and Width 900 become Left 300 and Width 700, and the right
                ' edge stays at 1000.
                Me.Left += 200
                Me.Width -= 200

                ' Form-relative children move left by 200 to fill the space the hidden tree
                ' leaves. cControl also grows by 200 so that its right edge keeps its place.
                Me.cControl.Left -= 200
                Me.cControl.Width += 200

                Me.MainMenuStrip.Left -= 200
                Me.MainToolStrip.Left -= 200
                Me.SecondaryToolStrip.Left -= 200
                Me.TreeToolStrip.Left -= 200
                ' The menu item's caption switches between two fixed strings so that it describes
                ' the next toggle.
                Me.EditMenuItem.Text = StringTable.sw(68068)
                _isReady = False
            Else
                ' Mirror of the collapse branch. The form widens to the left by 200 and every
                ' child moves right to make room for the tree again.
                Me.ProfileTreeList.Visible = True
                Me.Left -= 200
                Me.Width += 200

                Me.cControl.Left += 200
                Me.cControl.Width -= 200

                Me.MainMenuStrip.Left += 200
                Me.MainToolStrip.Left += 200
                Me.SecondaryToolStrip.Left += 200
                Me.TreeToolStrip.Left += 200
                Me.EditMenuItem.Text = StringTable.sw(62865)
                _isReady = True
            End If
        Catch ex As Exception
            LogFile.ET_WriteLogEntry(StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString(), Me.Name & StringTable.sw(68113), False)
        End Try

    End Sub
    ''' <summary>
    ''' Runs the load call on the remembered file. If no file has been loaded yet, it falls back to
    ''' the same dialog flow as OpenProfileFile.
    ''' </summary>
    Private Sub ReloadProfile(ByVal e As Object, ByVal g As System.EventArgs) Handles ews.Click

        Try

            If _profileFileName = String.Empty Then

                If SaveFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then

                    If (LayerFieldNames.lf(SaveFileDialog.FileName, _profileMode, cControl)) Then

                        ' The name is stored only after LayerFieldNames.lf returns True, so a
                        ' failed attempt keeps _profileFileName empty and the next reload prompts
                        ' again.
                        _profileFileName = SaveFileDialog.FileName

                        ' The title suffix depends on whether _profileMode equals one fixed
                        ' string. Any other mode, including an empty one, gets the second suffix.
                        If _profileMode = StringTable.sw(42539) Then
                            Me.Text = _profileFileName & StringTable.sw(68146)
                        Else
                            Me.Text = _profileFileName & StringTable.sw(68187)
                        End If
                    Else
                        MsgBox(StringTable.sw(68216))
                    End If
                End If
            Else
                ' When reloading a remembered file, the title is left unchanged. Only a False
                ' result is reported, with the same message as a failed first load.
                If Not LayerFieldNames.lf(_profileFileName, _profileMode, cControl) Then
                    MsgBox(StringTable.sw(68216))
                End If
            End If

        Catch ex As Exception
            LogFile.ET_WriteLogEntry(StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString(), Me.Name & StringTable.sw(68319), False)
        End Try

    End Sub

    ''' <summary>
    ''' Always asks for a file, even if one is already remembered. On success it replaces
    ''' _profileFileName and the title; on failure both keep their previous values.
    ''' </summary>
    Private Sub OpenProfileFile(ByVal e As Object, ByVal g As System.EventArgs) Handles eys.Click
        Try

            If SaveFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Guards against an OK result with an empty name before the load call is made.
                If SaveFileDialog.FileName <> String.Empty Then

                    If (LayerFieldNames.lf(SaveFileDialog.FileName, _profileMode, cControl)) Then
                        _profileFileName = SaveFileDialog.FileName
                        If _profileMode = StringTable.sw(42539) Then
                            Me.Text = _profileFileName & StringTable.sw(68146)
                        Else
                            Me.Text = _profileFileName & StringTable.sw(68187)
                        End If
                    Else
                        MsgBox(StringTable.sw(68216))
                    End If
                End If
            End If

        Catch ex As Exception
            LogFile.ET_WriteLogEntry(StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString(), Me.Name & StringTable.sw(68362), False)
        End Try

    End Sub

    ''' <summary>
    ''' The chosen path is read from the child dialog's text box after it closes with OK. It is
    ''' passed to LayerFieldNames.lh together with cControl and _profilePolyline.
    ''' </summary>
    Private Sub OpenProject(ByVal e As Object, ByVal g As System.EventArgs) Handles ewp.Click

        Dim pOpenProject As frmETS_OpenProject
        Dim bLoad As Boolean
        Dim fileLoc As String

        Try

            pOpenProject = New frmETS_OpenProject(Me)
            If (pOpenProject.ShowDialog() = Windows.Forms.DialogResult.OK) Then

                'load the file
                fileLoc = pOpenProject.FileNameTextBox.Text
                bLoad = LayerFieldNames.lh(fileLoc, Me.cControl, _profilePolyline)

                If bLoad Then
                    ' _profileFileName and the title change only when lh returns True. A project
                    ' path is then treated like a profile file for later reloads.
                    ProfileTreeList.Roots = Me.cControl.colNames


                    _profileFileName = fileLoc

                    If _profileMode = StringTable.sw(42539) Then
                        Me.Text = _profileFileName & StringTable.sw(68146)
                    Else
                        Me.Text = _profileFileName & StringTable.sw(68187)
                    End If

                End If
                ' Runs whether or not lh returned True, so after any OK the tree always shows the
                ' current contents of colNames.
                ProfileTreeList.Roots = Me.cControl.colNames
            End If

        Catch ex As Exception
            LogFile.ET_WriteLogEntry(StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString(), Me.Name & StringTable.sw(68409), False)
        End Try

    End Sub

    ''' <summary>
    ''' Offers only elevation surfaces that do not yet have a profile, plus one fixed entry when the
    ''' profile line carries Z values. The chosen entry is turned into a profile by one of two
    ''' helpers and then added.
    ''' </summary>
    Private Sub AddProfile(ByVal e As Object, ByVal g As System.EventArgs) Handles eya.Click

        Dim pSfLayers As Microsoft.VisualBasic.Collection
        Dim surfList As List(Of String)

        Dim profLayer As ZalsaZo.layerDef
        Dim pProfNameExists As Boolean
        Dim j As Integer
        Dim pForm As frmETS_AddSurface
        Dim pos As System.Drawing.Point
        Dim surfName As String

        Dim pNewProfile As ZalsaZo.Profile

        Try

            'collection of the list of surface layer names
            pSfLayers = LayerFinder.ET_GfenlaNiaLayers(StringTable.sw(43214), False, 0)

            surfList = New List(Of String)


            ' A Nothing result and an empty collection get the same message and the same early
            ' exit.
            If pSfLayers Is Nothing Then
                MsgBox(StringTable.sw(68452))
                Exit Sub
            End If

            If pSfLayers.Count = 0 Then
                MsgBox(StringTable.sw(68452))
                Exit Sub
            End If

            'first check if there are any new surfaces available.
            For j = 1 To pSfLayers.Count

                'loop through the list of profile layer names and check that they
                'are nothing in profiles match elevation surfaces
                pProfNameExists = False
                ' Matching is by exact name against every entry in colNames, whatever its type.
                ' For example, surfaces A, B and C with an existing profile named B give surfList
                ' A and C.
                For Each profLayer In cControl.colNames

                    If pSfLayers.Item(j).ToString = profLayer.pName Then
                        pProfNameExists = True
                        Exit For
                    End If

                Next profLayer

                'if it was not detected that the elevation surface already has a profile
                If Not pProfNameExists Then
                    surfList.Add(pSfLayers.Item(j).ToString)
                End If
            Next

            ' CType throws if _profilePolyline does not implement IZAware, and that exception ends
            ' in the Catch. Without Z awareness, the fixed entry is never offered.
            If CType(_profilePolyline, IZAware).ZAware = True Then
                Dim zExists As Boolean = False
                For Each profLayer In Me.cControl.colNames
                    If profLayer.pName = StringTable.sw(66778) Then
                        zExists = True
                        Exit For
                    End If
                Next profLayer
                ' The fixed entry is added at most once and only if no existing profile already
                ' uses that name.
                If Not zExists Then surfList.Add(StringTable.sw(66778))

            End If

            ' This is reached when every surface is already profiled. It reuses the message shown
            ' when there are no surfaces at all.
            If surfList.Count = 0 Then

                MsgBox(StringTable.sw(68452))
                Exit Sub
            End If

            surfName = String.Empty

            pForm = New frmETS_AddSurface(Me)
            pForm.profNames = surfList
            ' Places the dialog 20 pixels right of and 40 pixels below the form's corner. Negative
            ' coordinates are clamped to 0, so a form at (-50, 10) gives (0, 50).
            pos = New System.Drawing.Point(Me.Location.X + 20, Me.Location.Y + 40)

            If pos.X < 0 Then pos.X = 0
            If pos.Y < 0 Then pos.Y = 0
            pForm.Location = pos

            If pForm.ShowDialog = Windows.Forms.DialogResult.OK Then

                surfName = pForm.SurfaceComboBox.Text

                ' The fixed entry is built from the polyline alone with setProfile. Any surface
                ' name is passed to ET_updateChartVC together with the polyline.
                If surfName <> StringTable.sw(66778) Then

                    pNewProfile = SurfaceLayerHelpers.ET_updateChartVC(surfName, _profilePolyline)

                Else
                    pNewProfile = SurfaceLayerHelpers.setProfile(_profilePolyline)

                End If

                ' A Nothing result from either helper is skipped without a message.
                If pNewProfile IsNot Nothing Then

                    Me.addNewProfile(pNewProfile)

                End If

            End If '(for pform)


        Catch ex As Exception
            LogFile.ET_WriteLogEntry(StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString(), Me.Name & StringTable.sw(68646), False)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a profile built from a feature layer. Polygon and polyline layers become a pInter,
    ''' point layers become a pPoint, and both are cut along _profilePolyline.
    ''' </summary>
    Private Sub AddLayerProfile(ByVal e As Object, ByVal g As System.EventArgs) Handles exr.Click

        Dim allFLayers As Collection
        Dim profZFile As String

        'these lists contain profile names that are suitable/unsuitable for adding a new layer.
        Dim suitable As List(Of String)
        Dim unsuitable As List(Of String)
        Dim layerList As List(Of String)
        Dim j As Integer 'loop variable
        Dim layer As ZalsaZo.layerDef

        Dim pAddLayer As frmETS_AddLayer

        Dim sname As String
        Dim dtype As String
        Dim gfield As String
        Dim height As Single
        Dim surface As String
        Dim elevation As String
        Dim stacked As Boolean
        Dim def As List(Of ZalsaZo.graphDefinition)

        Dim pFeatureLayer As IFeatureLayer
        Dim pFeatureClass As IFeatureClass
        Dim pDataset As IDataset
        Dim pWorkspace As IWorkspace
        Dim layerSource As String

        Try

            profZFile = StringTable.sw(28743)

            allFLayers = LayerFinder.ET_GetFeatureLayers(profZFile, False)

            If allFLayers Is Nothing Then
                MsgBox(StringTable.sw(68687))
                Exit Sub
            End If
            If allFLayers.Count = 0 Then
                MsgBox(StringTable.sw(68687))
                Exit Sub
            End If


            suitable = New List(Of String)
            unsuitable = New List(Of String)
            layerList = New List(Of String)

            ' Profiles whose pType equals the fixed surface type can be chosen as the target
            ' surface. Every other profile name is recorded so that its layer is not offered
            ' again.
            For Each layer In cControl.colNames

                If layer.pType = StringTable.sw(41447) Then
                    suitable.Add(layer.pName)
                Else
                    unsuitable.Add(layer.pName)
                End If

            Next layer

            For j = 1 To allFLayers.Count

                If unsuitable IsNot Nothing Then
                    ' A feature layer is offered only if no non-surface profile already has its
                    ' name.
                    If Not unsuitable.Contains(allFLayers.Item(j).ToString) Then layerList.Add(allFLayers.Item(j).ToString)
                Else
                    layerList.Add(allFLayers.Item(j).ToString)
                End If
            Next

            If layerList.Count = 0 Then
                MsgBox(StringTable.sw(68687))
                Exit Sub
            End If


            pAddLayer = New frmETS_AddLayer()
            pAddLayer.profNames = suitable
            pAddLayer.layerNames = layerList


            If pAddLayer.ShowDialog = Windows.Forms.DialogResult.OK Then
                'get or set the fields
                sname = pAddLayer.cmbLay.Text
                surface = pAddLayer.cmbSurface.Text
                gfield = pAddLayer.FieldListCombo.Text
                dtype = pAddLayer.displayType

                elevation = pAddLayer.RecordTypeCombo.Text
                ' CSng throws if the buffer text is not numeric. The Catch then logs the error and
                ' no profile is added.
                height = CSng(pAddLayer.BufferTextBox.Text)
                stacked = pAddLayer.StackedCheck.Checked
                def = pAddLayer.defList

                pFeatureLayer = LayerFinder.ET_getLayer(sname)
                pFeatureClass = pFeatureLayer.FeatureClass
                pDataset = CType(pFeatureClass, IDataset)
                pWorkspace = pDataset.Workspace
                ' The source string is the workspace path and the dataset's browse name, joined by
                ' a fixed string. It is stored on the profile as its Source.
                layerSource = pWorkspace.PathName & StringTable.sw(28253) & pDataset.BrowseName

                ' Only polygon, polyline and point classes produce a profile. Any other shape type
                ' adds nothing, but the form is still refreshed.
                If pFeatureClass.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon _
                        Or pFeatureClass.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline Then
                    Dim pTiInterProfiles As List(Of ZalsaZo.sInter) = SurfaceLayerHelpers.ET_fillSurfaceProfile(_profilePolyline, sname, gfield)
                    Dim pInterProfile As New ZalsaZo.pInter(sname)

                    pInterProfile.NameField = gfield
                    ' Type marks which of the two shapes the intersections came from. The same
                    ' fixed strings are used as for other profile types.
                    If pFeatureClass.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon Then
                        pInterProfile.Type = StringTable.sw(41308)
                    ElseIf pFeatureClass.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline Then
                        pInterProfile.Type = StringTable.sw(41281)
                    End If
                    pInterProfile.Source = layerSource
                    pInterProfile.Surface = surface
                    pInterProfile.pointList = pTiInterProfiles
                    addNewProfile(pInterProfile)

                ElseIf pFeatureClass.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint Then
                    'add point feature
                    Dim pTiVectorProfiles As List(Of ZalsaZo.sPoint) = SurfaceLayerHelpers.ET_fillPointProfile(_profilePolyline, sname, surface, gfield, height, dtype, elevation, stacked, def)
                    Dim pVecProfile As New ZalsaZo.pPoint(sname)

                    'set definitions and heights
                    pVecProfile.NameField = gfield
                    pVecProfile.Type = dtype
                    pVecProfile.Source = layerSource
                    pVecProfile.Surface = surface
                    pVecProfile.Buffer = height
                    pVecProfile.definitionList = def
                    pVecProfile.elevationType = elevation
                    pVecProfile.bStacked = stacked
                    pVecProfile.pointList = pTiVectorProfiles

                    Dim bottom As Double
                    Dim top As Double
                    Dim zTop As Double
                    Dim zBot As Double
                    ' Min and max start at opposite sentinels. -1000000000.0 marks a missing
                    ' height, and any pair with a missing value is left out.
                    bottom = 999999999.0
                    top = -999999999.0

                    If pTiVectorProfiles.Count > 0 Then
                        For Each pair As ZalsaZo.sPoint In pTiVectorProfiles
                            ' For example, pairs (bHeight 10, pHeight 15), (20, 5) and (-1e9, 7)
                            ' give bottom 5 and top 20, and the third pair is skipped.
                            If pair.pHeight <> -1000000000.0 And pair.bHeight <> -1000000000.0 Then
                                zBot = Math.Min(pair.bHeight, pair.pHeight)
                                zTop = Math.Max(pair.bHeight, pair.pHeight)
                                If zBot < bottom Then bottom = zBot
                                If zTop > top Then top = zTop
                            End If
                        Next pair
                        ' If every pair was skipped, the seeds are still in place and both limits
                        ' are stored as the missing-height value. An empty list gets the same
                        ' result in the Else branch.
                        If bottom <> 999999999.0 Then
                            pVecProfile.MinHeight = bottom
                        Else
                            pVecProfile.MinHeight = -1000000000.0
                        End If
                        If top <> -999999999.0 Then
                            pVecProfile.MaxHeight = top
                        Else
                            pVecProfile.MaxHeight = -1000000000.0
                        End If
                    Else
                        pVecProfile.MinHeight = -1000000000.0
                        pVecProfile.MaxHeight = -1000000000.0
                    End If

                    addNewProfile(pVecProfile)

                End If

                ' Refreshes the form after any OK, including when the shape type added nothing.
                Me.Refresh()
            End If

        Catch ex As Exception
            LogFile.ET_WriteLogEntry(StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString(), Me.Name & StringTable.sw(68861), False)
        End Try
    End Sub

    ''' <summary>
    ''' Requires a point or polyline feature layer from ETS_GetFirstFeatureLayer. Its name is shown
    ''' in the dialog; without such a layer, only a message appears.
    ''' </summary>
    Private Sub SaveToLayer(ByVal e As Object, ByVal g As System.EventArgs) Handles eyk.Click

        Dim player As ZalsaZo.layerDef
        Dim pPoly As IFeatureLayer
        Dim geomTypes As List(Of ESRI.ArcGIS.Geometry.esriGeometryType)

        Dim form As frmETS_SaveInLayer

        Try

            geomTypes = New List(Of ESRI.ArcGIS.Geometry.esriGeometryType)
            geomTypes.Add(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint)
            geomTypes.Add(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline)

            pPoly = SurfaceLayerHelpers.ETS_GetFirstFeatureLayer(geomTypes, True, False)

            If pPoly IsNot Nothing Then
                form = New frmETS_SaveInLayer(Me)

                form.LayerLabel.Text = pPoly.Name

                'load the layer names
                For Each player In Me.cControl.colNames

                    ' Only surface-type profiles are listed. SaveNewLayer, SaveData and ShowStats
                    ' fill their combo boxes with the same filter.
                    If player.pType = StringTable.sw(41447) Then
                        form.SurfaceComboBox.Items.Add(player.pName)
                    End If

                Next player

                ' The polyline must be set before ShowDialog, because the dialog is modal and is
                ' used only while it is open.
                form.pPolyline = _profilePolyline
                form.ShowDialog()
            Else
                MsgBox(StringTable.sw(68898))

            End If

        Catch ex As Exception
            LogFile.ET_WriteLogEntry(StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString(), Me.Name & StringTable.sw(69084), False)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the new-layer export dialog with the surface profiles and the profile line. Unlike
    ''' SaveToLayer, it needs no existing target layer.
    ''' </summary>
    Private Sub SaveNewLayer(ByVal e As Object, ByVal g As EventArgs) Handles eyl.Click

        Dim form As frmETS_SaveNewLayer
        Dim player As ZalsaZo.layerDef

        Try

            form = New frmETS_SaveNewLayer(Me)

            For Each player In Me.cControl.colNames

                If player.pType = StringTable.sw(41447) Then

                    form.SurfaceComboBox.Items.Add(player.pName)
                End If

            Next player

            form.pPolyline = _profilePolyline
            form.ShowDialog()
        Catch ex As Exception
            LogFile.ET_WriteLogEntry(StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString(), Me.Name & StringTable.sw(69141), False)
        End Try

    End Sub
    ''' <summary>
    ''' Opens the data export dialog, filled the same way as the other export dialogs.
    ''' </summary>
    Private Sub SaveData(ByVal e As Object, ByVal g As System.EventArgs) Handles eym.Click

        Dim player As ZalsaZo.layerDef
        Dim form As frmETS_SaveData

        Try

            form = New frmETS_SaveData(Me)

            'load the layer names
            For Each player In Me.cControl.colNames

                If player.pType = StringTable.sw(41447) Then

                    form.SurfaceComboBox.Items.Add(player.pName)
                End If

            Next player

            form.pPolyline = _profilePolyline
            form.ShowDialog()

        Catch ex As Exception
            LogFile.ET_WriteLogEntry(StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString(), Me.Name & StringTable.sw(69190), False)
        End Try

    End Sub
    ''' <summary>
    ''' Opens the statistics dialog for a surface profile chosen along the current profile line.
    ''' </summary>
    Private Sub ShowStats(ByVal e As Object, ByVal g As System.EventArgs) Handles ezf.Click

        Dim player As ZalsaZo.layerDef
        Dim form As frmETS_Stats

        Try

            form = New frmETS_Stats(Me)


            'load the layer names
            For Each player In Me.cControl.colNames

                If player.pType = StringTable.sw(41447) Then
                    form.SurfaceComboBox.Items.Add(player.pName)
                End If

            Next player

            ' The same polyline is shared with the dialog, so statistics cover the line the chart
            ' was built from.
            form.pPolyline = _profilePolyline

            form.ShowDialog()

        Catch ex As Exception
            LogFile.ET_WriteLogEntry(StringTable.sw(28451) & ex.Message & SpatialFunctions.ET_GetVerString(), Me.Name & StringTable.sw(69257), False)
        End Try

    End Sub
#End Region

End Class
