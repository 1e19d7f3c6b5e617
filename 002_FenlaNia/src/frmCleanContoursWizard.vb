' A wizard form in which the user picks a feature layer, an output feature class location, a
' numeric field and a tolerance, then passes these to the core engine's CleanContours call and
' adds the returned class to the focused map. The constructor fills the layer list and closes the
' form when no feature layers are found. Choosing a layer fills the field list and units label,
' and choosing an output fills m_Fc, which the finish handler later uses to delete an existing
' class and name the new one. FinishEnabled gates Next on the layer page, while
' FinishEnabledPageQuery gates Finish on the tolerance page.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports App


Public Class frmCleanContoursWizard
    Inherits System.Windows.Forms.Form

    Private Sub frmCleanContoursWizard_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As System.Windows.Forms.Keys = eventArgs.KeyCode
        Select Case KeyCode
            Case System.Windows.Forms.Keys.F1
                ' F1 opens the same help topic as the wizard's Help button.
                Call HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, cCleanContours)
        End Select
    End Sub


    ' Helper variables
    Private m_Fc As ETHelperFunctions.FCdetails 'details of the output feature class


    Public Sub New()
        ' Pending window messages are processed before the controls are built.
        System.Windows.Forms.Application.DoEvents()

        Call Me.InitializeComponent()

        Dim myList As New Collection
        myList = LayerFinder.ET_GetFeatureLayers(ET_Language.ReadINIString(ETDefaultLang), False)


        ' A missing collection and an empty one are handled alike: the same message is shown and
        ' the form is closed, leaving the layer list empty.
        If myList Is Nothing Then
            Dim eResult As MsgBoxResult
            eResult = MsgBox(ET_Language.ReadINIString(CInt(47)), MsgBoxStyle.OkOnly, ET_Language.ReadINIString(CInt(234)))
            Me.Close()
            Exit Sub
        Else
            If myList.Count = 0 Then
                Dim eResult As MsgBoxResult
                eResult = MsgBox(ET_Language.ReadINIString(CInt(47)), MsgBoxStyle.OkOnly, ET_Language.ReadINIString(CInt(234)))
                Me.Close()
                Exit Sub
            End If
        End If

        Dim i As Integer

        ' A VB Collection is 1-based, so the loop runs from 1 to Count.
        For i = 1 To myList.Count
            cmbLay.Items.Add(myList.Item(i))
        Next i


        ' The core engine is held in WindowInterop and created only when none exists yet, so later
        ' wizards reuse the same instance.
        If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_Core

        ' Both pages share one hint, which FinishEnabledPageQuery copies back into the description
        ' label once the inputs are valid.
        LayerPage.HelpText = "Use Next or F1 for Help"
        TolerancePage.HelpText = LayerPage.HelpText

    End Sub

    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        Call HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, cCleanContours)
    End Sub

    Private Sub eWizOutF2btL_CancelClick() Handles MainWizard.CancelClick
        Dim iResult As MsgBoxResult = MsgBox(ET_Language.ReadINIString(CInt(125)), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ET_Language.ReadINIString(CInt(232))) 'ask for closing wizard
        If iResult = MsgBoxResult.Yes Then
            Me.Close() 'close wizard
        End If
    End Sub


    Private Sub eWizOutF2btL_OnMoveNext(ByVal Page As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext

        ' When the event passes the tolerance page, the Finish state is recomputed from the
        ' current tolerance and field entries.
        If Page Is TolerancePage Then
            'Check if all needed parameters given
            Call FinishEnabledPageQuery()
        End If

    End Sub


    Private Sub eWizOutF2btL_FinishClick() Handles MainWizard.FinishClick

        Dim pApp As IApplication
        Dim pMxdoc As IMxDocument
        Dim pMap As IMap

        pApp = ETHelperFunctions.m_App
        pMxdoc = pApp.Document
        pMap = pMxdoc.FocusMap


        'check if FC exists
        If m_Fc.classReplace = True Then
            'only delete Feature dataset if fc are stored in Geodatabase table
            If Not (ETHelperFunctions.ET_DeleteFC(m_Fc.locationPath, m_Fc.baseName, m_Fc.locationCategory)) Then
                ' If an existing output class cannot be deleted, the error is shown in red, the
                ' output path is cleared and the run stops before any processing.
                MainWizard.labDescription.Text = ET_Language.ReadINIString(CInt(294)) & m_Fc.fullName _
                                               & ET_Language.ReadINIString(CInt(405))
                MainWizard.labDescription.ForeColor = System.Drawing.Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If

        Dim myDist As Double
        Dim mySnap As String
        Dim myResult As String

        myDist = System.Convert.ToDouble(ToleranceTextBox.Text)
        mySnap = FieldList.Items(FieldList.SelectedIndex).ToString
        ' myResult starts empty; the failure branch below tells an empty value apart from a
        ' message text placed in it.
        myResult = String.Empty

        Call LogFile.ET_WriteLogEntry(ET_Language.GetTranslation(CInt(56)), Me.Text, True)

        'Call the function in the core tools assembly
        Dim pFeatLayer As IFeatureLayer = LayerFinder.ET_getLayer(cmbLay.Text)
        Dim pFeatClass As IFeatureClass = pFeatLayer.FeatureClass

        ' A returned class means success and is added to the map; Nothing sends control to the
        ' failure branch.
        Dim pReturnFC As IFeatureClass = WindowInterop.CoreEngine.CleanContours(pFeatClass, m_Fc.fullName, mySnap, myDist, myResult)

        Dim frm As ResultForm
        frm = New ResultForm
        frm.Text = Me.Text
        If Not pReturnFC Is Nothing Then

            'everything worked fine
            Call LayerFinder.ET_AddLayerToMap(pReturnFC, pMap)
            frm.labStat.Text = ET_Language.ReadINIString(CInt(79))

            'get statistic output from function and prepare it to show on resultsform
            Call LogFile.ET_WriteLogEntry(ET_Language.ReadINIString(80), Me.Text, True)

            Call LogFile.ET_WriteLogEntry(String.Empty, "", False)

        Else
            ' Without a returned class, an empty myResult falls back to the generic message 250,
            ' otherwise the engine's own text is shown.
            If myResult = String.Empty Then
                frm.labStat.Text = ET_Language.ReadINIString(250)
            Else
                'found lakes with missing point data >> no contour with zero diameter is created
                frm.labStat.Text = myResult
            End If

            'get statistic output from function and prepare it to show on resultsform
            Call LogFile.ET_WriteLogEntry(ET_Language.ReadINIString(80), Me.Text, True)

            Call LogFile.ET_WriteLogEntry(String.Empty, "", False)

        End If

        'Show result form
        frm.StartPosition = FormStartPosition.Manual
        ' The result form opens at the wizard's top-left corner.
        frm.Left = Me.Left
        frm.Top = Me.Top
        ' ShowDialog blocks until the result form is closed, and only then does the wizard close
        ' itself.
        Dim dResult As DialogResult = frm.ShowDialog

        'close this wizard
        Me.Close()

        ' Document and map references are released only after the layer was added and both dialogs
        ' were closed.
        SpatialFunctions.ETReleaseObject(pMxdoc)
        SpatialFunctions.ETReleaseObject(pMap)

    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        With cmbLay
            ' The layer is found by its display text, and the units label shows the coordinate
            ' units of its spatial reference.
            Dim featLayer As IFeatureLayer = LayerFinder.ET_getLayer(.Text)
            Dim pGeoDs As IGeoDataset = featLayer.FeatureClass
            Dim pSpatialRf As ISpatialReference = pGeoDs.SpatialReference
            UnitsLabel.Text = SpatialFunctions.ET_GetCoordUnits(pSpatialRf)

            ' The output controls become visible only once a layer has been chosen.
            cmdResultShape.Visible = True
            txtResult.Visible = True
            labS1.Visible = True

            ' Refilling the field list clears any earlier field choice, because the items are
            ' replaced for the new layer.
            Me.UpdateLookUpTable(cmbLay.Text)

            Call Me.FinishEnabled()
        End With

    End Sub


    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        ' An output location cannot be chosen before a layer is selected.
        If Me.cmbLay.SelectedIndex < 0 Then
            Dim iResult As MsgBoxResult = MsgBox(ET_Language.ReadINIString(CInt(250)), MsgBoxStyle.OkOnly, ET_Language.ReadINIString(CInt(7)))
            Exit Sub
        End If

        ' On success m_Fc receives the chosen location; on cancel the path box is cleared, which
        ' keeps Next disabled.
        If ETHelperFunctions.ChooseFeatureClassLocation(ET_Language.ReadINIString(cSaveShapeCaption), m_Fc, Me) = True Then
            txtResult.Text = m_Fc.fullName
        Else
            txtResult.Text = String.Empty
        End If
        ' change LayerPage to allow moving next
        Call FinishEnabled()

    End Sub

    ''' <summary>
    ''' Next on the current page is enabled only when a layer is selected and the output path text
    ''' is not empty; because it acts on CurrentPage, it relies on being called while the layer page
    ''' is shown.
    ''' </summary>
    Private Sub FinishEnabled()

        'Set Next button enabled if a layer and an output are given
        If Me.cmbLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        Else
            If Me.txtResult.Text = String.Empty Then
                MainWizard.CurrentPage.NextEnabled = False
                Exit Sub
            Else
                MainWizard.CurrentPage.NextEnabled = True
            End If
        End If

    End Sub


    Private Sub txtpInt_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ToleranceTextBox.KeyPress
        Dim txtBox As System.Windows.Forms.TextBox = CType(eventSender, System.Windows.Forms.TextBox)
        ' A True result from FilterNumericKey marks the key as handled, so the character is not
        ' entered.
        eventArgs.Handled = SpatialFunctions.FilterNumericKey(txtBox, eventArgs.KeyChar, False) 'get input and only grant numbers
    End Sub


    Private Sub vScale_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ToleranceTextBox.TextChanged
        FinishEnabledPageQuery()
    End Sub

    Private Sub lstFields_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FieldList.SelectedIndexChanged
        FinishEnabledPageQuery()


    End Sub

    ''' <summary>
    ''' Finish is enabled only when the tolerance parses as a nonzero Double and a field is chosen;
    ''' for example "0" or "0.0" keep it disabled, while "2.5" with a field selected enables it.
    ''' </summary>
    Private Sub FinishEnabledPageQuery()
        If ToleranceTextBox.Text = String.Empty Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        Else
            Dim dTol As Double
            If Not Double.TryParse(ToleranceTextBox.Text, dTol) OrElse dTol = 0 Then
                MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If

        If FieldList.Text = String.Empty Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        ' On success the description label gets the page hint and normal colour back, replacing
        ' any red error left by the finish handler.
        MainWizard.labDescription.Text = MainWizard.CurrentPage.HelpText
        MainWizard.labDescription.ForeColor = System.Drawing.SystemColors.ControlText
        MainWizard.CurrentPage.FinishEnabled = True
        Exit Sub

    End Sub
    Private Sub UpdateLookUpTable(ByVal strInputLayer As String)
        'Fill the field list with fields of the table

        Dim pFeatLayerLooup As IFeatureLayer
        Dim pFieldsLookUp As IFields
        Dim pFieldLookUp As IField = Nothing
        pFeatLayerLooup = LayerFinder.ET_getLayer(strInputLayer)
        pFieldsLookUp = pFeatLayerLooup.FeatureClass.Fields

        Dim i As Integer
        Dim iNumber As Integer

        FieldList.Items.Clear() 'update ComboBox

        For i = 0 To pFieldsLookUp.FieldCount - 1 ' iterate through layer's fields
            pFieldLookUp = pFieldsLookUp.Field(i)
            ' Only field types ordered before esriFieldTypeString are listed, which are the
            ' numeric types small integer, integer, single and double.
            If pFieldLookUp.Type < esriFieldType.esriFieldTypeString Then iNumber = FieldList.Items.Add(pFieldLookUp.Name)
        Next


    End Sub


End Class
