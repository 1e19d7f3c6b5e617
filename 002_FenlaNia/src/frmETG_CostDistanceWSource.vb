' A wizard form that runs one of three raster operations on a chosen feature layer: cost distance,
' cost allocation or weighted Voronoi. The tag passed to the constructor and kept in msGPfun picks
' the labels and help topic. It also decides which fields are offered, what Finish requires and
' which core engine method is called. Picking a layer fills the field lists and a default cell
' size, and the output name comes from the save dialog or the format list. checkFirstPage gates
' Next and checkWizard gates Finish, after which onFinish runs the engine, adds the raster to the
' map, shows a result dialog and closes the wizard.
Option Strict Off
Option Explicit On
Imports App
Public Class frmETG_CostDistanceWSource

    Dim myFC As ETHelperFunctions.FCdetails
    ''' <summary>
    ''' Operation tag chosen at construction; every later handler branches on it, and a tag matching
    ''' none of the three cases leaves labels, help and engine call untouched.
    ''' </summary>
    Dim msGPfun As String

    Public Sub New(ByVal sFun As String)

        Application.DoEvents()
        ' Dit aanroep is nodig voor window form-ontwerper
        InitializeComponent()

        'store argument
        msGPfun = sFun
        Dim j As Integer
        Dim pFl As New Collection
        Dim bShowMsg As Boolean
        'get projected feature layers

        pFl = LayerFinder.ET_GetProjectedFL(ET_MsgSourcePoints, bShowMsg)
        ' A notice is shown when a layer failed the coordinate system test, but loading carries on.
        If bShowMsg = True Then

            Dim myDummy As MsgBoxResult = MsgBox(ET_MsgNoLayerProj, MsgBoxStyle.OkOnly)

        End If
        ' Both a missing collection and an empty one end with the same error message; Exit Sub
        ' stops the form from being filled any further.
        If pFl Is Nothing Then

            Dim myDummy As MsgBoxResult = MsgBox(ET_MsgNoLay, MsgBoxStyle.OkOnly, ET_MsgError)
            Me.Close()

            Exit Sub

        End If
        If pFl.Count = 0 Then

            Dim myDummy As MsgBoxResult = MsgBox(ET_MsgNoLay, MsgBoxStyle.OkOnly, ET_MsgError)
            Me.Close()

            Exit Sub

        End If

        For j = 1 To pFl.Count
            'collection is one based
            cmbLay.Items.Add(pFl(j))
        Next j

        'init combobox formats
        cmbFormat.Items.Clear()
        ' These format names are the values later passed to ETG_ChangeRasterFormat when the output
        ' name is rewritten for a format.
        cmbFormat.Items.Add(ET_ERDASIMAGINGFORMAT)
        cmbFormat.Items.Add(ET_GridFormat)
        cmbFormat.Items.Add(ET_TIFFFormat)

        ' The engine is created only when none exists yet and is kept on WindowInterop, so
        ' onFinish uses the same instance.
        If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_Core()

        ' Weighted Voronoi hides the source field list, since WeightedVoronoi takes no source
        ' field and checkWizard does not require one for that tag; cost distance hides CostLabel
        ' while the other two show it.
        Select Case msGPfun
            Case ET_TagCostDistanceSource

                Me.Text = ET_MsgCDS

                'update help

                MainWizard.HelpTitle = ET_MsgCDS

                FirstPage.HelpText = ET_WizardHelpCDS

                labL3.Text = ET_LabelCDS2

                labL0.Visible = True
                ElfComboBox.Visible = True

                labL1.Text = ET_LabelCDS0

                labL2.Text = ET_LabelCommonMaxDistance

                CostLabel.Visible = False

            Case ET_TagCostAllocationSource

                Me.Text = ET_MsgCAS

                MainWizard.HelpTitle = ET_MsgCAS
                FirstPage.HelpText = ET_WizardHelpCAS

                labL3.Text = ET_LabelCAS2
                labL0.Visible = True
                ElfComboBox.Visible = True

                labL1.Text = ET_LabelCDS0
                labL2.Text = ET_LabelCommonMaxDistance

                CostLabel.Visible = True

            Case ET_TagWeightedVoronoiDiagram

                Me.Text = ET_MsgWVD

                MainWizard.HelpTitle = ET_MsgWVD
                FirstPage.HelpText = ET_WizardHelpWVD

                labL3.Text = ET_LabelCAS2
                labL0.Visible = False
                ElfComboBox.Visible = False

                labL1.Text = ET_LabelWVD1
                labL2.Text = ET_LabelWVD2

                CostLabel.Visible = True

        End Select

        'pass to other page
        SecondPage.HelpText = FirstPage.HelpText

    End Sub

    ''' <summary>
    ''' F1 opens the same help topic per tag as the wizard's help button; other keys are left alone.
    ''' </summary>
    Private Sub Form1_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        'intercept ENTER presses here
        'propagate form's onkeydown event

        Select Case eventArgs.KeyCode

            Case System.Windows.Forms.Keys.F1

                Select Case msGPfun

                    Case ET_TagCostDistanceSource

                        HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, ET_HelpCDS)

                    Case ET_TagCostAllocationSource

                        HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, ET_HelpCAS)

                    Case ET_TagWeightedVoronoiDiagram

                        HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, ET_HelpWVD)

                End Select

        End Select

    End Sub

    Private Sub onHelpClick() Handles MainWizard.HelpClick

        Select Case msGPfun

            Case ET_TagCostDistanceSource

                HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, ET_HelpCDS)

            Case ET_TagCostAllocationSource

                HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, ET_HelpCAS)

            Case ET_TagWeightedVoronoiDiagram

                HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, ET_HelpWVD)

        End Select

    End Sub
    'cancel button pressed in wizard
    Private Sub onCancel() Handles MainWizard.CancelClick

        ' Only Yes closes the form; No leaves every entry as it was.
        Dim myDummy As MsgBoxResult = MsgBox(ET_MsgSureQuit, MsgBoxStyle.YesNo + MsgBoxStyle.Question, ET_MsgQuit)

        If myDummy = MsgBoxResult.Yes Then

            Me.Close()

        End If

    End Sub

    'evaluate forward/back buttons on all pages except last page
    'add logic to disable BACK/NEXT if necessary (use this instead of page_moveback/movenext events)
    Private Sub onMoveNext(ByVal Page As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext

        'do a check method to determine next button status
        checkWizard()

    End Sub

    ''' <summary>
    ''' Checks the output name, runs the engine call for the tag, adds the resulting raster to the
    ''' focus map and reports the outcome in a ResultForm before closing the wizard.
    ''' </summary>
    Private Sub onFinish() Handles MainWizard.FinishClick

        'CostDist or CostAlloc or Weighted Voronoi
        Dim myApplication As ESRI.ArcGIS.Framework.IApplication
        myApplication = ETHelperFunctions.m_App

        Dim pMxDocument As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMap As ESRI.ArcGIS.Carto.IMap

        pMxDocument = myApplication.Document
        pMap = pMxDocument.FocusMap

        Dim sFuncName As String

        ' The window caption set in the constructor serves as the function name for the log
        ' entries and message box titles.
        sFuncName = Me.Text

        Dim sL As String
        Dim sO As String
        Dim myW As String
        Dim myMD As Double

        sL = cmbLay.Text
        'name of output raster
        myW = txtResult.Text
        ' Finish is only enabled once checkWizard has parsed this text as a nonzero number, so the
        ' conversion here follows that check.
        myMD = Convert.ToDouble(CellSizeTextBox.Text)


        'init parameters
        Dim myPath As String
        Dim myRas As String
        Dim myExt As String
        Dim bFixExtension As Boolean

        myPath = String.Empty
        myRas = String.Empty
        myExt = String.Empty
        bFixExtension = False

        ' myPath, myRas and myExt go in empty and are then used as the output location for the
        ' engine call and as the layer name when adding to the map.
        sO = RasterFileUtils.ETG_IsValidRasterName(myW, myPath, myRas, myExt, bFixExtension, True)

        Try

            ' Only ET_MsgValid carries on; any other returned string is shown as the message and
            ' Finish returns with the wizard still open.
            Select Case sO

                Case ET_MsgValid

                Case Else

                    Dim myDummy As MsgBoxResult = MsgBox(sO)

                    Exit Sub

            End Select

            'define variables
            Dim pFc As ESRI.ArcGIS.Geodatabase.IFeatureClass
            Dim pFL As ESRI.ArcGIS.Carto.IFeatureLayer
            Dim pDEMraster As ESRI.ArcGIS.Geodatabase.IRasterDataset2
            Dim myOgText As String
            Dim myExt2 As String
            myOgText = String.Empty
            myExt2 = ET_ASCIIGridExtension

            Dim sResult As Boolean

            ' A run writes this opening log entry first, then either the success pair or the
            ' failure pair of lines further down.
            sResult = LogFile.ET_WriteLogEntry(ET_LogLine2, sFuncName, True)


            'parse layer and get all features
            pFL = LayerFinder.ET_getLayer(sL)
            ' A layer or feature class that cannot be found returns with no message and keeps the
            ' wizard open.
            If pFL Is Nothing Then Exit Sub
            pFc = pFL.FeatureClass
            If pFc Is Nothing Then Exit Sub

            Dim myOutLayer As ESRI.ArcGIS.Carto.IRasterLayer

            Dim myMaxBack As Double
            Dim myInRas As String

            myMaxBack = -1000000000.0
            pDEMraster = Nothing
            myInRas = String.Empty

            Dim sVF As String

            sVF = PriorityComboBox.Text

            Dim myMinAll As Double

            ' Empty or non-numeric cutoff text is sent to the engine as 0.
            If Not IsNumeric(CutoffTextBox.Text) Then

                myMinAll = 0

            Else

                myMinAll = CDbl(CutoffTextBox.Text)

            End If


            Select Case msGPfun

                Case ET_TagCostDistanceSource

                    ' Needs a selected source field. checkWizard enforces one for this tag and the next.
                    myInRas = ElfComboBox.Items(ElfComboBox.SelectedIndex).ToString
                    ' myOgText is handed to the engine, and its content afterwards chooses the
                    ' failure text shown below.
                    pDEMraster = WindowInterop.CoreEngine.CostDistanceSource(pFc, myPath, myRas, myExt, myInRas, sVF, myMD, myMinAll, myOgText)

                Case ET_TagCostAllocationSource

                    myInRas = ElfComboBox.Items(ElfComboBox.SelectedIndex).ToString


                    pDEMraster = WindowInterop.CoreEngine.CostAllocationSource(pFc, myPath, myRas, myExt, myInRas, sVF, myMD, myMinAll, myOgText)


                Case ET_TagWeightedVoronoiDiagram

                    pDEMraster = WindowInterop.CoreEngine.WeightedVoronoi(pFc, myPath, myRas, myExt, sVF, myMD, myMinAll, myOgText)

            End Select

            ' The result dialog is shown on both success and failure.
            Dim mypFrm As New ResultForm

            mypFrm.Text = sFuncName

            If Not pDEMraster Is Nothing Then

                'add to map
                RasterFileUtils.ET_AddRasterLayerToMap(myRas, pDEMraster, pMap)

                ' Class-break rendering is applied only to cost distance and cost allocation
                ' output, found again by the raster name under which it was just added.
                If msGPfun <> ET_TagWeightedVoronoiDiagram Then

                    myOutLayer = LayerFinder.ET_GetRasterLayer(myRas)
                    If Not myOutLayer Is Nothing Then

                        GridUtilities.ETG_GetClassBreaksRasterAspect(myOutLayer)

                        pMxDocument.UpdateContents()
                        pMxDocument.ActiveView.Refresh()

                    End If

                End If

                mypFrm.txtReturnData.Text = ET_MsgSuccess

                sResult = LogFile.ET_WriteLogEntry(ET_LogLine, sFuncName, True)

                sResult = LogFile.ET_WriteLogEntry(ET_LogLine3, "", False)



            Else

                ' With no message text from the engine a generic failure text is shown; otherwise
                ' the engine's own text is shown.
                If myOgText = String.Empty Then

                    mypFrm.txtReturnData.Text = ET_MsgFalse

                Else

                    mypFrm.txtReturnData.Text = myOgText

                End If

                sResult = LogFile.ET_WriteLogEntry(ET_LogLine4, sFuncName, True)

                sResult = LogFile.ET_WriteLogEntry(ET_LogLine3, "", False)

            End If

            ' Manual start position is needed for Left and Top to take effect, so the result
            ' dialog opens at the wizard's top-left corner.
            mypFrm.StartPosition = FormStartPosition.Manual
            mypFrm.Left = Me.Left
            mypFrm.Top = Me.Top

            Dim myRetVal As DialogResult
            myRetVal = mypFrm.ShowDialog

            ' Whatever the outcome, the wizard closes once the result dialog is dismissed.
            Me.Close()

        Catch ex As Exception
            ' An exception writes the same failure log lines as a null engine result and shows its
            ' message titled with the function name; the wizard stays open.
            LogFile.ET_WriteLogEntry(ET_LogLine4, sFuncName, True)
            LogFile.ET_WriteLogEntry(ET_LogLine3, "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, sFuncName)
        Finally
            'release COM objects
            SpatialFunctions.ETReleaseObject(pMxDocument)
            SpatialFunctions.ETReleaseObject(pMap)
        End Try

    End Sub

    ''' <summary>
    ''' On a new layer: shows the units of its spatial reference beside both distance boxes, reveals
    ''' the output controls, refills the field lists and rechecks Next.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim pFL As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pGeoDS As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim pSpatialref As ESRI.ArcGIS.Geometry.ISpatialReference
        Dim myFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        With cmbLay
            pFL = LayerFinder.ET_getLayer(.Text)
        End With


        myFeatureClass = pFL.FeatureClass
        ' Casting the feature class to IGeoDataset through plain assignment works because Option
        ' Strict is Off.
        pGeoDS = myFeatureClass
        pSpatialref = pGeoDS.SpatialReference
        CellSizeUnitsLabel.Text = SpatialFunctions.ET_GetCoordUnits(pSpatialref)
        CutoffUnitsLabel.Text = SpatialFunctions.ET_GetCoordUnits(pSpatialref)

        cmdResultShape.Visible = True
        txtResult.Visible = True
        labS1.Visible = True
        labS4.Visible = True
        cmbFormat.Visible = True

        Update_Fields(cmbLay.Text)

        'check validity of inputs
        checkFirstPage()

    End Sub

    ''' <summary>
    ''' Asks for the output raster name and fits the format list to it; a layer must be chosen
    ''' first.
    ''' </summary>
    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click

        Dim myPath As String
        Dim myRas As String
        Dim sValid As String
        Dim mySR As String
        Dim bF As Boolean

        myPath = String.Empty
        sValid = String.Empty
        myRas = String.Empty
        mySR = String.Empty

        If cmbLay.SelectedIndex < 0 Then

            Dim myDummy As MsgBoxResult = MsgBox(ET_ErrorNoInBLayer, MsgBoxStyle.OkOnly, ET_WarningMessage)
            Exit Sub

        End If
        Dim sO As String

        sO = RasterFileUtils.ETG_GetUserRasterName(ET_MsgSaveRaster, myPath, myRas, mySR, bF, sValid, Me)

        Select Case sValid

            Case ET_MsgValid

                'check for raster format
                Dim myLastChars As String

                ' The last four characters of the chosen name decide the format: if they do not
                ' contain ET_dotGRD the name is rewritten to the ERDAS format, otherwise the
                ' format returned by the dialog is kept.
                myLastChars = Strings.Right(sO, 4)

                If InStr(myLastChars, ET_dotGRD, CompareMethod.Binary) = 0 Then

                    Dim myNewName As String

                    'adapt raster name to ERDAS format
                    myNewName = RasterFileUtils.ETG_ChangeRasterFormat(sO, ET_ERDASIMAGINGFORMAT)

                    txtResult.Text = myNewName

                    cmbFormat.Text = ET_ERDASIMAGINGFORMAT

                Else

                    cmbFormat.Text = mySR

                    txtResult.Text = sO

                End If

            Case Else

                ' An invalid choice clears the name, which makes checkFirstPage disable Next.
                txtResult.Text = String.Empty

        End Select

        checkFirstPage()

    End Sub

    ''' <summary>
    ''' Next is enabled only when a layer is selected and an output name is present.
    ''' </summary>
    Private Sub checkFirstPage()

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

    Private Sub txtDistance_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CellSizeTextBox.KeyPress, CutoffTextBox.KeyPress

        Dim eventArgKeyChar As Char
        Dim Tmp As System.Windows.Forms.TextBox = CType(eventSender, System.Windows.Forms.TextBox)
        eventArgKeyChar = eventArgs.KeyChar

        ' Handled set to True drops the typed character, so the filter's result decides what each
        ' distance box accepts.
        eventArgs.Handled = SpatialFunctions.FilterNumericKey(Tmp, eventArgKeyChar, False)

    End Sub

    Private Sub txtDistance_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CellSizeTextBox.TextChanged, CutoffTextBox.TextChanged

        ' Also fires when Update_Fields writes the default cell size, so Finish is rechecked for
        ' the new layer.
        checkWizard()

    End Sub

    Private Sub cmbPrio_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ElfComboBox.SelectedIndexChanged, PriorityComboBox.SelectedIndexChanged

        'check validity of inputs
        checkWizard()

    End Sub

    ''' <summary>
    ''' Finish needs a non-empty, non-zero cell size, and for cost distance and cost allocation a
    ''' selected source field as well.
    ''' </summary>
    Private Sub checkWizard()

        If CellSizeTextBox.Text = String.Empty Then

            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub

        End If

        ' Text that is not a number, such as pasted text, keeps Finish disabled like zero.
        Dim dCell As Double
        If Not Double.TryParse(CellSizeTextBox.Text, dCell) OrElse dCell = 0 Then

            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub

        End If
        ' Or evaluates both comparisons, which only costs an extra string compare here.
        If msGPfun = ET_TagCostDistanceSource Or msGPfun = ET_TagCostAllocationSource Then

            If ElfComboBox.SelectedIndex < 0 Then

                MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub

            End If

        End If

        MainWizard.CurrentPage.FinishEnabled = True

    End Sub

    ''' <summary>
    ''' Fills the source and priority lists from the layer's fields and puts a default cell size in
    ''' the cell size box.
    ''' </summary>
    Private Sub Update_Fields(ByVal sLn As String)

        Dim pFL As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim i As Integer
        Dim pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim oField As ESRI.ArcGIS.Geodatabase.IField
        Dim pFields As ESRI.ArcGIS.Geodatabase.IFields

        oField = Nothing
        'init layer
        pFL = LayerFinder.ET_getLayer(sLn)

        pFC = pFL.FeatureClass
        pFields = pFC.Fields
        ' Clearing resets SelectedIndex to -1, so after a layer change Finish stays off for cost
        ' distance and allocation until a source field is picked again.
        ElfComboBox.Items.Clear()
        PriorityComboBox.Items.Clear()

        For i = 0 To pFields.FieldCount - 1

            oField = pFields.Field(i)

            Select Case oField.Type

                ' In the ArcGIS field type enum, types below String are the numeric ones
                ' (SmallInteger, Integer, Single, Double), and types below Single are the integer
                ' ones.
                Case Is < ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString

                    ' For cost distance both lists get only integer fields; for the other tags
                    ' only the source list is limited to integers, so a Double field appears in
                    ' the priority list alone.
                    If msGPfun = ET_TagCostDistanceSource Then

                        Select Case oField.Type

                            Case Is < ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSingle

                                ElfComboBox.Items.Add(oField.Name)
                                PriorityComboBox.Items.Add(oField.Name)

                        End Select

                    Else

                        Select Case oField.Type

                            Case Is < ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSingle

                                ElfComboBox.Items.Add(oField.Name)

                        End Select

                        PriorityComboBox.Items.Add(oField.Name)

                    End If

            End Select

        Next

        ' Setting this text raises TextChanged, which runs checkWizard against the new default.
        CellSizeTextBox.Text = GridUtilities.ETG_GetDefaultCellSize(pFC).ToString

    End Sub

    Private Sub cmbFormat_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cmbFormat.KeyPress

        ' Every keystroke is swallowed, so a format can only be picked from the list.
        eventArgs.Handled = True

    End Sub

    Private Sub cmbFormat_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmbFormat.SelectedIndexChanged

        Dim myNewName As String

        'adapt raster name to new format
        myNewName = RasterFileUtils.ETG_ChangeRasterFormat(txtResult.Text, cmbFormat.Text)

        txtResult.Text = myNewName

    End Sub
End Class
