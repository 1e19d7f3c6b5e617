' A wizard form that takes a feature layer, an optional cost raster, an output raster name and
' format and a cutoff value, then builds either a cost distance surface or a cost allocation
' surface through the shared core engine. The mode string given to the constructor is kept in fun
' and picks the captions, the help page, the Finish rule and which engine method runs. Choosing a
' layer shows the other controls, loads its numeric fields and gates Next through CheckNext, while
' CheckFinish gates Finish. On Finish the output name is checked, the input raster is converted to
' a temporary dataset if its type needs it, the engine is called, the temporary data is deleted,
' and the result is added to the map and reported in a modal result dialog before the wizard
' closes.
Imports App

Public Class frmETG_CostDistanceWRaster

    Private inFC As ETHelperFunctions.FCdetails
    ''' <summary>
    ''' Mode string set once in the constructor and compared with "ET_CostDistanceSurface" and
    ''' "ET_ApportionCostSurface" by help, CheckFinish and the Finish handler. Any other value keeps
    ''' the designer captions, and Finish then calls no engine method, so pOutRaster stays Nothing
    ''' and a failure is reported.
    ''' </summary>
    Private fun As String


    Public Sub New(ByVal sFun As String)
        System.Windows.Forms.Application.DoEvents()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        fun = sFun

        Dim pcol As New Collection
        Dim bOK As Boolean

        'Add code that is required after the InitializeComponent() call.
        pcol = LayerFinder.ET_GetProjectedFL(LayerFinderConstants.gETEventLayerType_CNA, bOK)
        ' A true bOK (a layer failed the coordinate system test) only warns. The form still opens if the collection has layers.
        If bOK = True Then
            MsgBox("No feature layers with projected coordinate systems found. Please add a projected feature layer to your map.", MsgBoxStyle.OkOnly)
        End If

        ' A Nothing result and an empty collection get the same message, and in both cases the
        ' combos are not filled.
        If pcol Is Nothing Then
            MsgBox("No feature layers found in current map. Please add a feature layer to your map.", MsgBoxStyle.OkOnly, "Unable to get Layer")
            Me.Close()
            Exit Sub
        ElseIf pcol.Count = 0 Then
            MsgBox("No feature layers found in current map. Please add a feature layer to your map.", MsgBoxStyle.OkOnly, "Unable to get Layer")
            Me.Close()
            Exit Sub
        End If

        Dim lstItemx As Integer
        ' The VB Collection is 1-based, so the loop runs from 1 to Count inclusive.
        For lstItemx = 1 To pcol.Count
            cmbLay.Items.Add(pcol.Item(lstItemx))
        Next lstItemx

        'Get the valid rasters
        Dim FCcount As Integer
        ' pcol is reused for the raster list. The call sets FCcount, and any value of 1 or more
        ' only shows the spatial reference warning below; it does not stop the form.
        pcol = LayerFinder.ETG_GetRasterLayers(True, FCcount, "Open Feature Layer")
        If pcol Is Nothing Then
            MsgBox("No feature layers found in current map. Please add a feature layer to your map.", MsgBoxStyle.OkOnly, "Unable to get Layer")
            Me.Close()
            Exit Sub
        End If

        If FCcount >= 1 Then MsgBox("Valid rasters with different spatial references found. Please project all rasters to the same spatial reference system or you will get unexpected results.")

        If pcol.Count = 0 Then
            MsgBox("No feature layers found in current map. Please add a feature layer to your map.", MsgBoxStyle.OkOnly, "Unable to get Layer")
            Me.Close()
            Exit Sub
        End If
        For lstItemx = 1 To pcol.Count
            cmbRasterLay.Items.Add(pcol.Item(lstItemx))
        Next lstItemx

        'Add output raster format options
        cmbFormat.Items.Clear()
        ' The item text chosen here is passed to ETG_ChangeRasterFormat by
        ' cmbFormat_SelectedIndexChanged to rewrite the output name.
        Dim lstItem As Integer = cmbFormat.Items.Add("GRID")
        Dim lstItemt As Integer = cmbFormat.Items.Add("TIFF")
        Dim lstItemi As Integer = cmbFormat.Items.Add("IMAGINE Image")

        ' The engine is created only once and kept on WindowInterop, so the Finish handler and
        ' other forms use the same instance.
        If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_Core

        ' Cost distance needs a field from the feature class, so _cmbElf is shown. The allocation
        ' engine call takes no field, so the combo and its label are hidden in that mode.
        If sFun = "ET_CostDistanceSurface" Then
            Me.Text = "Cost Distance Surface"
            MainWizard.HelpTitle = "Cost Distance Surface"
            PageOne.HelpText = "Generates a cost distance surface."
            labL3.Text = "Maximum cost:"
            labL0.Visible = True
            _cmbElf.Visible = True
            _labCost.Visible = True
        ElseIf sFun = "ET_ApportionCostSurface" Then
            Me.Text = "Cost Allocation Surface"
            MainWizard.HelpTitle = "Cost Allocation Surface"
            PageOne.HelpText = "Generates an apportionment cost surface from a list of locations using a defined field as the weighting value."
            labL3.Text = "Maximum cost:"
            labL0.Visible = False
            _cmbElf.Visible = False
            _labCost.Visible = True
        End If

        PageTwo.HelpText = PageOne.HelpText

    End Sub

#Region "cleanup"
    ''' <summary>
    ''' F1 opens the help page for the current mode. Other keys, or a mode string that matches
    ''' neither, do nothing here.
    ''' </summary>
    Private Sub form_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                If fun = "ET_CostDistanceSurface" Then
                    HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, "http://help.arcgis.com/en/arcgisdesktop/10.0/help/index.html#/Cost_distance_analysis/00q90000008z000000/")
                ElseIf fun = "ET_ApportionCostSurface" Then
                    HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, "http://help.arcgis.com/en/arcgisdesktop/10.0/help/index.html#//009z000000zs000000")
                End If
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles MainWizard.HelpClick
        If fun = "ET_CostDistanceSurface" Then
            HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, "http://help.arcgis.com/en/arcgisdesktop/10.0/help/index.html#/Cost_distance_analysis/00q90000008z000000/")
        ElseIf fun = "ET_ApportionCostSurface" Then
            HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, "http://help.arcgis.com/en/arcgisdesktop/10.0/help/index.html#//009z000000zs000000")
        End If

    End Sub

    Private Sub Wizard1_CancelClick() Handles MainWizard.CancelClick
        Dim id As MsgBoxResult = MsgBox("Are you sure you want to exit?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Cancel?")
        If id = MsgBoxResult.Yes Then Me.Close()
    End Sub


#End Region

    ''' <summary>
    ''' Re-running CheckFinish on every page move means the Finish button reflects the field
    ''' selection as soon as the last page appears.
    ''' </summary>
    Private Sub Wizard1_OnMoveNext(ByVal wizPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        CheckFinish()
    End Sub

#Region "run command"
    Private Sub Wizard1_FinishClick() Handles MainWizard.FinishClick
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        pMxDoc = CType(ETHelperFunctions.m_App, ESRI.ArcGIS.Framework.IApplication).Document
        pMap = pMxDoc.FocusMap

        'Check for validity
        Dim msg As String = Me.Text
        Dim sName As String = cmbLay.Text
        Dim sResult As String = txtResult.Text
        Dim sRasterPath As String
        Dim sRasterName As String
        Dim sRasterLayerName As String
        Dim bHasSA As Boolean = False
        Dim outCostFullname As String

        sRasterLayerName = String.Empty
        sRasterPath = String.Empty
        sRasterName = String.Empty
        bHasSA = False
        ' The path, name and layer-name variables are cleared just before this call and then
        ' passed on to the engine call and to the map-adding code.
        outCostFullname = RasterFileUtils.ETG_IsValidRasterName(sResult, sRasterPath, sRasterName, sRasterLayerName, bHasSA, True)
        Try

            ' Only the name check's success text continues. Any other return is the message shown to the
            ' user.
            Select Case outCostFullname
                Case LocalData.STE_RasterOK
                Case Else
                    Dim id As MsgBoxResult = MsgBox(outCostFullname)
                    Exit Sub
            End Select

            Dim pFlayer As ESRI.ArcGIS.Carto.IFeatureLayer
            Dim pRaster As ESRI.ArcGIS.Geodatabase.IRaster
            Dim pFclass As ESRI.ArcGIS.Geodatabase.IFeatureClass

            Dim strMessage As String = String.Empty
            Dim pOutRaster As ESRI.ArcGIS.Geodatabase.IRasterDataset2
            Dim tD As Double
            Dim sElevField As String
            Dim pTempRaster As ESRI.ArcGIS.Geodatabase.IRasterDataset2
            Dim sFinalDir As String
            Dim sPath As String
            Dim sOutFC As String
            Dim bTempLayer As Boolean
            sFinalDir = "Cost distance workspace"
            Dim newBoo As Boolean
            Dim outLayer As ESRI.ArcGIS.Carto.IRasterLayer

            ' Each run writes this start entry. Every path that reaches the engine then writes a
            ' Success or Failure entry followed by a separator line.
            LogFile.ET_WriteLogEntry("Operation:", msg, True)

            ' If the layer or its feature class cannot be found, the sub exits without a message
            ' and the form stays open. The Finally block still releases the document and map.
            pFlayer = LayerFinder.ET_getLayer(sName)

            If pFlayer Is Nothing Then
                Exit Sub
            End If

            pFclass = pFlayer.FeatureClass
            If pFclass Is Nothing Then Exit Sub

            ' A blank raster combo leaves pRaster as Nothing, and Nothing is then passed to the
            ' type check and to the engine.
            If Len(Trim(cmbRasterLay.Text)) > 0 Then
                Dim pLay As ESRI.ArcGIS.Carto.IRasterLayer
                pLay = LayerFinder.ET_GetRasterLayer(cmbRasterLay.Text)
                If pLay Is Nothing Then
                    pRaster = Nothing
                End If
                'get the original raster
                pRaster = RasterHelpers.ETG_OpenRasterFromLayer(pLay)
            Else
                pRaster = Nothing
            End If

            pTempRaster = Nothing
            'change data type of input raster if necessary
            If GridUtilities.ETG_NeedToChangeType(pRaster) Then
                sPath = LicenseChecks.cc()
                sOutFC = RasterFileUtils.ETG_GetTempRasterName("GRID", "")

                If GridUtilities.ETG_CanChangeType(pRaster, 0, "EDM_ELEV", 0, 0) = True Then
                    pTempRaster = GridUtilities.ETG_ChangeDataType(pRaster, sPath, sOutFC, "GRID", "EDM_ELEV", False, False, msg)
                    'set the raster equal to the new raster object
                    pRaster = Nothing
                    ' The full raster is taken from the converted dataset, and that temporary
                    ' dataset is deleted only after the engine call.
                    pRaster = pTempRaster.CreateFullRaster

                End If
            End If

            pOutRaster = Nothing
            sElevField = String.Empty

            ' A non-numeric or empty cutoff becomes 0. For example, "250" gives 250.0 and "" gives
            ' 0. The KeyPress filter limits what can be typed in the first place.
            If IsNumeric(_txtCutoff.Text) Then
                tD = CDbl(_txtCutoff.Text)
            Else
                tD = 0
            End If

            If fun = "ET_CostDistanceSurface" Then
                ' This relies on CheckFinish keeping Finish disabled while no field is selected in
                ' this mode. A -1 index here would raise an exception, which the Catch block
                ' reports.
                sElevField = _cmbElf.Items(_cmbElf.SelectedIndex).ToString
                pOutRaster = WindowInterop.CoreEngine.CostDistanceRaster(pRaster, pFclass, sRasterPath, sRasterName, sRasterLayerName, sElevField, tD, strMessage)
            ElseIf fun = "ET_ApportionCostSurface" Then
                pOutRaster = WindowInterop.CoreEngine.CostAllocationRaster(pRaster, pFclass, sRasterPath, sRasterName, sRasterLayerName, tD, strMessage)
            End If
            'delete the temporary layer
            If Not pTempRaster Is Nothing Then
                bTempLayer = RasterFileUtils.ETG_DeleteTempRaster(pTempRaster)
            End If

            Dim fName As New ResultForm
            fName.Text = msg
            ' A Nothing result counts as failure, whatever the reason the engine returned no
            ' dataset.
            If Not pOutRaster Is Nothing Then
                RasterFileUtils.ET_AddRasterLayerToMap(sRasterName, pOutRaster, pMap)

                'get class breaks renderer
                If fun = "ET_ApportionCostSurface" Then
                    outLayer = LayerFinder.ET_GetRasterLayer(sRasterName)
                    If Not outLayer Is Nothing Then
                        GridUtilities.ETG_GetClassBreaksRasterAspect(outLayer)
                        pMxDoc.UpdateContents()
                        pMxDoc.ActiveView.Refresh()
                    End If
                End If

                fName.txtReturnData.Text = "Created new surface"
                newBoo = LogFile.ET_WriteLogEntry("Success :", msg, True)
                newBoo = LogFile.ET_WriteLogEntry("=============", "", False)
            Else
                ' The engine's own message is preferred. The generic text appears only when the
                ' engine returned none.
                If strMessage = String.Empty Then
                    fName.txtReturnData.Text = "Did not create new surface"
                Else
                    fName.txtReturnData.Text = strMessage
                End If

                newBoo = LogFile.ET_WriteLogEntry("Failure:", msg, True)
                newBoo = LogFile.ET_WriteLogEntry("=============", "", False)
            End If

            ' The result dialog opens at this form's position. The wizard closes after the dialog
            ' is dismissed, on success and failure alike.
            fName.StartPosition = FormStartPosition.Manual
            fName.Left = Me.Left
            fName.Top = Me.Top

            Dim fr As Windows.Forms.DialogResult = fName.ShowDialog()
            Me.Close()
        Catch ex As Exception
            LogFile.ET_WriteLogEntry("Failure:", msg, True)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, msg)
        Finally
            SpatialFunctions.ETReleaseObject(pMxDoc)
            SpatialFunctions.ETReleaseObject(pMap)

        End Try

    End Sub
#End Region
#Region "changes that trigger actions"

#Region "Layer Selection Changed"
    ''' <summary>
    ''' Selecting a layer shows the coordinate units of its spatial reference, reveals the raster,
    ''' output and format controls, and rebuilds the field list before re-checking Next.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim pFlayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim pSpatRef As ESRI.ArcGIS.Geometry.ISpatialReference
        Dim pFclass As ESRI.ArcGIS.Geodatabase.IFeatureClass

        pFlayer = LayerFinder.ET_getLayer(cmbLay.Text)
        pFclass = pFlayer.FeatureClass
        pDataset = pFclass
        pSpatRef = pDataset.SpatialReference
        _labUnits.Text = SpatialFunctions.ET_GetCoordUnits(pSpatRef)

        cmbRasterLay.Visible = True
        labS2.Visible = True

        cmdResultShape.Visible = True
        txtResult.Visible = True
        labS1.Visible = True

        labS4.Visible = True
        cmbFormat.Visible = True

        'Add elevation fields
        LoadElevationFields(cmbLay.Text)

        'Check for readiness
        CheckNext()
    End Sub

#End Region

#Region "Result file Changed"
    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdResultShape.Click
        Dim outVal As Boolean
        Dim sFolder As String = String.Empty
        Dim sFName As String = String.Empty
        Dim sFExt As String = String.Empty
        Dim sPath As String = String.Empty

        ' The output name can only be chosen after a layer is selected.
        If cmbLay.SelectedIndex < 0 Then
            Dim id As MsgBoxResult = MsgBox("Please select a layer first", MsgBoxStyle.OkOnly, "Error")
            Exit Sub
        End If

        Dim sName As String = RasterFileUtils.ETG_GetUserRasterName("Select output raster", sPath, sFName, sFExt, outVal, sFolder, Me)
        ' sFolder is compared with "OK" after the picker returns. Any other value clears the
        ' output name, which disables Next through CheckNext.
        If sFolder <> "OK" Then
            txtResult.Text = String.Empty
        Else
            ' Only the last four characters are checked. For example, "cost.tif" keeps its name
            ' and takes its format from sFExt, while "cost.img" has no ".tif" and is rewritten as
            ' a GRID name with the format set to GRID.
            Dim stxt As String = sName.Substring(Len(sName) - 4)
            If InStr(stxt, ".tif") = 0 Then
                Dim stxt2 As String = RasterFileUtils.ETG_ChangeRasterFormat(sName, "GRID")
                txtResult.Text = stxt2
                cmbFormat.Text = "GRID"
            Else
                cmbFormat.Text = sFExt
                txtResult.Text = sName
            End If
        End If
        'Check for readiness
        CheckNext()
    End Sub

    ''' <summary>
    ''' Next is enabled only when a layer is selected and an output name is present. The raster,
    ''' format and cutoff are not checked here.
    ''' </summary>
    Private Sub CheckNext()
        If cmbLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If txtResult.Text = String.Empty Then
            MainWizard.CurrentPage.NextEnabled = False
        Else
            MainWizard.CurrentPage.NextEnabled = True
        End If
    End Sub

#End Region

#Region "Cut off value changed"
    ''' <summary>
    ''' CheckFinish does not read the cutoff, so this only re-applies the field rule.
    ''' </summary>
    Private Sub txtCutoff_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtCutoff.TextChanged
        CheckFinish()
    End Sub


    Private Sub txtCutoff_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _txtCutoff.KeyPress
        Dim txt As TextBox = DirectCast(sender, TextBox)
        ' FilterNumericKey decides whether the key is kept. A True result marks the key as
        ' handled, so it never reaches the text box.
        e.Handled = SpatialFunctions.FilterNumericKey(txt, e.KeyChar, False)
    End Sub

    Private Sub cmbElf_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cmbElf.SelectedIndexChanged
        CheckFinish()
    End Sub


    ''' <summary>
    ''' In cost distance mode, Finish stays disabled until a field is chosen. In any other mode,
    ''' Finish is enabled unconditionally.
    ''' </summary>
    Private Sub CheckFinish()

        If fun = "ET_CostDistanceSurface" Then
            If _cmbElf.SelectedIndex < 0 Then
                MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If

        MainWizard.CurrentPage.FinishEnabled = True
    End Sub

    'load the elevation fields
    Private Sub LoadElevationFields(ByVal lname As String)
        Dim FL As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim feildIDx As Integer
        Dim FC As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pField As ESRI.ArcGIS.Geodatabase.IField = Nothing
        Dim pFields As ESRI.ArcGIS.Geodatabase.IFields
        Dim longListText As String
        Dim int32_Pos As Integer

        ' The field list is cleared and rebuilt from the chosen layer's feature class each time a
        ' layer is selected, so fields from an earlier layer do not remain.
        FL = LayerFinder.ET_getLayer(lname)
        FC = FL.FeatureClass
        pFields = FC.Fields

        _cmbElf.Items.Clear()
        'find the fieldnames
        For feildIDx = 0 To pFields.FieldCount - 1
            pField = pFields.Field(feildIDx)
            Select Case pField.Type
                ' Only numeric fields (types below String) are listed. Text, date, OID, geometry
                ' and the other types are left out.
                Case Is >= ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString
                Case Else
                    longListText = pField.Name
                    int32_Pos = _cmbElf.Items.Add(pField.Name)
            End Select

        Next feildIDx

    End Sub

#End Region

#End Region

#Region "Error prevention"
    ''' <summary>
    ''' Swallowing every key makes the format combo pick-only, so its text always matches one of the
    ''' three listed formats.
    ''' </summary>
    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbFormat.KeyPress
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Each format change rewrites the current output name for the new format. This also fires when
    ''' cmdResultShape_Click sets the format text, and it runs even when txtResult is still empty.
    ''' </summary>
    Private Sub cmbFormat_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFormat.SelectedIndexChanged
        Dim pString As String
        pString = RasterFileUtils.ETG_ChangeRasterFormat(txtResult.Text, cmbFormat.Text)
        txtResult.Text = pString
    End Sub
#End Region


End Class
