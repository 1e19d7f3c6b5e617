' Runs a two-page wizard that converts a chosen feature layer into a raster. The constructor fills
' the layer, output-format and optional snap-raster lists. Picking a layer fills the field lists
' and a default cell size through GetRasterProperties, and cmdResultShape asks for the output
' name. SetNextButtonEnabling gates the first page and SetFinishButtonEnabling the second. Finish
' checks the name, resolves the snap raster, calls CoreEngine.FeaturesToRaster, adds the result to
' the map, logs it and shows a ResultForm before closing.
Imports App
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Public Class frmETG_FeaturesToRaster
    Private m_fcDetails As ETHelperFunctions.FCdetails

    Public Sub New()

        MyBase.New()

        ' Pumps pending window messages before the designer-built controls are created.
        System.Windows.Forms.Application.DoEvents()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Dim lngStatus As Boolean
        Dim listOfLayers As New Collection
        'make sure there are feature layers in the map
        listOfLayers = LayerFinder.ET_GetProjectedFL(LayerFinderConstants.gETEventLayerType_CNA, lngStatus)
        If lngStatus Then
            Dim msg = MsgBox(My.Resources.strMsgBoxErrorReadingLayers, MsgBoxStyle.OkOnly)
        End If
        ' A Nothing result and an empty collection are handled the same way: warn, close, and skip
        ' the rest of the setup, so the combos stay unfilled.
        If listOfLayers Is Nothing Then
            Dim msg = MsgBox(My.Resources.strMsgBoxNoDataFrames, MsgBoxStyle.OkOnly, My.Resources.strMsgBoxNoDataFramesTitle)
            Me.Close()
            Exit Sub
        ElseIf listOfLayers.Count = 0 Then
            Dim msg = MsgBox(My.Resources.strMsgBoxNoDataFrames, MsgBoxStyle.OkOnly, My.Resources.strMsgBoxNoDataFramesTitle)
            Me.Close()
            Exit Sub
        End If

        ' Collection indexes start at 1, hence 1 To Count.
        For i = 1 To listOfLayers.Count
            Me.LayerCombo.Items.Add(listOfLayers.Item(i))
        Next i

        Me.cmbFormat.Items.Clear()
        ' The first format is the file geodatabase raster, which cmdResultShape_Click also falls
        ' back to when the chosen name has no extension.
        Dim n = Me.cmbFormat.Items.Add(My.Resources.strFileGDBRaster)
        Me.cmbFormat.Items.Add(My.Resources.strTIFFRaster)
        Me.cmbFormat.Items.Add(My.Resources.strGRIDRaster)


        'get the list of raster layers
        Dim numRasters As Integer
        ' numRasters is filled by the call; the returned layers go to the snap-raster combo, which
        ' may stay empty, meaning no snap raster.
        listOfLayers = LayerFinder.ETG_GetRasterLayers(True, numRasters, My.Resources.ETGeoWizardsCaption)
        If listOfLayers Is Nothing Then
            'There are no raster layers
            'warn the user if rasters are present in the data frame
        ElseIf numRasters >= 1 Then
            MsgBox(My.Resources.strMsgBoxMoreRasters, MsgBoxStyle.OkOnly)
        End If
        If listOfLayers IsNot Nothing Then
            For i = 1 To listOfLayers.Count
                RasterCombo.Items.Add(listOfLayers.Item(i))
            Next i
        End If

        Me.Text = My.Resources.strM2RasterMenuCaption
        ' One engine instance is kept on WindowInterop and created only when absent;
        ' MainWizard_FinishClick relies on it being set here.
        If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_Core

        Me.FirstPage.HelpText = My.Resources.strETGeoWizardHelp_FeaturesToRaster
        ' Both pages show the same help text, which SetFinishButtonEnabling also copies back into
        ' the description label.
        Me.SecondPage.HelpText = FirstPage.HelpText

    End Sub


    Private Sub frmETG_FeaturesToRaster_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        ' Only F1 is acted on; every other key falls through untouched.
        Select Case KeyCode
            Case System.Windows.Forms.Keys.F1
                'HELP
                Call HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, My.Resources.strETGeoWizardHelp_FeaturesToRaster)
        End Select
    End Sub

    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        Call HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, My.Resources.strETGeoWizardHelp_FeaturesToRaster)
    End Sub

    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        Dim msg = MsgBox(My.Resources.strMsgBoxCloseWindow, MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Resources.strMsgBoxCloseWindowTitle)
        ' Only Yes closes the wizard; No leaves all entered values in place.
        Select Case msg

            Case MsgBoxResult.Yes
                Me.Close()
            Case MsgBoxResult.No
        End Select
    End Sub

    Private Sub MainWizard_OnMoveNext(ByVal CurrentPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        ' Re-checks Finish availability when the event reports the second page, so the cell size
        ' and field filled by GetRasterProperties are validated.
        If CurrentPage Is SecondPage Then
            SetFinishButtonEnabling()
        End If
    End Sub

    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick

        'declare variables
        Dim templateFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim assignField As String
        Dim cellSize As Double
        Dim pMxApp As ESRI.ArcGIS.Framework.IApplication = CType(ETHelperFunctions.m_App, ESRI.ArcGIS.Framework.IApplication)
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = CType(pMxApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)

        Dim pMap As ESRI.ArcGIS.Carto.IMap = pMxDoc.FocusMap

        Dim OperationString As String = Me.Text
        Dim inputFeature As String = LayerCombo.Text
        Dim outputRaster As String = txtResult.Text
        ' These reads sit outside the Try, so they rely on SetFinishButtonEnabling having required
        ' a parseable, non-zero cell size and some field text.
        cellSize = Convert.ToDouble(CellSizeTextBox.Text)
        assignField = FieldList.Items(FieldList.SelectedIndex).ToString
        Dim nameOfRaster As String = String.Empty
        Dim nameOfDataset As String = String.Empty
        Dim folderName As String = String.Empty
        Dim bIsFolder As Boolean = False
        ' Splits the output path into folder, raster name and dataset name, and sets the folder
        ' flag through its ByRef arguments; it returns strStatIsValid on success, otherwise the
        ' message shown below.
        Dim errString As String = RasterFileUtils.ETG_IsValidRasterName(outputRaster, folderName, nameOfRaster, nameOfDataset, bIsFolder, True)
        Try


            If Not errString = My.Resources.strStatIsValid Then
                Dim msg = MsgBox(errString)
                Exit Sub
            End If
            Dim outputRaster2 As ESRI.ArcGIS.Geodatabase.IRasterDataset2
            Dim pSnapRaster As IRaster

            Dim product As String = String.Empty
            Dim selectedField As String
            'start doing stuff


            'write the start of the log file


            LogFile.ET_WriteLogEntry(My.Resources.strFileTravererLogStart, OperationString, True)


            'open a couple of the datasets
            pFeatureLayer = LayerFinder.ET_getLayer(inputFeature)
            ' An Exit Sub inside the Try still runs the Finally block, so the map and document are
            ' released on these silent exits too.
            If pFeatureLayer Is Nothing Then Exit Sub
            templateFeatureClass = pFeatureLayer.FeatureClass
            If templateFeatureClass Is Nothing Then Exit Sub


            ' The priority field is optional and is passed as whatever text the combo holds,
            ' including empty.
            selectedField = PriorityCombo.Text

            ' A blank snap selection, or a name that no longer matches a raster layer, both give a
            ' Nothing snap raster.
            If Len(Trim$(RasterCombo.Text)) > 0 Then
                Dim pSnapLayer As ESRI.ArcGIS.Carto.IRasterLayer = LayerFinder.ET_GetRasterLayer(RasterCombo.Text)

                If pSnapLayer Is Nothing Then
                    pSnapRaster = Nothing
                Else
                    pSnapRaster = RasterHelpers.ETG_OpenRasterFromLayer(pSnapLayer)
                End If
            Else
                pSnapRaster = Nothing

            End If

            ' product starts empty; when no dataset comes back, a non-empty value in it is shown
            ' instead of the generic failure status.
            outputRaster2 = WindowInterop.CoreEngine.FeaturesToRaster(templateFeatureClass, folderName, nameOfRaster, nameOfDataset, assignField, cellSize, selectedField, pSnapRaster, product)

            Dim newForm = New ResultForm With {
                .Text = OperationString
            }
            If Not outputRaster2 Is Nothing Then
                ' Only a successful run adds a layer to the focus map, under the bare raster name
                ' taken from the output path.
                Call RasterFileUtils.ET_AddRasterLayerToMap(nameOfRaster, outputRaster2, pMap)
                newForm.txtReturnData.Text = My.Resources.strFileTravererStatusComplete

                'write the output raster name
                LogFile.ET_WriteLogEntry(My.Resources.strRasterName, OperationString, True)
                LogFile.ET_WriteLogEntry(My.Resources.strTextSpace, "", False)
            Else
                If product = String.Empty Then
                    newForm.txtReturnData.Text = My.Resources.strFileTravererStatusFailed
                Else
                    newForm.txtReturnData.Text = product
                End If
                'write the result
                LogFile.ET_WriteLogEntry(My.Resources.strResult, OperationString, True)
                LogFile.ET_WriteLogEntry(My.Resources.strTextSpace, "", False)

            End If
            ' Puts the result window at the wizard's own top-left corner.
            newForm.StartPosition = FormStartPosition.Manual
            newForm.Left = Me.Left
            newForm.Top = Me.Top


            ' Shown modally, so the wizard closes only after the user dismisses the result.
            newForm.ShowDialog()
            Me.Close()
            Exit Sub


        Catch excep As System.Exception
            ' Any exception raised inside the Try is shown here, and the wizard stays open so the
            ' user can change inputs and press Finish again.
            Dim msg = MsgBox(excep.Message, MsgBoxStyle.OkOnly, My.Resources.strETGeoWizardsCaption)
        Finally ' This code will always run. 
            ' Releases the COM references to the document and focus map on every path out of the
            ' Try.
            SpatialFunctions.ETReleaseObject(pMxDoc)
            SpatialFunctions.ETReleaseObject(pMap)
        End Try

    End Sub

    ''' <summary>
    ''' Changing the layer shows its coordinate units, reveals the output controls and refills the
    ''' field lists.
    ''' </summary>
    Private Sub LayerCombo_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LayerCombo.SelectedIndexChanged

        Dim pFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        'set the coordinate system to the layer name
        pFeatureLayer = LayerFinder.ET_getLayer(LayerCombo.Text)
        If pFeatureLayer Is Nothing Then Exit Sub
        Dim pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = pFeatureLayer.FeatureClass
        Dim pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset = pFeatureClass
        Dim pSpatRef As ESRI.ArcGIS.Geometry.ISpatialReference = pGeoDataset.SpatialReference
        UnitsLabel.Text = SpatialFunctions.ET_GetCoordUnits(pSpatRef)


        cmdResultShape.Visible = True
        txtResult.Visible = True
        LayerLabel.Visible = True
        FormatLabel.Visible = True
        cmbFormat.Visible = True

        ' This overwrites the cell size box, so a value typed earlier, or one taken from a snap
        ' raster, is replaced by the layer's default.
        Me.GetRasterProperties(LayerCombo.Text)
        SetNextButtonEnabling()

    End Sub

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click

        Dim outputName As String
        Dim nameOfWorkspace As String = String.Empty
        Dim rasterFormat As String = String.Empty
        Dim bIsFolder As Boolean
        Dim folderName As String = String.Empty
        Dim validStatus As String = String.Empty

        'look to see that there is a feature to convert
        If LayerCombo.SelectedIndex < 0 Then
            Dim msg = MsgBox(My.Resources.strMsgBoxChooseTemplateFeature, MsgBoxStyle.OkOnly, My.Resources.strETGeoWizardsCaption)
            Exit Sub
        End If

        outputName = RasterFileUtils.ETG_GetUserRasterName(My.Resources.strChooseOutputRasterTitle, folderName, nameOfWorkspace, rasterFormat, bIsFolder, validStatus, Me)
        ' A cancelled or invalid choice clears the output box, which keeps Next disabled.
        If validStatus <> My.Resources.strStatIsValid Then
            txtResult.Text = String.Empty
        Else ' we successfully got the name of the output raster
            ' test that if has the data type, add it

            Dim sDummy As String = outputName.Substring((Len(outputName) - 4))
            If InStr(sDummy, ".") = 0 Then
                Dim sOutName As String = RasterFileUtils.ETG_ChangeRasterFormat(outputName, My.Resources.strFileGDBRaster)
                txtResult.Text = sOutName
                cmbFormat.Text = My.Resources.strFileGDBRaster

            Else
                ' set the format
                cmbFormat.Text = rasterFormat
                txtResult.Text = outputName
            End If
        End If

        'update the Next button
        SetNextButtonEnabling()

        Exit Sub


    End Sub

    ''' <summary>
    ''' Next needs both a selected template layer and a non-empty output name; it is re-checked
    ''' after a layer change or an output choice.
    ''' </summary>
    Private Sub SetNextButtonEnabling()

        If LayerCombo.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If txtResult.Text = String.Empty Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        Else
            MainWizard.CurrentPage.NextEnabled = True
        End If

    End Sub


    Private Sub CellSizeTextBox_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CellSizeTextBox.TextChanged
        SetFinishButtonEnabling()
    End Sub

    Private Sub CellSizeTextBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CellSizeTextBox.KeyPress
        Dim cellSizeBox As TextBox = CType(eventSender, TextBox)
        Dim KeyChar As Char = eventArgs.KeyChar
        ' The helper's return value decides whether the key is suppressed, so rejected characters
        ' never reach the text box.
        eventArgs.Handled = SpatialFunctions.FilterNumericKey(cellSizeBox, KeyChar, False)

    End Sub

    Private Sub FieldList_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FieldList.SelectedIndexChanged
        SetFinishButtonEnabling()
    End Sub

    ''' <summary>
    ''' Finish needs a parseable cell size other than zero, such as "30" (not "", "abc" or "0"), and
    ''' some text in the field list. When all checks pass, it also resets the description label to
    ''' the page help text in the normal color.
    ''' </summary>
    Private Sub SetFinishButtonEnabling()

        If CellSizeTextBox.Text = String.Empty Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Dim cellSizeValue As Double
        If Not Double.TryParse(CellSizeTextBox.Text, cellSizeValue) Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If cellSizeValue = 0 Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If FieldList.Text = String.Empty Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        MainWizard.labDescription.Text = MainWizard.CurrentPage.HelpText
        MainWizard.labDescription.ForeColor = System.Drawing.SystemColors.ControlText
        MainWizard.CurrentPage.FinishEnabled = True

    End Sub

    ''' <summary>
    ''' Clears and refills both field lists from the layer's feature class, then sets the default
    ''' cell size; the z option, when present, is listed first.
    ''' </summary>
    Private Sub GetRasterProperties(ByVal cmbLayText As String)

        Dim pFLayer As ESRI.ArcGIS.Carto.IFeatureLayer = LayerFinder.ET_getLayer(cmbLayText)
        Dim pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = pFLayer.FeatureClass

        Dim pFields As ESRI.ArcGIS.Geodatabase.IFields = pFeatureClass.Fields
        Dim pField As ESRI.ArcGIS.Geodatabase.IField = Nothing

        FieldList.Items.Clear()
        PriorityCombo.Items.Clear()

        ' The feature-z option is offered only for z-enabled classes whose shape type is not a
        ' point.
        If SpatialFunctions.ET_FCHasZ(pFeatureClass) = True Then
            If SpatialFunctions.ET_GetShapeType(pFeatureClass) <> My.Resources.strPoint Then
                Dim n2 = FieldList.Items.Add(My.Resources.strUseFeatureZ)
            End If
        End If

        Dim i As Integer
        For i = 0 To pFields.FieldCount - 1
            pField = pFields.Field(i)
            ' Blob, date, geometry, OID, raster and string fields are skipped; every other field
            ' type goes into both the value list and the priority list.
            Select Case pField.Type
                Case ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeBlob, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDate, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeGeometry, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeOID, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeRaster, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeBlob

                Case Else
                    Dim n = FieldList.Items.Add(pField.Name)
                    Dim n1 = PriorityCombo.Items.Add(pField.Name)
            End Select

        Next i

        'set the cell size
        CellSizeTextBox.Text = GridUtilities.ETG_GetDefaultCellSize(pFeatureClass).ToString

    End Sub

    Private Sub cmbFormat_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cmbFormat.KeyPress

        ' Swallows every key so the format can only be chosen from the list.
        eventArgs.Handled = True

    End Sub

    Private Sub cmbFormat_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbFormat.SelectedIndexChanged

        ' Rewrites the current output name to the selected format, so the name and the format
        ' combo stay in step.
        Dim outputRasterName As String = RasterFileUtils.ETG_ChangeRasterFormat(txtResult.Text, cmbFormat.Text)
        txtResult.Text = outputRasterName


    End Sub


    Private Sub RasterCombo_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RasterCombo.SelectedIndexChanged

        Try
            ' Picking a snap raster copies its cell size into the box: a 30-unit raster sets "30",
            ' which fires TextChanged and re-checks Finish. A size of 0 or less, a missing layer
            ' or any exception leaves the box unchanged.
            If Len(Trim$(RasterCombo.Text)) > 0 Then
                Dim pSnapLayer As ESRI.ArcGIS.Carto.IRasterLayer = LayerFinder.ET_GetRasterLayer(RasterCombo.Text)

                Dim pSnapRaster As IRaster
                If pSnapLayer Is Nothing Then
                    pSnapRaster = Nothing
                Else
                    pSnapRaster = RasterHelpers.ETG_OpenRasterFromLayer(pSnapLayer)
                End If
                Dim snapCellSize As Double
                If Not pSnapRaster Is Nothing Then
                    snapCellSize = GridUtilities.ETG_GetRasterCellSize(pSnapRaster)
                    If snapCellSize > 0 Then CellSizeTextBox.Text = snapCellSize.ToString
                End If
            End If

        Catch excep As System.Exception

        End Try

    End Sub
End Class
