' Lays out the profile chart form and runs its toolbar and settings actions. Resizing places the
' chart control beside the profile tree list. Toolbar clicks switch the chart's active tool and
' cursor, and the step buttons zoom about the pane centre. Further routines remove profile layers,
' rebuild a layer's symbol and copy saved settings onto the chart. Every routine works through the
' shared cControl chart object, and tool cursors are built from resource bytes on first use and
' kept in fields. Each routine logs its own exceptions with bInform False instead of rethrowing
' them, so callers never see the exception.
Imports System.IO
Imports System.Drawing.Drawing2D
Imports FenlaNia.ZalsaZo
Imports App
Imports App.LogFile
Imports App.SpatialFunctions
Imports App.DrawingStyleParser
Imports App.ImageResources
Imports App.AppConfig


Partial Public Class frmETS_Profile
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each cursor field starts as Nothing and is filled by CachedCursor the first time its tool is
    ''' chosen, so each cursor is built at most once per form.
    ''' </summary>
    Private _zoomInCursor As Cursor
    Private _zoomOutCursor As Cursor
    Private _infoCursor As Cursor
    Private _measureCursor As Cursor
    Private _labelCursor As Cursor
    Private _labelDeleteCursor As Cursor

    ''' <summary>The tool cursor built from its resource bytes on first use; later selections reuse it.</summary>
    Private Function CachedCursor(ByRef cached As Cursor, ByVal bytes() As Byte) As Cursor
        ' The field is passed ByRef, so assigning cached here stores the new cursor in the
        ' caller's field; later calls find it set and skip the stream entirely.
        If cached Is Nothing Then
            ' The memory stream is disposed once the cursor has been built from it.
            Using ms As New IO.MemoryStream(bytes)
                cached = New Cursor(ms)
            End Using
        End If
        Return cached
    End Function


#Region "User Control"
    Protected Overrides Sub OnResize(ByVal e As EventArgs)

        Try


            ' The base resize runs first, so ClientSize already holds the new size when the chart
            ' bounds are worked out below.
            MyBase.OnResize(e)
            ' Resize can fire before the chart control exists, so layout is skipped until cControl
            ' has been created.
            If (Not cControl Is Nothing) Then
                ' Once ready, the chart starts at the tree list's right edge and takes the
                ' remaining width. For example, a client area 800 wide with a 200-wide tree gives
                ' a chart at x 200 that is 600 wide. Both cases leave a 25-pixel band at the top.
                If _isReady Then
                    Dim ltw As Integer = Me.ProfileTreeList.Width
                    cControl.Location = New Point(ltw, 25)
                    cControl.Size = New Size(Me.ClientSize.Width - ltw, Me.ClientSize.Height - 25)
                Else
                    cControl.Location = New Point(1, 25)
                    cControl.Size = New Size(Me.ClientSize.Width, Me.ClientSize.Height - 25)
                End If

                ' The status label is rebuilt on every resize, so it always shows the chart's
                ' current zScale in the string table's number format.
                StatusLabel.Text = StringTable.sw(66974) & cControl.zScale.ToString(StringTable.sw(41800))
            End If

        Catch ex As Exception
            ' Logging uses bInform False, so a layout failure is recorded but the user is not told
            ' and the form stays open.
            Dim sErrMsg As String = StringTable.sw(28451) & ex.Message & ET_GetVerString()
            Dim sRoutine As String = Me.Name & StringTable.sw(67042)
            Dim bInform As Boolean = False

            ET_WriteLogEntry(sErrMsg, sRoutine, bInform)

        End Try

    End Sub
#End Region
#Region "Chart Toolbar Button"

    Private Sub SelectZoomInTool(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewButton.Click
        Try
            ' The tool key comes from the string table; cControl reads Tool to decide what a mouse
            ' action on the chart does.
            cControl.Tool = StringTable.sw(41652)
            ' Only ToolStripButton items are unchecked; separators and other strip items have no
            ' CheckState and are skipped by the type test.
            For Each tsbptr As Object In MainToolStrip.Items
                If TypeOf tsbptr Is ToolStripButton Then
                    CType(tsbptr, ToolStripButton).CheckState = CheckState.Unchecked
                End If
            Next

            NewButton.CheckState = CheckState.Checked
            ScaleTextBox.Visible = False
            ' The cursor comes from the zoom-in resource bytes and is cached in _zoomInCursor by
            ' CachedCursor.
            cControl.Cursor = CachedCursor(_zoomInCursor, cursorZoomIn)
        Catch ex As Exception
            Dim sErrMsg As String = StringTable.sw(28451) & ex.Message & ET_GetVerString()
            Dim sRoutine As String = Me.Name & StringTable.sw(67061)
            Dim bInform As Boolean = False

            ET_WriteLogEntry(sErrMsg, sRoutine, bInform)
        End Try


    End Sub

    Private Sub SelectZoomOutTool(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenButton.Click
        Try
            ' Same steps as the zoom-in handler, with a different tool key, button and cursor
            ' resource.
            cControl.Tool = StringTable.sw(41665)
            For Each tsbptr As Object In MainToolStrip.Items
                If TypeOf tsbptr Is ToolStripButton Then
                    CType(tsbptr, ToolStripButton).CheckState = CheckState.Unchecked
                End If
            Next

            OpenButton.CheckState = CheckState.Checked
            ScaleTextBox.Visible = False
            cControl.Cursor = CachedCursor(_zoomOutCursor, cursorZoomOut)
        Catch ex As Exception
            Dim sErrMsg As String = StringTable.sw(28451) & ex.Message & ET_GetVerString()
            Dim sRoutine As String = Me.Name & StringTable.sw(67090)
            Dim bInform As Boolean = False

            ET_WriteLogEntry(sErrMsg, sRoutine, bInform)
        End Try
    End Sub

    Private Sub SelectPanTool(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveButton.Click
        Try
            cControl.Tool = StringTable.sw(41680)
            For Each tsbptr As Object In MainToolStrip.Items
                If TypeOf tsbptr Is ToolStripButton Then
                    CType(tsbptr, ToolStripButton).CheckState = CheckState.Unchecked
                End If
            Next
            SaveButton.CheckState = CheckState.Checked
            ScaleTextBox.Visible = False
            ' The pan tool uses the stock Hand cursor, so it needs no cached field.
            cControl.Cursor = System.Windows.Forms.Cursors.Hand
        Catch ex As Exception
            Dim sErrMsg As String = StringTable.sw(28451) & ex.Message & ET_GetVerString()
            Dim sRoutine As String = Me.Name & StringTable.sw(67121)
            Dim bInform As Boolean = False

            ET_WriteLogEntry(sErrMsg, sRoutine, bInform)
        End Try

    End Sub

    Private Sub ZoomAll(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdZoomExtent.Click
        Try
            ' Zooming to full extent is left wholly to the chart control; nothing on the form
            ' changes here.
            cControl.zoomAll()
        Catch ex As Exception
            Dim sErrMsg As String = StringTable.sw(28451) & ex.Message & ET_GetVerString()
            Dim sRoutine As String = Me.Name & StringTable.sw(67144)
            Dim bInform As Boolean = False

            ET_WriteLogEntry(sErrMsg, sRoutine, bInform)
        End Try
    End Sub

    Private Sub ZoomInStep(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdZoomIn.Click
        Try
            ' Zooms by 1.1 on both axes about the chart pane's centre, so the middle of the view
            ' stays fixed.
            cControl.ApplyZoom(cControl.chartPane.midX, cControl.chartPane.midY, 1.1F, 1.1F)
            ' The whole form is refreshed so the chart and the scale shown on the form are redrawn
            ' after the zoom.
            Me.Refresh()
        Catch ex As Exception
            Dim sErrMsg As String = StringTable.sw(28451) & ex.Message & ET_GetVerString()
            Dim sRoutine As String = Me.Name & StringTable.sw(67175)
            Dim bInform As Boolean = False

            ET_WriteLogEntry(sErrMsg, sRoutine, bInform)
        End Try
    End Sub

    Private Sub ZoomOutStep(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdZoomOut1.Click
        Try
            ' The factor 1/1.1 is about 0.909, the exact inverse of the zoom-in step. One step in
            ' followed by one step out returns to the same scale, apart from float rounding.
            cControl.ApplyZoom(cControl.chartPane.midX, cControl.chartPane.midY, 1 / 1.1F, 1 / 1.1F)
            Me.Refresh()
        Catch ex As Exception
            Dim sErrMsg As String = StringTable.sw(28451) & ex.Message & ET_GetVerString()
            Dim sRoutine As String = Me.Name & StringTable.sw(67214)
            Dim bInform As Boolean = False

            ET_WriteLogEntry(sErrMsg, sRoutine, bInform)
        End Try
    End Sub

    Private Sub SelectInfoTool(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyButton.Click
        Try
            cControl.Tool = StringTable.sw(41687)
            For Each tsbptr As Object In MainToolStrip.Items
                If TypeOf tsbptr Is ToolStripButton Then
                    CType(tsbptr, ToolStripButton).CheckState = CheckState.Unchecked
                End If
            Next

            CopyButton.CheckState = CheckState.Checked
            ScaleTextBox.Visible = False
            cControl.Cursor = CachedCursor(_infoCursor, cursorInfo)
        Catch ex As Exception
            Dim sErrMsg As String = StringTable.sw(28451) & ex.Message & ET_GetVerString()
            Dim sRoutine As String = Me.Name & StringTable.sw(67255)
            Dim bInform As Boolean = False

            ET_WriteLogEntry(sErrMsg, sRoutine, bInform)
        End Try

    End Sub

    Private Sub SelectMeasureTool(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshButton.Click
        Try
            cControl.Tool = StringTable.sw(41704)
            For Each tsbptr As Object In MainToolStrip.Items
                If TypeOf tsbptr Is ToolStripButton Then
                    CType(tsbptr, ToolStripButton).CheckState = CheckState.Unchecked
                End If
            Next

            RefreshButton.CheckState = CheckState.Checked
            ' The measure tool is the only tool here that shows ScaleTextBox; every other tool
            ' handler hides it again.
            ScaleTextBox.Visible = True
            cControl.Cursor = CachedCursor(_measureCursor, cursorMeasure)
        Catch ex As Exception
            Dim sErrMsg As String = StringTable.sw(28451) & ex.Message & ET_GetVerString()
            Dim sRoutine As String = Me.Name & StringTable.sw(67288)
            Dim bInform As Boolean = False

            ET_WriteLogEntry(sErrMsg, sRoutine, bInform)
        End Try

    End Sub

    Private Sub SelectLabelTool(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteButton.Click
        Try
            cControl.Tool = StringTable.sw(41719)
            For Each tsbptr As Object In MainToolStrip.Items
                If TypeOf tsbptr Is ToolStripButton Then
                    CType(tsbptr, ToolStripButton).CheckState = CheckState.Unchecked
                End If
            Next

            PasteButton.CheckState = CheckState.Checked
            ScaleTextBox.Visible = False
            cControl.Cursor = CachedCursor(_labelCursor, cursorLabel)
        Catch ex As Exception
            Dim sErrMsg As String = StringTable.sw(28451) & ex.Message & ET_GetVerString()
            Dim sRoutine As String = Me.Name & StringTable.sw(67319)
            Dim bInform As Boolean = False

            ET_WriteLogEntry(sErrMsg, sRoutine, bInform)
        End Try

    End Sub

    Private Sub SelectLabelDeleteTool(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CutButton.Click
        Try
            cControl.Tool = StringTable.sw(41730)
            For Each tsbptr As Object In MainToolStrip.Items
                If TypeOf tsbptr Is ToolStripButton Then
                    CType(tsbptr, ToolStripButton).CheckState = CheckState.Unchecked
                End If
            Next

            CutButton.CheckState = CheckState.Checked
            ScaleTextBox.Visible = False
            cControl.Cursor = CachedCursor(_labelDeleteCursor, cursorLabelDelete)
        Catch ex As Exception
            Dim sErrMsg As String = StringTable.sw(28451) & ex.Message & ET_GetVerString()
            Dim sRoutine As String = Me.Name & StringTable.sw(67346)
            Dim bInform As Boolean = False

            ET_WriteLogEntry(sErrMsg, sRoutine, bInform)
        End Try
    End Sub
#End Region

#Region "profile layer routines"

    ''' <summary>
    ''' Returns True only when the profile was removed from the chart. It returns False when no
    ''' layer has that name, when the user cancels, when the form is closed instead, or when an
    ''' exception is logged. bMap True replaces the OK/Cancel prompts with a plain message or no
    ''' prompt.
    ''' </summary>
    Public Function removeProfile(ByVal prName As String, ByVal bMap As Boolean) As Boolean
        Dim bCon As Boolean = False
        Try
            Dim fnd As layerDef = Nothing
            Dim sCnt As Integer = 0
            ' One pass finds the layer to remove and counts the layers of the surface type whose
            ' dependents are checked below. When names repeat, the last matching layer wins.
            For Each prl As layerDef In cControl.colNames
                If prl.pType = StringTable.sw(41447) Then sCnt += 1
                If prl.pName = prName Then fnd = prl
            Next
            ' No layer by that name leaves bCon False and nothing is removed.
            If fnd Is Nothing Then

            Else
                Dim APString As New List(Of String)
                If fnd.pType = StringTable.sw(41447) Then
                    ' Collects the names of intersection and point objects that sit on this
                    ' surface, because they must be removed along with it.
                    For Each obj As Object In cControl.ColProfiles
                        If TypeOf obj Is pInter Then
                            With CType(obj, pInter)
                                If .Surface = prName Then APString.Add(.Name)
                            End With
                        ElseIf TypeOf obj Is pPoint Then
                            With CType(obj, pPoint)
                                If .Surface = prName Then APString.Add(.Name)
                            End With
                        End If
                    Next

                    If APString.Count > 0 Then
                        Dim sAMsg As String = String.Empty
                        sAMsg = Join(APString.ToArray, StringTable.sw(42966))
                        If Not bMap Then
                            ' The user sees the dependent names and can cancel, which returns
                            ' False before anything is removed. When bMap is True this prompt is
                            ' skipped.
                            Select Case MsgBox(StringTable.sw(67385) & sAMsg & StringTable.sw(67496), MsgBoxStyle.OkCancel)
                                Case MsgBoxResult.Cancel
                                    Return False
                            End Select
                        End If
                    End If

                    ' sCnt is at least 1 here because the found layer is itself of this type. A
                    ' count of 1 means it is the last such surface, so the form is closed rather
                    ' than left with no surface.
                    Select Case sCnt
                        Case 1
                            If bMap Then
                                ' When bMap is True the user is only informed before the close,
                                ' with no chance to cancel.
                                MsgBox(StringTable.sw(67747))
                            Else
                                Select Case MsgBox(StringTable.sw(67549), MsgBoxStyle.OkCancel)
                                    Case MsgBoxResult.Cancel
                                        Return False
                                End Select
                            End If
                            ' Closing the form ends the routine without removing any layers, so
                            ' bCon stays False.
                            Me.Close()
                        Case Else
                            If APString.Count > 0 Then

                                ' Dependents are removed before the surface they sit on. Example:
                                ' surfaces A and B with a point P1 on A; removing A deletes P1 and
                                ' then A, and returns True.
                                For Each st As String In APString
                                    cControl.removeProfile(st)
                                Next

                            End If
                            cControl.removeProfile(prName)
                            bCon = True
                    End Select
                Else
                    ' Layers not of the surface type have no dependents checked, so they are
                    ' removed directly with no prompt.
                    cControl.removeProfile(prName)
                    bCon = True
                End If
            End If
        Catch ex As Exception
            Dim sErrMsg As String = StringTable.sw(28451) & ex.Message & ET_GetVerString()
            Dim sRoutine As String = Me.Name & StringTable.sw(41623)
            Dim bInform As Boolean = False

            ET_WriteLogEntry(sErrMsg, sRoutine, bInform)
        End Try

        Return bCon

    End Function

    Public Sub updateProfileSymbol(ByVal prName As String, Optional ByVal bExtent As Boolean = False)
        Try
            Dim lDef As layerDef = Nothing

            ' Takes the first layer whose name matches. A name with no match leaves lDef as
            ' Nothing, so the next line throws and the catch only logs the exception.
            For Each ld As layerDef In cControl.colNames
                If ld.pName = prName Then
                    lDef = ld
                    Exit For
                End If
            Next

            ' The layer's symbol image is regenerated from its current style, and RefreshObject
            ' redraws only that row of the tree list.
            lDef.pImage = cControl.createProfileImage(prName)
            ProfileTreeList.RefreshObject(lDef)
            ' calculateExtent must run before configExtent, so the chart is configured from the
            ' freshly computed data range rather than the old one.
            If bExtent Then
                cControl.calculateExtent()
                cControl.configExtent()
            End If

            cControl.Refresh()
        Catch ex As Exception
            Dim sErrMsg As String = StringTable.sw(28451) & ex.Message & ET_GetVerString()
            Dim sRoutine As String = Me.Name & StringTable.sw(67951)
            Dim bInform As Boolean = False

            ET_WriteLogEntry(sErrMsg, sRoutine, bInform)
        End Try

    End Sub

#End Region
#Region "Chart Toolbar Settings"
    ''' <summary>
    ''' Copies the saved Settings values onto the chart's title, panes, lines, fills and axes.
    ''' bReload True rebuilds the profile from its stored polyline; False only reconfigures the
    ''' extent.
    ''' </summary>
    Public Sub updateChartSettings(ByVal bReload As Boolean)
        Try
            cControl.ChartTitle.Visible = Settings.TitleVisible
            cControl.ChartTitle.titleText = Settings.TitleText
            cControl.ChartTitle.displayBack = Settings.TitleBackDisplay
            cControl.ChartTitle.Fill.pColor = Settings.TitleBackColor
            cControl.ChartTitle.Border.color = Settings.TitleBackLineColor
            cControl.ChartTitle.titleColor = Settings.TitleColor
            cControl.ChartTitle.titleFont = Settings.TitleFont

            ' Fill, hatch, gradient and dash values are held as setting strings and go through the
            ' get*Style parsers before they are assigned.
            cControl.controlPane.Fill.pType = getFillStyle(Settings.ControlFillType)
            cControl.controlPane.Fill.pColor = Settings.ControlFillColor
            cControl.controlPane.Fill.pColor2 = Settings.ControlFillColor2
            cControl.controlPane.Fill.pHatch = getHatchStyle(Settings.ControlFillHatchStyle)
            cControl.controlPane.Fill.pGradientMode = getGradientStyle(Settings.ControlFillGradientStyle)


            cControl.chartLine.color = Settings.ChartLineColor
            cControl.chartLine.style = getDashStyle(Settings.ChartLineStyle)
            cControl.chartLine.width = Settings.ChartLineWidth
            cControl.chartFill.pColor = Settings.ChartFillColor
            cControl.chartFill.pColor2 = Settings.ChartFillColor2
            cControl.chartFill.pType = getFillStyle(Settings.ChartFillType)
            cControl.chartFill.pHatch = getHatchStyle(Settings.ChartFillHatchStyle)
            cControl.chartFill.pGradientMode = getGradientStyle(Settings.ChartFillGradientStyle)

            cControl.xAxis.axizFont = Settings.AxisXFont
            cControl.xAxis.tColor = Settings.AxisXFontColor

            cControl.xAxis.majorTick.color = Settings.XmajorTickColor
            ' Tick lines are always drawn solid; only their colour, width, length and visibility
            ' come from Settings.
            cControl.xAxis.majorTick.style = Drawing2D.DashStyle.Solid
            cControl.xAxis.majorTick.width = Settings.XmajorTickWidth
            cControl.xAxis.majorTickLength = Settings.XmajorTickLength
            cControl.xAxis.majorTick.visible = Settings.XmajorTickVisible
            cControl.xAxis.minorTick.color = Settings.XminorTickColor
            cControl.xAxis.minorTick.style = Drawing2D.DashStyle.Solid
            cControl.xAxis.minorTick.width = Settings.XminorTickWidth
            cControl.xAxis.minorTickLength = Settings.XminorTickLength
            cControl.xAxis.minorTick.visible = Settings.XminorTickVisible

            cControl.xAxis.majorGrid.color = Settings.XmajorGridColor
            cControl.xAxis.majorGrid.style = getDashStyle(Settings.XmajorGridStyle)
            cControl.xAxis.majorGrid.width = Settings.XmajorGridWidth
            cControl.xAxis.majorGrid.visible = Settings.XmajorGridVisible
            cControl.xAxis.minorGrid.color = Settings.XminorGridColor
            cControl.xAxis.minorGrid.style = getDashStyle(Settings.XminorGridStyle)
            cControl.xAxis.minorGrid.width = Settings.XminorGridWidth
            cControl.xAxis.minorGrid.visible = Settings.XminorGridVisible

            cControl.yAxis.axizFont = Settings.AxisYFont
            cControl.yAxis.tColor = Settings.AxisYFontColor

            cControl.yAxis.majorTick.color = Settings.YmajorTickColor
            cControl.yAxis.majorTick.style = Drawing2D.DashStyle.Solid
            cControl.yAxis.majorTick.width = Settings.YmajorTickWidth
            cControl.yAxis.majorTickLength = Settings.YmajorTickLength
            cControl.yAxis.majorTick.visible = Settings.YmajorTickVisible
            cControl.yAxis.minorTick.color = Settings.YminorTickColor
            cControl.yAxis.minorTick.style = Drawing2D.DashStyle.Solid
            cControl.yAxis.minorTick.width = Settings.YminorTickWidth
            cControl.yAxis.minorTickLength = Settings.YminorTickLength
            cControl.yAxis.minorTick.visible = Settings.YminorTickVisible

            cControl.yAxis.majorGrid.color = Settings.YmajorGridColor
            cControl.yAxis.majorGrid.style = getDashStyle(Settings.YmajorGridStyle)
            cControl.yAxis.majorGrid.width = Settings.YmajorGridWidth
            cControl.yAxis.majorGrid.visible = Settings.YmajorGridVisible
            cControl.yAxis.minorGrid.color = Settings.YminorGridColor
            cControl.yAxis.minorGrid.style = getDashStyle(Settings.YminorGridStyle)
            cControl.yAxis.minorGrid.width = Settings.YminorGridWidth
            cControl.yAxis.minorGrid.visible = Settings.YminorGridVisible
            ' chartPane is read into a local, changed, then assigned back. This applies the change
            ' whether chartDetails is a structure, whose property returns a copy, or a class.
            Dim pane As chartDetails = cControl.chartPane
            With pane
                ' zScaleAuto, userZScale and chartBase feed how the profile data is scaled and
                ' based. That is why the bReload path can regenerate the profile to take them up.
                .zScaleAuto = Settings.ZScaleAuto
                .userZScale = Settings.UserZScale
                .chartBase = Settings.ChartBase

            End With
            cControl.chartPane = pane

            If bReload Then

                ' The profile is rebuilt with the builder that matches the current mode, using the
                ' stored _profilePolyline. A mode that matches neither case leaves the chart as it
                ' is.
                Select Case _profileMode
                    Case StringTable.sw(43445)
                        newProfile(_profilePolyline)
                    Case StringTable.sw(42539)
                        newVisibilityProfile(_profilePolyline)
                End Select
            Else
                ' Without a reload, the existing data keeps its extent and only the axis
                ' configuration is redone for the new settings.
                cControl.configExtent()
            End If


            ' A full form refresh redraws the chart with every style change applied above.
            Me.Refresh()
        Catch ex As Exception
            Dim sErrMsg As String = StringTable.sw(28451) & ex.Message & ET_GetVerString()
            Dim sRoutine As String = Me.Name & StringTable.sw(67992)
            Dim bInform As Boolean = False

            ET_WriteLogEntry(sErrMsg, sRoutine, bInform)
        End Try

    End Sub
#End Region

End Class
