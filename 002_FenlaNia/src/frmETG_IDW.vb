' Runs a wizard dialog that builds an inverse-distance-weighted raster from a feature layer in the
' focused map. The constructor fills the layer list from LayerFinder.ET_GetProjectedFL. Choosing a
' layer fills the field list, the units label and a default cell size, and picking an output name
' enables Next. On the second page the cell size and field decide whether Finish is enabled. The
' finish handler then checks the output name, fills in defaults for the optional IDW parameters,
' calls the shared core engine, adds any resulting raster to the map and reports the outcome in a
' ResultForm.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports App

Public Class frmETG_IDW

    Dim m_fcDetails As ETHelperFunctions.FCdetails

    Sub New()

        System.Windows.Forms.Application.DoEvents()

        ' This call is required by the Windows Form Designer.

        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim bMultiTin As Boolean
        'get the names of all the feature layers
        Dim LayerCollection As New Collection
        ' bMultiTin is filled by this call and only raises a notice. The layers that come back are
        ' still offered.
        LayerCollection = LayerFinder.ET_GetProjectedFL(FsrInputNbr, bMultiTin)
        If bMultiTin = True Then
            MsgBox(ET_GetLanguageString("Msg_NoFLCoords")) 'features found, but not published in the same coordinate space (filtered out).
        End If
        ' A Nothing collection and an empty one get the same message. Both close the dialog before
        ' the combo boxes are filled.
        If LayerCollection Is Nothing Then
            MsgBox(ET_GetLanguageString("Prompt_NoFL_FC"), , ET_GetLanguageString("Val_InvalidInputs"))
            Me.Close()
            Exit Sub
        ElseIf (LayerCollection.Count = 0) Then 'If there are no feature layers - inform user and exit
            Dim res As MsgBoxResult = MsgBox(ET_GetLanguageString("Prompt_NoFL_FC"), , ET_GetLanguageString("Val_InvalidInputs"))
            Me.Close()
            Exit Sub
        End If

        'Add each layer name to the combobox for selection
        Dim Nbr As Integer
        For Nbr = 1 To LayerCollection.Count
            cmbLay.Items.Add(LayerCollection.Item(Nbr))
        Next Nbr

        'try to populate the file type combo
        cmbFormat.Items.Clear()
        cmbFormat.Items.Add(ET_GetLanguageString("Raster"))
        cmbFormat.Items.Add(ET_GetLanguageString("BIL"))
        cmbFormat.Items.Add(ET_GetLanguageString("IMG"))

        ' The core engine is held on WindowInterop rather than on this form. It is created once,
        ' on first use, and later dialogs reuse it. MainWizard_FinishClick depends on it being set
        ' here.
        If WindowInterop.CoreEngine Is Nothing Then
            WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass

        End If

        ' Both pages share this help text. CheckWiz2OptsCompletion copies the current page's
        ' HelpText back into the description label.
        FirstPage.HelpText = ET_GetLanguageString("Help_IDW_ResSize")
        SecondPage.HelpText = FirstPage.HelpText


    End Sub

    Private Sub frmETG_IDW_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, "HIT_IDW.htm")
            Case Else

        End Select
    End Sub

    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, "HIT_IDW.htm")
    End Sub

    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        Dim intResponse As MsgBoxResult = MsgBox(ET_GetLanguageString("Prompt_Close"), CType((MsgBoxStyle.YesNo + MsgBoxStyle.Question), Microsoft.VisualBasic.MsgBoxStyle), Text)

        Select Case intResponse
            Case MsgBoxResult.Yes
                Me.Close()
        End Select

    End Sub

    ''' <summary>
    ''' Finish state is checked again when leaving the second page, as well as when its cell size or
    ''' field changes.
    ''' </summary>
    Private Sub MainWizard_OnMoveNext(ByVal currentPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        If currentPage Is SecondPage Then
            CheckWiz2OptsCompletion()
        End If
    End Sub

    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
        Dim InputLay As IFeatureLayer
        Dim ResultPath As String
        Dim ResultFC As IFeatureClass
        Dim pOutRasterdataset As IRasterDataset2
        Dim pMxDocument As IMxDocument
        Dim pMapDoc As IMap
        Dim nbrPoints As Short
        Dim Pow As Double
        Dim CutDist As Double
        Dim InputLayerName As String
        Dim CellSize As Double
        Dim UserResultsPath As String = String.Empty
        Dim UserResultsName As String = String.Empty
        Dim NewName As String = String.Empty


        Dim OutputData As String = ""
        Dim InFld As String

        Dim OutputIsValid As String
        Dim OutputIsEmpty As Boolean = False
        Try
            ' The document and map are COM references. They are released in the Finally block even
            ' when an Exit Sub inside the Try leaves early.
            pMxDocument = CType(ETHelperFunctions.m_App, IApplication).Document
            pMapDoc = pMxDocument.FocusMap

            Dim Src As String = Me.Text

            'What we will get back from the user interface
            InputLayerName = cmbLay.Text
            ResultPath = txtResult.Text
            CellSize = System.Convert.ToDouble(CellSizeTextBox.Text)
            ' The localized Plane entry, when SetCmbFields added it, is passed to IDW as the field
            ' name just like a real field.
            InFld = FieldsComboBox.Items(FieldsComboBox.SelectedIndex).ToString()

            ' The call fills UserResultsPath, UserResultsName and NewName for the IDW call.
            ' Success is signalled by returning the localized Val_OutputGoodToGo text; any other
            ' returned string is the message shown to the user.
            OutputIsValid = RasterFileUtils.ETG_IsValidRasterName(ResultPath, UserResultsPath, UserResultsName, NewName, OutputIsEmpty, True)
            If OutputIsValid <> ET_GetLanguageString("Val_OutputGoodToGo") Then
                Dim msgRes As MsgBoxResult = MsgBox(OutputIsValid)
                Exit Sub
            End If

            'Write to the log file if documentation has been turned on by the user.
            LogFile.ET_WriteLogEntry(ET_GetLanguageString("Logfile_Geoader"), Src, True)

            'Is the input the expected feature layer?
            InputLay = LayerFinder.ET_getLayer(InputLayerName)
            If InputLay Is Nothing Then Exit Sub
            ResultFC = InputLay.FeatureClass
            If ResultFC Is Nothing Then Exit Sub

            ' weight factor
            If Not IsNumeric(PowerTextBox.Text) Then
                Pow = 2
            Else
                Pow = PowerTextBox.Text
                If (Pow < 0) Then
                    Pow = 2
                End If
            End If

            ' number of points
            If Not IsNumeric(NumPointsTextBox.Text) Then
                nbrPoints = 12
            Else
                ' Converting to Short throws for values above 32767; the Catch below
                ' reports it, and the dialog stays open. Zero is
                ' passed through unchanged.
                nbrPoints = CType(NumPointsTextBox.Text, Short)
                If nbrPoints < 0 Then
                    nbrPoints = 12
                End If
            End If
            ' cut off distance
            If Not IsNumeric(CutOffTextBox.Text) Then
                CutDist = 0
            Else
                CutDist = CutOffTextBox.Text
                If CutDist < 0 Then
                    CutDist = 0
                End If
            End If

            'Call the IDW function
            pOutRasterdataset = WindowInterop.CoreEngine.IDW(ResultFC, UserResultsPath, UserResultsName, NewName, InFld, CellSize, CutDist, nbrPoints, Pow, OutputData)

            Dim res As New ResultForm
            res.Text = Src

            ' A Nothing dataset means failure. In that case the engine's OutputData text is shown
            ' if it is set, otherwise a generic not-complete message.
            If Not pOutRasterdataset Is Nothing Then
                RasterFileUtils.ET_AddRasterLayerToMap(UserResultsName, pOutRasterdataset, pMapDoc)

                res.txtReturnData.Text = ET_GetLanguageString("Msg_Complete")
                LogFile.ET_WriteLogEntry(ET_GetLanguageString("Msg_Complete"), Src, True)
                LogFile.ET_WriteLogEntry(ET_GetLanguageString("Msg_ReturnData"), "", False)

            Else
                If OutputData = String.Empty Then
                    res.txtReturnData.Text = ET_GetLanguageString("Msg_NotComplete")
                Else
                    res.txtReturnData.Text = OutputData
                End If

                LogFile.ET_WriteLogEntry(ET_GetLanguageString("Msg_NotComplete"), Src, True)

                LogFile.ET_WriteLogEntry(ET_GetLanguageString("Msg_ReturnData"), "", False)

            End If
            ' The result form opens at this wizard's top-left corner. It is shown modally, and the
            ' wizard closes only after the form is dismissed.
            res.StartPosition = FormStartPosition.Manual
            res.Left = Me.Left
            res.Top = Me.Top
            res.ShowDialog()

            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message, , Me.Text)
        Finally
            SpatialFunctions.ETReleaseObject(pMxDocument)
            SpatialFunctions.ETReleaseObject(pMapDoc)
        End Try

    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim InputLay As IFeatureLayer
        Dim InputGDS As IGeoDataset
        Dim inputSR As ISpatialReference
        Dim pFC As IFeatureClass
        ' The spatial reference of the chosen layer's feature class supplies the units shown
        ' beside the cell size.
        InputLay = LayerFinder.ET_getLayer(cmbLay.Text)
        pFC = InputLay.FeatureClass
        InputGDS = CType(pFC, IGeoDataset)
        inputSR = InputGDS.SpatialReference
        UnitsLabel.Text = SpatialFunctions.ET_GetCoordUnits(inputSR)

        'Show the output selection dialog
        cmdResultShape.Visible = True
        txtResult.Visible = True
        labS1.Visible = True

        'Show the output format settings
        labS4.Visible = True
        cmbFormat.Visible = True

        ' Fill the height field list
        Call SetCmbFields(cmbLay.Text)

        SetupWizFinish()

    End Sub
    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        Dim ResultPath As String = System.String.Empty
        Dim ResultRst As String = String.Empty
        Dim ResultName As String = System.String.Empty
        Dim ResultFolder As String = System.String.Empty
        Dim bValidName As Boolean
        Dim strResult As String

        ' An output name is only requested once a layer is chosen, so that SetupWizFinish sees
        ' both together.
        If cmbLay.SelectedIndex < 0 Then
            Dim res As MsgBoxResult = MsgBox(ET_GetLanguageString("Prompt_GetLayerFirst"))
            Exit Sub

        End If
        strResult = RasterFileUtils.ETG_GetUserRasterName(ET_GetLanguageString("Prompt_OutputGrid"), ResultPath, ResultFolder, ResultName, bValidName, ResultRst, Me)


        If ResultRst <> ET_GetLanguageString("Val_OutputGoodToGo") Then  'Result: not a valid output name, or cancelled.
            txtResult.Text = String.Empty
        Else
            ' This takes the last four characters of the chosen name; an empty name, returned
            ' when an overwrite is declined, gives an empty ending.
            Dim Extn As String = Strings.Right(strResult, 4)

            ' Whether the last four characters contain cFileRasterFolder decides the branch. When
            ' they do not, the name is converted to the Raster format and the format combo is set
            ' to match.
            If InStr(Extn, cFileRasterFolder) = 0 Then 'GRID - all other than IMG
                Dim newname As String = RasterFileUtils.ETG_ChangeRasterFormat(strResult, ET_GetLanguageString("Raster"))
                ' txtResult is set before cmbFormat.Text. If the new text selects a listed format,
                ' cmbFormat_SelectedIndexChanged then rewrites the freshly chosen name rather than
                ' the old one.
                txtResult.Text = newname
                cmbFormat.Text = ET_GetLanguageString("Raster")
            Else
                cmbFormat.Text = ResultName
                txtResult.Text = strResult
            End If
        End If

        SetupWizFinish()

    End Sub

    ''' <summary>
    ''' Next is enabled only when a layer is selected and an output name is present. Either one
    ''' missing disables it on the current page.
    ''' </summary>
    Private Sub SetupWizFinish()
        If cmbLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If txtResult.Text = String.Empty Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        MainWizard.CurrentPage.NextEnabled = True
    End Sub

    Private Sub CellSizeTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CellSizeTextBox.KeyPress
        Dim txtvals As TextBox = CType(sender, TextBox)


        ' FilterNumericKey's result becomes e.Handled, so any key it rejects never reaches the
        ' text box.
        e.Handled = SpatialFunctions.FilterNumericKey(txtvals, e.KeyChar, False)
    End Sub

    Private Sub CellSizeTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CellSizeTextBox.TextChanged
        CheckWiz2OptsCompletion()
    End Sub

    Private Sub FieldsComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FieldsComboBox.SelectedIndexChanged
        CheckWiz2OptsCompletion()
    End Sub
    ''' <summary>
    ''' Finish needs a non-empty, numeric, non-zero cell size and a chosen field. "0" or "abc"
    ''' disables it, while any other number passes, including a negative one.
    ''' </summary>
    Private Sub CheckWiz2OptsCompletion()
        If CellSizeTextBox.Text = String.Empty Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        'be sure a cell size has been entered.
        If Not IsNumeric(CellSizeTextBox.Text) OrElse CType(CellSizeTextBox.Text, Double) = 0 Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If FieldsComboBox.Text = String.Empty Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        'They are good to go!
        MainWizard.labDescription.Text = MainWizard.CurrentPage.HelpText
        MainWizard.labDescription.ForeColor = SystemColors.ControlText
        MainWizard.CurrentPage.FinishEnabled = True
    End Sub
    Private Sub SetCmbFields(ByVal InputLayerName As String)
        Dim inputLayer As IFeatureLayer = LayerFinder.ET_getLayer(InputLayerName)
        Dim pFeatClass As IFeatureClass = inputLayer.FeatureClass
        Dim NumFields As IFields = pFeatClass.Fields
        Dim nbrFlds As Integer
        Dim loopIndex As Integer
        Dim pFld As IField = Nothing
        FieldsComboBox.Items.Clear()

        ' The Plane entry is listed first, and only for feature classes with Z values whose shape
        ' type differs from ET_ShapeTypes(3).
        If SpatialFunctions.ET_FCHasZ(pFeatClass) Then
            If SpatialFunctions.ET_GetShapeType(pFeatClass) <> ET_ShapeTypes(3) Then
                FieldsComboBox.Items.Add(ET_GetLanguageString("Plane"))
            End If
        End If

        nbrFlds = NumFields.FieldCount
        For loopIndex = 0 To nbrFlds - 1
            pFld = NumFields.Field(loopIndex)
            ' In esriFieldType, the members ordered before esriFieldTypeString are the small
            ' integer, integer, single and double types. So only numeric fields are listed.
            If (pFld.Type < esriFieldType.esriFieldTypeString) Then

                FieldsComboBox.Items.Add(pFld.Name)
            End If
        Next

        ' The default cell size comes from the feature class. Writing it raises TextChanged and
        ' reruns the Finish check.
        CellSizeTextBox.Text = GridUtilities.ETG_GetDefaultCellSize(pFeatClass).ToString()
    End Sub

    Private Sub cmbFormat_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbFormat.KeyPress
        ' Swallowing every key stops typed text, so a format can only be picked from the list.
        e.Handled = True
    End Sub

    Private Sub cmbFormat_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbFormat.SelectedIndexChanged
        ' Each format change rewrites the output name in txtResult to suit the chosen format,
        ' through ETG_ChangeRasterFormat.
        Dim newname As String = RasterFileUtils.ETG_ChangeRasterFormat(txtResult.Text, cmbFormat.Text)
        txtResult.Text = newname
    End Sub


End Class
