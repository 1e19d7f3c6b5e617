' Runs a wizard that takes an observer point layer, a target layer and a surface, builds a
' visibility result feature class and adds it to the focus map. The constructor fills the observer
' and surface lists. Choosing an observer refills the target list, reveals the rest of the page
' and loads the observer's numeric offset fields; choosing a target loads its offset fields.
' ButtonStatus enables Next only after all three layers and an output name are chosen, and
' ButtonStatus2 enables Finish only when the ticked coefficient boxes hold numbers. The finish
' handler reads these controls and m_FCDetails, calls WindowInterop.CoreEngine, and shows the
' outcome in a ResultForm dialog.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.GeoAnalyst
Imports App

Public Class frmETS_Visibility

    ''' <summary>
    ''' Output location details, passed to ChooseFeatureClassLocation when the output button is
    ''' clicked; the finish handler later reads fullName, classReplace, locationPath, baseName and
    ''' locationCategory from it.
    ''' </summary>
    Private m_FCDetails As ETHelperFunctions.FCdetails
    Public Sub New()
        MyBase.New()

        Call Application.DoEvents()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'get the TIN layers from the current map document
        '--------------------------------------------------------------
        Dim success As Boolean
        Dim allTinLayers As New Collection
        Dim cnt As Integer
        Dim problemCount As Integer
        success = False

        ' Creates the shared engine only when none exists yet, so later forms reuse the same
        ' instance; the finish handler calls it without checking it again.
        If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass
        ' The lookup returns a VB Collection of layers; both Nothing and an empty collection mean
        ' there is no observer layer to offer, and both close the form.
        allTinLayers = LayerFinder.ET_GetProjectedFL(Localization.sw_Location1, success)
        If allTinLayers Is Nothing Then
            Dim returnedValue As MsgBoxResult = MsgBox(Localization.sw_Noobserver_point, MsgBoxStyle.OkOnly, Localization.Msgbox_Infomation_text)
            'close this form and exit the sub
            Me.Close()
            Exit Sub
        ElseIf success = True Then
            Dim returnedValue As MsgBoxResult = MsgBox(Localization.sw_Form_initialization_problem, MsgBoxStyle.OkOnly)
        End If
        If allTinLayers.Count = 0 Then
            Dim returnedValue As MsgBoxResult = MsgBox(Localization.sw_Noobserver_point, MsgBoxStyle.OkOnly, Localization.Msgbox_Infomation_text)
            'close this form and exit the sub
            Me.Close()
            Exit Sub
        Else
            ' VB Collection items are numbered from 1, so the loop runs 1 to Count; three layers
            ' add items 1, 2 and 3 in that order.
            For cnt = 1 To allTinLayers.Count
                Call LayerCombo.Items.Add(allTinLayers.Item(cnt))
            Next cnt

            ' problemCount is reset so any positive value afterwards comes from this surface
            ' lookup alone; it shows the missing-surfaces notice but does not stop the form.
            problemCount = 0
            allTinLayers = LayerFinder.ET_GfenlaNiaLayers(Localization.sw_Reference_surface, False, problemCount)
            If allTinLayers Is Nothing Then
                Dim returnedValue As MsgBoxResult = MsgBox(Localization.sw_Noobserver_point, MsgBoxStyle.OkOnly, Localization.Msgbox_Infomation_text)
                'close this form and exit the sub
                Me.Close()
                Exit Sub
            Else
                If problemCount > 0 Then
                    Dim returnedValue As MsgBoxResult = MsgBox(Localization.sw_NoReferenceSurfaces, MsgBoxStyle.OkOnly)
                End If
                If allTinLayers.Count = 0 Then
                    Dim returnedValue As MsgBoxResult = MsgBox(Localization.sw_Noobserver_point, MsgBoxStyle.OkOnly, Localization.Msgbox_Infomation_text)
                    'close this form and exit the sub
                    Me.Close()
                    Exit Sub
                Else
                    TinLayerCombo.Items.Clear()
                    For cnt = 1 To allTinLayers.Count
                        Call TinLayerCombo.Items.Add(allTinLayers.Item(cnt))
                    Next cnt
                End If
            End If
        End If

        ' Each early Exit Sub above skips these lines, so the title and help text are set only
        ' when both the observer and surface lists loaded.
        Me.Text = Localization.sw_Visibility
        Me.MainWizard.HelpTitle = Localization.sw_Visibility
        Me.SelectionPage.HelpText = Localization.sw_VisibilitySurfaceDesc
    End Sub

    '------------------------------------------------------------------
    'Displays the Help document for this form.
    '------------------------------------------------------------------
    Private Sub frmETS_Visibility_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Only F1 is acted on; every other key falls through the Select with no effect.
        Dim KeyCode As Integer = eventArgs.KeyCode

        Select Case KeyCode
            Case System.Windows.Forms.Keys.F1
                Call HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, "frmETS_Visibility.htm")
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles MainWizard.HelpClick
        Dim hwnd As Integer = Me.Handle.ToInt32
        Call HelpInvoker.ET_ShowHelp(hwnd, "frmETS_Visibility.htm")
    End Sub
    Private Sub Wizard1_CancelClick() Handles MainWizard.CancelClick
        ' Only a Yes answer closes the form; No keeps every selection as it was.
        Dim returnedValue As MsgBoxResult = MsgBox(Localization.sw_CancelTheForm, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Localization.sw_QuitForm)
        If returnedValue = MsgBoxResult.Yes Then
            'close this form
            Me.Close()
        End If
    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal NewPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        ' Sets Finish on the wizard's current page from the coefficient boxes, so moving forward
        ' starts with a correct Finish state.
        Call ButtonStatus2()
    End Sub

    ''' <summary>
    ''' Reads the chosen layers, offset fields and coefficients, runs the visibility analysis on a
    ''' TIN or ET GeoTIN surface, adds the result to the map and reports the outcome in a modal
    ''' ResultForm.
    ''' </summary>
    Private Sub Wizard1_FinishClick() Handles MainWizard.FinishClick
        Dim pApplication As ESRI.ArcGIS.Framework.IApplication = ETHelperFunctions.m_App
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        Dim pMxDocument As ESRI.ArcGIS.ArcMapUI.IMxDocument = pApplication.Document
        pMap = pMxDocument.FocusMap
        Dim pTinLyr As ESRI.ArcGIS.Carto.ITinLayer
        Dim pFCLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pTargetFCLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pTin As ESRI.ArcGIS.Geodatabase.ITin
        Dim pTinFC As ESRI.ArcGIS.Geodatabase.IFeatureClass

        Dim tinName As String
        Dim targetFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim observerFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim resultName As String

        Dim observerOffsetField As String
        Dim targetOffsetField As String
        Dim useCurvature As Boolean
        Dim vCoeff As Double
        Dim rCoeff As Double

        ' resultName is the full output name recorded when the user chose the output location.
        resultName = m_FCDetails.fullName
        Dim newPolygonFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Dim ScreenTip As ResultForm = Nothing
        Try
            'Route of last resort in case someone is not using a unique file name
            If m_FCDetails.classReplace = True Then
                ' When replacement was requested, the old class is deleted first; if that fails, a
                ' red message is shown, the output name is cleared and the form stays open so the
                ' user can pick again.
                If ETHelperFunctions.ET_DeleteFC(m_FCDetails.locationPath, m_FCDetails.baseName, m_FCDetails.locationCategory) = False Then
                    Me.MainWizard.labDescription.Text = "Problem deleting feature class " & m_FCDetails.fullName & ". Delete the layer manually if it appears in the map layers and retry. Will Outer Limits using previous analyis or Default filename.gdb as the filename instead."
                    Me.MainWizard.labDescription.ForeColor = System.Drawing.Color.Red
                    Me.txtResult.Text = ""
                    Exit Sub

                End If
            End If
            'Cache some settings
            Dim tviadd As String
            ' tviadd starts empty and is passed to the engine; after the call, a non-empty value
            ' is shown as the failure message.
            tviadd = ""

            Dim srcType As String
            srcType = Localization.SurfaceType_TIN

            Dim surfType As String

            'Add notes into the log file
            '-------------------------------------------------------------------
            Call LogFile.ET_WriteLogEntry(Localization.Info_COPY_Original_Shape, Me.Text, True)

            ScreenTip = New ResultForm
            ScreenTip.Text = Me.Text
            ' Each Exit Sub from here on still runs the Finally block, which disposes ScreenTip
            ' and releases the document and map objects.
            pFCLayer = LayerFinder.ET_getLayer(LayerCombo.Text)

            'Get the feature class from the Layer
            If pFCLayer Is Nothing Then Exit Sub

            observerFC = pFCLayer.FeatureClass

            'If the feature class name is nothing then get out of here
            '------------------------------------------------------------
            If observerFC Is Nothing Then Exit Sub

            pTargetFCLayer = LayerFinder.ET_getLayer(SecondLayerCombo.Text)

            'If the feature layer name is nothing then get out of here
            '------------------------------------------------------------
            If pTargetFCLayer Is Nothing Then Exit Sub

            'cache the name of the feature class
            '---------------------------------------
            targetFC = pTargetFCLayer.FeatureClass

            'If the feature class name is nothing then get out of here
            '------------------------------------------------------------
            If targetFC Is Nothing Then
                Exit Sub
            End If

            'get the name of the TIN Layer
            '----------------------------
            tinName = TinLayerCombo.Text
            'Determine the type of the surface in use
            '-------------------------------------------------------------------
            surfType = LayerFinder.ET_SurfaceLayerType(tinName)

            'Cache any units that may be required
            '-----------------------------------------
            observerOffsetField = cmbObserverOffset.Text
            targetOffsetField = cmbTargetOffset.Text

            'Read the global processing variables into local variables to pass to the visibility analysis
            '---------------------------------------------------------------------------
            useCurvature = CurvCheck.Checked

            ' The refraction value is used only when its box is ticked and the text is numeric;
            ' ticked with "0.13" gives rCoeff 0.13, unticked gives 0 whatever the text holds.
            If RefractionCheck.Checked And IsNumeric(RefractionTextBox.Text) Then
                rCoeff = CDbl(RefractionTextBox.Text)
            Else
                rCoeff = 0
            End If
            ' The radio wave value defaults to 1 rather than 0, so an unticked box or non-numeric
            ' text still passes 1 to the engine.
            If RadioWaveCheck.Checked And IsNumeric(RadioWaveTextBox.Text) Then
                vCoeff = CDbl(RadioWaveTextBox.Text)
            Else
                vCoeff = 1
            End If

            ' If the surface type matches neither branch, newPolygonFC stays Nothing and the
            ' failure branch below reports it.
            If surfType = Localization.SurfaceType_TIN Then
                'Do the analysis on the TIN layer
                pTinLyr = LayerFinder.ET_GetTinLayer(tinName)
                If pTinLyr Is Nothing Then Exit Sub
                pTin = pTinLyr.Dataset
                ' The TIN path hands the engine the TIN dataset from the layer; the GeoTIN path
                ' below hands it the layer's feature class.
                newPolygonFC = WindowInterop.CoreEngine.VisibilityEsriTin(pTin, observerFC, targetFC, resultName, observerOffsetField, targetOffsetField, useCurvature, rCoeff, vCoeff, tviadd)
            ElseIf surfType = Localization.SurfaceType_ET_GeoTIN Then
                'Do the analysis on the ET GeoTIN layer
                pFCLayer = LayerFinder.ET_getLayer(tinName)
                If pFCLayer Is Nothing Then Exit Sub

                'Get the feature class from the standard Layer
                pTinFC = pFCLayer.FeatureClass
                newPolygonFC = WindowInterop.CoreEngine.VisibilityETTin(pTinFC, observerFC, targetFC, resultName, observerOffsetField, targetOffsetField, useCurvature, rCoeff, vCoeff, tviadd)
            End If

            ' A returned feature class counts as success: it is added to the focus map and the
            ' completion message is shown and logged.
            If newPolygonFC Is Nothing = False Then
                ' Add the output layer to the map
                Call LayerFinder.ET_AddLayerToMap(newPolygonFC, pMap)

                'Completed message on the wizard page.
                ScreenTip.labDescription.Text = Localization.msgbox_VIS_End
                'Now add into the text file 
                '------------------------------------------------------------------
                Call LogFile.ET_WriteLogEntry(Localization.msgbox_VIS_End, Me.Text, True)
                Call LogFile.ET_WriteLogEntry("", "", False)
            Else
                'Completed message on the wizard page.
                If tviadd = String.Empty Then
                    ' An empty tviadd means no message came back from the engine, so the generic
                    ' text is shown; otherwise the engine's text is shown.
                    ScreenTip.labDescription.Text = Localization.msgbox_TviOn
                Else
                    ScreenTip.labDescription.Text = tviadd
                End If

                'Add the text to the logfile
                Call LogFile.ET_WriteLogEntry(Localization.Warning_VIS_Process, Me.Text, True)
                Call LogFile.ET_WriteLogEntry("", "", False)

            End If

            ' Places the result dialog on top of the wizard; ShowDialog blocks until the user
            ' closes it, and only then does the wizard close.
            ScreenTip.StartPosition = FormStartPosition.Manual
            ScreenTip.Left = Me.Left
            ScreenTip.Top = Me.Top
            Call ScreenTip.ShowDialog()
            'close this form
            Me.Close()
        Catch ex As Exception
            ' Any exception is logged and shown, and the form stays open because Me.Close is
            ' skipped.
            Call LogFile.ET_WriteLogEntry(ex.Message, Me.Text, True)
            Dim returnedValue As MsgBoxResult = MsgBox(ex.Message, MsgBoxStyle.OkOnly, Localization.Msgbox_Warning_text)
        Finally
            ' Runs on every exit path, early Exit Sub included; ScreenTip is checked for Nothing
            ' because an exit can happen before it is created.
            If ScreenTip IsNot Nothing Then ScreenTip.Dispose()
            SpatialFunctions.ETReleaseObject(pMxDocument)
            SpatialFunctions.ETReleaseObject(pMap)
        End Try
    End Sub
    ''' <summary>
    ''' Runs when the observer selection changes. It reloads the projected layers, refills the
    ''' target list without the chosen observer, reveals the remaining controls and loads the
    ''' observer offset fields.
    ''' </summary>
    Private Sub cmbLay_DropDown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LayerCombo.SelectedIndexChanged
        Dim success As Boolean
        Dim allTinLayers As New Collection
        Dim cnt As Integer
        success = False

        ' Repeats the constructor's engine and layer lookup, so the target list reflects the map
        ' as it is now rather than when the form opened.
        If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass
        allTinLayers = LayerFinder.ET_GetProjectedFL(Localization.sw_Location1, success)
        If allTinLayers Is Nothing Then
            Dim returnedValue As MsgBoxResult = MsgBox(Localization.sw_Noobserver_point, MsgBoxStyle.OkOnly, Localization.Msgbox_Infomation_text)
            'close this form and exit the sub
            Me.Close()
            Exit Sub
        ElseIf success = True Then
            Dim returnedValue As MsgBoxResult = MsgBox(Localization.sw_Form_initialization_problem, MsgBoxStyle.OkOnly)
        End If

        If allTinLayers.Count = 0 Then
            Dim returnedValue As MsgBoxResult = MsgBox(Localization.sw_Noobserver_point, MsgBoxStyle.OkOnly, Localization.Msgbox_Infomation_text)
            'close this form and exit the sub
            Me.Close()
            Exit Sub
        Else
            SecondLayerCombo.Items.Clear()
            For cnt = 1 To allTinLayers.Count
                ' Compares each layer's text with the observer choice; with layers A, B and C and
                ' A chosen, the target list holds B and C, so observer and target always differ.
                If allTinLayers.Item(cnt).ToString <> LayerCombo.Text Then SecondLayerCombo.Items.Add(allTinLayers.Item(cnt))
            Next cnt

            ' These controls are revealed only once an observer has been picked, so the target,
            ' surface and output choices come after it.
            Me.LayerPromptS1.Visible = True
            Me.TinLabel.Visible = True
            Me.TinLayerPrompt.Visible = True
            Me.SecondLayerCombo.Visible = True
            Me.TinLayerCombo.Visible = True
            Me.txtResult.Visible = True
            Me.cmdResultShape.Visible = True
            Call FillFields(True)
            Call ButtonStatus()
        End If
    End Sub

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        Dim ret_val As Boolean
        ' Or evaluates all three tests; any combo left at index -1 shows the warning and no save
        ' dialog.
        If LayerCombo.SelectedIndex < 0 Or SecondLayerCombo.SelectedIndex < 0 Or TinLayerCombo.SelectedIndex < 0 Then
            'Required fields have not been completed.
            Dim returnedValue As MsgBoxResult = MsgBox(Localization.msgbox_GenerateLayers, MsgBoxStyle.OkOnly, Localization.Msgbox_Warning_text)
            Exit Sub
        Else
            'Call routine to display the sava A file dialog box and then get the shapefile name and potential field values for RESULT
            ret_val = ETHelperFunctions.ChooseFeatureClassLocation(Localization.Result_ETS_vL, m_FCDetails, Me)
            If ret_val = True Then
                Me.txtResult.Text = m_FCDetails.fullName
            Else
                Me.txtResult.Text = ""
            End If
            Call ButtonStatus()
        End If
    End Sub

    '------------------------------------------------------------------
    'Update the buttons and check boxes after the user has selected
    'some input surfaces
    '------------------------------------------------------------------
    Private Sub ButtonStatus()
        If LayerCombo.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
        ElseIf SecondLayerCombo.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
        ElseIf TinLayerCombo.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
        ElseIf Me.txtResult.Text = String.Empty Then
            MainWizard.CurrentPage.NextEnabled = False
        Else
            MainWizard.CurrentPage.NextEnabled = True
        End If
    End Sub

    '------------------------------------------------------------------
    'Update the buttons and check boxes afer the user has selected
    'some input surfaces
    '------------------------------------------------------------------
    Private Sub ButtonStatus2()
        If Me.RefractionCheck.Checked = True Then
            If IsNumeric(Me.RefractionTextBox.Text) = False Then
                MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If
        If Me.RadioWaveCheck.Checked = True Then
            If IsNumeric(Me.RadioWaveTextBox.Text) = False Then
                MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If
        MainWizard.CurrentPage.FinishEnabled = True
    End Sub
    ''' <summary>
    ''' A surface change re-evaluates Next.
    ''' </summary>
    Private Sub cmbTINLay_DropDown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TinLayerCombo.SelectedIndexChanged
        Call ButtonStatus()
    End Sub

    ''' <summary>
    ''' Shared by both coefficient boxes; the cast relies on both wired senders being TextBoxes.
    ''' </summary>
    Private Sub txtRadioWave_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RadioWaveTextBox.KeyPress, RefractionTextBox.KeyPress
        Dim KeyChar As Char
        Dim senderBox As System.Windows.Forms.TextBox = CType(eventSender, System.Windows.Forms.TextBox)
        KeyChar = eventArgs.KeyChar
        ' The result of FilterNumericKey goes to Handled, so True drops the keystroke.
        eventArgs.Handled = SpatialFunctions.FilterNumericKey(senderBox, KeyChar, False)
    End Sub


    ''' <summary>
    ''' Any edit in either coefficient box re-evaluates Finish, so an emptied box disables it at
    ''' once.
    ''' </summary>
    Private Sub txtRefract_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RefractionTextBox.TextChanged, RadioWaveTextBox.TextChanged
        Call ButtonStatus2()
    End Sub

    '-----------------------------------------------------------------
    'Populate the "field" dropdowns according to user selections
    '-----------------------------------------------------------------
    Private Sub FillFields(ByVal useSelection As Boolean)
        Dim dsFC As IFeatureLayer
        Dim pFC As IFeatureClass
        Dim pFields As IFields
        Dim fieldIndex As Integer
        Dim aField As IField = Nothing
        Dim cmbTextUpdate As String

        Try
            If useSelection = True Then
                'get the observer FC
                cmbTextUpdate = LayerCombo.Text
                dsFC = LayerFinder.ET_getLayer(cmbTextUpdate)
                LayerCombo.Text = cmbTextUpdate

                pFC = dsFC.FeatureClass
                pFields = pFC.Fields
                Me.cmbObserverOffset.Items.Clear()
                For fieldIndex = 0 To pFields.FieldCount - 1
                    aField = pFields.Field(fieldIndex)
                    ' Keeps the numeric ESRI field types (small integer, integer, single and
                    ' double, values 0 to 3), so only fields that can hold an offset are listed;
                    ' the target branch's "< 4" admits the same set.
                    If aField.Type <= 3 Then
                        Call Me.cmbObserverOffset.Items.Add(aField.Name)
                    End If
                Next
            Else
                'Now get the targetFeatClass from the Layer
                cmbTextUpdate = SecondLayerCombo.Text
                dsFC = LayerFinder.ET_getLayer(cmbTextUpdate)
                SecondLayerCombo.Text = cmbTextUpdate
                pFC = dsFC.FeatureClass
                pFields = pFC.Fields
                Me.cmbTargetOffset.Items.Clear()
                For fieldIndex = 0 To pFields.FieldCount - 1
                    aField = pFields.Field(fieldIndex)
                    If aField.Type < 4 Then
                        Call Me.cmbTargetOffset.Items.Add(aField.Name)
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtResult_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Call ButtonStatus()
    End Sub


    ''' <summary>
    ''' A target change refills the target offset fields before Next is re-evaluated.
    ''' </summary>
    Private Sub cmbLay1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SecondLayerCombo.SelectedIndexChanged
        Call FillFields(False)
        Call ButtonStatus()
    End Sub

    ''' <summary>
    ''' Ticking or unticking a coefficient box changes whether its text is checked, so Finish is
    ''' recomputed.
    ''' </summary>
    Private Sub chkRadioWave_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioWaveCheck.CheckedChanged
        Call ButtonStatus2()
    End Sub

    Private Sub chkRefraction_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefractionCheck.CheckedChanged
        Call ButtonStatus2()
    End Sub

    ''' <summary>
    ''' Curvature is not tested by ButtonStatus2; the call only recomputes Finish from the
    ''' coefficient boxes.
    ''' </summary>
    Private Sub chkCurv_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CurvCheck.CheckedChanged
        Call ButtonStatus2()
    End Sub
End Class
