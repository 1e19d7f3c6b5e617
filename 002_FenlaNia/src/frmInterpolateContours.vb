' A wizard that builds contour polylines from a surface layer in the focus map and adds the result
' to that map. The constructor fills the layer combo box from a mode string, either "linpt3d"
' (raster layers) or "TIN". Choosing a layer shows its coordinate units, and choosing an output
' fills outfc; together these gate the Next button. Numeric checks on base, interval and smoothing
' gate Finish. Finish deletes an existing output if the user asked to replace it, then runs
' InterpolateConFromSurface, which sends the surface to the matching core-engine routine, and
' finally shows a result dialog.
Option Explicit On
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports App
Public Class frmInterpolateContours

    ''' <summary>
    ''' Output feature class details are filled by ChooseFeatureClassLocation in
    ''' cmdResultShape_Click and read in Finish. CheckInput keeps Next disabled until txtResult is
    ''' non-empty, and txtResult is only filled when that chooser succeeds.
    ''' </summary>
    Dim outfc As ETHelperFunctions.FCdetails
    ''' <summary>
    ''' Mode string from the caller. Only "linpt3d" and "TIN" are handled, and it picks both the
    ''' layer list and the help page. Any other value leaves the title unset and the combo box
    ''' empty.
    ''' </summary>
    Private _sfun As String   'Calling function.

    '******************************************************************************************************************************
    Public Sub New(ByVal sFun As String)
        ' Lets pending window messages run before the designer controls are built.
        System.Windows.Forms.Application.DoEvents()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        _sfun = sFun

        Dim FCCount As Integer
        Dim sLayers As New Collection

        ' The core engine is shared and created only once. All three contouring paths call it, so
        ' it must exist before Finish runs.
        If WindowInterop.CoreEngine Is Nothing Then
            WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass
        End If

        Select Case _sfun
            Case "linpt3d"
                Me.Text = "Interpolate Contours"
                MainWizard.HelpTitle = "Interpolate Contours"
                FirstPage.HelpText = "This Wizard creates a Contour Polylines from an existing Polyline or Point layer, using a Z field on the values for elevation."
                ' FCCount is filled by the finder as an output count. A Nothing or empty
                ' collection closes the form, while FCCount < 1 on its own only warns and
                ' continues.
                sLayers = LayerFinder.ETG_GetRasterLayers(True, FCCount, "")
                If sLayers Is Nothing Then
                    'display error message
                    Dim resp As MsgBoxResult = MsgBox("There are no TIN or GRID layers in the map.", MsgBoxStyle.OkOnly, "No GRID datasets found in the Map")
                    Me.Close()
                    ' Exit Sub skips filling the combo box, so the caller still gets a form
                    ' object, though it has already been closed.
                    Exit Sub
                Else
                    ' This is a warning only. The form stays open and the layer list is still
                    ' loaded below.
                    If FCCount < 1 Then
                        Dim resp As MsgBoxResult = MsgBox("The map does not contain the data needed for this function.", MsgBoxStyle.OkOnly)
                    End If

                    If sLayers.Count = 0 Then
                        Dim resp As MsgBoxResult = MsgBox("There are no TIN or GRID layers in the map.", MsgBoxStyle.OkOnly, "No GRID datasets found in the Map")
                        Me.Close()
                        Exit Sub
                    End If
                End If

            Case "TIN"
                Me.Text = "Interpolate Contours from TIN Surface"

                MainWizard.HelpTitle = "Interpolate Contours"
                FirstPage.HelpText = "This wizard creates ContourPolyline layer from Tin dataset, using the Z-values of a TIN layer."

                ' TIN mode filters layers by gETOverviewBreakType rather than asking for raster
                ' layers.
                sLayers = LayerFinder.ET_GfenlaNiaLayers(gETOverviewBreakType, False, 0)

                If sLayers Is Nothing Then
                    Dim resp As MsgBoxResult = MsgBox("There are no TIN or GRID layers in the map.", MsgBoxStyle.OkOnly, "No GRID datasets found in the Map")
                    Me.Close()
                    Exit Sub
                ElseIf sLayers.Count = 0 Then
                    Dim resp As MsgBoxResult = MsgBox("There are no TIN or GRID layers in the map.", MsgBoxStyle.OkOnly, "No GRID datasets found in the Map")
                    Me.Close()
                    Exit Sub
                End If
        End Select

        ' VB Collection items are 1-based, so the loop runs from 1 to Count. In an unhandled mode
        ' sLayers is a new empty Collection and nothing is added.
        For i As Integer = 1 To sLayers.Count
            cmbLay.Items.Add(sLayers.Item(i))
        Next
    End Sub
    '******************************************************************************************************************************
    Private Sub frmInterpolateContours_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Windows.Forms.Keys.F1
                If _sfun = "linpt3d" Then
                    ' F1 opens the help page that matches the mode. Any other mode does nothing.
                    HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, "method_interpolate_contours_from_line_or_point.html")
                ElseIf _sfun = "TIN" Then
                    HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, "method_interpolate_contours_from_sliced_tin.html")
                End If
        End Select
    End Sub
    '******************************************************************************************************************************
    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        Select Case _sfun
            Case "linpt3d"
                HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, "method_interpolate_contours_from_line_or_point.html")
            Case "TIN"
                HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, "method_interpolate_contours_from_sliced_tin.html")
        End Select
    End Sub
    '******************************************************************************************************************************
    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        ' Cancel closes only after the user confirms with Yes. Answering No leaves the wizard
        ' where it was.
        Dim resp As MsgBoxResult = MsgBox("Are you sure?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Cancel")

        If resp = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub
    '******************************************************************************************************************************
    Private Sub MainWizard_OnMoveNext(ByVal page As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext

    End Sub
    '******************************************************************************************************************************
    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
        'call to execute the required function
        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pMxDoc.FocusMap

        ' The window title, not _sfun, is used as the label for log entries and the result dialog
        ' title.
        Dim sfun As String = Me.Text
        Dim surfName As String = cmbLay.Text
        ' Read before Try, so outfc must already have been filled by the output chooser.
        Dim varAll As String = outfc.fullName
        Dim varResultContour As IFeatureClass = Nothing
        Dim bRes As Boolean
        bRes = False

        Try
            'remove layer if present first.
            If outfc.classReplace = True Then
                ' When replacing, the old feature class is deleted first. If that fails, a red
                ' message is shown, txtResult is cleared and the wizard stays open without
                ' contouring.
                If ETHelperFunctions.ET_DeleteFC(outfc.locationPath, outfc.baseName, outfc.locationCategory) = False Then
                    MainWizard.labDescription.Text = "Could not overwrite existing layer: " & outfc.fullName & " Please check if the output geodatabase is currently connected to ArcMap"
                    MainWizard.labDescription.ForeColor = System.Drawing.Color.Red
                    Me.txtResult.Text = ""
                    Exit Sub
                End If
            End If

            Dim pResultform As ResultForm
            Dim i As Short
            Dim bForceZtoZero As Boolean
            Dim strErrorMessage As String = String.Empty

            'create log file entry if needed
            LogFile.ET_WriteLogEntry("starting ", sfun, True)

            pResultform = New ResultForm()
            pResultform.Text = sfun

            If SmoothCheckBox.Checked = True Then
                ' The smoothing tolerance is converted to Short. With the box unchecked, 0 is
                ' passed whatever the text box holds.
                i = CType(Me.SmoothTextBox.Text, Short)
            Else
                i = 0 'reset smoothing tol
            End If

            ' These conversions depend on CheckFinishInput having allowed Finish only for numeric
            ' base and interval values, with interval > 0.
            Dim dBase As Double = CType(BaseTextBox.Text, Double)
            Dim dInt As Double = CType(IntervalTextBox.Text, Double)
            bForceZtoZero = ZCheckBox.Checked()
            ' The result string outfc.fullName becomes the output path passed to the engine.
            bRes = InterpolateConFromSurface(surfName, varAll, dBase, dInt, bForceZtoZero, i)
            If bRes Then
                pResultform.ResultText.Text = "Success!"
                bRes = LogFile.ET_WriteLogEntry("Success!", sfun, True)
                bRes = LogFile.ET_WriteLogEntry("^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^", "", False)
            Else 'success = false
                If strErrorMessage = String.Empty Then
                    pResultform.ResultText.Text = "There was an error creating the Contour Polylines Layer (contact Branetec Technical Support)."
                Else 'has an error message
                    pResultform.ResultText.Text = strErrorMessage
                End If
                ' The log always records the generic failure text, even when the dialog shows a
                ' specific message.
                bRes = LogFile.ET_WriteLogEntry("There was an error creating the Contour Polylines Layer (contact Branetec Technical Support).", sfun, True)
                LogFile.ET_WriteLogEntry("^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^", "", False)
            End If
            ' The result dialog opens at the wizard's top-left corner. ShowDialog blocks until it
            ' is closed, and only then does the wizard close.
            pResultform.StartPosition = System.Windows.Forms.FormStartPosition.Manual
            pResultform.Left = Me.Left
            pResultform.Top = Me.Top
            pResultform.ShowDialog()
            Me.Close()

        Catch ex As Exception

        Finally
            ' Finally also runs after the early Exit Sub, so the document and map references are
            ' released on every path.
            SpatialFunctions.ETReleaseObject(pMxDoc)
            SpatialFunctions.ETReleaseObject(pMap)
        End Try
    End Sub
    '******************************************************************************************************************************
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        ' The output controls appear only once a surface layer has been picked.
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True

        Dim pGeoDS As IGeoDataset = Nothing

        Dim surfName As String = cmbLay.Text
        ' The surface type decides which finder fetches the layer. Each branch ends with the layer
        ' as an IGeoDataset so its spatial reference can be read. A missing layer clears both unit
        ' labels and returns without calling CheckInput.
        Dim lType As String = LayerFinder.ET_SurfaceLayerType(cmbLay.Text)

        Select Case lType
            Case gETBreakDelineateType
                Dim pTin As ITinLayer = LayerFinder.ET_GetTinLayer(surfName)

                If pTin Is Nothing Then
                    UnitsLabel.Text = ""
                    UnitsLabelTwo.Text = ""
                    Exit Sub
                End If
                pGeoDS = pTin
            Case gETTINBREAKAREA
                Dim pFClayer As IFeatureLayer = LayerFinder.ET_getLayer(surfName)

                If pFClayer Is Nothing Then
                    UnitsLabel.Text = ""
                    UnitsLabelTwo.Text = ""
                    Exit Sub
                End If
                pGeoDS = pFClayer
            Case gETPointType
                Dim pRaster As IRasterLayer = LayerFinder.ET_GetRasterLayer(surfName)

                If pRaster Is Nothing Then
                    UnitsLabel.Text = ""
                    UnitsLabelTwo.Text = ""
                    Exit Sub
                End If
                pGeoDS = pRaster
        End Select

        Dim pSpatRef As ISpatialReference2 = pGeoDS.SpatialReference
        ' Both labels show the same coordinate units, taken from the selected surface's spatial
        ' reference.
        UnitsLabel.Text = SpatialFunctions.ET_GetCoordUnits(pSpatRef)
        UnitsLabelTwo.Text = SpatialFunctions.ET_GetCoordUnits(pSpatRef)

        ' Re-checks Next, which may still be disabled if no output has been chosen yet.
        CheckInput()

    End Sub
    '******************************************************************************************************************************
    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        'set properties of save dialog box and execute
        Dim CtrlInd As Integer
        CtrlInd = cmbLay.SelectedIndex

        ' An output can only be chosen after a layer is selected. SelectedIndex is -1 when nothing
        ' is picked.
        If (CtrlInd < 0) Then
            MsgBox("Please select a layer first.", MsgBoxStyle.OkOnly, "")
            Exit Sub
        End If

        Dim sGeometryType As String = "Polyline"
        ' Polyline is requested as the geometry type. On success txtResult shows the full name; on
        ' cancel or failure it is cleared, which keeps Next disabled.
        If ETHelperFunctions.ChooseFeatureClassLocation(sGeometryType, outfc, Me) = True Then
            txtResult.Text = outfc.fullName
        Else
            txtResult.Text = String.Empty
        End If

        'enable next button based on values
        CheckInput()
    End Sub
    '******************************************************************************************************************************
    Private Sub CheckInput()
        'enable next button based on values
        If (cmbLay.SelectedIndex < 0) Then
            ' Next requires both a selected layer and a non-empty output name, checked in that
            ' order.
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If txtResult.Text = String.Empty Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        MainWizard.CurrentPage.NextEnabled = True
    End Sub

    Private Sub CheckFinishInput()
        ' Finish requires a numeric base, and a numeric interval greater than zero. Smoothing must
        ' also be numeric, but only while its box is checked. For example, base "-10" with
        ' interval "2.5" enables Finish, while interval "0" disables it.
        If IsNumeric(Me.BaseTextBox.Text) = False Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If IsNumeric(Me.IntervalTextBox.Text) = False Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If CDbl(Me.IntervalTextBox.Text) <= 0 Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If SmoothCheckBox.Checked = True Then
            If IsNumeric(Me.SmoothTextBox.Text) = False Then
                MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If

        MainWizard.CurrentPage.FinishEnabled = True
    End Sub
    '******************************************************************************************************************************
    Private Function InterpolateConFromSurface(ByVal sorcSurface As String, ByVal outContFile As String, ByVal cBase As Double, ByVal cInterval As Double, ByVal doZ As Boolean, ByVal tol As Short) As Boolean
        ' Gets the document and focus map so the new contour layer can be added. Both references
        ' are released in Finally.
        Dim pApp As IApplication = ETHelperFunctions.m_App

        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pMxDoc.FocusMap

        Dim varResultContour As IFeatureClass = Nothing

        Try
            ' Dispatches on the surface type. Each branch returns False when its layer or raster
            ' cannot be found, before the engine is called.
            Dim surfType As String = LayerFinder.ET_SurfaceLayerType(sorcSurface)

            Select Case surfType
                Case gETBreakDelineateType
                    Dim pTin As ITinLayer = LayerFinder.ET_GetTinLayer(sorcSurface)

                    If pTin Is Nothing Then Return False

                    Dim tinObj As ITin = pTin.Dataset

                    ' A TIN layer's ITin dataset is contoured. The engine takes the interval
                    ' before the base, then the smoothing tolerance, and finally the Z option.
                    varResultContour = WindowInterop.CoreEngine.InterpolateContoursEsriTin(tinObj, outContFile, cInterval, cBase, tol, False, Nothing, doZ)
                Case gETTINBREAKAREA
                    Dim pFC As IFeatureLayer = LayerFinder.ET_getLayer(sorcSurface)

                    If pFC Is Nothing Then Return False

                    Dim fs As IFeatureClass = pFC.FeatureClass

                    ' For the feature-layer surface, the layer's feature class is passed to the
                    ' engine's own TIN routine.
                    varResultContour = WindowInterop.CoreEngine.InterpolateContoursETTin(fs, outContFile, cInterval, cBase, tol, False, Nothing, doZ)

                Case gETPointType
                    Dim pRaster As IRasterLayer = LayerFinder.ET_GetRasterLayer(sorcSurface)

                    If pRaster Is Nothing Then Return False

                    Dim ras As IRaster = RasterHelpers.ETG_OpenRasterFromLayer(pRaster)

                    If ras Is Nothing Then Return False

                    Dim fullRaster As IRasterDataset2 = Nothing

                    ' If the raster needs a type change and can be converted, a temporary 32-bit
                    ' float copy is made. If it cannot be converted, the original raster is
                    ' contoured unchanged.
                    If (GridUtilities.ETG_NeedToChangeType(ras)) Then
                        Dim tempRootName As String
                        Dim tempName As String
                        tempRootName = LicenseChecks.cc()
                        ' The temporary raster name uses "FullSurface" as its prefix.
                        tempName = RasterFileUtils.ETG_GetTempRasterName("FullSurface", "")

                        Dim dMin As Double = 0
                        Dim dMax As Double = 0
                        ' dMin and dMax start at 0 and are passed to the type-change check.
                        If GridUtilities.ETG_CanChangeType(ras, 0, "32_BIT_FLOAT", dMin, dMax) = True Then
                            fullRaster = GridUtilities.ETG_ChangeDataType(ras, tempRootName, tempName, "FullSurface", "32_BIT_FLOAT", False, False, "Interpolate Contours", "Changing raster data type")
                            ras = Nothing
                            ' The full raster is taken from the converted dataset, and that
                            ' temporary dataset is deleted only after the contouring has run.
                            ras = fullRaster.CreateFullRaster
                        End If
                    End If

                    ' Contours the raster, which is the converted full raster whenever a
                    ' conversion took place.
                    varResultContour = WindowInterop.CoreEngine.InterpolateContoursRaster(ras, outContFile, cInterval, cBase, tol, False, Nothing, doZ)
                    ' fullRaster is non-Nothing only when a conversion happened. The temporary
                    ' dataset is deleted after contouring so the engine can still read it.
                    If Not fullRaster Is Nothing Then
                        Dim bDeleted As Boolean
                        bDeleted = RasterFileUtils.ETG_DeleteTempRaster(fullRaster)
                    End If
            End Select

            ' A Nothing result counts as failure. Otherwise the new feature class is added to the
            ' focus map and True is returned.
            If varResultContour Is Nothing Then Return False
            'add the line layer created into the map.
            LayerFinder.ET_AddLayerToMap(varResultContour, pMap)

            Return True
        Catch
            ' Any exception turns into False, and Finish then shows its failure message.
            Return False
        Finally
            'all done
            SpatialFunctions.ETReleaseObject(pMxDoc)
            SpatialFunctions.ETReleaseObject(pMap)
        End Try
    End Function

    '******************************************************************************************************************************
    Private Sub BaseTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BaseTextBox.TextChanged
        ' Every edit to the base re-runs the Finish checks.
        CheckFinishInput()
    End Sub

    Private Sub IntervalTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IntervalTextBox.TextChanged
        ' Every edit to the interval re-runs the Finish checks, so "0" disables Finish at once.
        CheckFinishInput()
    End Sub

    '******************************************************************************************************************************
    Private Sub BaseTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BaseTextBox.KeyPress
        ' Allow only numeric input.
        Dim tb As TextBox = CType(sender, TextBox)
        ' The base box passes True as the third filter argument, while the interval box passes
        ' False, so the two boxes are filtered differently.
        e.Handled = SpatialFunctions.FilterNumericKey(tb, e.KeyChar, True)
    End Sub

    Private Sub IntervalTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles IntervalTextBox.KeyPress
        ' Allow only numeric input.
        Dim tb As TextBox = CType(sender, TextBox)
        e.Handled = SpatialFunctions.FilterNumericKey(tb, e.KeyChar, False)
    End Sub
    '******************************************************************************************************************************
    Private Sub SmoothCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SmoothCheckBox.CheckedChanged
        ' Showing or hiding the smoothing input only changes visibility. Finish reads
        ' SmoothTextBox only when the box is checked.
        If SmoothCheckBox.Checked = True Then
            SmoothLabel.Visible = True
            SmoothTextBox.Visible = True
        Else
            SmoothLabel.Visible = False
            SmoothTextBox.Visible = False
        End If
    End Sub
End Class
