' Runs a spike-cleaning operation on a chosen elevation feature layer through a wizard form. The
' constructor fills the layer list, and each input change calls TestCancel, which enables Finish
' only when a layer, an output location, a nodata text and a numeric tolerance are all present.
' The output location is held in OutFC, which the output button fills and Finish reads. Finish
' passes the inputs to the shared engine's CleanSpikes, adds any returned feature class to the
' focus map, logs the outcome and shows it in a result form.
Imports App

Public Class frmCleanSpikes
    ''' <summary>
    ''' Output feature class details, filled by ChooseFeatureClassLocation and read in Finish for
    ''' the output name and the replace and delete step.
    ''' </summary>
    Private OutFC As ETHelperFunctions.FCdetails

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        Application.DoEvents()
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Dim index As Integer
        Dim lCollection As New Collection

        'Fill the combobox with the elevation layers
        lCollection = LayerFinder.ET_GetZFeatureLayers(StringTable.GetPhrase(41308), False)
        ' A Nothing collection and an empty one get the same message and close, so the engine
        ' below is not created when no layers exist.
        If lCollection Is Nothing Then
            'No Layers Exist
            Dim Message As MsgBoxResult = MsgBox(StringTable.GetPhrase(82996), , StringTable.GetPhrase(83055))
            Me.Close()
            Exit Sub
        ElseIf lCollection.Count = 0 Then
            Dim Message As MsgBoxResult = MsgBox(StringTable.GetPhrase(82996), , StringTable.GetPhrase(83055))
            Me.Close()
            Exit Sub
        End If
        ' Collection items are 1-based, so the loop runs from 1 to Count.
        For index = 1 To lCollection.Count
            Me.cmbLay.Items.Add(lCollection.Item(index))
        Next

        ' The engine is created only once and kept in WindowInterop, so Finish can call
        ' CleanSpikes on it.
        If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_Core

        WizardPage.HelpText = StringTable.GetPhrase(16055)
    End Sub

    Private Sub frmCleanSpikes_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        Select Case KeyCode
            Case System.Windows.Forms.Keys.F1
                ' F1 and the wizard Help button open the same help topic.
                HelpInvoker.ET_ShowHelp(CInt(Me.Handle.ToInt32), StringTable.GetPhrase(127695))
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles Wizard.HelpClick
        HelpInvoker.ET_ShowHelp(CInt(Me.Handle.ToInt32), StringTable.GetPhrase(127695))
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard.CancelClick
        ' Only a Yes answer closes the form; No leaves the wizard open with its inputs kept.
        Dim Message As MsgBoxResult = MsgBox(StringTable.GetPhrase(50884), MsgBoxStyle.YesNo + MsgBoxStyle.Question, StringTable.GetPhrase(50969))
        Select Case Message
            Case MsgBoxResult.Yes
                Me.Close()
                Exit Sub
        End Select
    End Sub
    Private Sub Wizard1_OnMoveNext(ByVal sender As NorlaTro.WizardPage) Handles Wizard.OnMoveNext
    End Sub
    Private Sub Wizard1_FinishClick() Handles Wizard.FinishClick
        Dim pLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pOutFc As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim tol As Object
        Dim nodata As Double
        Dim Units As Boolean
        'get document from application - set focusmap
        Dim pApp As ESRI.ArcGIS.Framework.IApplication = ETHelperFunctions.m_App
        Dim pMxDocument As ESRI.ArcGIS.ArcMapUI.IMxDocument = pApp.Document
        Dim pMap As ESRI.ArcGIS.Carto.IMap = pMxDocument.FocusMap

        Dim Msg As String  'What to write to the log file

        'Get the form caption for the log file
        Msg = Me.Text
        Dim sLayerName As String = Me.cmbLay.Text

        'Deal with the nodata value
        If IsNumeric(Me._txtNodata2.Text) Then
            nodata = CDbl(Me._txtNodata2.Text)
        Else
            nodata = -1.0E+09   'was -1.0E+38 for filters.  Use -1.0E+9 for cellstatistics
        End If

        ' Finish is only enabled when this text is numeric, so the conversion gets a number here.
        tol = CDbl(Me._txtTol2.Text)
        Units = Me._opPercent.Checked

        Dim sOutName As String = OutFC.fullName
        'Delete the existing output if it is to be replaced
        If OutFC.classReplace Then
            If ETHelperFunctions.ET_DeleteFC(OutFC.locationPath, OutFC.baseName, OutFC.locationCategory) = False Then
                Me.Wizard.labDescription.Text = "Unable to delete " & OutFC.fullName & ".  Operation not performed."
                Me.Wizard.labDescription.ForeColor = Color.Red
                Me.txtResult.Text = ""

                Exit Sub
            End If
        End If

        Dim Result As String = String.Empty

        ' A start entry is logged before the run, and a matching success or failure entry is
        ' logged after it.
        Call LogFile.ET_WriteLogEntry(StringTable.GetPhrase(29319), Msg, True)    'Inform the logger

        pLayer = LayerFinder.ET_getLayer(sLayerName)
        pFC = pLayer.FeatureClass

        'Call our COM component
        pOutFc = WindowInterop.CoreEngine.CleanSpikes(pFC, sOutName, tol, Units, nodata, Result)

        Dim fResult As ResultForm = New ResultForm()
        fResult.Text = Msg
        ' A returned Nothing counts as failure: Result is shown if the engine filled it, otherwise
        ' a generic phrase.
        If Not pOutFc Is Nothing Then
            Call LayerFinder.ET_AddLayerToMap(pOutFc, pMap)
            fResult.labDescription.Text = StringTable.GetPhrase(83838)
            Call LogFile.ET_WriteLogEntry(StringTable.GetPhrase(83907), Msg, True)               'Inform the logger
            Call LogFile.ET_WriteLogEntry(StringTable.GetPhrase(83943), "", False)              'Inform the logger
        Else
            If Result = String.Empty Then
                fResult.labDescription.Text = StringTable.GetPhrase(85285)
            Else
                fResult.labDescription.Text = Result
            End If
            Call LogFile.ET_WriteLogEntry(StringTable.GetPhrase(84143), Msg, True)               'Inform the logger
            Call LogFile.ET_WriteLogEntry(StringTable.GetPhrase(83943), "", False)              'Inform the logger
        End If

        ' The result form opens at the wizard's own top-left corner.
        fResult.StartPosition = FormStartPosition.Manual
        fResult.Left = Me.Left
        fResult.Top = Me.Top
        Dim iReturn As DialogResult
        iReturn = fResult.ShowDialog()

        ' The wizard closes only after the modal result form is dismissed, then the document and
        ' map references are released.
        Me.Close()

        Call SpatialFunctions.ETReleaseObject(pMxDocument)
        Call SpatialFunctions.ETReleaseObject(pMap)
        Exit Sub
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        ' The remaining inputs stay hidden until a layer is chosen.
        Me._fraSlope2.Visible = True
        Me.cmdResultShape.Visible = True
        Me.txtResult.Visible = True
        Me.labS2.Visible = True
        Me._txtNodata2.Visible = True
        Me.labS3.Visible = True
        Call TestCancel()
    End Sub

    Private Sub cmdResultShape_Click(sender As System.Object, e As System.EventArgs) Handles cmdResultShape.Click
        ' A layer must be chosen before an output location can be picked.
        If Me.cmbLay.SelectedIndex < 0 Then
            Dim Message As MsgBoxResult = MsgBox(StringTable.GetPhrase(85507), , StringTable.GetPhrase(214))
            Exit Sub
        End If
        ' A cancelled choice clears the output text, which keeps Finish disabled.
        If ETHelperFunctions.ChooseFeatureClassLocation(StringTable.GetPhrase(76822), OutFC, Me) = True Then
            Me.txtResult.Text = OutFC.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If
        Call TestCancel()
    End Sub

    Private Sub txtTol_TextChanged(sender As System.Object, e As System.EventArgs) Handles _txtNodata2.TextChanged, _txtTol2.TextChanged
        Call TestCancel()
    End Sub

    Private Sub txtNodata_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles _txtNodata2.KeyPress, _txtTol2.KeyPress
        ' Keys rejected by the numeric filter are marked handled, so they never reach either text
        ' box.
        e.Handled = SpatialFunctions.FilterNumericKey(CType(sender, System.Windows.Forms.TextBox), e.KeyChar, False)
    End Sub

    ''' <summary>
    ''' Finish is enabled only when every check passes. For example, a chosen layer with output set,
    ''' nodata "0" and tolerance "abc" fails the last check and leaves Finish disabled.
    ''' </summary>
    Private Sub TestCancel()
        If Me.cmbLay.SelectedIndex < 0 Then
            Wizard.CurrentPage.FinishEnabled = False
        ElseIf Me.txtResult.Text = String.Empty Then
            Wizard.CurrentPage.FinishEnabled = False
        ElseIf Me._txtNodata2.Text = String.Empty Then
            Wizard.CurrentPage.FinishEnabled = False
        ElseIf Not IsNumeric(Me._txtTol2.Text) Then
            Wizard.CurrentPage.FinishEnabled = False
        Else
            Wizard.CurrentPage.FinishEnabled = True
        End If
    End Sub
End Class
