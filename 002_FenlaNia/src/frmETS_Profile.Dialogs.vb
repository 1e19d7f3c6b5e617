' Handles the profile chart window's toolbar buttons and its closing, working against the current
' profile polyline (_profilePolyline), the chart control cControl and shared settings in
' AppConfig.Settings. Most handlers follow one pattern: build a child dialog, seed it with the
' polyline, chart layers or current settings, place it just below and right of this form, and show
' it modally. On OK, the handler either repaints the chart or rebuilds the profile from the values
' the dialog returns. Closing the form can save every profile to CSV and then clears the
' "Profile_Line" tag from map graphics. Each handler catches its own exceptions and writes them to
' the log rather than showing them.
#Region "Imports"
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.CatalogUI
Imports FenlaNia.ZalsaZo
Imports System.Environment
Imports System.IO
Imports App
#End Region

Partial Public Class frmETS_Profile
    Inherits System.Windows.Forms.Form

#Region "Class Wide Variables"
    ''' <summary>
    ''' When this holds a path, closing the form saves the profiles there without asking; when it is
    ''' empty, SaveFileDialog asks the user for a file instead.
    ''' </summary>
    Private _exportDataPath As String
#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' Save the chart to an image file
    ''' </summary>
    Private Sub SaveChartImage(ByVal e As Object, ByVal g As System.EventArgs) Handles SaveImageButton.Click
        ' Starts as Nothing so the Finally block disposes the bitmap only if it was created, even
        ' when an exception is thrown before that point.
        Dim oBitmap As System.Drawing.Bitmap = Nothing
        Dim oRect As System.Drawing.Rectangle
        Dim oFormat As System.Drawing.Imaging.ImageFormat
        Dim sExtension As String
        Dim oFileInfo As FileInfo
        Try
            ' The capture area is the chart control's plot pane rectangle, and CInt rounds each
            ' value to the nearest whole pixel, so a width of 600.6 becomes 601.
            oRect = New System.Drawing.Rectangle
            oRect.X = CInt(cControl.controlPane.Rect.X)
            oRect.Y = CInt(cControl.controlPane.Rect.Y)
            oRect.Width = CInt(cControl.controlPane.Rect.Width)
            oRect.Height = CInt(cControl.controlPane.Rect.Height)
            oBitmap = New System.Drawing.Bitmap(oRect.Width, oRect.Height)
            ' The chart is rendered before the file dialog opens, so the saved image shows the
            ' chart as it was when the button was clicked.
            cControl.DrawToBitmap(oBitmap, oRect)
            ' Bmp is only a default; the extension check below replaces it, and an unmatched
            ' extension exits before anything is written.
            oFormat = System.Drawing.Imaging.ImageFormat.Bmp
            ExportDialog.Filter = StringTable.GetString(69310)
            If ExportDialog.ShowDialog() = DialogResult.OK Then
                oFileInfo = New FileInfo(ExportDialog.FileName)
                sExtension = oFileInfo.Extension
                ' The file's extension is lower-cased and then compared with string-table entries
                ' in turn, and the first match picks the encoder.
                If sExtension.ToLower = StringTable.GetString(69662) Then
                    oFormat = System.Drawing.Imaging.ImageFormat.Bmp
                ElseIf sExtension.ToLower = StringTable.GetString(69671) Then
                    oFormat = System.Drawing.Imaging.ImageFormat.Gif
                ElseIf sExtension.ToLower = StringTable.GetString(69680) Then
                    oFormat = System.Drawing.Imaging.ImageFormat.Jpeg
                ElseIf sExtension.ToLower = StringTable.GetString(69689) Then
                    oFormat = System.Drawing.Imaging.ImageFormat.Png
                ElseIf sExtension.ToLower = StringTable.GetString(69698) Then
                    oFormat = System.Drawing.Imaging.ImageFormat.Tiff
                Else
                    ' For an unrecognised extension the message wraps the extension in two table
                    ' strings; Exit Sub still runs Finally, so the bitmap is disposed.
                    MsgBox(StringTable.GetString(69707) & sExtension & StringTable.GetString(69746), MsgBoxStyle.OkOnly)
                    Exit Sub
                End If
                oBitmap.Save(ExportDialog.FileName, oFormat)
                ' The confirmation shows the full path that was written.
                MsgBox(StringTable.GetString(69815) & ExportDialog.FileName, MsgBoxStyle.OkOnly)
            End If
        Catch ex As Exception
            ' A zero-width or zero-height pane makes the Bitmap constructor throw
            ' ArgumentException; it ends up here, is logged, and no message box is shown.
            Call ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString, Me.Name & StringTable.GetString(69852), False)
        Finally
            ' Releases the bitmap's GDI resources on every path out of the method, including
            ' cancel and the unsupported-extension exit.
            If oBitmap IsNot Nothing Then oBitmap.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Create and show the ETS_Options form
    ''' </summary>
    Private Sub OpenOptions(ByVal e As Object, ByVal g As System.EventArgs) Handles OptionsButton.Click
        Try
            ' The options form gets this form as its owner reference, and initChartProperties
            ' fills its controls before it is shown.
            Dim ot As New frmETS_Options(Me)
            ot.initChartProperties()
            ' Places the dialog 20 px right and 40 px below this form's top-left corner, clamped
            ' at 0; a form at (-50, 10) puts the dialog at (0, 50).
            Dim pOffsetPoint As New System.Drawing.Point(Me.Location.X + 20, Me.Location.Y + 40)
            If pOffsetPoint.X < 0 Then pOffsetPoint.X = 0
            If pOffsetPoint.Y < 0 Then pOffsetPoint.Y = 0
            ot.Location = pOffsetPoint
            If ot.ShowDialog() = DialogResult.OK Then
                ' Repainting on OK makes changed chart properties visible; on cancel the chart is
                ' left as it was.
                Me.Refresh()
            Else
                'just close the dialog
            End If
        Catch ex As Exception
            Call ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString, Me.Name & "_btnSetProfileProperties_Click()", False)
        End Try
    End Sub
    ''' <summary>
    ''' Create and show the ETS_LOSOptions form
    ''' </summary>
    Private Sub OpenLosOptions(ByVal e As Object, ByVal g As System.EventArgs) Handles LosOptionsButton.Click
        Try
            ' Same pattern as the chart options: initProperties fills the dialog before it is
            ' shown at the clamped offset.
            Dim ot As New frmETS_LosOptions(Me)
            ot.initProperties()
            Dim pOffsetPoint As New System.Drawing.Point(Me.Location.X + 20, Me.Location.Y + 40)
            If pOffsetPoint.X < 0 Then pOffsetPoint.X = 0
            If pOffsetPoint.Y < 0 Then pOffsetPoint.Y = 0
            ot.Location = pOffsetPoint
            If ot.ShowDialog() = DialogResult.OK Then
                Me.Refresh()
            Else
                'just close the dialog
            End If
        Catch ex As Exception
            Call ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString, Me.Name & "_btnLosOptions_Click()", False)
        End Try
    End Sub
    ''' <summary>
    ''' Create and show the ETS_SampleDistance dialog. Then Recreate chart object using updated
    ''' value.
    ''' </summary>
    Private Sub OpenSampleDistance(ByVal e As Object, ByVal g As System.EventArgs) Handles SampleDistanceButton.Click
        Try
            Dim newVal As Double
            ' Using disposes the dialog on every exit, including the Exit Sub on cancel, so newVal
            ' must be read from the text box while still inside the block.
            Using ot As New frmETS_SampleDistance
            ' "#0" shows the line length rounded to a whole number, e.g. 1234.56 displays as 1235.
            ot.LineLengthLabel.Text = _profilePolyline.Length.ToString("#0")
            ot.SampleDistanceTextBox.Text = AppConfig.Settings.SampleDistance.ToString
            Dim pOffsetPoint As New System.Drawing.Point(Me.Location.X + 20, Me.Location.Y + 40)
            If pOffsetPoint.X < 0 Then pOffsetPoint.X = 0
            If pOffsetPoint.Y < 0 Then pOffsetPoint.Y = 0
            ot.Location = pOffsetPoint
            If Not ot.ShowDialog() = DialogResult.OK Then Exit Sub
            ' CDbl parses with the current culture and throws on non-numeric text; the exception
            ' is caught below and logged, and the stored setting is not changed.
            newVal = CDbl(ot.SampleDistanceTextBox.Text)
            End Using
            ' Exact equality check; re-entering the current spacing skips the rebuild.
            If newVal = AppConfig.Settings.SampleDistance Then Exit Sub
            ' The new spacing is stored before the rebuild. _profileMode selects which rebuild
            ' runs, and a mode that matches neither table entry stores the value without
            ' redrawing.
            AppConfig.Settings.SampleDistance = newVal
            Select Case _profileMode
                Case StringTable.GetString(43445)
                    Call newProfile(_profilePolyline)
                Case StringTable.GetString(42539)
                    Call newVisibilityProfile(_profilePolyline)
            End Select
        Catch ex As Exception
            Call ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString, Me.Name & "_btnReExecute_Click()", False)
        End Try
    End Sub
    ''' <summary>
    ''' Create and show the ETS_SaveData window. 
    ''' </summary>
    Private Sub OpenSaveData(ByVal e As Object, ByVal g As System.EventArgs) Handles SaveDataButton.Click
        Try
            ' Only layers whose pType equals one string-table entry are offered as surfaces; every
            ' other layer is skipped. The dialog's result is not used here.
            Dim ot As New frmETS_SaveData(Me)
            For Each oColNames As layerDef In cControl.colNames
                If Not oColNames.pType = StringTable.GetString(41447) Then Continue For
                ot.SurfaceComboBox.Items.Add(oColNames.pName)
            Next
            ot.pPolyline = _profilePolyline
            Dim oResult As DialogResult = ot.ShowDialog()
        Catch ex As Exception
            Call ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString, Me.Name & "_btnSaveData_Click()", False)
        End Try
    End Sub
    ''' <summary>
    ''' Calculate and show statistics form.
    ''' </summary>
    Private Sub OpenStats(ByVal e As Object, ByVal g As System.EventArgs) Handles StatsButton.Click
        Try
            ' Same surface filtering as the save-data dialog; the index returned by Items.Add is
            ' not used.
            Dim ot As New frmETS_Stats(Me)
            For Each oColNames As layerDef In cControl.colNames
                If Not oColNames.pType = StringTable.GetString(41447) Then Continue For
                Dim iReturn As Int32 = ot.SurfaceComboBox.Items.Add(oColNames.pName)
            Next
            ot.pPolyline = _profilePolyline
            Dim oResult As DialogResult = ot.ShowDialog()
        Catch ex As Exception
            Call ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString, Me.Name & "_btnStats_Click()", False)
        End Try
    End Sub
    ''' <summary>
    ''' Create and show the ETS_AddLabel window.
    ''' </summary>
    Private Sub AddLabel(ByVal e As Object, ByVal g As System.EventArgs) Handles AddLabelButton.Click
        Try
            Dim ot As New frmETS_AddLabel
            Dim xdouble As Double = 0.0
            ' Shows the line length rounded to whole units so the user can choose a position along
            ' it.
            ot.LineLengthLabel.Text = _profilePolyline.Length.ToString("#0")
            Dim oResult As DialogResult = ot.ShowDialog()
            If oResult = DialogResult.OK Then
                ' A non-numeric entry makes CDbl throw and is logged. A number outside the chart's
                ' inclusive xMin..xMax range is ignored silently; with a 0..1500 axis, 1600 adds
                ' no label.
                xdouble = CDbl(ot.PositionTextBox.Text)
                If xdouble >= cControl.chartPane.xMin And xdouble <= cControl.chartPane.xMax Then
                    'position is ok
                    cControl.UpdateLabelPoints(xdouble)
                End If
            End If
        Catch ex As Exception
            Call ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString, Me.Name & "_btnAddLabel_Click()", False)
        End Try
    End Sub
    ''' <summary>
    ''' Remove the location marker.
    ''' </summary>
    Private Sub ResetView(ByVal e As Object, ByVal g As System.EventArgs) Handles ResetViewButton.Click
        Try
            ' Removes every label point added through AddLabel.
            cControl.ClearLabelPoints()
        Catch ex As Exception
            Call ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString, Me.Name & "_btnRemoveLabel_Click()", False)
        End Try
    End Sub
    ''' <summary>
    ''' Create and show the ETS_CrossSection window.
    ''' The first segment of the profile line is drawn on the map and the
    ''' cross section is started along it.
    ''' </summary>
    Private Sub OpenCrossSection(ByVal e As Object, ByVal g As System.EventArgs) Handles CrossSectionButton.Click
        Try
            Dim ot As New frmETS_CrossSection
            ot.LineLengthLabel.Text = _profilePolyline.Length.ToString("#0")
            ' Defaults are 10% of the line length for the section length and 5% for the step, so a
            ' 2000-unit line shows "200.0" and "100.0".
            ot.SectionLengthTextBox.Text = (_profilePolyline.Length * 0.1).ToString("#0.0")
            ot.SectionStepTextBox.Text = (_profilePolyline.Length * 0.05).ToString("#0.0")
            Dim pOffsetPoint As New System.Drawing.Point(Me.Location.X + 20, Me.Location.Y + 40)
            If pOffsetPoint.X < 0 Then pOffsetPoint.X = 0
            If pOffsetPoint.Y < 0 Then pOffsetPoint.Y = 0
            ot.Location = pOffsetPoint
            If Not ot.ShowDialog() = DialogResult.OK Then Exit Sub
            ' These form-level values hold the section state, and RunningTotal is reset to 0 so
            ' stepping starts again from the line's start.
            MeasuredLength = CDbl(ot.SectionLengthTextBox.Text)
            SegmentLength = CDbl(ot.SectionStepTextBox.Text)
            RunningTotal = 0
            Dim pPointCollection As IPointCollection = _profilePolyline
            ' The first segment needs at least two vertices; with fewer the method exits, but the
            ' section values above have already been changed.
            If Not pPointCollection.PointCount >= 2 Then Exit Sub
            Dim pFromPoint As IPoint = pPointCollection.Point(0)
            Dim pToPoint As IPoint = pPointCollection.Point(1)
            Dim pLine As ILine = New LineClass
            pLine.PutCoords(pFromPoint, pToPoint)
            ' The segment from vertex 0 to vertex 1 goes through UnitLine, and its result, not the
            ' full profile line, is what gets drawn and profiled below.
            Dim pPolyline As IPolyline = UnitLine(pLine)
            CurrentPolyline = _profilePolyline

            ' Earlier "Profile_Line" graphics are deleted first so redraws don't stack. Everything
            ' drawn next carries the same tag, which the closing handler looks for.
            Call ETS_DeleteGraphicElements("Profile_Line", True, False)
            Call ETS_DrawPolyline(CurrentPolyline, True, "Profile_Line", 0, 2, 0)

            ' The section line and its two end points are drawn over the full profile line in
            ' different colours, so the start and end can be told apart.
            Call ETS_DrawPolyline(pPolyline, True, "Profile_Line", 16711680, 1, 0)
            Call ETS_DrawPoint(pPolyline.FromPoint, True, "Profile_Line", 2, 65280, 0)
            Call ETS_DrawPoint(pPolyline.ToPoint, True, "Profile_Line", 2, 16711680, 0)

            'Update the chartpane maximums
            Dim pchartPane As chartDetails = cControl.chartPane
            ' The x axis is fitted to the section: scaleX = paneWidth / xMax, so a 600-wide pane
            ' and a 200-unit section give 3 per unit.
            pchartPane.xMin = 0
            pchartPane.xMax = CSng(pPolyline.Length)
            pchartPane.scaleX = pchartPane.paneWidth / (pchartPane.xMax)

            pchartPane.offsetX = 0.0
            ' The edited pane values are written back to cControl.chartPane so the control uses
            ' them in the profile built next.
            cControl.chartPane = pchartPane

            ' bAnimation is set before newProfile runs, and the button states and tree toolbar are
            ' updated after the new profile exists.
            bAnimation = True
            Call newProfile(pPolyline)
            Call UpdateButtonStates()
            TreeToolStrip.Visible = True

        Catch ex As Exception
            Call ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString, Me.Name & "_btnCrossSection_Click()", False)
        End Try
    End Sub
    ''' <summary>
    ''' Creat and show the ETS_ProfileOnView window.
    ''' </summary>
    Private Sub OpenProfileOnView(ByVal e As Object, ByVal g As System.EventArgs) Handles ProfileOnViewButton.Click
        Try
            Dim ot As New frmETS_ProfileOnView(Me)
            For Each oColNames As layerDef In cControl.colNames
                ' Same surface filtering as the other dialogs, followed by the polyline and the
                ' clamped offset position.
                If Not oColNames.pType = StringTable.GetString(41447) Then Continue For
                Dim iReturn As Int32 = ot.cmbSurface.Items.Add(oColNames.pName)
            Next
            ot.pPolyline = _profilePolyline
            Dim pOffsetPoint As New System.Drawing.Point(Me.Location.X + 20, Me.Location.Y + 40)
            If pOffsetPoint.X < 0 Then pOffsetPoint.X = 0
            If pOffsetPoint.Y < 0 Then pOffsetPoint.Y = 0
            ot.Location = pOffsetPoint
            Dim oResult As DialogResult = ot.ShowDialog()
        Catch ex As Exception
            Call ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString, Me.Name & "_btnProfileOnView_Click()", False)
        End Try
    End Sub
    ''' <summary>
    ''' Create and show the ETS_ProfileOnLayout 
    ''' </summary>
    Private Sub OpenProfileOnLayout(ByVal e As Object, ByVal g As System.EventArgs) Handles ProfileOnLayoutButton.Click
        Try
            Dim ot As New frmETS_ProfileOnLayout(Me)
            ' This dialog gets only the polyline; no surface list is filled.
            ot.pPolyline = _profilePolyline
            Dim pOffsetPoint As New System.Drawing.Point(Me.Location.X + 20, Me.Location.Y + 40)
            If pOffsetPoint.X < 0 Then pOffsetPoint.X = 0
            If pOffsetPoint.Y < 0 Then pOffsetPoint.Y = 0
            ot.Location = pOffsetPoint
            Dim oResult As DialogResult = ot.ShowDialog()
        Catch ex As Exception
            Call ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString, Me.Name & "_btnProfileOnLayout_Click()", False)
        End Try
    End Sub
    ''' <summary>
    ''' Add new profile to profile chart
    ''' </summary>
    Public Sub addNewProfile(ByVal newProfile As Object)
        Try
            ' After the control adds the profile, the tree list is given the control's whole
            ' colNames collection so it matches what the chart holds.
            cControl.addProfile(newProfile)
            ProfileTreeList.SetObjects(cControl.colNames)
        Catch ex As Exception
            Call ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString, Me.Name & "_addNewProfile()", False)
        End Try
    End Sub
    ''' <summary>
    ''' Offer to save the profiles, then clear the custom property of the map graphics
    ''' that are identified as a profile line
    ''' </summary>
    Private Sub SaveAndRestoreMap(ByVal e As Object, ByVal g As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' These lookups sit outside the Try, so an exception while getting the application or
        ' document is not caught or logged here.
        Dim thisApp As ESRI.ArcGIS.Framework.IApplication = ETHelperFunctions.m_App
        Dim pMxDoc As IMxDocument = thisApp.Document
        Try
            ' Yes saves the data; No skips saving, but the map graphics are still cleaned up
            ' below.
            Dim pResult As MsgBoxResult = MsgBox("Contemplated your profile Enough?", MsgBoxStyle.YesNo)
            If pResult = MsgBoxResult.Yes Then

                If Not _exportDataPath = String.Empty Then
                    ' The save routine returns True on success, and that result picks which
                    ' message is shown.
                    Dim pPout As Boolean = ET_SaveAllProfilesToCSV(_exportDataPath, _profileMode, cControl)
                    If pPout = True Then
                        MsgBox("Your work has all been saved to file: " & vbNewLine & _exportDataPath)
                    Else
                        MsgBox("Problem getting your data to file.", MsgBoxStyle.OkOnly)
                    End If
                Else
                    ' If the user cancels this dialog, nothing is saved and no message appears.
                    If SaveFileDialog.ShowDialog = DialogResult.OK Then
                        Dim pPout As Boolean = ET_SaveAllProfilesToCSV(SaveFileDialog.FileName, _profileMode, cControl)
                        If pPout = True Then
                            MsgBox("Your work has all been saved to file: " & vbNewLine & SaveFileDialog.FileName)
                        Else
                            MsgBox("Problem getting your data to file.", MsgBoxStyle.OkOnly)
                        End If
                    End If
                End If
            End If
            ' The map's graphics container is walked with Reset followed by Next until it returns
            ' Nothing, which visits each element once.
            Dim pMap As IMap = pMxDoc.FocusMap
            Dim pMapGraphics As IGraphicsContainer = pMap

            Dim graphicElement As IElement

            pMapGraphics.Reset()
            graphicElement = pMapGraphics.Next
            While Not graphicElement Is Nothing
                Dim pElementProps As IElementProperties2 = graphicElement
                Dim pCustomPropValue As Object = pElementProps.CustomProperty
                ' Elements with no custom property are skipped. Elements tagged "Profile_Line"
                ' stay on the map and only lose the tag; they are not deleted.
                If Not pCustomPropValue Is Nothing Then
                    Dim strCustProps As String = pCustomPropValue.ToString
                    Select Case strCustProps
                        Case "Profile_Line"
                            'a graphic to toss
                            pElementProps.CustomProperty = Nothing  'set any custom props to nothing
                    End Select
                End If
                graphicElement = pMapGraphics.Next
            End While
            ' Brings the ArcMap application window to the front once this form has closed.
            Call SetForegroundWindow(thisApp.hWnd)
        Catch ex As Exception
            Call ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString, Me.Name & "_frmChart_FormClosed()", False)
        Finally
            ' Drops the document reference whether or not an exception occurred.
            pMxDoc = Nothing

        End Try
    End Sub
    ''' <summary>
    ''' Open the profile options form for clicked model
    ''' </summary>
    Private Sub OpenSymbologyOptions(ByVal e As String)
        ' e is the key used for both ColSymbology and ColProfiles. If the symbology entry is not a
        ' profileSymbology, no dialog is opened.
        Try
            Dim pOffsetPoint As New System.Drawing.Point(Me.Location.X + 20, Me.Location.Y + 40)
            If TypeOf cControl.ColSymbology.Item(e) Is profileSymbology Then

                Dim profSymbol As profileSymbology = CType(cControl.ColSymbology.Item(e), profileSymbology)

                ' The profile object's runtime type picks the dialog: surface profiles, inter
                ' items or points each get their own options form.
                If TypeOf cControl.ColProfiles.Item(e) Is ZalsaZo.Profile Then
                    Using ot As New frmETS_ProfileOptions(Me)
                    ot.initProfileProperties(profSymbol)
                    ot.Location = pOffsetPoint
                    If ot.ShowDialog() = DialogResult.OK Then Me.Refresh()
                    End Using
                ElseIf TypeOf cControl.ColProfiles.Item(e) Is pInter Then
                    Dim profInter As pInter = CType(cControl.ColProfiles.Item(e), pInter)
                    ' Inter items are split by their Type string into point and line options; any
                    ' other Type opens nothing.
                    If profInter.Type = StringTable.GetString(41281) Then
                        Using ot As New frmETS_InterPointOptions(Me)
                        ot.initInterPointProperties(profSymbol)
                        ot.Location = pOffsetPoint
                        Dim oResult As DialogResult = ot.ShowDialog()
                        If oResult = DialogResult.OK Then
                            Me.Refresh()
                        End If
                        End Using
                    ElseIf profInter.Type = StringTable.GetString(41308) Then
                        Using ot As New frmETS_InterLineOptions(Me)
                        ot.initInterLineProperties(profSymbol)
                        ot.Location = pOffsetPoint
                        Dim oResult As DialogResult = ot.ShowDialog()
                        If oResult = DialogResult.OK Then
                            Me.Refresh()
                        End If
                        End Using
                    End If
                ElseIf TypeOf cControl.ColProfiles.Item(e) Is pPoint Then
                    Dim profPoint As pPoint
                    profPoint = CType(cControl.ColProfiles.Item(e), pPoint)
                    ' The point options form receives the key e instead of the symbology object;
                    ' profPoint is fetched but not passed on.
                    Using ot As New frmETS_PointPointOptions(Me, e)

                    ot.Location = pOffsetPoint
                    Dim oResult As DialogResult = ot.ShowDialog()
                    If oResult = DialogResult.OK Then
                        Me.Refresh()
                    End If
                    End Using
                End If
            End If

        Catch ex As Exception
            Call ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString, Me.Name & "_openProfileOptions()", False)
        End Try
    End Sub
    ''' <summary>
    ''' Rotate the profile line backward by the rotation angle
    ''' </summary>
    Private Sub RotateBackward(ByVal e As Object, ByVal g As System.EventArgs) Handles RotateBackwardButton.Click
        Try
            ' Degrees are converted to radians and negated for the backward turn, so a 5° setting
            ' gives about -0.0873 rad.
            Dim RotationAngle As Double = -1 * AppConfig.Settings.VisRotationAngle * Math.PI / 180
            Dim pFromPoint As IPoint = _profilePolyline.FromPoint
            Dim pTransform2D As ITransform2D = _profilePolyline
            ' Rotating about the line's start point keeps that end fixed and swings the rest of
            ' the line around it.
            pTransform2D.Rotate(pFromPoint, RotationAngle)
            _profilePolyline = pTransform2D
            ' updateProfileCreation rebuilds the profile from the rotated line.
            Call updateProfileCreation()
        Catch ex As Exception
            Call ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString, Me.Name & "btnAnimateBack_Click()", False)
        End Try
    End Sub
    ''' <summary>
    ''' Rotate the profile line forward by the rotation angle
    ''' </summary>
    Private Sub RotateForward(ByVal e As Object, ByVal g As System.EventArgs) Handles RotateForwardButton.Click
        Try
            ' Same conversion as the backward rotation but positive, so the two buttons undo each
            ' other's step.
            Dim RotationAngle As Double = AppConfig.Settings.VisRotationAngle * Math.PI / 180
            Dim pFromPoint As IPoint = _profilePolyline.FromPoint
            Dim pTransform2D As ITransform2D = _profilePolyline
            pTransform2D.Rotate(pFromPoint, RotationAngle)
            _profilePolyline = pTransform2D
            ' The rotated line is stored back in the field before updateProfileCreation rebuilds
            ' the profile from it.
            Call updateProfileCreation()
        Catch ex As Exception
            Call ET_WriteLogEntry("Error: " & ex.Message & ET_GetVerString, Me.Name & "_btnAnimate_Click()", False)
        End Try
    End Sub
#End Region

End Class
