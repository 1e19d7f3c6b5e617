' Runs a wizard that takes a line layer, a linear value, an angle value and a no-data value, then
' passes them to the core engine's PolylineZCharacteristics and shows the outcome in a ResultForm.
' The constructor fills the layer list, and every input handler routes through checkFinishbutton,
' which decides whether Finish is enabled. The wizFC field is the shared state:
' cmdResultShape_Click fills it through ChooseFeatureClassLocation, and Wizard1_FinishClick reads
' it for the output name and for any replacement of an existing feature class.
Imports App

Public Class frmZCharsWizard

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filled by ChooseFeatureClassLocation and read in Wizard1_FinishClick for fullName,
    ''' classReplace, locationPath, baseName and locationCategory.
    ''' </summary>
    Private wizFC As ETHelperFunctions.FCdetails

    Public Sub New()
        MyBase.New()

        Application.DoEvents()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Dim pres As MsgBoxResult
        Dim pLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pList As New Collection
        Dim i As Integer

        ' A Nothing list and an empty list get the same message, and both close the form before
        ' the combo box is filled.
        pList = LayerFinder.ET_GetZFeatureLayers(gETBreakLineLayerType_CNA, False)

        If pList Is Nothing Then
            pres = MsgBox("No Line Layers are eligible to Perform this Function. Try another function.", MsgBoxStyle.OkOnly, "Z-Characteristics of a Line Layer")
            Me.Close()
            Exit Sub
        End If

        If pList.Count = 0 Then
            MsgBox("No Line Layers are eligible to Perform this Function. Try another function.", MsgBoxStyle.OkOnly, "Z-Characteristics of a Line Layer")
            Me.Close()
            Exit Sub
        End If

        ' A VB Collection is 1-based, so the loop runs from 1 to Count inclusive.
        For i = 1 To pList.Count
            Me.cmbLay.Items.Add(pList.Item(i))
        Next i

        ' The engine is created only when none exists yet, and it is shared through WindowInterop
        ' so Wizard1_FinishClick can call it later.
        If WindowInterop.CoreEngine Is Nothing Then
            WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass
        End If

        '   Load the help text
        Me.MainPage.HelpText = "This tool creates two line layers containing the maximum and minimum z-values for separate sets of two points that make up every line of the Input Line Layer."

    End Sub

    Private Sub frmClassifySurfaceArea_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode

        If KeyCode = System.Windows.Forms.Keys.F1 Then

            ' The F1 key and the wizard's help button open the same help topic.
            Call HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, "ETHelp.HLP<{C9A12C99-8156-4D6D-B253-1F26B4FF45EE}>")
        End If

    End Sub

    Private Sub Wizard1_HelpClick() Handles MainWizard.HelpClick

        Call HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, "ETHelp.HLP<{C9A12C99-8156-4D6D-B253-1F26B4FF45EE}>")

    End Sub
    Private Sub Wizard1_CancelClick() Handles MainWizard.CancelClick

        Dim cancelChoice As MsgBoxResult
        ' Only Yes closes the wizard; No leaves every entered value in place.
        cancelChoice = MsgBox("Are you sure you want to cancel?", CType(MsgBoxStyle.YesNo + MsgBoxStyle.Question, MsgBoxStyle), "Cancel")

        If cancelChoice = MsgBoxResult.Yes Then
            Me.Close()
        End If

    End Sub
    Private Sub Wizard1_OnMoveNext(ByVal newWizardPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext


    End Sub


    Private Sub Wizard1_FinishClick() Handles MainWizard.FinishClick
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        Dim addc As Boolean
        Dim pApp As ESRI.ArcGIS.Framework.IApplication
        Dim pFeatClass, pfcout As ESRI.ArcGIS.Geodatabase.IFeatureClass 'input fc
        Dim pMxApp As ESRI.ArcGIS.Framework.IApplication
        Dim r0, r2 As Long
        Dim minlin As Double
        Dim polcfromfraction, polcFinal As Boolean
        Dim pFLay As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim replaceflag, jmp As Boolean

        pMxApp = CType(ETHelperFunctions.m_App, ESRI.ArcGIS.Framework.IApplication)

        pMxDoc = CType(pMxApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
        pMap = pMxDoc.FocusMap


        Dim wizzoro, fnLayerNameOrig, fnLayerName As String

        wizzoro = Me.Text

        fnLayerName = cmbLay.Text
        ' CLng rounds to the nearest whole number, with halves going to the even neighbour, so
        ' "3.5" becomes 4 and "2.5" becomes 2; checkFinishbutton has already kept these texts
        ' numeric and within Long range.
        r0 = CLng(LinearValueBox.Text)
        r2 = CLng(AngleValueBox.Text)


        ' checkFinishbutton never tests NoDataBox, so blank or non-numeric text reaches this point
        ' and falls back to -1000000000.
        If IsNumeric(NoDataBox.Text) Then
            minlin = CDbl(NoDataBox.Text)
        Else
            minlin = -1000000000
        End If

        ' This flag also decides below whether a successful result is added to the map.
        polcfromfraction = NewShapeOption.Checked

        Dim zcharpars_fc As String
        zcharpars_fc = wizFC.fullName

        With wizFC
            ' An existing output is deleted before the run; if the delete fails, the method stops
            ' before anything is logged or computed.
            If .classReplace Then
                replaceflag = ETHelperFunctions.ET_DeleteFC(.locationPath, .baseName, .locationCategory)
                If Not replaceflag Then

                    MainWizard.labDescription.Text = "The Z-Min/Max Layer '" & wizFC.fullName & "' has been deleted! Please create all Z-Characteristics first before attempting to classify! "
                    MainWizard.labDescription.ForeColor = Drawing.Color.Red
                    txtResult.Text = ""
                    Exit Sub
                End If
            End If

        End With

        Dim CMD As String = String.Empty

        fnLayerNameOrig = ""


        ' The start entry is logged before the engine runs, so the log records attempts that
        ' produce no layer.
        jmp = LogFile.ET_WriteLogEntry("Z-Characteristics of a Line Layer", wizzoro, True)

        Dim GLayer As ESRI.ArcGIS.Carto.IGeoFeatureLayer

        ' The layer is looked up by the combo box's display text, not by its index.
        pFLay = LayerFinder.ET_getLayer(fnLayerName)
        pFeatClass = pFLay.FeatureClass
        Dim violLayer As ResultForm

        ' CMD is passed so the engine can return a message; Nothing as the result means no layer
        ' was produced.
        pfcout = CType(WindowInterop.CoreEngine.PolylineZCharacteristics(pFeatClass, polcfromfraction, zcharpars_fc, r0, r2, minlin, CMD), ESRI.ArcGIS.Geodatabase.IFeatureClass)

        violLayer = New ResultForm
        violLayer.Text = wizzoro

        If Not pfcout Is Nothing Then
            ' A result is added to the map only when the new-shape option is checked.
            If polcfromfraction Then LayerFinder.ET_AddLayerToMap(pfcout, pMap)
            violLayer.txtViolMessage.Text = "No. of Z-Char Layers: 1"
            jmp = LogFile.ET_WriteLogEntry("Resulting ZMin-Max Layers added to Layout: ", wizzoro, True)
            jmp = LogFile.ET_WriteLogEntry("", "", False)
        Else
            ' An empty CMD means the engine gave no reason, so a generic message is shown instead.
            If CMD = "" Then
                violLayer.txtViolMessage.Text = "No layer were created! Making sure that appropriate parameters are entered!"
            Else
                violLayer.txtViolMessage.Text = CMD
            End If
            LogFile.ET_WriteLogEntry("Reason for no layer Created", wizzoro, True)
            jmp = LogFile.ET_WriteLogEntry("", "", False)
        End If

        ' The result form opens modally at the wizard's top-left corner, so the wizard closes and
        ' releases its COM references only after the user dismisses it.
        violLayer.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        violLayer.Left = Me.Left
        violLayer.Top = Me.Top
        violLayer.ShowDialog()
        Me.Close()
        SpatialFunctions.ETReleaseObject(pMxDoc)
        SpatialFunctions.ETReleaseObject(pMap)

    End Sub

    ''' <summary>
    ''' Choosing a layer reveals the parameter controls, while the output path controls appear only
    ''' when the new-shape option is checked.
    ''' </summary>
    Private Sub cmbLay_selectedindexchanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        With Me
            .labS1.Visible = True
            .lblLin.Visible = True
            .LinearValueBox.Visible = True
            .lblAng.Visible = True
            .AngleValueBox.Visible = True
            .labS2.Visible = True
            .NoDataBox.Visible = True
            .labS3.Visible = True
            .SameShapeOption.Visible = True
            .NewShapeOption.Visible = True

            If NewShapeOption.Checked Then
                .txtResult.Visible = True
                .cmdResultShape.Visible = True
            End If
        End With

        Call checkFinishbutton()

    End Sub


    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click

        ' An output location cannot be chosen until a line layer is selected.
        If cmbLay.SelectedIndex < 0 Then
            Dim message As MsgBoxResult
            message = MsgBox("No lines layer was selected! ", MsgBoxStyle.OkOnly, "Error!")
            Exit Sub
        End If

        ' A cancelled or failed choice clears txtResult, which keeps Finish disabled while the
        ' new-shape option is checked.
        If ETHelperFunctions.ChooseFeatureClassLocation("Select a Z-Value Characteristics Layer to Create", wizFC, Me) Then
            txtResult.Text = wizFC.fullName
        Else
            txtResult.Text = String.Empty
        End If

        Call checkFinishbutton()

    End Sub
    ''' <summary>
    ''' Setting Handled to True suppresses the keystroke, so these two boxes accept only characters
    ''' that ET_CheckInteger allows.
    ''' </summary>
    Private Sub txtThresh_keypress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles LinearValueBox.KeyPress, AngleValueBox.KeyPress
        Dim Keyascii As Char
        Dim txtBox As System.Windows.Forms.TextBox = CType(eventSender, System.Windows.Forms.TextBox)

        Keyascii = eventArgs.KeyChar
        eventArgs.Handled = SpatialFunctions.ET_CheckInteger(txtBox, Keyascii)

    End Sub

    ''' <summary>
    ''' NoDataBox triggers a recheck as well, even though checkFinishbutton does not validate it.
    ''' </summary>
    Private Sub txtThresh_textchanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LinearValueBox.TextChanged, AngleValueBox.TextChanged, NoDataBox.TextChanged
        Call checkFinishbutton()
    End Sub
    Private Sub NoDataBox_keypress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NoDataBox.KeyPress
        Dim Keyascii As Char
        Dim txtBox As System.Windows.Forms.TextBox = CType(eventSender, System.Windows.Forms.TextBox)

        Keyascii = eventArgs.KeyChar
        ' The no-data box uses FilterNumericKey instead of the integer check, because it holds a
        ' Double rather than a Long.
        eventArgs.Handled = SpatialFunctions.FilterNumericKey(txtBox, Keyascii, False)
    End Sub

    ''' <summary>
    ''' Both option buttons share this handler, so switching either way shows or hides the output
    ''' path controls and rechecks Finish.
    ''' </summary>
    Private Sub NewShapeOption_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NewShapeOption.Click, SameShapeOption.Click
        If NewShapeOption.Checked Then
            Me.txtResult.Visible = True
            Me.cmdResultShape.Visible = True
        Else
            Me.txtResult.Visible = False
            Me.cmdResultShape.Visible = False
        End If

        Call checkFinishbutton()

    End Sub


    ''' <summary>
    ''' The checks run in order and the first failure disables Finish; for example, a selected layer
    ''' with linear "5", angle "10" and the same-shape option enables it, linear "-1" disables it,
    ''' and the new-shape option also requires a non-empty txtResult.
    ''' </summary>
    Private Sub checkFinishbutton()
        If cmbLay.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
        ElseIf Not IsNumeric(LinearValueBox.Text) Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
        ElseIf CDbl(LinearValueBox.Text) < 0 OrElse CDbl(LinearValueBox.Text) >= Long.MaxValue Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
        ElseIf Not IsNumeric(AngleValueBox.Text) Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
        ElseIf CDbl(AngleValueBox.Text) < 0 OrElse CDbl(AngleValueBox.Text) >= Long.MaxValue Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
        ElseIf NewShapeOption.Checked Then
            If (txtResult.Text = "") Then
                Me.MainWizard.CurrentPage.FinishEnabled = False
            Else
                Me.MainWizard.CurrentPage.FinishEnabled = True
            End If
        Else
            Me.MainWizard.CurrentPage.FinishEnabled = True
        End If

    End Sub

End Class
