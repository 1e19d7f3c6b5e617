' Drives a two-page wizard that builds a raster from a feature layer of the current map with one
' of three core-engine operations, Voronoi, EUCDistance or EUCDirection. The operation is chosen
' by the string passed to the constructor. Picking a layer fills the integer field list and a
' default cell size, and choosing an output name and format sets the target path. EnableFinish
' gates Next on a layer and an output name, and EnableFinishDistance gates Finish on the cell size
' and, for Voronoi, a field. Finish validates the name, runs the operation, adds the raster to the
' map and reports the outcome in a ResultForm.
Imports System.Runtime.InteropServices.Marshal
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem
Imports App
Public Class frmETG_RasterDistance
    Dim f As ETHelperFunctions.FCdetails
    ''' <summary>
    ''' Operation selector from the constructor, compared against the same three StringTable entries
    ''' in the constructor, both help handlers, Finish and EnableFinishDistance; a value matching
    ''' none of them leaves every branch unselected.
    ''' </summary>
    Dim sWizard As String

    Sub New(ByVal sFun As String)

        Application.DoEvents()
        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        sWizard = sFun


        Dim i As Integer
        'Creating objects from classes
        Dim col As New Collection
        Dim bPro As Boolean
        ' ET_GetProjectedFL fills the collection and sets bPro through its second argument; the
        ' layer names it returns are the only choices offered in cmbLay.
        col = LayerFinder.ET_GetProjectedFL(StringTable.sw(28743), bPro)
        ' When bPro is set, the user is only informed and setup continues.
        If bPro Then
            Dim result As MsgBoxResult = MsgBox(StringTable.sw(119114), MsgBoxStyle.OkOnly)
        End If
        ' A missing or empty collection shows the same message and closes the form before any
        ' combo is filled.
        If col Is Nothing Then
            Dim result As MsgBoxResult = MsgBox(StringTable.sw(82996), MsgBoxStyle.OkOnly, StringTable.sw(83055))
            Me.Close()
            Exit Sub
        End If
        If col.Count = 0 Then
            MsgBox(StringTable.sw(82996), , StringTable.sw(83055))
            Me.Close()
            Exit Sub
        End If

        'Adding Layers in a combobox
        For i = 1 To col.Count
            cmbLay.Items.Add(col(i))
        Next i
        ' The first format entry is also the default that cmdResultShape_Click forces when the
        ' chosen name lacks the expected extension.
        cmbFormat.Items.Clear()
        cmbFormat.Items.Add(StringTable.sw(30896))
        cmbFormat.Items.Add(StringTable.sw(85885))
        cmbFormat.Items.Add(StringTable.sw(85894))
        ' The engine is created only when none exists yet, so later wizard runs reuse the same
        ' instance.
        If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass
        'Initializing Window title
        Select Case sWizard
            Case StringTable.sw(109115)
            Me.Text = StringTable.sw(109060)
            Wizard1.HelpTitle = StringTable.sw(109060)
            WizardPage1.HelpText = StringTable.sw(133893)
            ' Only the Voronoi variant shows the field label and combo, because only it passes a
            ' field to the engine.
            labS3.Visible = True
            FieldCombo.Visible = True

            Case StringTable.sw(109012)
            Me.Text = StringTable.sw(22158)
            Wizard1.HelpTitle = StringTable.sw(22158)
            WizardPage1.HelpText = StringTable.sw(134173)
            labS3.Visible = False
            FieldCombo.Visible = False

            Case StringTable.sw(109035)
            Me.Text = StringTable.sw(22655)
            Wizard1.HelpTitle = StringTable.sw(22655)
            WizardPage1.HelpText = StringTable.sw(134635)
            labS3.Visible = False
            FieldCombo.Visible = False

            ' Any other selector keeps the designer's title, help text and control visibility.
            Case Else

        End Select


        ' Both pages share the first page's help text, so it must be set after the Select.
        WizardPage2.HelpText = WizardPage1.HelpText
    End Sub

    Private Sub Me_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                ' Uses the same topic mapping as Wizard1_HelpClick; an unmatched selector shows no
                ' help.
                Select Case sWizard
                    Case StringTable.sw(109115)
                        HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, StringTable.sw(133696))
                    Case StringTable.sw(109012)
                        HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, StringTable.sw(133761))
                    Case StringTable.sw(109035)
                        HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, StringTable.sw(133826))
                End Select
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        Select Case sWizard
            Case StringTable.sw(109115)
                HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, StringTable.sw(133696))
            Case StringTable.sw(109012)
                HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, StringTable.sw(133761))
            Case StringTable.sw(109035)
                HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, StringTable.sw(133826))
        End Select
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick
        Dim response As MsgBoxResult = MsgBox(StringTable.sw(50884), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, StringTable.sw(50969))

        If response = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Finish is re-evaluated on each forward move because the default cell size from FillFieldsCmb
    ''' may have been written while the first page was current.
    ''' </summary>
    Private Sub Wizard1_OnMoveNext(ByVal sender As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext
        EnableFinishDistance()
    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pApp As ESRI.ArcGIS.Framework.IApplication

        Dim pFeatureClass As IFeatureClass
        pApp = ETHelperFunctions.m_App
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        Dim sMethodNme As String = Me.Text
        'Getting variables form the interface
        Dim sLayer As String
        Dim sResultRaster As String
        Dim lCellsize As Double
        sLayer = cmbLay.Text
        sResultRaster = txtResult.Text
        ' The cell size is converted before the Try block; EnableFinishDistance has already
        ' required it to parse to a nonzero number before Finish could be clicked.
        lCellsize = CDbl(CellSizeBox.Text)

        'Checking if raster name is correct
        Dim sTmpWorkspace As String = String.Empty
        Dim sTmpRasterName As String = String.Empty
        Dim sBadness As String = String.Empty
        Dim bOverwrite As Boolean = False
        ' Besides returning a status, this call supplies the workspace, raster name and sBadness
        ' that are passed on to the engine below.
        Dim sValidate As String = RasterFileUtils.ETG_IsValidRasterName(sResultRaster, sTmpWorkspace, sTmpRasterName, sBadness, bOverwrite, True)

        ' Any exception is shown and logged and leaves the dialog open, and Finally still releases
        ' the COM objects.
        Try
            ' The value compared here is the same success marker that cmdResultShape_Click checks.
            If sValidate <> StringTable.sw(30084) Then
                Dim r As MsgBoxResult = MsgBox(sValidate)
                Exit Sub
            End If

            'Getting layer from TOC
            Dim pFeatLay As IFeatureLayer
            Dim strResult As String = String.Empty
            Dim sMessage As String = StringTable.sw(28968)
            Dim sField As String
            Dim pOutputRaster As IRasterDataset2

            LogFile.ET_WriteLogEntry(StringTable.sw(29319), sMethodNme, True)
            ' A layer or feature class that cannot be resolved ends the method silently, leaving
            ' the dialog open.
            pFeatLay = LayerFinder.ET_getLayer(sLayer)
            If pFeatLay Is Nothing Then
                Exit Sub
            End If
            pFeatureClass = pFeatLay.FeatureClass
            If pFeatureClass Is Nothing Then
                Exit Sub
            End If
            Dim zfactor As Double = -1000000000
            pOutputRaster = Nothing
            ' Exactly one engine call runs per selector; if none matches, pOutputRaster stays
            ' Nothing and the failure branch below reports it.
            If sWizard = StringTable.sw(109115) Then
                ' The Voronoi branch reads the selected item directly, which relies on
                ' EnableFinishDistance having required a selection.
                sField = FieldCombo.Items.Item(FieldCombo.SelectedIndex).ToString
                pOutputRaster = WindowInterop.CoreEngine.Voronoi(pFeatureClass, sTmpWorkspace, sTmpRasterName, sBadness, sField, lCellsize, strResult)
            ElseIf sWizard = StringTable.sw(109012) Then

                pOutputRaster = WindowInterop.CoreEngine.EUCDistance(pFeatureClass, sTmpWorkspace, sTmpRasterName, sBadness, lCellsize, strResult)
            ElseIf sWizard = StringTable.sw(109035) Then
                pOutputRaster = WindowInterop.CoreEngine.EUCDirection(pFeatureClass, sTmpWorkspace, sTmpRasterName, sBadness, lCellsize, strResult)
            End If

            Dim newform As New ResultForm

            newform.Text = sMethodNme
            If Not pOutputRaster Is Nothing Then

                'display thematic raster
                RasterFileUtils.ET_AddRasterLayerToMap(sTmpRasterName, pOutputRaster, pMap)
                If sWizard = StringTable.sw(109035) Then
                    Dim pRasterLayer As IRasterLayer
                    pRasterLayer = LayerFinder.ET_GetRasterLayer(sTmpRasterName)
                    If Not pRasterLayer Is Nothing Then
                        ' Class breaks are applied after the layer is in the map; UpdateContents
                        ' and Refresh then make the table of contents and view show the new
                        ' renderer.
                        GridUtilities.ETG_GetClassBreaksRasterAspect(pRasterLayer)
                        pMxDoc.UpdateContents()
                        pMxDoc.ActiveView.Refresh()
                    End If

                End If
                newform.txtReturnData.Text = StringTable.sw(83838)
                LogFile.ET_WriteLogEntry(StringTable.sw(83907), sMethodNme, True)
                LogFile.ET_WriteLogEntry(StringTable.sw(83943), "", False)
            Else
                ' An engine message in strResult takes precedence over the generic failure text.
                If strResult <> String.Empty Then
                    newform.txtReturnData.Text = strResult
                Else
                    newform.txtReturnData.Text = StringTable.sw(85285)
                End If
                LogFile.ET_WriteLogEntry(StringTable.sw(84143), sMethodNme, True)
                LogFile.ET_WriteLogEntry(StringTable.sw(83943), "", False)
            End If

            ' The result dialog opens at this form's top-left corner and is modal, so this wizard
            ' closes only after the user dismisses it.
            newform.StartPosition = FormStartPosition.Manual
            newform.Left = Me.Left
            newform.Top = Me.Top
            Dim res As DialogResult = newform.ShowDialog
            Me.Close()
        Catch ex As Exception
            LogFile.ET_WriteLogEntry(ex.Message, sMethodNme, True)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, sMethodNme)
        Finally
            SpatialFunctions.ETReleaseObject(pMxDoc)
            SpatialFunctions.ETReleaseObject(pMap)
        End Try
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim pfeaturelayer As IFeatureLayer
        Dim pFeatureClass As IFeatureClass
        Dim pGeoDataset As IGeoDataset
        Dim pSpatialRef As ISpatialReference
        Dim layername As String
        layername = cmbLay.Text
        ' The units label reflects the spatial reference of the chosen layer's feature class,
        ' telling the user what units the cell size is in.
        pfeaturelayer = LayerFinder.ET_getLayer(layername)
        cmbLay.Text = layername

        pFeatureClass = pfeaturelayer.FeatureClass
        pGeoDataset = pFeatureClass
        pSpatialRef = pGeoDataset.SpatialReference

        UnitsLabel.Text = SpatialFunctions.ET_GetCoordUnits(pSpatialRef)

        ' Output controls stay hidden until a layer is chosen, which keeps the output picker's own
        ' layer check as a second guard.
        cmdResultShape.Visible = True
        txtResult.Visible = True
        labS1.Visible = True
        labS4.Visible = True
        cmbFormat.Visible = True
        ' Refilling fields clears any earlier field selection and writes a new default cell size,
        ' which in turn re-runs EnableFinishDistance through CellSizeBox_TextChanged.
        Call FillFieldsCmb(cmbLay.Text)
        EnableFinish()
    End Sub

    'pick resulting raster
    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        Dim sWs, sRas, sSuccess, sLayerName, sResult As String
        Dim bOverwrite As Boolean
        sWs = String.Empty
        sRas = String.Empty
        sSuccess = String.Empty
        sLayerName = String.Empty
        If cmbLay.SelectedIndex < 0 Then
            Dim result As MsgBoxResult = MsgBox(StringTable.sw(85507), MsgBoxStyle.OkOnly, StringTable.sw(214))
            Exit Sub
        End If

        sResult = RasterFileUtils.ETG_GetUserRasterName(" ", sWs, sRas, sLayerName, bOverwrite, sSuccess, Me)
        If sSuccess <> StringTable.sw(30084) Then
            txtResult.Text = String.Empty
        Else
            ' Only the last four characters are checked, so a name shorter than four characters is
            ' tested whole.
            Dim sExt As String = Strings.Right(sResult, 4)
            If InStr(sExt, StringTable.sw(27863), CompareMethod.Binary) = 0 Then
                ' txtResult is set before cmbFormat.Text, so any SelectedIndexChanged raised by
                ' the format change converts the new name rather than the old one.
                Dim sNewraster As String = RasterFileUtils.ETG_ChangeRasterFormat(sResult, StringTable.sw(30896))
                txtResult.Text = sNewraster
                cmbFormat.Text = StringTable.sw(30896)
            Else
                ' Here the format is set first, and the following assignment overwrites whatever
                ' the format handler wrote into txtResult.
                cmbFormat.Text = sLayerName
                txtResult.Text = sResult
            End If
        End If

        EnableFinish()
    End Sub

    ''' <summary>
    ''' Controls Next on the first page only: a selected layer and a non-empty output name are both
    ''' required.
    ''' </summary>
    Private Sub EnableFinish()
        If cmbLay.SelectedIndex < 0 Then
            Wizard1.CurrentPage.NextEnabled = False
        ElseIf txtResult.Text = String.Empty Then
            Wizard1.CurrentPage.NextEnabled = False
        Else
            Wizard1.CurrentPage.NextEnabled = True
        End If
    End Sub

    Private Sub CellSizeBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CellSizeBox.KeyPress
        Dim thisTextBox As System.Windows.Forms.TextBox
        thisTextBox = CType(sender, System.Windows.Forms.TextBox)

        ' FilterNumericKey decides which keystrokes reach the box; the result is only re-checked
        ' as a number in EnableFinishDistance.
        e.Handled = SpatialFunctions.FilterNumericKey(thisTextBox, e.KeyChar, False)
    End Sub

    Private Sub CellSizeBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CellSizeBox.TextChanged
        EnableFinishDistance()
    End Sub

    Private Sub FieldCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FieldCombo.SelectedIndexChanged
        EnableFinishDistance()
    End Sub

    ''' <summary>
    ''' Controls Finish: for example, an empty box, "abc" or "0" disables it, while "25" enables it
    ''' for EUCDistance and EUCDirection, and for Voronoi only once a field is selected.
    ''' </summary>
    Private Sub EnableFinishDistance()
        If CellSizeBox.Text = String.Empty Then
            Wizard1.CurrentPage.FinishEnabled = False

            Exit Sub
        End If
        Dim dCellSize As Double
        ' TryParse rejects text that is not numeric, and a zero cell size is refused separately
        ' because it would give no usable grid.
        If Not Double.TryParse(CellSizeBox.Text, dCellSize) OrElse dCellSize = 0 Then
            Wizard1.CurrentPage.FinishEnabled = False

            Exit Sub
        End If

        If sWizard = StringTable.sw(109115) Then
            If FieldCombo.SelectedIndex < 0 Then
                Wizard1.CurrentPage.FinishEnabled = False

                Exit Sub
            End If
        End If

        Wizard1.CurrentPage.FinishEnabled = True


    End Sub

#Region "Fill Fields Combo"
    Private Sub FillFieldsCmb(ByVal sLayer As String)
        Dim pFeatureLayer As IFeatureLayer
        Dim pFeatureClass As IFeatureClass
        Dim pFields As IFields
        Dim pField As IField
        pFeatureLayer = LayerFinder.ET_getLayer(sLayer)
        pFeatureClass = pFeatureLayer.FeatureClass
        pFields = pFeatureClass.Fields
        FieldCombo.Items.Clear()
        Dim i As Integer

        For i = 0 To pFields.FieldCount - 1
            pField = pFields.Field(i)
            Select Case pField.Type
                ' Only small integer and integer fields are offered, so the Voronoi field is
                ' always one of these two types.
                Case esriFieldType.esriFieldTypeSmallInteger, esriFieldType.esriFieldTypeInteger
                    FieldCombo.Items.Add(pField.Name)

            End Select
        Next

        ' Writing the default here raises CellSizeBox_TextChanged, so Finish is re-evaluated
        ' immediately.
        CellSizeBox.Text = GridUtilities.ETG_GetDefaultCellSize(pFeatureClass).ToString

    End Sub
#End Region

    Private Sub cmbFormat_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbFormat.KeyPress
        ' Swallowing every key keeps the format combo limited to its three list entries.
        e.Handled = True
    End Sub

    Private Sub cmbFormat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFormat.SelectedIndexChanged
        ' Each format change rewrites the output path through ETG_ChangeRasterFormat, keeping
        ' txtResult consistent with the chosen format.
        Dim newraster As String = RasterFileUtils.ETG_ChangeRasterFormat(txtResult.Text, cmbFormat.Text)
        txtResult.Text = newraster
    End Sub

End Class
