''' <summary>
''' Runs a wizard that builds a density raster from a feature layer the user picks and adds the
''' result to the focus map. The constructor fills the layer, format and area-unit lists and creates
''' the shared core engine if it is missing. Picking a layer runs LayerChange, which fills the
''' numeric field list and default cell size and search distance. wizcontrol gates the Next button
''' on having a layer and an output name, and wizeve gates Finish on the cell size, search distance
''' and field. FinishClick checks the output name, works out an area factor, calls the engine's
''' Density method, then logs the outcome and reports it in a result form.
''' </summary>
Public Class frmETG_Density
    Inherits System.Windows.Forms.Form

    Private m_FCDetails As ETHelperFunctions.FCdetails

    '--------------------------------------------
    'form constructor
    '--------------------------------------------
    Public Sub New()
        ' Passed to the layer lookup below and read afterwards to decide whether to show the extra
        ' warning.
        Dim bProjected As Boolean
        ' Lets pending window messages be processed before the controls are built.
        Application.DoEvents()
        InitializeComponent()
        Dim i As Integer
        Dim colLayers As New Collection
        ' The lookup can return Nothing or an empty collection, and both cases are handled just
        ' below.
        colLayers = App.LayerFinder.ET_GetProjectedFL(App.StringTable.sw(94257), bProjected)
        If bProjected Then
            Dim iWarn As MsgBoxResult = MsgBox(App.StringTable.sw(119114), MsgBoxStyle.OkOnly)
        End If

        'no layers to work with
        If colLayers Is Nothing Then
            ' Shows the same message as the empty case, closes the form and skips the rest of the
            ' setup, so no list is filled.
            Dim iRtn As MsgBoxResult = MsgBox(App.StringTable.sw(82996), MsgBoxStyle.OkOnly, App.StringTable.sw(83055))
            Me.Close()
            Exit Sub
        End If
        If colLayers.Count = 0 Then
            Dim iRtn As MsgBoxResult = MsgBox(App.StringTable.sw(82996), MsgBoxStyle.OkOnly, App.StringTable.sw(83055))
            Me.Close()
            Exit Sub
        End If

        'load the layers
        For i = 1 To colLayers.Count
            ' A VB Collection is indexed from 1, so the loop runs 1 to Count and adds the layers
            ' in the collection's order.
            cmbLay.Items.Add(colLayers(i))
        Next i

        'load the raster formats
        cmbFormat.Items.Clear()
        ' The first format entry is the same resource value that cmdResultShape_Click forces when
        ' a chosen name's tail lacks the str00290 marker.
        cmbFormat.Items.Add(My.Resources.str00044)
        cmbFormat.Items.Add(App.StringTable.sw(85885))
        cmbFormat.Items.Add(App.StringTable.sw(85894))

        'load the output units
        OutputUnit.Items.Clear()
        OutputUnit.Items.Add(App.StringTable.sw(31943))
        OutputUnit.Items.Add(App.StringTable.sw(31980))
        OutputUnit.Items.Add(App.StringTable.sw(32005))
        OutputUnit.Items.Add(App.StringTable.sw(28072))
        OutputUnit.Items.Add(App.StringTable.sw(32038))
        OutputUnit.Items.Add(App.StringTable.sw(32059))
        OutputUnit.Items.Add(App.StringTable.sw(27926))
        OutputUnit.Items.Add(App.StringTable.sw(32082))
        OutputUnit.Items.Add(App.StringTable.sw(32105))
        OutputUnit.Items.Add(App.StringTable.sw(32120))
        ' The default unit matches the first list item, so FinishClick has a unit to convert even
        ' when LayerChange disables this box.
        OutputUnit.Text = App.StringTable.sw(31943)

        'make sure the core engine exists
        If App.WindowInterop.CoreEngine Is Nothing Then
            ' The engine is created once and kept on WindowInterop, and FinishClick calls Density
            ' on this shared instance.
            App.WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass()
        End If

        Me.Text = App.StringTable.sw(26595)
        Me.MainWizard.HelpTitle = App.StringTable.sw(26595)
        Me.FormatPage.HelpText = App.StringTable.sw(125185)
        Me.labS3.Visible = True
        Me.FieldList.Visible = True
        ' The cell page reuses the format page's help text, so the two pages show the same help.
        Me.CellPage.HelpText = Me.FormatPage.HelpText
    End Sub

    '--------------------------------------------
    'form KeyDown
    '--------------------------------------------
    Private Sub frmETG_Density_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            ' F1 opens the same help topic as the wizard's Help button.
            Case Windows.Forms.Keys.F1 : App.HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, My.Resources.str10203)
        End Select
    End Sub

    '----------------------------------------------
    'form Help button
    '----------------------------------------------
    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        App.HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, My.Resources.str10203)
    End Sub

    '------------------------------------------------
    'form cancel button
    '------------------------------------------------
    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        ' The wizard closes only when the user answers Yes, and any other answer leaves it open
        ' with its entries intact.
        Dim iRtn As MsgBoxResult = MsgBox(My.Resources.str10202, MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Resources.str10201)
        If iRtn = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    '------------------------------------------------
    'form move next event
    '------------------------------------------------
    Private Sub MainWizard_OnMoveNext(ByVal page As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        ' Moving forward re-runs the Finish check so the Finish state matches the current cell
        ' size, distance and field values.
        wizeve()
    End Sub

    '------------------------------------------------
    'form finish button
    '------------------------------------------------
    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
        ' The focus map of this document is where a successful result raster is added, and the
        ' Finally block releases both objects.
        Dim pApp As ESRI.ArcGIS.Framework.IApplication = CType(ETHelperFunctions.m_App, ESRI.ArcGIS.Framework.IApplication)
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = CType(pApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
        Dim pMap As ESRI.ArcGIS.Carto.IMap = pMxDoc.FocusMap
        Dim sTitle As String
        Dim sLayerName As String
        Dim sResult As String
        sTitle = Me.Text
        sLayerName = cmbLay.Text
        sResult = txtResult.Text
        Dim dInputCell As Double = Convert.ToDouble(CellSize.Text)
        Dim dSearch As Double = Convert.ToDouble(Cutoff.Text)
        Dim sFolderPath As String = String.Empty
        Dim sWorkspace As String = String.Empty
        Dim sOutputRaster As String = String.Empty
        Dim bValid As Boolean = False
        ' This splits sResult into folder, workspace and raster name through the ByRef arguments.
        ' Only the name check's success text lets the run proceed.
        Dim sMsg As String = App.RasterFileUtils.ETG_IsValidRasterName(sResult, sFolderPath, sWorkspace, sOutputRaster, bValid, True)
        Try

            'the output name is not valid, tell the user why
            If sMsg <> LocalData.STE_RasterOK Then
                Dim iRtn As MsgBoxResult = MsgBox(sMsg, MsgBoxStyle.OkOnly)
                Exit Sub
            End If

            'add log file entry
            Call App.LogFile.ET_WriteLogEntry(My.Resources.str10204, sTitle, True)

            'check input point layer
            Dim pFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer = App.LayerFinder.ET_getLayer(sLayerName)
            ' A missing layer or feature class ends the run without a message.
            If pFeatureLayer Is Nothing Then Exit Sub
            Dim pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = pFeatureLayer.FeatureClass
            If pFeatureClass Is Nothing Then Exit Sub

            ' Cleared so that after the Density call any text here comes from the engine and can
            ' replace the generic failure message.
            sResult = ""
            Dim dOutputCell As Double = -(10 ^ 9)
            Dim pOutputRaster As ESRI.ArcGIS.Geodatabase.IRasterDataset2 = Nothing
            ' wizeve keeps Finish disabled until a field is selected, so SelectedIndex is valid
            ' here, and the chosen field name is passed to the engine as the radius method.
            Dim sRadiusMethod As String = FieldList.Items.Item(FieldList.SelectedIndex).ToString
            Dim sOutputUnits As String = OutputUnit.Text

            'get the coordinate system for input raster
            Dim pDataset As ESRI.ArcGIS.Geodatabase.IDataset = pFeatureClass
            Dim pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset = CType(pDataset, ESRI.ArcGIS.Geodatabase.IGeoDataset)
            Dim pSpatialRef As ESRI.ArcGIS.Geometry.ISpatialReference = pGeoDataset.SpatialReference
            ' The returned factor is inverted before it goes to the engine, so a factor of 1000000
            ' becomes 0.000001, and a zero factor becomes 1 to avoid dividing by zero.
            Dim dFromFactor As Double = App.SpatialFunctions.ET_ConvertAreaUnits(pSpatialRef, sOutputUnits)
            If dFromFactor <> 0 Then
                dFromFactor = 1 / dFromFactor
            Else
                dFromFactor = 1
            End If

            'send to the core engine for processing
            pOutputRaster = App.WindowInterop.CoreEngine.Density(pFeatureClass, sFolderPath, sWorkspace, sOutputRaster, sRadiusMethod, dInputCell, dSearch, dFromFactor, sResult)

            'check the result
            Dim pSuccessForm As New App.ResultForm
            ' The result dialog shares the wizard's title.
            pSuccessForm.Text = sTitle

            ' A returned raster counts as success, so the raster is added to the map and success
            ' text and log entries are written, and Nothing counts as failure.
            If Not pOutputRaster Is Nothing Then
                'add the result to the map
                Call App.RasterFileUtils.ET_AddRasterLayerToMap(sWorkspace, pOutputRaster, pMap)
                'set the result message
                pSuccessForm.txtReturnData.Text = My.Resources.str10198

                'add log file entry
                Call App.LogFile.ET_WriteLogEntry(My.Resources.str10199, sTitle, True)
                Call App.LogFile.ET_WriteLogEntry(My.Resources.str9998, "", False)
            Else
                'check message
                If sResult = String.Empty Then
                    'set the result message
                    pSuccessForm.txtReturnData.Text = My.Resources.str10200
                Else
                    ' The engine's own message is shown in place of the generic failure text.
                    pSuccessForm.txtReturnData.Text = sResult
                End If

                'add log file entry
                Call App.LogFile.ET_WriteLogEntry(My.Resources.str10197, sTitle, True)
                Call App.LogFile.ET_WriteLogEntry(My.Resources.str9998, "", False)
            End If
            ' Places the result dialog at the wizard's top-left corner.
            pSuccessForm.StartPosition = FormStartPosition.Manual
            pSuccessForm.Left = Me.Left
            pSuccessForm.Top = Me.Top
            Dim dlgResult As DialogResult = pSuccessForm.ShowDialog()

            ' Reached on both success and failure once the result dialog is dismissed, while an
            ' exception skips it and leaves the wizard open.
            Me.Close()
        Catch ex As Exception
            ' An exception is logged with the same failure text as an engine failure and its
            ' message is shown under the wizard title.
            Call App.LogFile.ET_WriteLogEntry(My.Resources.str10197, sTitle, True)
            Dim iErr As MsgBoxResult = MsgBox(ex.Message, MsgBoxStyle.OkOnly, sTitle)
        Finally
            ' Runs on every path, including the early Exit Sub calls inside the Try.
            App.SpatialFunctions.ETReleaseObject(pMxDoc)
            App.SpatialFunctions.ETReleaseObject(pMap)
        End Try

    End Sub

    '-------------------------------------------
    'layer combo box change
    '-------------------------------------------
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

        'get the output coordinate system for this layer
        Dim pFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer = App.LayerFinder.ET_getLayer(cmbLay.Text)
        ' Reads the layer's spatial reference only to label the cell size units, and LayerChange
        ' then sets both unit labels again.
        Dim pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = pFeatureLayer.FeatureClass
        Dim pDataset As ESRI.ArcGIS.Geodatabase.IDataset = pFeatureClass
        Dim pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset = CType(pDataset, ESRI.ArcGIS.Geodatabase.IGeoDataset)
        Dim pSpatialRef As ESRI.ArcGIS.Geometry.ISpatialReference = pGeoDataset.SpatialReference
        CellSizeUnits.Text = App.SpatialFunctions.ET_GetCoordUnits(pSpatialRef)
        ' The output name controls and the format list appear only once a layer has been chosen.
        Me.cmdResultShape.Visible = True
        Me.txtResult.Visible = True
        Me.labS1.Visible = True
        Me.labS4.Visible = True
        Me.cmbFormat.Visible = True
        ' LayerChange fills the field list and defaults before wizcontrol re-checks Next.
        Call LayerChange(Me.cmbLay.Text)
        Call wizcontrol()
    End Sub

    '-------------------------------------------
    'generate output result dialog
    '-------------------------------------------
    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click

        'make sure a layer is selected 1st
        If cmbLay.SelectedIndex < 0 Then
            ' A layer must be chosen first, and the name dialog is not opened without one.
            Dim iRtn As MsgBoxResult = MsgBox(My.Resources.str10000, MsgBoxStyle.OkOnly, My.Resources.str00285)
            Exit Sub
        End If

        Dim sOutFolderPath As String = String.Empty
        Dim sOutWorkspace As String = String.Empty
        Dim sreturn As String = String.Empty
        Dim sdatatype As String = String.Empty
        Dim bGDB As Boolean
        ' Fills the folder, workspace, data type and geodatabase flag through its arguments and
        ' sets sreturn to its status.
        Dim sTempGrid As String = App.RasterFileUtils.ETG_GetUserRasterName(My.Resources.str10195, sOutFolderPath, sOutWorkspace, sdatatype, bGDB, sreturn, Me)
        ' Only the str00008 status keeps the chosen name, and any other status clears the output
        ' name.
        If sreturn = My.Resources.str00008 Then
            'see if the format may need to be changed
            Dim format As String = sTempGrid.Substring(Len(sTempGrid) - 4)
            Dim x As Integer = InStr(format, My.Resources.str00290) 'look for the period
            ' If the marker is absent, the name is converted to the first listed format and that
            ' format is selected, otherwise the dialog's data type is selected and the name is
            ' kept as returned.
            If x = 0 Then
                'make sure the correct format is chosen in the format dropdown
                Dim newName As String = App.RasterFileUtils.ETG_ChangeRasterFormat(sTempGrid, My.Resources.str00044)
                Me.txtResult.Text = newName
                Me.cmbFormat.Text = My.Resources.str00044
            Else
                Me.cmbFormat.Text = sdatatype
                Me.txtResult.Text = sTempGrid
            End If
        Else
            ' An empty name makes wizcontrol disable Next.
            Me.txtResult.Text = String.Empty
        End If

        'see if there is something in the output fields
        Call wizcontrol()
    End Sub

    '-------------------------------------------
    'check next button
    '-------------------------------------------
    Private Sub wizcontrol()

        'check output
        If Me.cmbLay.SelectedIndex < 0 Then Me.MainWizard.CurrentPage.NextEnabled = False : Exit Sub
        ' Next needs both a chosen layer and a non-empty output name, and the first failing check
        ' disables it.
        If Me.txtResult.Text = String.Empty Then Me.MainWizard.CurrentPage.NextEnabled = False : Exit Sub

        Me.MainWizard.CurrentPage.NextEnabled = True
    End Sub

    '-----------------------------------------------------
    'validate keys typed in the cell size and search radius boxes
    '-----------------------------------------------------
    Private Sub txtName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CellSize.KeyPress, Cutoff.KeyPress
        Dim tb As TextBox = CType(sender, TextBox)
        ' The shared numeric filter decides whether each keystroke is swallowed, and both boxes
        ' use the same rule.
        e.Handled = App.SpatialFunctions.FilterNumericKey(tb, e.KeyChar, False)

    End Sub

    '-------------------------------------------------
    'change finish button status
    '-------------------------------------------------
    Private Sub txtCutoff_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CellSize.TextChanged, Cutoff.TextChanged
        ' Any edit to either box re-runs the Finish check at once.
        wizeve()
    End Sub

    ''' <summary>
    ''' Changing the chosen field can enable or disable Finish.
    ''' </summary>
    Private Sub FieldList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FieldList.SelectedIndexChanged
        wizeve()
    End Sub

    '---------------------------------------------
    'change finish button status
    '---------------------------------------------
    Private Sub wizeve()

        If CellSize.Text = String.Empty Then
            Me.MainWizard.CurrentPage.FinishEnabled = False : Exit Sub
        End If
        ' The checks run in order, so empty text is rejected before it is parsed. All five
        ' conditions must pass before Finish is enabled.
        Dim dCheck As Double
        ' TryParse rejects text that is not a number, and zero or negative values are also
        ' rejected, so "0" or "-5" leaves Finish disabled.
        If Not Double.TryParse(CellSize.Text, dCheck) OrElse dCheck <= 0 Then
            Me.MainWizard.CurrentPage.FinishEnabled = False : Exit Sub
        End If
        If Cutoff.Text = String.Empty Then
            Me.MainWizard.CurrentPage.FinishEnabled = False : Exit Sub
        End If
        If Not Double.TryParse(Cutoff.Text, dCheck) OrElse dCheck <= 0 Then
            Me.MainWizard.CurrentPage.FinishEnabled = False : Exit Sub
        End If
        ' A selected field is required so that FinishClick can read the item at SelectedIndex.
        If FieldList.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.FinishEnabled = False : Exit Sub
        End If

        Me.MainWizard.CurrentPage.FinishEnabled = True
    End Sub

    '--------------------------------------------------------
    'set out unit text and get count fields and output cellsize
    '--------------------------------------------------------
    Private Sub LayerChange(ByVal player As String)

        'get the layer and feature class
        Dim pFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer = App.LayerFinder.ET_getLayer(player)
        ' The layer is looked up by its displayed name, and the result is used without a Nothing
        ' check.
        Dim pfeatureclass As ESRI.ArcGIS.Geodatabase.IFeatureClass = pFeatureLayer.FeatureClass

        'get the field names
        Dim pfields As ESRI.ArcGIS.Geodatabase.IFields = pfeatureclass.Fields

        'clear the dropdown
        FieldList.Items.Clear()

        'load the dropdowns
        Dim cnt As Integer
        For cnt = 0 To pfields.FieldCount - 1
            Dim pfield As ESRI.ArcGIS.Geodatabase.IField = pfields.Field(cnt)
            Dim fldtype As ESRI.ArcGIS.Geodatabase.esriFieldType = pfield.Type
            ' Only field types whose enum value is below esriFieldTypeString are listed, which in
            ' ESRI's field type enumeration are small integer, integer, single and double.
            If fldtype < ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString Then FieldList.Items.Add(pfield.Name)
        Next cnt
        Dim pgeo As ESRI.ArcGIS.Geodatabase.IGeoDataset = pfeatureclass
        Dim pEnv As ESRI.ArcGIS.Geometry.IEnvelope = pgeo.Extent
        Dim pcoord As ESRI.ArcGIS.Geometry.ISpatialReference = pgeo.SpatialReference
        Dim units As String = App.SpatialFunctions.ET_GetCoordUnits(pcoord)
        CellSizeUnits.Text = units
        CutoffUnits.Text = units
        ' The cell size box gets the library default for this feature class, which replaces any
        ' value typed earlier.
        CellSize.Text = App.GridUtilities.ETG_GetDefaultCellSize(pfeatureclass).ToString()
        Dim dVal As Double
        ' The search distance is the shorter side of the layer's extent divided by 30, so a 6000
        ' by 4500 extent gives 4500 / 30 = 150.
        If pEnv.Width > pEnv.Height Then
            dVal = pEnv.Height / 30
        Else
            dVal = pEnv.Width / 30
        End If
        ' CInt rounds to an integer, so a shorter side under 15 gives 0, for example 12 / 30 = 0.4
        ' becomes 0, and wizeve then keeps Finish disabled until a positive value is typed.
        Me.Cutoff.Text = CInt(dVal).ToString

        'enable the area units combo depending on the coordinate units
        If InStr(1, UCase(units), My.Resources.str10205, CompareMethod.Binary) > 0 Then
            Me.OutputUnit.Enabled = True
        ElseIf InStr(1, UCase(units), My.Resources.str10206, CompareMethod.Binary) > 0 Then
            Me.OutputUnit.Enabled = True
        Else
            Me.OutputUnit.Enabled = False
        End If

    End Sub

    '--------------------------------------------------------------------------
    'block typing in the output units combo box
    '--------------------------------------------------------------------------
    Private Sub OutputUnit_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles OutputUnit.KeyPress
        ' Swallowing every key keeps the text to one of the listed units, which are still chosen
        ' from the dropdown.
        e.Handled = True
    End Sub

    '--------------------------------------------------------------------------
    'change file format
    '--------------------------------------------------------------------------
    Private Sub Format_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFormat.SelectedIndexChanged

        'get the new name for a new format selection
        Dim newName As String = App.RasterFileUtils.ETG_ChangeRasterFormat(Me.txtResult.Text, Me.cmbFormat.Text)
        'replace any existing extension with the proper one
        Me.txtResult.Text = newName

    End Sub

    '--------------------------------------------------------------------------
    'block typing in the format combo box
    '--------------------------------------------------------------------------
    Private Sub cmbFormat_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbFormat.KeyPress
        ' Swallowing keys keeps the format to a listed entry, so the renaming done on selection
        ' change is based on a known format.
        e.Handled = True
    End Sub

End Class
