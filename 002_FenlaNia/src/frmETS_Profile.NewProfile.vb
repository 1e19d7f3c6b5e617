' Builds and refreshes the profile chart held by this form when the user supplies a new polyline.
' newProfile recomputes every entry listed in cControl.colNames against the line: surface profiles
' first, then the intersection and point series that depend on them. newVisibilityProfile and
' newProfileCreation instead replace the chart contents with a single visibility profile drawn on
' the map, and updateProfileCreation recomputes that profile under the title saved by
' newProfileCreation. The shared state is _profilePolyline, the mode string _profileMode and the
' collections inside cControl, and both entry points refuse to run while the mode is "Transect
' Profile". The Load and Activated handlers link the window to the ArcMap application and lay out
' the chart beside the tree list.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports FenlaNia.ZalsaZo
Imports App


Partial Public Class frmETS_Profile
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so handlers can attach to these controls through Handles clauses.
    ''' </summary>
    Friend WithEvents ProfileToolButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents FileMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloseMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OptionsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSeparatorOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ViewMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSeparatorTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuSeparatorThree As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ZoomMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintPreviewMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZoomInButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ZoomOutButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolbarSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RefreshButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ScaleTextBox As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ScaleMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents CopyButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents AboutMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Returns the polyline last stored by newProfile or newVisibilityProfile, which is the same
    ''' line updateProfileCreation reuses.
    ''' </summary>
    Public ReadOnly Property pPolyline As IPolyline
        Get
            Return _profilePolyline
        End Get
    End Property

    ''' <summary>
    ''' Exposes _profileMode; the value "Transect Profile" blocks both newProfile and
    ''' newVisibilityProfile.
    ''' </summary>
    Public ReadOnly Property DisplayType As String
        Get
            Return _profileMode
        End Get
    End Property

    ''' <summary>
    ''' Replaces the chart with a visibility profile for pPolyline. The polyline must be stored
    ''' before newProfileCreation runs, because that method reads _profilePolyline rather than
    ''' taking a parameter.
    ''' </summary>
    Public Sub newVisibilityProfile(ByVal pPolyline As IPolyline)

        Try
            If _profileMode = "Transect Profile" Then
                MsgBox("Visibility Profiles are not permitted with Transect Profile workflow renderings.")
                Exit Sub
            End If


            ' Passing Nothing leaves the previous polyline and chart untouched.
            If pPolyline Is Nothing Then Exit Sub

            _profilePolyline = pPolyline
            newProfileCreation()

        Catch ex As Exception
            ' Errors are only logged, not rethrown, so the caller sees no failure.
            LogFile.ET_WriteLogEntry(gstrERROR_CAPTION & ex.Message & SpatialFunctions.ET_GetVerString(), Me.Name & ":frmETS_Profile.newVisibilityProfile", False)
        End Try

    End Sub

    ''' <summary>
    ''' Recomputes every series named in cControl.colNames for pPolyline. The set of series and
    ''' their settings stay as they are; only their point lists and height ranges are replaced.
    ''' </summary>
    Public Sub newProfile(ByVal pPolyline As IPolyline)

        Dim pOlvList As Collection
        Dim pIZ As IZAware
        Dim pItem As Object
        Dim myListItem As layerDef
        Dim pName As String

        Dim pProfile, profPoints As Profile
        Dim p0, pN As profPoint
        Dim pProfPointList As List(Of profPoint)

        Dim pPointBuffer As FenlaNia.ZalsaZo.pPoint


        Try
            If _profileMode = "Transect Profile" Then
                MsgBox("Please create a new Transect Profile workflow rendering to continue.")
                Exit Sub
            End If

            If pPolyline Is Nothing Then Exit Sub

            pOlvList = New Collection
            pIZ = pPolyline
            ' The first pass covers only Profile entries. It must finish before the second pass,
            ' because intersection series interpolate against the Profile named by their Surface.
            For Each myListItem In cControl.colNames
                pName = myListItem.pName
                pItem = cControl.ColProfiles(pName)
                If TypeOf pItem Is FenlaNia.ZalsaZo.Profile Then
                    pProfile = pItem
                    ' "Total Curve" profiles are rebuilt from the line geometry alone through
                    ' setProfile; every other profile is re-sampled from the dataset named pName.
                    If pProfile.Type <> "Total Curve" Then
                        profPoints = SurfaceLayerHelpers.ET_updateChartVC(pName, pPolyline)
                        ' When sampling returns Nothing, a flat placeholder keeps the series
                        ' present. It has two points at station 0 and at the line length with
                        ' height -1000000000, so a 350-unit line gives stations 0 and 350. Setting
                        ' MinHeight 999999999 above MaxHeight -999999999 marks the height range as
                        ' empty.
                        If profPoints Is Nothing Then
                            pProfPointList = New List(Of profPoint)
                            p0.Station = 0
                            p0.Height = -1000000000
                            p0.Type = 1
                            pProfPointList.Add(p0)
                            pN.Station = pPolyline.Length
                            pN.Height = -1000000000
                            pN.Type = 1
                            pProfPointList.Add(pN)
                            pProfile.pointList = pProfPointList
                            pProfile.MinStationing = 0
                            pProfile.MaxStationing = pPolyline.Length
                            pProfile.MinHeight = 999999999
                            pProfile.MaxHeight = -999999999
                            ' The GoTo skips the copy below, which would otherwise dereference the
                            ' Nothing result.
                            GoTo nextIteration
                        End If


                        pProfile.pointList = profPoints.pointList
                        pProfile.MinStationing = profPoints.MinStationing
                        pProfile.MaxStationing = profPoints.MaxStationing
                        pProfile.MinHeight = profPoints.MinHeight
                        pProfile.MaxHeight = profPoints.MaxHeight

                    Else
                        ' Gets the same placeholder handling as above when setProfile returns
                        ' Nothing.
                        profPoints = SurfaceLayerHelpers.setProfile(pPolyline)
                        If profPoints Is Nothing Then
                            pProfPointList = New List(Of profPoint)
                            p0.Station = 0
                            p0.Height = -1000000000
                            p0.Type = 1
                            pProfPointList.Add(p0)
                            pN.Station = pPolyline.Length
                            pN.Height = -1000000000
                            pN.Type = 1
                            pProfPointList.Add(pN)
                            pProfile.pointList = pProfPointList
                            pProfile.MinStationing = 0
                            pProfile.MaxStationing = pPolyline.Length
                            pProfile.MinHeight = 999999999
                            pProfile.MaxHeight = -999999999
                            GoTo nextIteration
                        End If

                        pProfile.pointList = profPoints.pointList
                        pProfile.MinStationing = profPoints.MinStationing
                        pProfile.MaxStationing = profPoints.MaxStationing
                        pProfile.MinHeight = profPoints.MinHeight
                        pProfile.MaxHeight = profPoints.MaxHeight


                    End If
                End If
nextIteration:
            Next
            ' The second pass handles intersection (pInter) and point (pPoint) series; Profile
            ' entries fall through untouched.
            For Each myListItem In cControl.colNames
                pName = myListItem.pName
                pItem = cControl.ColProfiles(pName)
                'search in the collection of profiles the data for the current column name.
                If TypeOf pItem Is FenlaNia.ZalsaZo.pInter Then
                    Dim surfback As pInter
                    surfback = pItem
                    'for the update button is more appropriate to re-read the datasets instead of pointing to them.. 
                    Dim pointList As List(Of sInter)
                    pointList = SurfaceLayerHelpers.ET_fillSurfaceProfile(pPolyline, pName, surfback.NameField)
                    surfback.pointList = pointList

                    Dim altProfile As Profile
                    ' Item(surfback.Surface) looks up the Profile rebuilt in the first pass. A key
                    ' missing from ColProfiles makes Collection.Item throw, which lands in the
                    ' catch and stops every remaining series.
                    altProfile = cControl.ColProfiles.Item(surfback.Surface)
                    SurfaceLayerHelpers.InterpolateProfile(surfback, altProfile)
                ElseIf TypeOf pItem Is FenlaNia.ZalsaZo.pPoint Then
                    'search in the collection of profiles the data for the current column name.
                    pPointBuffer = pItem
                    Dim pointList As List(Of sPoint)
                    pointList = SurfaceLayerHelpers.ET_fillPointProfile(pPolyline, pName, pPointBuffer.Surface, pPointBuffer.NameField, pPointBuffer.Buffer, pPointBuffer.Type, pPointBuffer.elevationType, pPointBuffer.bStacked, pPointBuffer.definitionList)
                    pPointBuffer.pointList = pointList
                    Dim counter2 As Integer = 0
                    ' These are named the reverse of their use: maxH starts high and tracks the
                    ' smallest height, while minH starts low and tracks the largest.
                    Dim maxH As Double = 999999999
                    Dim minH As Double = -999999999
                    If pointList.Count > 0 Then
                        For Each pointItem As sPoint In pointList
                            Dim maxTemp As Double
                            Dim minTemp As Double
                            ' Points with either height at the -1.0E+09 sentinel are left out of
                            ' the range. For example, (bHeight 10, pHeight 15) and (20, 5) end
                            ' with maxH 5 and minH 20, so MinHeight is 5 and MaxHeight is 20.
                            If pointItem.pHeight <> -1.0E+09 And pointItem.bHeight <> -1.0E+09 Then
                                minTemp = Math.Min(pointItem.bHeight, pointItem.pHeight)
                                maxTemp = Math.Max(pointItem.bHeight, pointItem.pHeight)
                                If minTemp < maxH Then maxH = minTemp
                                If maxTemp > minH Then minH = maxTemp
                            End If

                        Next

                        ' If no point passed the filter, the start values remain and both bounds
                        ' fall back to the -1000000000 sentinel.
                        If maxH <> 999999999 Then
                            pPointBuffer.MinHeight = maxH
                        Else
                            pPointBuffer.MinHeight = -1000000000
                        End If
                        If minH <> -999999999 Then
                            pPointBuffer.MaxHeight = minH
                        Else
                            pPointBuffer.MaxHeight = -1000000000
                        End If

                    Else
                        ' An empty point list gets the same sentinel for both bounds.
                        pPointBuffer.MinHeight = -1000000000
                        pPointBuffer.MaxHeight = -1000000000

                    End If
                End If
            Next

            ' Outside animation, the measuring state in WindowInterop is reset and "Elevation
            ' Text" graphics are removed from the map, so readouts tied to the previous line
            ' disappear.
            If bAnimation = False Then
                WindowInterop.IsBusy = True
                WindowInterop.RunningTotal = 0
                WindowInterop.MeasuredLength = 0
                WindowInterop.SegmentLength = 0
                TreeToolStrip.Visible = False
                WindowInterop.CurrentPolyline = Nothing
                GraphicElementHelpers.ETS_DeleteGraphicElements("Elevation Text", True, False)
            End If

            ' The line is stored only after all series are rebuilt, so an exception above leaves
            ' pPolyline pointing to the previous line.
            _profilePolyline = pPolyline
            ' Label points belong to the old line and are dropped in every mode.
            cControl.ColLabelPoints.Clear()

            ' The extent is recomputed from the new height ranges only outside animation; during
            ' animation the axes keep their current extent.
            If bAnimation = False Then
                cControl.calculateExtent()
                cControl.configExtent()
            End If

            ProfileTreeList.RefreshObjects(cControl.colNames)
            Me.Refresh()

        Catch ex As Exception
            LogFile.ET_WriteLogEntry(gstrERROR_CAPTION & ex.Message & SpatialFunctions.ET_GetVerString(), Me.Name & ":frmETS_Profile.newProfile", False)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces everything in the chart with a single profile read under WindowInterop.ProfileName
    ''' along _profilePolyline, which must already be set. The name is also kept in _titleText for
    ''' updateProfileCreation.
    ''' </summary>
    Friend Sub newProfileCreation()
        Try

            Dim pProfile As ZalsaZo.Profile = Nothing
            Dim newProfileFile As String

            newProfileFile = WindowInterop.ProfileName
            _titleText = WindowInterop.ProfileName
            pProfile = SurfaceLayerHelpers.ET_updateChartVC(newProfileFile, _profilePolyline)
            'if successful ...
            If pProfile Is Nothing Then Exit Sub

            'remove old profile to avoid collision
            cControl.ColProfiles.Clear()
            ' Names and label points are cleared together with the profiles so the tree and chart
            ' do not list series that no longer exist.
            cControl.colNames.Clear()
            cControl.ColLabelPoints.Clear()

            'Add new profile
            cControl.ColProfiles.Add(pProfile, pProfile.Name)
            ' The chart is configured only after the new profile is in ColProfiles. The
            ' visibilities built next go into cControl.visCollection, which is later drawn on the
            ' map.
            cControl.configChart()

            'Readjust the chart extent to the extent of the new profile
            cControl.BuildVisibilities(pProfile)
            cControl.configExtent()

            ' The tree is rebound to the rebuilt colNames, and its first row is then refreshed.
            ProfileTreeList.Roots = cControl.colNames

            ProfileTreeList.RefreshItem(ProfileTreeList.Items(0))

            ProfileTreeList.Invalidate()

            GraphicElementHelpers.ETS_DrawVisibilityOnMap(_profilePolyline, cControl.visCollection)
            Me.Refresh()

        Catch ex As Exception
            LogFile.ET_WriteLogEntry(gstrERROR_CAPTION & ex.Message & SpatialFunctions.ET_GetVerString(), Me.Name & ":frmETS_Profile.newProfileCreation", False)
        End Try

    End Sub

    ''' <summary>
    ''' Recomputes the visibility profile for the current polyline under _titleText, so it depends
    ''' on newProfileCreation having run first. Other series and colNames are kept.
    ''' </summary>
    Friend Sub updateProfileCreation()
        Try

            Dim pProfile As ZalsaZo.Profile
            Dim newProfileFile As String = _titleText
            pProfile = SurfaceLayerHelpers.ET_updateChartVC(newProfileFile, _profilePolyline)
            If pProfile Is Nothing Then Exit Sub

            ' Remove followed by Add under the same key replaces the entry. Collection.Remove
            ' throws when the key is absent; the catch then logs it and leaves the chart as it
            ' was.
            cControl.ColProfiles.Remove(pProfile.Name)
            cControl.ColProfiles.Add(pProfile, pProfile.Name)

            cControl.BuildVisibilities(pProfile)
            GraphicElementHelpers.ETS_DrawVisibilityOnMap(_profilePolyline, cControl.visCollection)
            Me.Refresh()

        Catch ex As Exception
            LogFile.ET_WriteLogEntry(gstrERROR_CAPTION & ex.Message & SpatialFunctions.ET_GetVerString(), Me.Name & ":frmETS_Profile.updateProfileCreation", False)
        End Try
    End Sub

    Private Sub frmProfileGraph_zOrderMain(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            Dim AppUI As IApplication
            AppUI = m_App
            ' Runs on Load. It passes the form's handle, index -8 and the ArcMap application
            ' window handle to SetWindowLong, and keeps the returned previous value in
            ' _lastUpdateTicks.
            _lastUpdateTicks = WindowInterop.SetWindowLong(Me.Handle.ToInt32, -8, AppUI.hWnd)

        Catch ex As Exception
            LogFile.ET_WriteLogEntry(gstrERROR_CAPTION & ex.Message & SpatialFunctions.ET_GetVerString(), Me.Name & ":frmETS_Profile.frmProfileGraph_zOrderMain", False)
        End Try
    End Sub

    ''' <summary>
    ''' On each activation the chart is laid out again and the tree rebuilt from cControl.colNames,
    ''' picking up series added or removed since the last activation.
    ''' </summary>
    Private Sub frmETS_Profile_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        Try
            _isReady = ProfileTreeList.Visible

            ' A top strip of 25 pixels is left free. For example, an 800x600 client area with a
            ' 200-pixel tree puts the chart at (200,25) sized 600x575; with the tree hidden it
            ' goes at (1,25) sized 800x575.
            If _isReady = True Then
                Dim abcd = ProfileTreeList.Width
                cControl.Location = New System.Drawing.Point(abcd, 25)
                cControl.Size = New System.Drawing.Size(Me.ClientSize.Width - abcd, Me.ClientSize.Height - 25)
            Else
                cControl.Location = New System.Drawing.Point(1, 25)
                cControl.Size = New System.Drawing.Size(Me.ClientSize.Width, Me.ClientSize.Height - 25)

            End If

            ' In the custom format "<0.0>" the angle brackets are literal characters, so a zScale
            ' of 2 shows "Vertical Scale: <2.0>".
            StatusLabel.Text = "Vertical Scale: " & cControl.zScale.ToString("<0.0>")
            ProfileTreeList.Roots = cControl.colNames
            ProfileTreeList.BuildList()
            cControl.Refresh()

        Catch ex As Exception
            LogFile.ET_WriteLogEntry(gstrERROR_CAPTION & ex.Message & SpatialFunctions.ET_GetVerString(), Me.Name & ":frmETS_Profile.frmETS_Profile_Activated", False)
        End Try

    End Sub

End Class
