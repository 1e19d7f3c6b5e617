' Lays out a profile from the parent frmETS_Profile as map geometry along pPolyline. Each profile
' point's station finds a point on the line, and its height, taken relative to a base and
' multiplied by a Z scale, becomes a sideways offset from that point. Main_CalcVertices fills four
' shared geometry lists. Preview draws those lists as named graphic elements, and Save writes them
' as features into a new feature class that is added to the focus map. Both actions recompute from
' the current inputs, so pPolyline must be set before either runs.
#Region "Imports"
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ETS30_100
Imports App
#End Region

Public Class frmETS_ProfileOnView

#Region "Global Variable declarations"
    ''' <summary>
    ''' Path the profile is laid along, set by the caller. Stations are measured along it, and its
    ''' vertices decide where profile segments break.
    ''' </summary>
    Public pPolyline As IPolyline
    Private pFormProfile As frmETS_Profile
    ''' <summary>
    ''' Height that maps to zero offset. It is read from txtBase on every calculation, and offsets
    ''' are measured from it.
    ''' </summary>
    Private m_base As Double = 0
    Private sSide As String
    ''' <summary>
    ''' Base line through every station point, built as one polyline by Main_CalcVertices.
    ''' </summary>
    Private pOffsetLine As IPolyline
    ''' <summary>
    ''' These lists are rebuilt on every calculation and shared by drawing and export. They hold the
    ''' profile line pieces through the offset ends, the cross lines at vertex points, and the cross
    ''' lines at the other data points.
    ''' </summary>
    Private pOffsetSegments As List(Of IPolyline)
    Private pCrossSegments As List(Of IPolyline)
    Private pDataSegments As List(Of IPolyline)

    Private sProfileName As String
    ''' <summary>
    ''' Copied from the save dialog. bExport_Line gates the profile pieces, bExport_Vertex the base
    ''' line, bExport_Points the vertex cross lines, and bExport_Base the data-point cross lines.
    ''' </summary>
    Private bExport_Line As Boolean
    Private bExport_Vertex As Boolean
    Private bExport_Points As Boolean

    Private bExport_Base As Boolean

    ''' <summary>
    ''' These names tag the drawn graphics and fill the exported name field, so drawing, deleting,
    ''' grouping and export all find the same geometry by them.
    ''' </summary>
    Private Const ProfileLineLayerName As String = "ETSProfile_ProfileLine"
    Private Const ProfileBaseLineLayerName As String = "ETSProfile_ProfileBase"
    Private Const ProfileVertexLayerName As String = "ETSProfile_ProfileVertex"
    Private Const ProfilePointsLayerName As String = "ETSProfile_ProfileDataPoint"
    Private Const ProfileGroupLayerName As String = "ETSProfile_Profile"
#End Region

#Region "Object constructor"
    ''' <summary>
    ''' Starts on the left side, with the Z scale and base copied from the parent form's chart
    ''' control.
    ''' </summary>
    Public Sub New(ByRef mainForm As frmETS_Profile)
        MyBase.New()
        Me.InitializeComponent()
        Try
            pFormProfile = mainForm
            INI_FormControls()
            Me.opLeft.Checked = True
            ' Formatted with the application's culture so the text matches what the user would
            ' type in that locale.
            Me.txtZScale.Text = pFormProfile.cControl.zScale.ToString(ETHelperFunctions.g_oc.GetCulture())
            Me.txtBase.Text = pFormProfile.cControl.chartPane.chartBase.ToString(ETHelperFunctions.g_oc.GetCulture())

            ' Setting the text boxes above fires TextChanged. The buttons are forced off here so
            ' they stay disabled until a surface is chosen.
            Me.cmdSave.Enabled = False
            Me.cmdPreview.Enabled = False
            Me.cmdOK.Enabled = False

        Catch ex As Exception
            ' The error is logged but not rethrown, so the form still opens with whatever controls
            ' were initialised.
            Dim sProcedureName As String = "ETS_ProfileOnView_Load"
            Dim sErrorMsg As String = ETHelperFunctions.m_RM_Controls.GetString("ETS_MSG_512") & ex.Message & SpatialFunctions.ET_GetVerString()
            LogFile.ET_WriteLogEntry(sErrorMsg, Me.Name & sProcedureName, False)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Handles both typing and list selection, so either way of choosing a surface re-checks the
    ''' buttons.
    ''' </summary>
    Private Sub cmbSurface_TextChanged(sender As Object, e As EventArgs) Handles cmbSurface.TextChanged, cmbSurface.SelectedIndexChanged
        Try
            CheckOkButtonsStatus()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtZScale_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtZScale.KeyPress
        Try
            Dim box As TextBox = CType(sender, TextBox)
            Dim ch As Char = e.KeyChar
            ' Setting e.Handled to True suppresses the keystroke, so the filter's result decides
            ' whether the character reaches the box.
            e.Handled = SpatialFunctions.FilterNumericKey(box, ch, False)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtZScale_TextChanged(sender As Object, e As EventArgs) Handles txtZScale.TextChanged
        Try
            CheckOkButtonsStatus()

        Catch ex As Exception
        End Try
    End Sub
    Private Sub txtBase_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtBase.KeyPress
        Try
            Dim box As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)
            Dim ch As Char = e.KeyChar
            e.Handled = SpatialFunctions.FilterNumericKey(box, ch, False)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtBase_TextChanged(sender As Object, e As EventArgs) Handles txtBase.TextChanged
        Try
            CheckOkButtonsStatus()

        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Each colour button stores its own colour in BackColor. Drawing and the saved settings read
    ''' it back from there.
    ''' </summary>
    Private Sub cmdSetColour(sender As Object, e As EventArgs) Handles _
    cmdCrossColor.Click, cmdLineColor.Click, cmdVertColor.Click, cmdDataColor.Click
        Try
            Dim pButton As System.Windows.Forms.Button = CType(sender, System.Windows.Forms.Button)
            Me.optionColorDialog.Color = pButton.BackColor
            Dim dlgResult As System.Windows.Forms.DialogResult = Me.optionColorDialog.ShowDialog
            ' On Cancel the button keeps its previous colour.
            If dlgResult = Windows.Forms.DialogResult.Cancel Then Exit Try
            pButton.BackColor = Me.optionColorDialog.Color
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdPreview_Click(sender As Object, e As EventArgs) Handles cmdPreview.Click
        Try
            ' Saves the settings first so they are kept even if the calculation fails. Old
            ' graphics are deleted before recomputing, so a failed calculation leaves nothing
            ' drawn.
            INI_SaveDefaultGraphicSettingstoINI()
            REFRESH_DeleteGraphicElements()
            Main_CalcVertices()
            REFRESH_DRAW_GraphicElements()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Try

            ' The save dialog's boxes start checked only for the groups that would be drawn.
            Dim fSaveAsLayer As New frmETS_SaveGraphicsAsLayer
            fSaveAsLayer.ProfileBox.Text = cmbSurface.Text
            ' BaseCheck writes the base line, VertCheck the vertex cross lines, and DataCheck the
            ' data-point lines. Each box is pre-checked from the style combo that draws the same
            ' geometry, unless that combo is set to the ETS_OP_000 entry.
            fSaveAsLayer.ProfileCheck.Checked = Not (Me.cmbLineStyle.Text = m_RM_Options.GetString("ETS_OP_000"))

            fSaveAsLayer.BaseCheck.Checked = Not (Me.cmbCrossStyle.Text = m_RM_Options.GetString("ETS_OP_000"))

            fSaveAsLayer.VertCheck.Checked = Not (Me.cmbVertStyle.Text = m_RM_Options.GetString("ETS_OP_000"))
            fSaveAsLayer.DataCheck.Checked = Not (Me.cmbDataStyle.Text = m_RM_Options.GetString("ETS_OP_000"))

            If fSaveAsLayer.ShowDialog = Windows.Forms.DialogResult.OK Then

                sProfileName = fSaveAsLayer.txtResult.Text
                bExport_Line = fSaveAsLayer.ProfileCheck.Checked
                bExport_Vertex = fSaveAsLayer.BaseCheck.Checked
                bExport_Points = fSaveAsLayer.VertCheck.Checked
                bExport_Base = fSaveAsLayer.DataCheck.Checked

                ' Recomputed from the current inputs so the export matches them even without a
                ' Preview. If it throws, the Catch skips the export.
                Main_CalcVertices()

                Main_ExportGraphicsToLayer()

            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Try
            ' Groups all four named graphic sets under one group name before closing.
            Dim asTypes As New List(Of String)
            asTypes.Add(ProfileLineLayerName)
            asTypes.Add(ProfileBaseLineLayerName)
            asTypes.Add(ProfileVertexLayerName)
            asTypes.Add(ProfilePointsLayerName)
            GraphicElementHelpers.ETS_GroupGraphicsByName(ProfileGroupLayerName, asTypes, True)
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Try
            ' The FormClosed handler then deletes the named preview graphics.
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

#Region "Form INI_"
    Private Sub INI_FormControls()
        Dim i As Integer
        Dim sListItems() As String
        Try
            Me.cmbLineStyle.Items.Clear()
            Me.cmbCrossStyle.Items.Clear()
            Me.cmbVertStyle.Items.Clear()
            Me.cmbDataStyle.Items.Clear()
            ' All four style lists share this order, and their SelectedIndex is passed to the
            ' drawing call as the style. The last entry, ETS_OP_000, is the one that turns drawing
            ' and default export off for a group.
            sListItems = New String() {m_RM_Options.GetString("ETS_OP_005"), _
            m_RM_Options.GetString("ETS_OP_006"), _
            m_RM_Options.GetString("ETS_OP_007"), _
            m_RM_Options.GetString("ETS_OP_034"), _
            m_RM_Options.GetString("ETS_OP_035"), _
            m_RM_Options.GetString("ETS_OP_000")}
            Me.cmbLineStyle.Items.AddRange(sListItems)
            Me.cmbCrossStyle.Items.AddRange(sListItems)
            Me.cmbVertStyle.Items.AddRange(sListItems)
            Me.cmbDataStyle.Items.AddRange(sListItems)

            ' Restores the last used styles, widths and colours saved by
            ' INI_SaveDefaultGraphicSettingstoINI.
            Me.cmbLineStyle.Text = AppConfig.Settings.GrLineStyle
            Me.cmbCrossStyle.Text = AppConfig.Settings.GrCrossStyle
            Me.cmbVertStyle.Text = AppConfig.Settings.GrVertStyle
            Me.cmbDataStyle.Text = AppConfig.Settings.GrDataStyle

            Me.cmbLineWidth.Items.Clear()
            Me.cmbCrossWidth.Items.Clear()
            Me.cmbVertWidth.Items.Clear()
            Me.cmbDataWidth.Items.Clear()
            ' Widths are offered as the text 1 to 5 and parsed with CInt when drawing.
            For i = 1 To 5
                Me.cmbLineWidth.Items.Add(i.ToString)
                Me.cmbCrossWidth.Items.Add(i.ToString)
                Me.cmbVertWidth.Items.Add(i.ToString)
                Me.cmbDataWidth.Items.Add(i.ToString)
            Next i
            Me.cmbLineWidth.Text = AppConfig.Settings.GrLineWidth
            Me.cmbCrossWidth.Text = AppConfig.Settings.GrCrossWidth
            Me.cmbVertWidth.Text = AppConfig.Settings.GrVertWidth
            Me.cmbDataWidth.Text = AppConfig.Settings.GrDataWidth
            Me.cmdLineColor.BackColor = AppConfig.Settings.GrLineColor
            Me.cmdCrossColor.BackColor = AppConfig.Settings.GrCrossColor
            Me.cmdVertColor.BackColor = AppConfig.Settings.GrVertColor
            Me.cmdDataColor.BackColor = AppConfig.Settings.GrDataColor
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Main_"
    ''' <summary>
    ''' Walks the profile points in order. Each point extends the base line, and points with a real
    ''' height also get a cross line from the station to its offset. A point whose Type has bit 0
    ''' set closes the current profile piece and, when a further polyline vertex exists, starts a
    ''' new piece. The log entry is rethrown so callers stop before drawing or export.
    ''' </summary>
    Private Sub Main_CalcVertices()
        Dim iVert As Integer
        Dim dHeight As Double
        Dim pVertex As IPoint
        Dim iPoint As Integer
        Dim pLinePoints As IPointCollection
        Dim pStationPoint As IPoint
        Dim pBaseLine As IPointCollection
        Dim pSegment As IPointCollection
        Dim pProfile As ZalsaZo.Profile
        Dim sSurface As String
        Dim pPrevPoint As IPoint
        Dim pOffset As IPolyline
        Dim dZScale As Double
        Try
            sSurface = Me.cmbSurface.Text
            pStationPoint = New PointClass
            pPrevPoint = New PointClass
            pVertex = New PointClass
            pSegment = Nothing
            dZScale = 10
            pLinePoints = CType(pPolyline, IPointCollection)
            pOffsetSegments = New List(Of IPolyline)
            pCrossSegments = New List(Of IPolyline)
            pDataSegments = New List(Of IPolyline)
            ' The profile is looked up by the surface combo's text, so that text must match a key
            ' in ColProfiles.
            pProfile = CType(pFormProfile.cControl.ColProfiles(sSurface), ZalsaZo.Profile)
            iPoint = 0
            If Me.opLeft.Checked Then
                sSide = "Left"
            Else
                sSide = "Right"
            End If
            ' Parsed with CDbl. Text that is not numeric throws and aborts the calculation.
            dZScale = CDbl(Me.txtZScale.Text)
            m_base = CDbl(Me.txtBase.Text)
            pBaseLine = New PolylineClass
            For Each pProfPoint As ZalsaZo.profPoint In pProfile.pointList
                ' Station is a distance along pPolyline, not a ratio. esriNoExtension keeps the
                ' point on the line even past its ends.
                pPolyline.QueryPoint(esriSegmentExtension.esriNoExtension, CDbl(pProfPoint.Station), False, pStationPoint)
                ' The first point seeds pPrevPoint and opens the first profile piece.
                If iPoint = 0 Then
                    pPrevPoint.PutCoords(pStationPoint.X, pStationPoint.Y)
                    ' The second polyline vertex sets the direction used for the first cross line.
                    pVertex = pLinePoints.Point(1)
                    ' Points with exactly this height value get no cross line. They only add their
                    ' station to the base line and the profile piece.
                    If pProfPoint.Height = -1000000000.0 Then
                        pBaseLine.AddPoint(pPrevPoint)
                        pSegment = New PolylineClass
                        pSegment.AddPoint(pPrevPoint)
                    Else
                        ' For example, height 125, base 100 and Z scale 10 give an offset of (125
                        ' - 100) * 10 = 250 map units.
                        dHeight = (pProfPoint.Height - m_base) * dZScale
                        If sSide = "Right" Then
                            pOffset = SurfaceLayerHelpers.CreateOffsetLine(pStationPoint, pVertex, dHeight, True)
                        Else
                            pOffset = SurfaceLayerHelpers.CreateOffsetLine(pVertex, pStationPoint, dHeight, False)
                        End If
                        pCrossSegments.Add(pOffset)
                        pBaseLine.AddPoint(pPrevPoint)
                        pSegment = New PolylineClass
                        pSegment.AddPoint(pOffset.ToPoint)
                    End If
                    iVert = 0
                Else
                    ' pVertex now holds the current station. pPrevPoint holds the last point that
                    ' closed a step.
                    pVertex.PutCoords(pStationPoint.X, pStationPoint.Y)
                    If pProfPoint.Height = -1000000000.0 Then
                        ' At a bit-0 point with no height, the piece continues through the
                        ' station, and iVert still advances while a following vertex exists.
                        If (pProfPoint.Type And 1) = 1 Then
                            pBaseLine.AddPoint(pVertex)
                            pSegment.AddPoint(pVertex)
                            pPrevPoint.PutCoords(pVertex.X, pVertex.Y)
                            ' Keeps iVert + 2 a valid index. With 4 polyline points, iVert stops
                            ' at 2.
                            If iVert + 2 < pLinePoints.PointCount Then
                                iVert = iVert + 1
                            End If
                        Else
                            pBaseLine.AddPoint(pVertex)
                            pSegment.AddPoint(pVertex)
                        End If
                    Else
                        ' The Right and Left branches pass the two points in opposite order with
                        ' opposite flags, so the offset falls on the chosen side.
                        dHeight = (pProfPoint.Height - m_base) * dZScale
                        If sSide = "Right" Then
                            pOffset = SurfaceLayerHelpers.CreateOffsetLine(pPrevPoint, pVertex, dHeight, False)
                        Else
                            pOffset = SurfaceLayerHelpers.CreateOffsetLine(pVertex, pPrevPoint, dHeight, True)
                        End If
                        ' Closes the current piece at this offset end. A piece enters
                        ' pOffsetSegments only when a bit-0 point with a height closes it.
                        If (pProfPoint.Type And 1) = 1 Then
                            pCrossSegments.Add(pOffset)
                            pBaseLine.AddPoint(pVertex)
                            pSegment.AddPoint(pOffset.ToPoint)
                            pPrevPoint.PutCoords(pVertex.X, pVertex.Y)
                            pOffsetSegments.Add(CType(pSegment, IPolyline))
                            If iVert + 2 < pLinePoints.PointCount Then
                                ' The next polyline vertex gives the direction for a second cross
                                ' line from the same station, and that line's end starts the next
                                ' piece.
                                pVertex = pLinePoints.Point(iVert + 2)
                                If sSide = "Right" Then
                                    pOffset = SurfaceLayerHelpers.CreateOffsetLine(pPrevPoint, pVertex, dHeight, True)
                                Else
                                    pOffset = SurfaceLayerHelpers.CreateOffsetLine(pVertex, pPrevPoint, dHeight, False)
                                End If
                                pSegment = New PolylineClass
                                pSegment.AddPoint(pOffset.ToPoint)
                                pCrossSegments.Add(pOffset)
                                iVert = iVert + 1
                            End If
                        Else
                            ' Other points get a data cross line, and the piece passes through its
                            ' offset end.
                            pDataSegments.Add(pOffset)
                            pBaseLine.AddPoint(pVertex)
                            pSegment.AddPoint(pOffset.ToPoint)
                            pPrevPoint.PutCoords(pVertex.X, pVertex.Y)
                        End If
                    End If
                End If
                iPoint = iPoint + 1
            Next
            ' The base line is kept as one polyline spanning every station.
            pOffsetLine = CType(pBaseLine, IPolyline)
        Catch ex As Exception
            Dim sProcedureName As String = "Main_CalcVertices"
            Dim sErrorMsg As String = ETHelperFunctions.m_RM_Controls.GetString("ETS_MSG_512") & ex.Message & SpatialFunctions.ET_GetVerString()
            LogFile.ET_WriteLogEntry(sErrorMsg, Me.Name & sProcedureName, False)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Draws data lines, vertex cross lines, the base line and then the profile pieces. Any group
    ''' whose style is ETS_OP_000 is skipped.
    ''' </summary>
    Private Sub REFRESH_DRAW_GraphicElements()
        Dim pDataLine As IPolyline
        Dim pVertLine As IPolyline
        Dim pLine As IPolyline
        Try
            Dim pColor As System.Drawing.Color
            For Each pDataLine In pDataSegments
                If Me.cmbDataStyle.Text <> m_RM_Options.GetString("ETS_OP_000") Then
                    pColor = Me.cmdDataColor.BackColor
                    GraphicElementHelpers.ETS_DrawPolyline(pDataLine, True, ProfilePointsLayerName, pColor.ToArgb(), CInt(Me.cmbDataWidth.Text), Me.cmbDataStyle.SelectedIndex)
                End If
            Next
            For Each pVertLine In pCrossSegments
                If Me.cmbVertStyle.Text <> m_RM_Options.GetString("ETS_OP_000") Then
                    pColor = Me.cmdVertColor.BackColor
                    GraphicElementHelpers.ETS_DrawPolyline(pVertLine, True, ProfileVertexLayerName, pColor.ToArgb(), CInt(Me.cmbVertWidth.Text), Me.cmbVertStyle.SelectedIndex)
                End If
            Next
            If Me.cmbCrossStyle.Text <> m_RM_Options.GetString("ETS_OP_000") Then
                pColor = Me.cmdCrossColor.BackColor
                GraphicElementHelpers.ETS_DrawPolyline(pOffsetLine, True, ProfileBaseLineLayerName, pColor.ToArgb(), CInt(Me.cmbCrossWidth.Text), Me.cmbCrossStyle.SelectedIndex)
            End If
            For Each pLine In pOffsetSegments
                If Me.cmbLineStyle.Text <> m_RM_Options.GetString("ETS_OP_000") Then
                    pColor = Me.cmdLineColor.BackColor
                    GraphicElementHelpers.ETS_DrawPolyline(pLine, True, ProfileLineLayerName, pColor.ToArgb(), CInt(Me.cmbLineWidth.Text), Me.cmbLineStyle.SelectedIndex)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Creates a new feature class named from the save dialog and inserts the enabled groups, each
    ''' feature tagged with its group name. Errors are logged, not rethrown, and the cursor and
    ''' buffer are released in Finally.
    ''' </summary>
    Private Sub Main_ExportGraphicsToLayer()
        Dim pGEOMS As STE_GenFR
        Dim pApp As IApplication = CType(ETHelperFunctions.m_App, IApplication)
        Dim pMap As IMap
        Dim pMxDoc As IMxDocument = CType(pApp.Document, IMxDocument)
        pMap = pMxDoc.FocusMap
        pGEOMS = New STE_GenFRClass
        Dim pInFeatureBuffer As IFeatureBuffer = Nothing
        Dim pInFeCursor As IFeatureCursor = Nothing
        Try
            Dim iFID As Integer
            Dim pInputFClass As IFeatureClass
            Dim i As Integer
            Dim pLine As IPolyline
            Dim pCross As IPolyline
            Dim pVert As IPolyline
            Dim pDataPoint As IPolyline

            ' The returned class receives every feature below.
            pInputFClass = pGEOMS.PE_CreateProfileFClass(sProfileName, m_LastExportFolderCode, CType(pApp, AppRef))
            ' Insert(True) opens a buffered insert cursor, so features are only written reliably
            ' after Flush.
            pInFeCursor = pInputFClass.Insert(True)
            pInFeatureBuffer = pInputFClass.CreateFeatureBuffer
            ' FindField returns -1 when the name field is missing. The features are then written
            ' without a name.
            iFID = pInputFClass.FindField(m_FieldNames.GetString("ETS_FN_001"))

            If bExport_Line Then
                For i = 0 To pOffsetSegments.Count - 1
                    pLine = pOffsetSegments.Item(i)
                    pLine.SpatialReference = pMap.SpatialReference
                    ' One buffer is reused for every feature, with its shape and name overwritten
                    ' before each insert.
                    pInFeatureBuffer.Shape = pLine
                    If iFID <> -1 Then pInFeatureBuffer.Value(iFID) = ProfileLineLayerName
                    Dim vElm As Object = pInFeCursor.InsertFeature(pInFeatureBuffer)
                Next i
            End If

            ' bExport_Vertex comes from the dialog's BaseCheck and writes the single base line.
            If bExport_Vertex Then
                pCross = pOffsetLine
                pCross.SpatialReference = pMap.SpatialReference
                pInFeatureBuffer.Shape = pCross
                If iFID <> -1 Then pInFeatureBuffer.Value(iFID) = ProfileBaseLineLayerName
                Dim vElm As Object = pInFeCursor.InsertFeature(pInFeatureBuffer)
            End If

            If bExport_Points Then
                For i = 0 To pCrossSegments.Count - 1
                    pVert = pCrossSegments.Item(i)
                    pVert.SpatialReference = pMap.SpatialReference
                    pInFeatureBuffer.Shape = pVert
                    If iFID <> -1 Then pInFeatureBuffer.Value(iFID) = ProfileVertexLayerName
                    Dim vElm As Object = pInFeCursor.InsertFeature(pInFeatureBuffer)
                Next i
            End If

            If bExport_Base Then
                For i = 0 To pDataSegments.Count - 1
                    pDataPoint = pDataSegments.Item(i)
                    pDataPoint.SpatialReference = pMap.SpatialReference
                    pInFeatureBuffer.Shape = pDataPoint
                    If iFID <> -1 Then pInFeatureBuffer.Value(iFID) = ProfilePointsLayerName
                    Dim vElm As Object = pInFeCursor.InsertFeature(pInFeatureBuffer)
                Next i
            End If
            ' Writes the buffered features before the layer is added to the map.
            pInFeCursor.Flush()
            LayerFinder.ET_AddLayerToMap(pInputFClass, pMap)
            Dim MSGBoxResult As MsgBoxResult = MsgBox(m_RM_Controls.GetString("ETS_MSG_505") & sProfileName)
        Catch ex As Exception
            Dim sProcedureName As String = "MTH_ExportGraphicsToLayer"
            Dim sErrorMsg As String = ETHelperFunctions.m_RM_Controls.GetString("ETS_MSG_512") & ex.Message & SpatialFunctions.ET_GetVerString()
            LogFile.ET_WriteLogEntry(sErrorMsg, Me.Name & sProcedureName, False)
        Finally
            ' Releases the COM cursor and buffer whether or not the export succeeded.
            SpatialFunctions.ETReleaseObject(CObj(pInFeCursor))
            SpatialFunctions.ETReleaseObject(CObj(pInFeatureBuffer))
            pMxDoc = Nothing
            pMap = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Stores the current styles, widths and colours as defaults that INI_FormControls restores
    ''' next time.
    ''' </summary>
    Private Sub INI_SaveDefaultGraphicSettingstoINI()
        Try
            AppConfig.Settings.GrLineStyle = Me.cmbLineStyle.Text
            AppConfig.Settings.GrCrossStyle = Me.cmbCrossStyle.Text
            AppConfig.Settings.GrVertStyle = Me.cmbVertStyle.Text
            AppConfig.Settings.GrDataStyle = Me.cmbDataStyle.Text
            AppConfig.Settings.GrLineWidth = Me.cmbLineWidth.Text
            AppConfig.Settings.GrCrossWidth = Me.cmbCrossWidth.Text
            AppConfig.Settings.GrVertWidth = Me.cmbVertWidth.Text
            AppConfig.Settings.GrDataWidth = Me.cmbDataWidth.Text
            AppConfig.Settings.GrLineColor = Me.cmdLineColor.BackColor
            AppConfig.Settings.GrCrossColor = Me.cmdCrossColor.BackColor
            AppConfig.Settings.GrVertColor = Me.cmdVertColor.BackColor
            AppConfig.Settings.GrDataColor = Me.cmdDataColor.BackColor
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Local_"
    ''' <summary>
    ''' All three buttons stay off until surface, Z scale and base each hold text. Whether that text
    ''' is numeric is checked only when it is parsed.
    ''' </summary>
    Private Sub CheckOkButtonsStatus()
        Try
            Me.cmdSave.Enabled = False
            Me.cmdPreview.Enabled = False
            Me.cmdOK.Enabled = False
            If Me.cmbSurface.Text = String.Empty Then Exit Try
            If Me.txtZScale.Text = String.Empty Then Exit Try
            If Me.txtBase.Text = String.Empty Then Exit Try
            Me.cmdSave.Enabled = True
            Me.cmdPreview.Enabled = True
            Me.cmdOK.Enabled = True
        Catch ex As Exception
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Removes the four named graphic groups drawn by REFRESH_DRAW_GraphicElements.
    ''' </summary>
    Private Sub REFRESH_DeleteGraphicElements()
        Try
            GraphicElementHelpers.ETS_DeleteGraphicElements(ProfilePointsLayerName, True, False)
            GraphicElementHelpers.ETS_DeleteGraphicElements(ProfileVertexLayerName, True, False)

            GraphicElementHelpers.ETS_DeleteGraphicElements(ProfileBaseLineLayerName, True, False)

            GraphicElementHelpers.ETS_DeleteGraphicElements(ProfileLineLayerName, True, False)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every close, including after OK and Cancel.
    ''' </summary>
    Private Sub frmETS_ProfileOnView_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try

            REFRESH_DeleteGraphicElements()
        Catch ex As Exception

        End Try
    End Sub
End Class
