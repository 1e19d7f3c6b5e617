' Runs a viewshed analysis as a wizard form: the user picks an observer point layer, a numeric
' height field, an elevation raster, an output raster path and format, and earth-curvature and
' refraction options. Then the shared core engine computes the viewshed, and the resulting raster
' is added to the focus map. The constructor fills the layer and format combos, and it closes the
' form when no suitable layers exist. The selection handlers keep Next enabled through _Check and
' Finish enabled through _EnableZFactor. MainWizard_FinishClick validates the output name into
' path parts, may convert the elevation raster to a temporary copy, runs the engine, deletes that
' copy, and reports the outcome in a ResultForm.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geoprocessing
Imports ETHelperFunctions
Imports ESRI.ArcGIS.DataSourcesRaster
Imports App

Public Class frmETG_Viewshed
    Private FCdetails As ETHelperFunctions.FCdetails

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        Dim projected As Boolean
        Dim i As Integer
        Dim LayList As Collection

        LayList = New Collection
        ' The projected flag comes back by reference, and an unprojected result only triggers a
        ' warning: the form keeps loading with whatever layers were returned.
        LayList = LayerFinder.ET_GetProjectedFL(StringTable.sw(41281), projected)
        If projected = False Then
            MsgBox(StringTable.sw(119114))
        End If

        ' A Nothing collection and an empty collection are handled the same way: a message, then
        ' the form closes and the constructor stops before touching any other control.
        If LayList Is Nothing Then
            MsgBox(StringTable.sw(82996), vbOKOnly, StringTable.sw(83055))
            Me.Close()
            Exit Sub
        End If

        If LayList.Count = 0 Then
            MsgBox(StringTable.sw(82996), vbOKOnly, StringTable.sw(83055))
            Me.Close()
            Exit Sub
        End If

        'populate features combo
        For i = 1 To LayList.Count
            ' Collection items are 1-based, so the loop runs from 1 to Count.
            cmbLay.Items.Add(LayList.Item(i))
        Next i

        ' The first format entry, StringTable.sw(30896), is reused later as the fallback output
        ' format and as the format for temporary conversion rasters.
        cmbFormat.Items.Clear()
        Dim j, x As Integer
        j = cmbFormat.Items.Add(StringTable.sw(30896))
        j = cmbFormat.Items.Add(StringTable.sw(85885))
        j = cmbFormat.Items.Add(StringTable.sw(85894))

        ' x receives a count from the lookup; a value below 1 only shows a message, and the
        ' empty-list check that follows decides whether the form closes.
        LayList = LayerFinder.ETG_GetRasterLayers(True, x, StringTable.sw(28743))
        If LayList Is Nothing Then
            MsgBox(StringTable.sw(82996), vbOKOnly, StringTable.sw(83055))
            Me.Close()
            Exit Sub
        End If
        If x < 1 Then MsgBox(StringTable.sw(83080))
        If LayList.Count = 0 Then
            MsgBox(StringTable.sw(82996), vbOKOnly, StringTable.sw(83055))
            Me.Close()
            Exit Sub
        End If

        'populate dem combo
        For i = 1 To LayList.Count
            cmbRasterLay.Items.Add(LayList.Item(i))
        Next i

        ' The core engine is created once and kept on WindowInterop, so later opens of this form
        ' reuse the same instance.
        If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_Core

        ' The caption doubles as the log identifier, because FinishClick reads Me.Text into LogID.
        Me.Text = StringTable.sw(108995)
        MainWizard.HelpTitle = StringTable.sw(108995)
        RasterPage.HelpText = StringTable.sw(141667)
        OptionsPage.HelpText = RasterPage.HelpText
    End Sub

    Private Sub frmETG_Viewshed_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, StringTable.sw(141608))
        End Select
    End Sub

    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, StringTable.sw(141608))
    End Sub

    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        ' The form closes only when the user answers Yes; any other answer leaves the wizard open.
        If MsgBox(StringTable.sw(50884), MsgBoxStyle.Question + MsgBoxStyle.YesNo, StringTable.sw(50969)) = MsgBoxResult.Yes Then Me.Close() Else Exit Sub
    End Sub

    Private Sub MainWizard_OnMoveNextPage(ByVal nextPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        ' Finish availability is recomputed on entry to the options page because the field choice
        ' and checkbox states may have changed since it was last evaluated.
        If nextPage Is OptionsPage Then _EnableZFactor()
    End Sub

    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
        Dim RasterLayFN As String
        Dim StartPyramidLevel As String
        Dim nrf As Boolean
        Dim rDataSet As IRasterDataset = Nothing
        Dim rDataSet2 As IRasterDataset2

        Dim mxDoc As IMxDocument
        Dim pMap As IMap
        Dim VSLayer As IFeatureLayer
        Dim pFeatureClass As IFeatureClass
        Dim ViewHeightField As String
        Dim CurvCorrect As Boolean
        Dim TempDeleted As Boolean
        Dim TargetHeight As Double
        Dim Cutoff As Double
        Dim OffB As Double
        Dim RefractionCoeff As Double
        Dim RadioWaveCoeff As Double
        Dim App As IApplication
        Dim dd As Double
        Dim outErr As String
        Dim mdRaster As IRaster
        Dim PT As String
        Dim PRW As String
        Dim PO As String
        Dim Status As String
        Dim MinVal As Double
        Dim MaxVal As Double

        outErr = String.Empty

        App = ETHelperFunctions.m_App
        mxDoc = App.Document
        pMap = mxDoc.FocusMap
        Dim LogID = Me.Text
        Dim VF As String
        Dim OPR As String
        VF = cmbLay.Text
        OPR = txtResult.Text
        ViewHeightField = FieldList.Items(FieldList.SelectedIndex).ToString()
        PT = String.Empty
        PRW = String.Empty
        PO = String.Empty
        nrf = False

        ' Validation splits the output name into PT, PRW and PO by reference; only a status equal
        ' to StringTable.sw(30084) continues, and any other status text is shown as the message.
        Status = RasterFileUtils.ETG_IsValidRasterName(OPR, PT, PRW, PO, nrf, True)
        Try
            If Status <> StringTable.sw(30084) Then
                dd = MsgBox(Status)
                Exit Sub
            End If

            ' A start entry is logged under LogID before any layer is opened, and the success or
            ' failure entries below pair with it.
            LogFile.ET_WriteLogEntry(StringTable.sw(29319), LogID, True)

            'Open Observer Point Layer
            VSLayer = LayerFinder.ET_getLayer(VF)
            ' A missing layer or feature class ends the run silently; the Finally block still
            ' releases the document and map.
            If VSLayer Is Nothing Then Exit Sub

            pFeatureClass = VSLayer.FeatureClass
            If pFeatureClass Is Nothing Then Exit Sub

            TargetHeight = -1000000000.0

            ' A blank raster combo sends Nothing to the engine as the elevation raster.
            If Len(Trim(cmbRasterLay.Text)) > 0 Then
                Dim inRasterLayer As IRasterLayer
                inRasterLayer = LayerFinder.ET_GetRasterLayer(cmbRasterLay.Text)
                If inRasterLayer Is Nothing Then
                    mdRaster = Nothing
                End If
                mdRaster = RasterHelpers.ETG_OpenRasterFromLayer(inRasterLayer)
            Else
                mdRaster = Nothing
            End If
            ' Non-numeric or empty text in either box becomes 0 instead of raising a conversion
            ' error.
            If IsNumeric(OffsetTextBox.Text) = False Then Cutoff = 0 Else Cutoff = CDbl(OffsetTextBox.Text)
            If IsNumeric(CutoffTextBox.Text) = False Then OffB = 0 Else OffB = CDbl(CutoffTextBox.Text)

            ' The refraction coefficient is used only when curvature and refraction are both
            ' checked and its text is numeric, otherwise it is 0. The radio-wave coefficient
            ' additionally needs its own box and numeric text, otherwise it is 1. With curvature
            ' and refraction on, "0.13" typed and radio-wave unchecked, the values are 0.13 and 1.
            CurvCorrect = CurvCheckBox.Checked
            If CurvCorrect Then
                If RefractionCheckBox.Checked Then
                    If IsNumeric(RefractTextBox.Text) Then
                        RefractionCoeff = CDbl(RefractTextBox.Text)
                        If RadioWaveCheckBox.Checked Then
                            If IsNumeric(RadioWaveTextBox.Text) Then
                                RadioWaveCoeff = CDbl(RadioWaveTextBox.Text)
                            Else
                                RadioWaveCoeff = 1
                            End If
                        Else
                            RadioWaveCoeff = 1
                        End If
                    Else
                        RefractionCoeff = 0
                        RadioWaveCoeff = 1
                    End If
                Else
                    RefractionCoeff = 0
                    RadioWaveCoeff = 1
                End If
            Else
                RefractionCoeff = 0
                RadioWaveCoeff = 1
            End If

            ' rDataSet2 starts as Nothing so that the temporary raster is deleted only when a
            ' conversion actually happened.
            rDataSet2 = Nothing
            'check the raster for support data issues.
            'if it needs to be converted do so
            If GridUtilities.ETG_NeedToChangeType(mdRaster) = True Then
                RasterLayFN = LicenseChecks.cc()
                StartPyramidLevel = RasterFileUtils.ETG_GetTempRasterName(StringTable.sw(30896), "")
                MinVal = 0
                MaxVal = 0
                If GridUtilities.ETG_CanChangeType(mdRaster, 0, StringTable.sw(30923), MinVal, MaxVal) = True Then
                    rDataSet2 = GridUtilities.ETG_ChangeDataType(mdRaster, _
                                RasterLayFN, StartPyramidLevel, _
                                StringTable.sw(30896), StringTable.sw(30923), False, _
                                False, LogID, StringTable.sw(30932))
                    mdRaster = Nothing
                    mdRaster = rDataSet2.CreateFullRaster
                End If
            End If

            ' outErr is filled by reference, and the engine's error text is shown when no dataset
            ' comes back.
            rDataSet = WindowInterop.CoreEngine.ViewshedRaster(pFeatureClass, mdRaster, PT, PRW, PO, ViewHeightField, Cutoff, CurvCorrect, RefractionCoeff, RadioWaveCoeff, OffB, outErr)
            ' The temporary conversion raster is deleted right after the engine call, whether or
            ' not the viewshed succeeded.
            If Not rDataSet2 Is Nothing Then
                TempDeleted = RasterFileUtils.ETG_DeleteTempRaster(rDataSet2)
            End If

            Dim fViewshedRaster As New ResultForm
            fViewshedRaster.Text = LogID

            ' A Nothing result shows the engine's error text, or a generic message when that text
            ' is empty, and logs the failure entry. A result is added to the map under the PRW
            ' name from validation.
            If rDataSet Is Nothing Then
                If outErr = String.Empty Then
                    fViewshedRaster.txtVSRinfo.Text = StringTable.sw(85285)
                Else
                    fViewshedRaster.txtVSRinfo.Text = outErr
                End If
                LogFile.ET_WriteLogEntry(StringTable.sw(84143), LogID, True)
                LogFile.ET_WriteLogEntry(StringTable.sw(83943), "", False)
            Else
                RasterFileUtils.ET_AddRasterLayerToMap(PRW, CType(rDataSet, IRasterDataset2), pMap)
                fViewshedRaster.txtVSRinfo.Text = StringTable.sw(83838)
                LogFile.ET_WriteLogEntry(StringTable.sw(83907), LogID, True)
                LogFile.ET_WriteLogEntry(StringTable.sw(83943), "", False)
            End If

            ' The result dialog opens at the wizard's top-left corner and is modal; the wizard
            ' closes only after it is dismissed.
            fViewshedRaster.StartPosition = System.Windows.Forms.FormStartPosition.Manual
            fViewshedRaster.Left = Me.Left
            fViewshedRaster.Top = Me.Top
            fViewshedRaster.ShowDialog()
            Me.Close()

        Catch ex As Exception
            ' On an exception the failure is logged and its message is shown, with LogID as the
            ' caption; the wizard stays open so the user can adjust and retry.
            LogFile.ET_WriteLogEntry(StringTable.sw(84143), LogID, True)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, LogID)
        Finally
            ' Finally runs on every exit from the Try, including the early Exit Sub paths, so
            ' these COM references are always released.
            SpatialFunctions.ETReleaseObject(mxDoc)
            SpatialFunctions.ETReleaseObject(pMap)
        End Try


    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim VD As IFeatureLayer
        Dim ViewDOC As IFeatureClass
        Dim pGeoDataset As IGeoDataset
        Dim pSpatialReference As ISpatialReference

        VD = LayerFinder.ET_getLayer(cmbLay.Text)
        ViewDOC = VD.FeatureClass
        pGeoDataset = CType(ViewDOC, IGeoDataset)
        pSpatialReference = pGeoDataset.SpatialReference

        ' Choosing a point layer reveals the output and raster controls, then reloads the height
        ' fields for that layer before re-evaluating Next.
        cmdResultShape.Visible = True
        txtResult.Visible = True
        labS1.Visible = True
        labS2.Visible = True
        labS4.Visible = True
        cmbRasterLay.Visible = True
        cmbFormat.Visible = True

        _LoadFieldCombo(cmbLay.Text)
        _Check()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        Dim strShape As String
        Dim strShape2 As String = String.Empty
        Dim strWorkspacePath2 As String = String.Empty
        Dim ictFileInfo As String = String.Empty

        Dim fciIsNew As Boolean
        Dim ExistingType As String = String.Empty

        ' The output dialog is offered only after a point layer is chosen.
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(StringTable.sw(85507), vbOKOnly, StringTable.sw(214))
            Exit Sub
        End If
        strShape = RasterFileUtils.ETG_GetUserRasterName(StringTable.sw(29998), strShape2, strWorkspacePath2, _
            ictFileInfo, fciIsNew, ExistingType, Me)

        ' Only the StringTable.sw(30084) outcome keeps a path; any other outcome clears txtResult,
        ' which makes _Check disable Next.
        Select Case ExistingType
            Case StringTable.sw(30084)


                Dim ext As String
                ' The last four characters of the chosen path are searched for
                ' StringTable.sw(27863). When it is absent, the path is rewritten to the default
                ' first format and the combo is set to that format; when it is present, the path
                ' and the reported format are kept as chosen.
                ext = Strings.Right(strShape, 4)
                If InStr(ext, StringTable.sw(27863)) = 0 Then

                    Dim outstring As String
                    outstring = RasterFileUtils.ETG_ChangeRasterFormat(strShape, StringTable.sw(30896))
                    txtResult.Text = outstring
                    cmbFormat.Text = StringTable.sw(30896)
                Else
                    cmbFormat.Text = ictFileInfo
                    txtResult.Text = strShape
                End If
            Case Else
                txtResult.Text = String.Empty

        End Select

        _Check()
    End Sub

    ''' <summary>
    ''' Next is enabled only when a point layer, a raster layer and a non-empty output path are all
    ''' present; each failed check disables it and stops.
    ''' </summary>
    Private Sub _Check()
        If cmbLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If cmbRasterLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If txtResult.Text = String.Empty Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        MainWizard.CurrentPage.NextEnabled = True
    End Sub

    Private Sub FieldList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FieldList.SelectedIndexChanged
        _EnableZFactor()
    End Sub

    ' Validates that the necessary fields are selected.
    Private Sub _EnableZFactor()
        ' An empty height field disables Finish. The refraction and radio-wave texts must be
        ' numeric only while their own checkboxes are ticked.
        If FieldList.Text = String.Empty Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If


        If RefractionCheckBox.Checked Then
            If IsNumeric(RefractTextBox.Text) = False Then
                MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If

        If RadioWaveCheckBox.Checked Then
            If IsNumeric(RadioWaveTextBox.Text) = False Then
                MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If

        MainWizard.CurrentPage.FinishEnabled = True

    End Sub

    ''' <summary>
    ''' Rebuilds FieldList from the named layer's fields, keeping those whose type value is below
    ''' esriFieldTypeString, which in that enumeration are the numeric types (small integer,
    ''' integer, single and double).
    ''' </summary>
    Private Sub _LoadFieldCombo(ByVal layName As String)
        Dim pFeatLay As IFeatureLayer
        Dim pFClass As IFeatureClass
        Dim pFields As IFields
        Dim iCnt As Integer
        Dim theField As IField = Nothing

        pFeatLay = LayerFinder.ET_getLayer(layName)
        pFClass = pFeatLay.FeatureClass
        pFields = pFClass.Fields

        ' The list is cleared first so that switching layers does not pile up fields from the
        ' previous layer.
        FieldList.Items.Clear()

        For iCnt = 0 To pFields.FieldCount - 1
            theField = pFields.Field(iCnt)
            If theField.Type < esriFieldType.esriFieldTypeString Then
                FieldList.Items.Add(theField.Name)
            End If
        Next

    End Sub

    Private Sub cmbFormat_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbFormat.KeyPress
        ' Every keystroke is swallowed, so the format can only be picked from the list, never
        ' typed.
        e.Handled = True
    End Sub

    Private Sub cmbFormat_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFormat.SelectedIndexChanged
        Dim inRaster As String
        ' The current output path is rewritten for the newly selected format, and Next is
        ' re-evaluated against the rewritten path.
        inRaster = RasterFileUtils.ETG_ChangeRasterFormat(txtResult.Text, cmbFormat.Text)
        txtResult.Text = inRaster
        _Check()
    End Sub

    Private Sub lstDEM_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _Check()
    End Sub

    Private Sub cmbRasterLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRasterLay.SelectedIndexChanged
        Dim opSpatialReference As ISpatialReference2

        ' The raster layer's spatial reference supplies the coordinate units shown in UnitsLabel;
        ' an unresolvable layer clears the label and returns before _Check runs.
        If cmbRasterLay.SelectedIndex >= 0 Then
            Dim inRasterLayer As IRasterLayer
            inRasterLayer = LayerFinder.ET_GetRasterLayer(cmbRasterLay.Text)
            If inRasterLayer Is Nothing Then
                UnitsLabel.Text = ""
                Exit Sub
            End If
            Dim pGeoDataset As IGeoDataset
            pGeoDataset = CType(inRasterLayer, IGeoDataset)
            opSpatialReference = CType(pGeoDataset.SpatialReference, ISpatialReference2)
            UnitsLabel.Text = SpatialFunctions.ET_GetCoordUnits(opSpatialReference)
        End If
        _Check()
    End Sub
End Class
