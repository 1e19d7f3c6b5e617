' A dialog that lists the points of one profile from the main profile form with their map
' coordinates and saves them as features in the layer being edited. Choosing a surface looks up
' that profile in the main form's cControl.ColProfiles and places each station along pPolyline to
' fill the grid. Save then reads the grid back. The caller must set the public pPolyline before a
' surface is chosen, because the grid fill measures along it. Saving needs an active edit session
' and a current edit layer: a line layer gets one polyline built from all rows, and any other
' layer gets one point feature per row.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Display
Imports App
Public Class frmETS_SaveInLayer
    ''' <summary>
    ''' Holds the form passed to the constructor; the surface handler reads its profile collection.
    ''' </summary>
    Dim pMainForm As frmETS_Profile
    Public pPolyline As IPolyline
    Public Sub New(ByRef mainForm As frmETS_Profile)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            pMainForm = mainForm
        Catch ex As Exception
            LogFile.ET_WriteLogEntry("ошибка при проверке на наличия объекта в таблице атрибутов - " & ex.Message & SpatialFunctions.ET_GetVerString, Name & ".new", False)
        End Try

    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveButton.Click
        Try
            ' FillInLayer rethrows on failure, so the catch skips setting OK and the dialog stays
            ' open; its early returns (blank name, no edit session, no current layer) still close
            ' the dialog with OK.
            FillInLayer()
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            LogFile.ET_WriteLogEntry("ошибка при проверке на наличия объекта в таблице атрибутов - " & ex.Message & SpatialFunctions.ET_GetVerString, Name & ".btnSave_Click", False)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Try
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs on both typing and list selection. If the lookup by the typed text throws, the
    ''' exception is logged before the grid is cleared, so the previous rows stay.
    ''' </summary>
    Private Sub cmbSurface_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SurfaceComboBox.TextChanged, SurfaceComboBox.SelectedIndexChanged
        Dim pPoint As IPoint
        Dim pProfile As ZalsaZo.Profile
        Dim sProfile As String
        Dim iRow As Integer
        Dim pProfPoint As ZalsaZo.profPoint
        Dim pRowDG As DataGridViewRow
        Try
            sProfile = SurfaceComboBox.Text
            pProfile = pMainForm.cControl.ColProfiles(sProfile)
            ' One point object is reused: QueryPoint overwrites it on each pass, and its X and Y
            ' are copied into the cells as numbers before the next query.
            pPoint = New PointClass
            ProfileGrid.Rows.Clear()
            For Each pProfPoint In pProfile.pointList
                ' With esriNoExtension and asRatio False, Station is a distance from the
                ' polyline's start, and a distance past either end gives that end point.
                pPolyline.QueryPoint(esriSegmentExtension.esriNoExtension, pProfPoint.Station, False, pPoint)
                iRow = ProfileGrid.Rows.Add
                pRowDG = ProfileGrid.Rows(iRow)
                With pRowDG
                    .Cells(ColumnX.Name).Value = pPoint.X
                    .Cells(ColumnY.Name).Value = pPoint.Y
                    .Cells(ColumnStation.Name).Value = pProfPoint.Station
                    .Cells(ColumnHeight.Name).Value = pProfPoint.Height
                End With

            Next
        Catch ex As Exception
            LogFile.ET_WriteLogEntry("ошибка при проверке на наличия объекта в таблице атрибутов - " & ex.Message & SpatialFunctions.ET_GetVerString, Name & ".cmbSurface_TextChanged", False)
        End Try

    End Sub

    Private Sub FillInLayer()
        Dim iLenText As Integer
        Dim iInt As Integer
        Dim pApp As IApplication
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pPolylineEdit As IPolyline
        Dim pCollection As IPointCollection
        Dim pSpRefProj As ISpatialReference
        Dim pInvalidEnv As IInvalidArea
        Dim Editor As IEditor
        Dim errMes As String
        Dim pUID As UID
        Dim layerShapeType As String
        Dim pPoint As IPoint
        Dim pZAware As IZAware
        Dim pEditLayers As IEditLayers
        Dim pGeoDataSet As IGeoDataset
        Dim pFCursor As IFeatureCursor
        Dim pFBuffer As IFeatureBuffer
        Dim pFClass As IFeatureClass
        Dim pFLayer As IFeatureLayer
        Dim pField As Integer
        Dim bInOperation As Boolean

        ' A blank or whitespace-only surface name writes nothing.
        iLenText = Len(Trim(SurfaceComboBox.Text))
        If iLenText = 0 Then
            Exit Sub
        End If

        pApp = ETHelperFunctions.m_App
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        pCollection = Nothing

        Try
            ' edit mode
            pUID = New UID
            pUID.Value = "esriEditor.Editor"
            Editor = pApp.FindExtensionByCLSID(pUID)
            ' Outside an edit session the method returns without a message.
            If Not Editor.EditState = esriEditState.esriStateEditing Then
                Exit Sub
            End If

            pEditLayers = Editor
            pFLayer = pEditLayers.CurrentLayer
            If pFLayer Is Nothing Then
                Exit Sub
            End If
            pGeoDataSet = pFLayer
            pSpRefProj = pGeoDataSet.SpatialReference
            pFClass = pFLayer.FeatureClass
            ' FindField gives -1 when the field is absent; then the station is not written and a
            ' message follows the save.
            pField = pFClass.FindField("LevelHigh")
            layerShapeType = SpatialFunctions.ET_GetShapeType(pFClass)
            ' A buffered insert cursor may hold features until the Flush below. One feature buffer
            ' is reused for every insert.
            pFCursor = pFClass.Insert(True)
            pFBuffer = pFClass.CreateFeatureBuffer

            pInvalidEnv = New InvalidArea
            pInvalidEnv.Display = Editor.Display

            ' Groups all inserts into one undoable operation. bInOperation lets the catch abort
            ' only an operation that was started.
            Editor.StartOperation()
            bInOperation = True

            If layerShapeType = "line" Then
                pCollection = New Polyline
            End If

            For iInt = 0 To ProfileGrid.Rows.Count - 1
                Dim pRow As DataGridViewRow
                pRow = ProfileGrid.Rows(iInt)
                pPoint = New PointClass
                pPoint.PutCoords(pRow.Cells(ColumnX.Name).Value, pRow.Cells(ColumnY.Name).Value)
                pPoint.Z = pRow.Cells(ColumnHeight.Name).Value

                If layerShapeType = "line" Then
                    pCollection.AddPoint(pPoint)
                Else
                    ' The point's envelope goes into the redraw area before projection, so it is
                    ' in map coordinates. The point is then tagged with the map's reference and
                    ' projected into the layer's reference.
                    pZAware = pPoint
                    pZAware.ZAware = True
                    pInvalidEnv.Add(pPoint.Envelope)
                    pPoint.SpatialReference = pMap.SpatialReference
                    pPoint.Project(pSpRefProj)
                    pFBuffer.Shape = pPoint
                    If pField <> -1 Then
                        ' The station is stored as text in LevelHigh.
                        pFBuffer.Value(pField) = pRow.Cells(ColumnStation.Name).Value.ToString
                    End If
                    pFCursor.InsertFeature(pFBuffer)
                End If
            Next

            ' Rows are joined in grid order into one polyline, which is projected the same way as
            ' the points.
            If layerShapeType = "line" Then
                pPolylineEdit = pCollection
                pZAware = pPolylineEdit
                pZAware.ZAware = True
                pInvalidEnv.Add(pPolylineEdit.Envelope)
                pPolylineEdit.SpatialReference = pMap.SpatialReference
                pPolylineEdit.Project(pSpRefProj)
                pFBuffer.Shape = pPolylineEdit
                pFCursor.InsertFeature(pFBuffer)
            End If

            ' Writes buffered features before the operation is closed, so the undo step contains
            ' them.
            pFCursor.Flush()
            Editor.StopOperation("Создание линии")
            bInOperation = False
            pInvalidEnv.Invalidate(esriScreenCache.esriAllScreenCaches)

            If layerShapeType = "line" Then
                errMes = "Дуги"
            Else
                errMes = layerShapeType
            End If
            ' This message appears after the features are already saved.
            If pField = -1 Then MsgBox("В текущем слое - " & errMes & " отсутствует таблица с полями для создания" & pFLayer.Name)

        Catch ex As Exception
            LogFile.ET_WriteLogEntry("ошибка при проверке на наличия объекта в таблице атрибутов - " & ex.Message & SpatialFunctions.ET_GetVerString, Name & ".frmETS_AddAddressLine", False)
            If bInOperation Then
                Editor.AbortOperation()
            End If
            ' The rethrow reaches btnSave_Click, which logs the error a second time.
            Throw
        Finally
            ' Finally also runs on the early Exit Subs above, so pFCursor can still be Nothing
            ' here.
            If pFCursor IsNot Nothing Then
                SpatialFunctions.ETReleaseObject(CObj(pFCursor))
            End If
            pMxDoc = Nothing
            pMap = Nothing
        End Try
    End Sub

End Class
