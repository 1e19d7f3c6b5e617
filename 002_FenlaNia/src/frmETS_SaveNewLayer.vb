' Lets the user turn a stored elevation profile into a new feature class and add it to the map.
' Picking a surface looks up that profile on the main profile form, places each profile point
' along pPolyline to get X and Y, fills the grid, and records the lowest and highest heights.
' Choosing an output location fills pDetails and the result box, and the save button is enabled
' only when both a surface and a location are set. Saving can first delete an existing class, then
' writes the grid rows as Z-aware points or as one Z-aware polyline.
Imports App

Public Class frmETS_SaveNewLayer
    ''' <summary>
    ''' Main profile form whose cControl.ColProfiles supplies the profile named by the surface combo
    ''' text.
    ''' </summary>
    Dim mForm As FenlaNia.frmETS_Profile
    ''' <summary>
    ''' The caller must set this before a surface is picked, because the grid fill places every
    ''' station along it.
    ''' </summary>
    Public pPolyline As ESRI.ArcGIS.Geometry.IPolyline
    ''' <summary>
    ''' Filled by ChooseFeatureClassLocation, and supplies the replace flag, path, base name and
    ''' full name used when saving.
    ''' </summary>
    Dim pDetails As ETHelperFunctions.FCdetails
    ''' <summary>
    ''' lowElev and highElev hold the height range of the current grid and are passed to
    ''' PE_CreateExportFClass; each surface change rebuilds them.
    ''' </summary>
    Dim lowElev As Double
    Dim highElev As Double

    Public Sub New(ByRef mainForm As FenlaNia.frmETS_Profile)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            mForm = mainForm
            ' Output defaults to point features rather than a polyline.
            PointZOption.Checked = True
            ' Stays disabled until bhChecks finds both a surface and a location.
            SaveButton.Enabled = False
        Catch ex As Exception
            ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString(), Me.Name & ": new() ", False)
        End Try
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveButton.Click
        Try
            'do the dirty work
            If pDetails.classReplace = True Then
                'delete
                If ETHelperFunctions.ET_DeleteFC(pDetails.locationPath, pDetails.baseName, pDetails.locationCategory) = False Then
                    ' A failed delete clears the chosen location and keeps the dialog open, so
                    ' nothing is written over the old class.
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If
            ' saveNewFC logs its own errors and passes them on, so the dialog closes only when the
            ' feature class was written.
            saveNewFC()
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
            Exit Sub

        Catch ex As Exception
            Dim eStr As String = "Error: " & ex.Message & ET_GetVerString()
            Dim bRet As Boolean = ET_WriteLogEntry(eStr, Me.Name & ": btnSave_Click ", False)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DismissButton.Click
        Try
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
            Exit Sub
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Handles both text and selection changes, so one pick may run it twice. Each run rebuilds the
    ''' grid from scratch, so the result is the same.
    ''' </summary>
    Private Sub cmbSurface_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SurfaceComboBox.TextChanged, SurfaceComboBox.SelectedIndexChanged
        Try
            Dim tempStr As String = SurfaceComboBox.Text
            ' The lookup comes before Rows.Clear, so if it throws, the error is logged and the
            ' grid keeps its earlier rows.
            Dim tProfile As FenlaNia.ZalsaZo.Profile = mForm.cControl.ColProfiles.Item(tempStr)
            Dim dNode As FenlaNia.ZalsaZo.profPoint
            Dim pPoint As ESRI.ArcGIS.Geometry.IPoint
            Dim tempPosition As Integer
            Dim currentIndex As Integer = 0
            ' One point object is reused. QueryPoint overwrites it for each node, and its X and Y
            ' are copied into cells at once.
            pPoint = New ESRI.ArcGIS.Geometry.Point
            PointsGrid.Rows.Clear()
            For Each dNode In tProfile.pointList
                ' With asRatio False the station is a distance from the polyline start, and
                ' esriNoExtension pins any station past either end to that endpoint.
                pPolyline.QueryPoint(ESRI.ArcGIS.Geometry.esriSegmentExtension.esriNoExtension, dNode.Station, False, pPoint)
                tempPosition = PointsGrid.Rows.Add
                With PointsGrid.Rows.Item(tempPosition)
                    .Cells("colX").Value = pPoint.X
                    .Cells("colY").Value = pPoint.Y
                    .Cells("colStation").Value = dNode.Station
                    .Cells("colHeight").Value = dNode.Height
                    ' For heights 12, 9 and 15, the first node sets both values to 12, the second
                    ' lowers lowElev to 9, and the third raises highElev to 15.
                    Select Case currentIndex
                        Case 0
                            'reset min/max quickly
                            lowElev = dNode.Height
                            highElev = dNode.Height
                        Case Else
                            If dNode.Height < lowElev Then
                                lowElev = dNode.Height
                            End If
                            If dNode.Height > highElev Then
                                highElev = dNode.Height
                            End If

                    End Select
                End With
                currentIndex = currentIndex + 1
            Next
            ' Re-checks the save button now that the surface text has changed.
            bhChecks()
        Catch ex As Exception
            ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString(), Me.Name & ": cmbSurface_TextChanged ", False)
        End Try
    End Sub
    Private Sub saveNewFC()
        ' With no surface chosen, it returns without writing anything.
        If Len(Trim(SurfaceComboBox.Text)) = 0 Then
            Exit Sub
        Else
            Dim surfRaster As ETS30_100.STE_GenFR
            Dim pApp As ESRI.ArcGIS.Framework.IApplication
            pApp = ETHelperFunctions.m_App
            With pApp
                Dim pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
                Dim pMap As ESRI.ArcGIS.Carto.IMap
                Dim pSR As ESRI.ArcGIS.Geometry.ISpatialReference
                pDoc = .Document
                pMap = pDoc.FocusMap
                pSR = pMap.SpatialReference

                Dim esuCollect As ESRI.ArcGIS.Geometry.IPointCollection = Nothing
                Dim pCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor = Nothing
                surfRaster = New ETS30_100.STE_GenFR
                Try
                    Dim newGeomType As String
                    If PointZOption.Checked = True Then
                        newGeomType = "PointsZ"
                    Else
                        newGeomType = "PolylinesZ"
                    End If

                    Dim pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = surfRaster.PE_CreateExportFClass(pDetails.fullName, newGeomType, lowElev, highElev, CType(pApp, ESRI.ArcGIS.Framework.AppRef))

                    'the height will be the Z value of the data being exported that is reported as a value
                    Dim ETstationFieldIndex As Integer = pFeatClass.FindField("ETstationField")
                    ' Buffered insert cursor: features are held until Flush, so Flush must run
                    ' before the layer is added.
                    pCursor = pFeatClass.Insert(True)
                    ' A single buffer is reused for every insert, with its shape and station
                    ' overwritten for each row.
                    Dim pFBuffer As ESRI.ArcGIS.Geodatabase.IFeatureBuffer = pFeatClass.CreateFeatureBuffer

                    If newGeomType = "PolylinesZ" Then

                        ' The polyline takes its vertices in grid order, which is the order of the
                        ' profile's pointList.
                        esuCollect = New ESRI.ArcGIS.Geometry.Polyline

                    End If

                    For i As Integer = 0 To PointsGrid.Rows.Count - 1
                        'then points
                        Dim tempRow As DataGridViewRow = PointsGrid.Rows.Item(i)
                        Dim pPoint As ESRI.ArcGIS.Geometry.IPoint = New ESRI.ArcGIS.Geometry.Point
                        pPoint.PutCoords(tempRow.Cells("colX").Value, tempRow.Cells("colY").Value)
                        pPoint.Z = tempRow.Cells("colHeight").Value
                        If newGeomType = "PolylinesZ" Then
                            esuCollect.AddPoint(pPoint)
                        Else
                            ' In point mode each grid row becomes its own feature, carrying its
                            ' height as Z.
                            Dim pZAware As ESRI.ArcGIS.Geometry.IZAware = pPoint
                            pZAware.ZAware = True
                            pPoint.SpatialReference = pMap.SpatialReference
                            pPoint.Project(pSR)
                            pFBuffer.Shape = pPoint
                            ' FindField returns -1 when the class has no ETstationField, and then
                            ' only the shape is stored.
                            If ETstationFieldIndex <> -1 Then
                                pFBuffer.Value(ETstationFieldIndex) = tempRow.Cells("colStation").Value.ToString
                            End If
                            pCursor.InsertFeature(pFBuffer)
                        End If

                    Next
                    If newGeomType = "PolylinesZ" Then
                        ' Polyline mode inserts exactly one feature after the loop, and no station
                        ' value is written for it.
                        Dim pPolyline As ESRI.ArcGIS.Geometry.IPolyline = esuCollect
                        Dim pZAware As ESRI.ArcGIS.Geometry.IZAware = pPolyline
                        pZAware.ZAware = True
                        pFBuffer.Shape = pPolyline
                        pCursor.InsertFeature(pFBuffer)
                    End If
                    Dim typeString As String
                    If newGeomType = "PointsZ" Then
                        typeString = "Feature Class"
                    Else
                        typeString = newGeomType
                    End If
                    ' Writes the buffered features so the layer added next shows them.
                    pCursor.Flush()
                    ET_AddLayerToMap(pFeatClass, pMap)
                    MsgBox("Successfully added " & typeString & " " & pDetails.baseName)
                    Exit Sub
                Catch ex As Exception
                    ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString(), Me.Name & ": saveNewFC ", False)
                    ' Rethrowing stops btnSave_Click from setting OK and closing the dialog.
                    Throw
                Finally
                    ' Runs on success and on failure, so the insert cursor is released either way.
                    If pCursor IsNot Nothing Then
                        SpatialFunctions.ETReleaseObject(CObj(pCursor))
                        pCursor = Nothing
                    End If
                    pDoc = Nothing
                    pMap = Nothing
                    pSR = Nothing
                End Try

            End With
        End If
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        Try
            Dim filterStr As String = ETHelperFunctions.ability_createfeature
            ' On success the result box shows the chosen full name. On cancel or failure it is
            ' cleared, which keeps saving disabled.
            If ETHelperFunctions.ChooseFeatureClassLocation(filterStr, pDetails, Me) = True Then
                txtResult.Text = pDetails.fullName
            Else
                txtResult.Text = String.Empty
            End If

            bhChecks()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Enables Save only when the surface text and the result path are both non-empty, for example
    ''' a chosen profile plus a picked location, and otherwise leaves it off.
    ''' </summary>
    Private Sub bhChecks()
        Try
            SaveButton.Enabled = False
            If SurfaceComboBox.Text <> String.Empty Then
                If txtResult.Text <> String.Empty Then
                    SaveButton.Enabled = True
                End If
            End If
        Catch ex As Exception
            ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString(), Me.Name & ": bhChecks ", False)
        End Try
    End Sub

End Class
