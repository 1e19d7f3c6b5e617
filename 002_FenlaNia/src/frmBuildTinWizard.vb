' Runs a wizard that builds a TIN from a map layer chosen by the user, using a numeric height
' field and an output feature class location. The constructor fills the layer list. Picking a
' layer fills the height-field list. The output button fills m_CurrentResultFC. Each of these
' steps re-runs pxm_ValidateFormInput, which switches Finish on or off. On Finish, the target is
' deleted first if it is marked for replacement. The shared core engine then builds the TIN, the
' result is added to the map, the outcome is logged and shown in a modal ResultForm, and the
' wizard closes.
Imports FenlaNia.ETHelperFunctions
Imports App


Public Class frmBuildTINWizard

    Private m_CurrentInputFC As FCdetails
    ''' <summary>
    ''' Passed to ChooseFeatureClassLocation when choosing the output. MainWizard_FinishClick then
    ''' reads its fullName, location, base name, category and replace flag.
    ''' </summary>
    Private m_CurrentResultFC As FCdetails

    Private m_ZShapeColumnName As String

    Sub New()
        MyBase.New()

        Application.DoEvents()

        '
        'Required by the Windows Form Designer
        '
        InitializeComponent()


        Dim i As Integer
        Dim pLayer As Collection
        Dim success As Boolean

        pLayer = New Collection
        ' When the lookup reports success, a message box is shown, but construction still carries
        ' on.
        pLayer = LayerFinder.ET_GetProjectedFL(c0048, success)
        If success = True Then
            Dim result3 As MsgBoxResult = MsgBox(c0259)
        End If

        ' A missing or empty layer collection shows a message and closes the wizard before any
        ' combo box is filled.
        If pLayer Is Nothing Then
            Dim result As MsgBoxResult
            result = MsgBox(c0260, MsgBoxStyle.OkOnly, c9098)
            Me.Close()
            Exit Sub
        ElseIf pLayer.Count = 0 Then
            Dim result As MsgBoxResult
            result = MsgBox(c0260, MsgBoxStyle.OkOnly, c9098)
            Me.Close()
            Exit Sub
        End If

        ' Collection is 1-based in Visual Basic, so the loop runs from 1 to Count.
        For i = 1 To pLayer.Count
            cmbLay.Items.Add(pLayer.Item(i))
        Next

        ' The core engine is created once and shared through WindowInterop, so BuildETTin is ready
        ' by the time Finish is clicked.
        If WindowInterop.CoreEngine Is Nothing Then
            WindowInterop.CoreEngine = New ETS30_100.ETS_Core
        End If

        Me.FirstWizardPage.HelpText = c0074

    End Sub

    Private Sub frmBuildTINWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Integer = e.KeyCode
        If KeyCode = System.Windows.Forms.Keys.F1 Then
            ' F1 and the wizard's Help button open the same help topic.
            Call HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, c0039)
        End If
    End Sub

    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick

        Call HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, c0039)

    End Sub

    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick

        Dim result As MsgBoxResult
        ' The wizard closes only when the user answers Yes. Answering No leaves every selection in
        ' place.
        result = MsgBox(c0229, MsgBoxStyle.Question + MsgBoxStyle.YesNo, c0074)
        If result = MsgBoxResult.Yes Then
            Me.Close()
        End If

    End Sub

    Private Sub MainWizard_MoveNext(ByVal page As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext

    End Sub

    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick

        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        Dim pApp As ESRI.ArcGIS.Framework.IApplication

        pApp = CType(ETHelperFunctions.m_App, ESRI.ArcGIS.Framework.IApplication)
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap

        Dim sourcePnt As String
        Dim errorString As String
        Dim boolBreakCode As Boolean
        Dim buildInfo As String

        Dim pNewFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pOldFL As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pOldFC As ESRI.ArcGIS.Geodatabase.IFeatureClass

        Dim frmTinMSG As ResultForm


        Dim title As String = Me.Text
        Dim sourceInputName As String = Me.cmbLay.Text
        Dim targetOutputName As String = Me.m_CurrentResultFC.fullName
        If Me.m_CurrentResultFC.classReplace = True Then

            ' If the existing target cannot be deleted, the wizard shows a red error, clears the
            ' output path and stays open, so the user can choose another target.
            If ET_DeleteFC(Me.m_CurrentResultFC.locationPath, Me.m_CurrentResultFC.baseName, Me.m_CurrentResultFC.locationCategory) = False Then

                Me.MainWizard.labDescription.Text = c0072 & m_CurrentResultFC.fullName & c0073
                Me.MainWizard.labDescription.ForeColor = Drawing.Color.Red
                Me.txtResult.Text = ""

                Exit Sub
            End If

        End If

        Dim zFieldName As String = Me.cmbZ.Text
        buildInfo = String.Empty

        sourcePnt = c0114

        errorString = c0529
        boolBreakCode = LogFile.ET_WriteLogEntry(errorString, title, True)


        pOldFL = LayerFinder.ET_getLayer(sourceInputName)
        pOldFC = pOldFL.FeatureClass

        ' BuildETTin returns Nothing on failure, and it may place an explanation in buildInfo,
        ' which starts empty.
        pNewFC = WindowInterop.CoreEngine.BuildETTin(pOldFC, targetOutputName, zFieldName, buildInfo)



        frmTinMSG = New ResultForm

        frmTinMSG.Text = title

        ' On success the new class is added to the focus map. On failure the engine's own
        ' buildInfo text is shown if present, otherwise a generic message.
        If Not pNewFC Is Nothing Then
            Call LayerFinder.ET_AddLayerToMap(pNewFC, pMap)
            frmTinMSG.tbl.Text = c0443

            errorString = c0444
            boolBreakCode = LogFile.ET_WriteLogEntry(errorString, title, True)

            ' Both branches end with the same closing log entry, written with no title and the
            ' flag set to False.
            errorString = c0451
            boolBreakCode = LogFile.ET_WriteLogEntry(errorString, "", False)
        Else

            If buildInfo <> String.Empty Then
                frmTinMSG.tbl.Text = buildInfo
            Else
                frmTinMSG.tbl.Text = c0452
            End If

            'failed

            errorString = c0446
            boolBreakCode = LogFile.ET_WriteLogEntry(errorString, title, True)

            errorString = c0451
            boolBreakCode = LogFile.ET_WriteLogEntry(errorString, "", False)

        End If

        ' The result form opens at the wizard's top-left corner and is modal. It is disposed
        ' before the wizard itself closes.
        frmTinMSG.StartPosition = FormStartPosition.Manual
        frmTinMSG.Left = Me.Left
        frmTinMSG.Top = Me.Top
        frmTinMSG.ShowDialog()
        frmTinMSG.Dispose()

        Me.Close()

        ' The COM references are released after Close, because this handler still holds them.
        SpatialFunctions.ETReleaseObject(pMxDoc)
        SpatialFunctions.ETReleaseObject(pMap)

    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged

        ' The height-field controls and output controls stay hidden until a layer has been chosen.
        Me.labS1.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True
        Me.labZ.Visible = True
        Me.cmbZ.Visible = True


        ' The height list is rebuilt for the new layer, which clears any earlier selection.
        ' Validation then runs so Finish turns off until a field is picked again.
        Call pxm_PopulateZComboBox(Me.cmbLay.Text)

        Call pxm_ValidateFormInput()

    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click

        ' An output location can only be chosen after a layer has been selected.
        If Me.cmbLay.SelectedIndex < 0 Then
            Dim result As MsgBoxResult
            result = MsgBox(c0261, MsgBoxStyle.OkOnly, "Build TIN")
            Exit Sub
        End If

        Dim value As Boolean = ETHelperFunctions.ChooseFeatureClassLocation(c9099, m_CurrentResultFC, Me)

        If value = True Then

            Me.txtResult.Text = m_CurrentResultFC.fullName

        Else
            ' If the chooser is cancelled, the path is cleared so Finish stays disabled.
            Me.txtResult.Text = String.Empty
        End If

        Call pxm_ValidateFormInput()
    End Sub

    ''' <summary>
    ''' Finish is enabled only when a layer, a non-empty output path and a height field are all set.
    ''' The checks run in that order, and the first one that fails exits.
    ''' </summary>
    Private Sub pxm_ValidateFormInput()

        If Me.cmbLay.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If Me.txtResult.Text = String.Empty Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If Me.cmbZ.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Me.MainWizard.CurrentPage.FinishEnabled = True

    End Sub

    Private Sub pxm_PopulateZComboBox(ByVal FlName As String)

        Dim i As Integer

        Try
            Dim pFeatFields As ESRI.ArcGIS.Geodatabase.IFields = Nothing
            Dim pFeatField As ESRI.ArcGIS.Geodatabase.IField = Nothing

            Dim pFeatLayer As ESRI.ArcGIS.Carto.IFeatureLayer
            pFeatLayer = LayerFinder.ET_getLayer((FlName))

            Dim pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
            pFeatClass = pFeatLayer.FeatureClass

            pFeatFields = pFeatClass.Fields


            cmbZ.Items.Clear()


            For i = 0 To pFeatFields.FieldCount - 1
                pFeatField = pFeatFields.Field(i)
                ' In the esriFieldType enum, SmallInteger, Integer, Single and Double come before
                ' String, so only numeric fields are listed.
                If pFeatField.Type < ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString Then
                    Me.cmbZ.Items.Add(CType(pFeatField.Name, String))
                End If
            Next

            ' These releases run only on the success path. Any exception skips them and goes to
            ' the Catch.
            SpatialFunctions.ETReleaseObject(pFeatLayer)
            SpatialFunctions.ETReleaseObject(pFeatClass)
            SpatialFunctions.ETReleaseObject(pFeatFields)
            SpatialFunctions.ETReleaseObject(pFeatField)

        Catch
            ' If the layer or its fields cannot be read, the list is left empty, so validation
            ' keeps Finish disabled.
            cmbZ.Items.Clear()

        End Try
    End Sub

    Private Sub cmbZ_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbZ.SelectedIndexChanged
        ' Every change of height field re-checks whether Finish can be enabled.
        Call pxm_ValidateFormInput()
    End Sub

End Class
