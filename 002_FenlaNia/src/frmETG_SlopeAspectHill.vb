' Wizard form that builds a slope, aspect or hillshade raster from a grid layer in the focused
' map, with the tool fixed by the string passed to the constructor. The constructor sets captions
' and help text and fills the layer and format lists. Picking a layer reveals the output controls,
' and each input change re-runs TestForWizardPageCompletion to decide whether Finish is enabled.
' On Finish the output name is validated and the input raster is opened, converted to floating
' point in a temporary dataset when needed, and passed to the core engine. The result is then
' added to the map and rendered, and a result dialog reports the outcome.
Imports ESRI.ArcGIS.Framework 'basic Application things
Imports ESRI.ArcGIS.ArcMapUI 'access to things like IMxDocument object
Imports ESRI.ArcGIS.Carto 'includes classes like RasterLayer and FeatureLayer
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports App

Public Class frmETG_SlopeAspectHill
    Dim m_FC_details As ETHelperFunctions.FCdetails
    ''' <summary>
    ''' Tool key set once in the constructor; every Select Case compares it with TOPO_SLOPE,
    ''' TOPO_ASPECT or TOPO_HILL, and any other value leaves captions, help and the engine call
    ''' untouched, so Finish then produces no dataset.
    ''' </summary>
    Dim m_Function As String

    ''' <summary>
    ''' sFun is stored before the layer list is built so that every later handler can branch on it.
    ''' </summary>
    Public Sub New(ByVal sFun As String)

        ' This call is required by the Windows Form Designer.
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        m_Function = sFun
        'Interface Initialization
        Dim ReturnCount As Integer
        Dim Items As New Collection
        Items = LayerFinder.ETG_GetRasterLayers(True, ReturnCount, gETAllLayerType)
        ' Caption and help text depend only on the tool key; the caption set here is reused in
        ' Finish to pick the renderer and to label logs and dialogs.
        Select Case m_Function
            Case Is = "TOPO_SLOPE"
                Me.Text = "Create Slope Layer"
                Me.WizardControl.HelpTitle = "Create Slope Layer"
                Me.ResultPage.HelpText = "Computes rate of change of value from each grid cell to its neighbors. Slope will calculate either the maximum rate of change in value from each grid cell to its neighbors or the change in value between the cell and its neighbors"
            Case "TOPO_ASPECT"
                Me.Text = "Create Aspect Layer"
                Me.WizardControl.HelpTitle = "Create Aspect Layer"
                Me.ResultPage.HelpText = "Identifies the down slope direction of the maximum rate of change in value from each cell to its neighbors."
            Case "TOPO_HILL"
                Me.Text = "Create Hillshade Layer"
                Me.WizardControl.HelpTitle = "Create Hillshade Layer"
                Me.ResultPage.HelpText = "Creates a shaded relief from a surface raster by considering the illumination source angle and shadows."
        End Select

        ' A Nothing result and an empty collection show the same message and stop the constructor
        ' before the combo boxes or the core engine are set up.
        If Items Is Nothing Then
            Dim Msg As Microsoft.VisualBasic.MsgBoxResult
            Msg = MsgBox("There are no valid Grid layers in the Map to create a slope from.", MsgBoxStyle.OkOnly, "Grid Layers")
            Close()
            Exit Sub
        End If
        If ReturnCount > 0 Then
            Dim Msg As Microsoft.VisualBasic.MsgBoxResult
            Msg = MsgBox("There are no raster layers in the Map.", MsgBoxStyle.OkOnly)
        End If
        Dim Counter As Integer
        If Items.Count = 0 Then
            Dim Msg As Microsoft.VisualBasic.MsgBoxResult
            Msg = MsgBox("There are no valid Grid layers in the Map to create a slope from.", MsgBoxStyle.OkOnly, "Grid Layers")
            Close()
            Exit Sub
        Else
            ' Collection indexes start at 1, so the loop runs from 1 to Count and adds layers in
            ' the order they were returned.
            For Counter = 1 To Items.Count
                cmbLay.Items.Add(Items(Counter))
            Next Counter
        End If

        ' Format choices are filled in a fixed order: GRID at 0, Imagine at 1 and a single blank
        ' entry at 2.
        cmbFormat.Items.Clear()
        Dim index As Integer = cmbFormat.Items.Add("GRID")
        cmbFormat.Items.Add("Imagine")
        index = cmbFormat.Items.Add(" ")

        ' The engine is held in shared WindowInterop state and created only when absent, so a form
        ' opened earlier may already have supplied it.
        If WindowInterop.CoreEngine Is Nothing Then
            WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass
        End If
    End Sub

    ''' <summary>
    ''' F1 opens the help page for the current tool, matching the pages used by the wizard's Help
    ''' button.
    ''' </summary>
    Private Sub frmETG_SlopeAspectHill_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Select Case KeyCode
            Case System.Windows.Forms.Keys.F1
                Select Case m_Function
                    Case Is = "TOPO_SLOPE"
                        HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, "Slope_Raster.htm")
                    Case "TOPO_ASPECT"
                        HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, "Aspect_Raster.htm")
                    Case "TOPO_HILL"
                        HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, "Create_HillShade.htm")
                End Select
        End Select
    End Sub

    Private Sub WizardControl_HelpClick() Handles WizardControl.HelpClick
        Select Case m_Function
            Case Is = "TOPO_SLOPE"
                HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, "Slope_Raster.htm")
            Case "TOPO_ASPECT"
                HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, "Aspect_Raster.htm")
            Case "TOPO_HILL"
                HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, "Create_HillShade.htm")
        End Select
    End Sub

    ''' <summary>
    ''' Asks before closing; answering No leaves the wizard open with its inputs intact.
    ''' </summary>
    Private Sub WizardControl_CancelClick() Handles WizardControl.CancelClick
        Dim msg As String = "Do you want to close the wizard?"
        Dim Msg2 As Microsoft.VisualBasic.MsgBoxResult
        Msg2 = MsgBox(msg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Exit")
        If Msg2 = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    Private Sub WizardControl_FinishClick() Handles WizardControl.FinishClick
        ' Map handles are obtained first so that the Finally block can release them whether the
        ' run succeeds, fails or leaves early.
        Dim pApp As ESRI.ArcGIS.Framework.IApplication = CType(ETHelperFunctions.m_App, IApplication)
        Dim pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = CType(pApp.Document, IMxDocument)
        Dim pMap As ESRI.ArcGIS.Carto.IMap = pDoc.FocusMap

        Dim ResultRasterPath As String
        Dim InputRaster As ESRI.ArcGIS.Geodatabase.IRaster
        Dim OutRasLayer As ESRI.ArcGIS.Carto.IRasterLayer
        Dim FeedBack As String = ""

        ' Msg is the window caption, for example "Create Slope Layer", which later chooses the
        ' renderer and titles the log entries and dialogs.
        Dim Msg As String = Me.Text
        Dim LayerName As String = cmbLay.Text
        ResultRasterPath = Me.txtResult.Text
        Dim RastPath As String = String.Empty
        Dim RastName As String = String.Empty
        Dim Format As String = String.Empty
        Dim NeedToChange As Boolean = False
        ' RastPath, RastName and Format are handed to the engine call below; any return other than
        ' the success text from the string table is shown as the error and ends Finish before
        ' logging starts.
        Dim IsRasterNameValid As String = RasterFileUtils.ETG_IsValidRasterName(ResultRasterPath, RastPath, RastName, Format, NeedToChange, True)
        If IsRasterNameValid <> StringTable.sw(30084) Then
            MsgBox(IsRasterNameValid)
            Exit Sub
        End If
        Try
            'Capture User Input
            LogFile.ET_WriteLogEntry("Info", Msg, True)

            ' The layer is looked up again by the combo text; a missing layer or an unopenable
            ' raster leaves without a message, while Finally still runs.
            Dim pRasterLayer As IRasterLayer = LayerFinder.ET_GetRasterLayer(cmbLay.Text)
            If pRasterLayer Is Nothing Then Exit Sub
            Dim pDEMds As IRasterDataset2 = Nothing
            Dim pChangeDs As IRasterDataset2 = Nothing
            InputRaster = RasterHelpers.ETG_OpenRasterFromLayer(pRasterLayer)
            If InputRaster Is Nothing Then Exit Sub

            ' When the input's data type must change and conversion to floating point is allowed,
            ' the raster is reopened from the temporary converted dataset; otherwise the original
            ' raster goes on unchanged.
            If GridUtilities.ETG_NeedToChangeType(InputRaster) Then
                Dim tempF As String = LicenseChecks.cc()
                Dim tempN As String = RasterFileUtils.ETG_GetTempRasterName(My.Resources.Text_Type, "")
                If GridUtilities.ETG_CanChangeType(InputRaster, 0, My.Resources.Floating_Point_Decimal, 0, 0) Then
                    pChangeDs = GridUtilities.ETG_ChangeDataType(InputRaster, tempF, tempN, My.Resources.Text_Type, My.Resources.Floating_Point_Decimal, False, False, Msg)
                    InputRaster = Nothing
                    ' The full raster is taken from the converted dataset. That temporary
                    ' dataset is deleted once the tool has run.
                    InputRaster = pChangeDs.CreateFullRaster
                End If
            End If
            ' Slope passes the Percent radio state as a flag; hillshade reads azimuth and altitude
            ' as Double, already held to 0–360 and 0–90 by TestForWizardPageCompletion, so azimuth
            ' 315 with altitude 45 reaches the engine while 400 would have kept Finish disabled.
            Select Case m_Function
                Case Is = "TOPO_SLOPE"
                    Dim Perc As Boolean = Me.PercentRadio.Checked
                    pDEMds = WindowInterop.CoreEngine.SlopeRaster(InputRaster, RastPath, RastName, Format, Perc, FeedBack)
                Case "TOPO_ASPECT"
                    pDEMds = WindowInterop.CoreEngine.AspectRaster(InputRaster, RastPath, RastName, Format, FeedBack)
                Case "TOPO_HILL"
                    Dim HillAlt As Double = CType(Me.AltitudeBox.Text, Double)
                    Dim HillAz As Double = CType(Me.AzimuthBox.Text, Double)
                    pDEMds = WindowInterop.CoreEngine.HillshadeRaster(InputRaster, RastPath, RastName, Format, HillAz, HillAlt, FeedBack)
            End Select
            ' The temporary converted dataset is removed after the engine call whether or not a
            ' result was produced.
            If pChangeDs Is Nothing = False Then
                Dim OK As Boolean = RasterFileUtils.ETG_DeleteTempRaster(pChangeDs)
            End If

            'Display some message if successful
            Dim frmM As New ResultForm
            frmM.Text = Msg
            ' A non-Nothing dataset means success: it is added to the map under RastName and then
            ' found again by that same name for rendering.
            If pDEMds Is Nothing = False Then
                'Add Results to the Display
                RasterFileUtils.ET_AddRasterLayerToMap(RastName, pDEMds, pMap)
                ' The renderer is chosen by caption: slope gets its own rendering, aspect gets
                ' class breaks, and hillshade keeps the default display.
                If Msg = "Create Slope Layer" Then
                    OutRasLayer = LayerFinder.ET_GetRasterLayer(RastName)
                    If OutRasLayer Is Nothing = False Then
                        GridUtilities.ETG_RenderRasterSlope(OutRasLayer)
                        pDoc.UpdateContents()
                        pDoc.ActiveView.Refresh()
                    End If
                ElseIf Msg = "Create Aspect Layer" Then
                    OutRasLayer = LayerFinder.ET_GetRasterLayer(RastName)
                    If OutRasLayer Is Nothing = False Then
                        GridUtilities.ETG_GetClassBreaksRasterAspect(OutRasLayer)
                        pDoc.UpdateContents()
                        pDoc.ActiveView.Refresh()
                    End If
                End If
                pDoc = Nothing
                frmM.rtfOutput.Text = "The tool completed successfully."
                LogFile.ET_WriteLogEntry("ToolCompleted", Msg, True)
                LogFile.ET_WriteLogEntry("Normal", "", False)
            Else
                ' Engine feedback, when present, replaces the generic failure text in the result
                ' dialog.
                If FeedBack = String.Empty Then
                    frmM.rtfOutput.Text = "The tool did not complete successfully."
                Else
                    frmM.rtfOutput.Text = FeedBack
                End If
                'Log the actions performed
                LogFile.ET_WriteLogEntry("ToolNotSuccessful", Msg, True)
                LogFile.ET_WriteLogEntry("Normal", "", False)
            End If
            'Display Completion Dialog
            frmM.StartPosition = Windows.Forms.FormStartPosition.Manual
            frmM.Left = Me.Left
            frmM.Top = Me.Top
            Dim diagr As System.Windows.Forms.DialogResult = frmM.ShowDialog
            Me.Close()
        Catch ex As Exception
            LogFile.ET_WriteLogEntry("ToolNotSuccessful", Msg, True)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Msg)
            Return
        Finally
            Call SpatialFunctions.ETReleaseObject(pDoc)
            Call SpatialFunctions.ETReleaseObject(pMap)
        End Try
    End Sub

    ''' <summary>
    ''' Output controls appear once a layer is chosen; SlopeGroup shows only for slope, HillGroup
    ''' only for hillshade, and neither for aspect.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged() Handles cmbLay.SelectedIndexChanged
        'Display proper input controls
        Me.cmdResultShape.Visible = True
        Me.txtResult.Visible = True
        Me.labS1.Visible = True
        Me.labS4.Visible = True
        Me.cmbFormat.Visible = True
        Select Case m_Function
            Case Is = "TOPO_SLOPE"
                Me.SlopeGroup.Visible = True
                Me.HillGroup.Visible = False
            Case "TOPO_ASPECT"
                Me.SlopeGroup.Visible = False
                Me.HillGroup.Visible = False
            Case "TOPO_HILL"
                Me.SlopeGroup.Visible = False
                Me.HillGroup.Visible = True
        End Select
        TestForWizardPageCompletion()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        Dim ReturnPath As String
        Dim ReturnRasterFilename, ExtMain, DSName As String
        Dim bCancel As Boolean
        'Determine the source of the parameter input file
        Dim Cnt As Integer = cmbLay.SelectedIndex
        ' Choosing an output needs a selected input layer first.
        If Cnt < 0 Then
            MsgBox("Please select an input layer first.", MsgBoxStyle.OkOnly, "Layer")
            Return
        End If
        Dim SaveReturn As String
        ReturnPath = String.Empty
        ExtMain = String.Empty
        DSName = String.Empty
        ReturnRasterFilename = String.Empty
        ' An empty return leaves the output field as it was.
        SaveReturn = RasterFileUtils.ETG_GetUserRasterName("Save Output Raster", ReturnPath, ReturnRasterFilename, ExtMain, bCancel, DSName, Me)
        If SaveReturn = String.Empty Then
            Return
        End If
        'Get relevant info from the Save Dialog
        If DSName <> "OK" Then
            ' Any DSName other than "OK" clears the output path, which disables Finish when the
            ' page is tested below.
            txtResult.Text = String.Empty
        Else
            ' The last four characters are checked for a dot to detect an extension: "out\dem.img"
            ' keeps its path and takes its format from ExtMain, while "out\demgrid" has no dot and
            ' is turned into a GRID path.
            Dim ext As String = SaveReturn.Substring(Len(SaveReturn) - 4)
            If InStr(ext, ".") = 0 Then
                Dim ReturnRasterFilePath2 As String = RasterFileUtils.ETG_ChangeRasterFormat(SaveReturn, "GRID")
                txtResult.Text = ReturnRasterFilePath2
                cmbFormat.Text = "GRID"
            Else
                cmbFormat.Text = ExtMain
                txtResult.Text = SaveReturn
            End If
        End If
        TestForWizardPageCompletion()
    End Sub

    ''' <summary>
    ''' Finish is enabled only when a layer is selected, an output path is present and, for
    ''' hillshade, both angles are numeric with azimuth in 0–360 and altitude in 0–90, bounds
    ''' included; altitude 90 passes, 90.5 fails.
    ''' </summary>
    Private Sub TestForWizardPageCompletion()
        'Test that all the inputs needed on the page have a value
        Dim Cnt As Integer = cmbLay.SelectedIndex
        If Cnt < 0 Then
            Me.WizardControl.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If Me.txtResult.Text = String.Empty Then
            Me.WizardControl.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If m_Function = "TOPO_HILL" Then
            ' Both IsNumeric checks run before any CDbl, so the range tests below never convert
            ' non-numeric text.
            If Not (IsNumeric(Me.AzimuthBox.Text)) Or Not (IsNumeric(Me.AltitudeBox.Text)) Then
                WizardControl.CurrentPage.FinishEnabled = False
                Exit Sub
            Else
                If CDbl(Me.AzimuthBox.Text) < 0 Or CDbl(Me.AzimuthBox.Text) > 360 Then
                    WizardControl.CurrentPage.FinishEnabled = False
                    Exit Sub
                End If
                If CDbl(Me.AltitudeBox.Text) < 0 Or CDbl(Me.AltitudeBox.Text) > 90 Then
                    WizardControl.CurrentPage.FinishEnabled = False
                    Exit Sub
                End If
            End If
        End If
        WizardControl.CurrentPage.FinishEnabled = True
    End Sub

    ''' <summary>
    ''' Both angle boxes share one keystroke filter; a True result from the helper sets Handled,
    ''' which stops that character from being entered.
    ''' </summary>
    Private Sub NumericBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AltitudeBox.KeyPress, AzimuthBox.KeyPress
        Dim KeyAscii As Char = eventArgs.KeyChar
        Dim txtbox As System.Windows.Forms.TextBox = CType(eventSender, System.Windows.Forms.TextBox)
        eventArgs.Handled = SpatialFunctions.FilterNumericKey(txtbox, KeyAscii, False)
    End Sub

    ''' <summary>
    ''' Every keystroke is swallowed, so the format can only be chosen from the list.
    ''' </summary>
    Private Sub cmbFormat_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbFormat.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Rewrites the output path to match the chosen format; setting cmbFormat.Text in
    ''' cmdResultShape_Click also lands here when it changes the selection.
    ''' </summary>
    Private Sub cmbFormat_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFormat.SelectedIndexChanged
        Dim saveReturn As String = RasterFileUtils.ETG_ChangeRasterFormat(Me.txtResult.Text, Me.cmbFormat.Text)
        Me.txtResult.Text = saveReturn
    End Sub

    ''' <summary>
    ''' Each edit to an angle re-runs the page test, so Finish follows the current text at every
    ''' keystroke.
    ''' </summary>
    Private Sub AzimuthBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AzimuthBox.TextChanged
        TestForWizardPageCompletion()
    End Sub

    Private Sub AltitudeBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AltitudeBox.TextChanged
        TestForWizardPageCompletion()
    End Sub
End Class
