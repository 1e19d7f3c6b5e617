' Runs a two-page wizard that clips a raster layer from the map to a rectangle and writes the
' result as a new raster. The rectangle is either typed by the user or taken from another layer's
' extent. The constructor fills the layer and format lists and makes sure CoreEngine exists. On
' the first page, Next is enabled only once a raster layer and an output name are set. Moving on
' calls ET_ValidateEntries, which keeps Finish enabled only while the four coordinates are numeric
' and correctly ordered and m_SpatialRef is of an accepted kind. Finish re-checks the name and
' rectangle, converts the raster to 32-bit float through a temporary raster when needed, clips it
' with CoreEngine, adds the output to the focus map, logs the run and shows a ResultForm.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports App

Partial Public Class frmETG_ClipRasterEnvelope

    Private m_FCdetails As FCdetails
    ''' <summary>
    ''' Spatial reference checked by ET_ValidateEntries. It starts as an UnknownCoordinateSystem,
    ''' which that check rejects, so Finish stays disabled unless ET_FillXYCoordsFromLayer or other
    ''' code replaces it.
    ''' </summary>
    Private m_SpatialRef As ISpatialReference

    Public Sub New()
        MyBase.New()

        ' Pumps pending window messages before the designer controls are built.
        Application.DoEvents()

        InitializeComponent()

        Dim lProjLayers As Collection
        Dim lAllBool As Boolean
        Dim lCounter As Integer
        Dim lIndex As Integer

        lProjLayers = New Collection

        Text = cETClipRasterEnvelope
        Me.MainWizard.HelpTitle = cETClipRasterEnvelope
        Me.FirstPage.HelpText = cETClipRasterEnvHelp

        Me.SecondPage.HelpText = Me.FirstPage.HelpText
        '---------------------------------------------------------------------------
        'grab all the feature layers from the TOC and populate the combobox
        '---------------------------------------------------------------------------

        lProjLayers = ET_GetProjectedFL(cET_PolygonFeature, lAllBool)
        ' A Nothing collection skips the polygon list entirely. When the call reports lAllBool as
        ' True, the user sees cETGPolygonFeatureMessage, but loading goes on.
        If Not lProjLayers Is Nothing Then
            If lAllBool Then
                Dim lS As MsgBoxResult = MsgBox(cETGPolygonFeatureMessage, MsgBoxStyle.OkOnly)
            End If
            ' VB Collection indexes start at 1, hence the 1 To Count loop.
            For lIndex = 1 To lProjLayers.Count Step 1
                Me.cmbLayExtent.Items.Add(lProjLayers(lIndex))
            Next
        End If

        '---------------------------------------------------------------------------
        'grab all the raster layers from the TOC and populate the combobox
        '---------------------------------------------------------------------------
        lProjLayers = ETG_GetRasterLayers(False, lCounter, gETAllLayerType)
        ' With no raster layers there is nothing to clip, so the form shows cETGNoRasterLayer and
        ' closes; both Nothing and an empty collection end this way. A positive lCounter from the
        ' call only adds an information message.
        If lProjLayers Is Nothing Then
            Dim lS As MsgBoxResult = MsgBox(cETGNoRasterLayer, MsgBoxStyle.OkOnly, cET_ClipRaster)
            Me.Close()
            Exit Sub
        ElseIf lCounter >= 1 Then
            Dim lS As MsgBoxResult = MsgBox(cETGRasterMoreInfo, MsgBoxStyle.OkOnly)
        End If

        If lProjLayers.Count = 0 Then
            MsgBox(cETGNoRasterLayer, MsgBoxStyle.OkOnly, cET_ClipRaster)
            Me.Close()
            Exit Sub
        End If

        If lProjLayers.Count > 0 Then
            ' Each raster layer goes to both lists. So cmbLayExtent holds the polygon layers first
            ' and the raster layers after them, while cmbLay holds rasters only.
            For lIndex = 1 To lProjLayers.Count Step 1
                Me.cmbLayExtent.Items.Add(lProjLayers(lIndex))
                Me.cmbLay.Items.Add(lProjLayers(lIndex))
            Next
        End If

        ' Set before the extent fill, so m_SpatialRef is not Nothing when validation first runs;
        ' an unknown system makes ET_ValidateEntries refuse Finish.
        m_SpatialRef = New UnknownCoordinateSystem
        ET_FillXYCoordsFromLayer()

        '---------------------------------------------------------------------------
        'Add the various raster formats
        '---------------------------------------------------------------------------
        Me.cmbFormat.Items.Clear()
        Me.cmbFormat.Items.Add(cET_FileGDBFormat)
        Me.cmbFormat.Items.Add(cET_GridFormat)
        Me.cmbFormat.Items.Add(cET_ArcInfoBinaryFormat)

        ' CoreEngine is created only if it does not exist yet and is then reused; FinishClick
        ' depends on it for the clip itself.
        If CoreEngine Is Nothing Then
            CoreEngine = New ETS30_100.ETS_CoreClass
        End If

        ' No raster is selected in cmbLay yet, so this leaves Next disabled on the first page.
        ET_FillResultLayer()
    End Sub

    Private Sub Form_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As System.Windows.Forms.Keys = eventArgs.KeyCode

        '----------------------------------------------------
        'Start context help
        '----------------------------------------------------
        If KeyCode = System.Windows.Forms.Keys.F1 Then
            ' F1 and the wizard Help button open the same help topic.
            HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, cET_ClipRasterExtentsHelpTopic)
        End If
        '----------------------------------------------------
        'End context help
        '----------------------------------------------------
    End Sub

    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, cET_ClipRasterExtentsHelpTopic)
    End Sub

    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick

        Dim lS As MsgBoxResult = MsgBox(cETGCancel, MsgBoxStyle.Question + MsgBoxStyle.YesNo, cETClipRasterEnvelopeTitle)

        ' Only Yes closes the form; No leaves the wizard open with its entries intact.
        Select Case lS
            Case MsgBoxResult.Yes
                Me.Close()

        End Select

    End Sub

    Private Sub MainWizard_OnMoveNext(ByVal sender As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        ' Runs the coordinate checks when the wizard advances, so Finish on the next page starts
        ' in the right state before any coordinate is edited.
        ET_ValidateEntries()
    End Sub

    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
        Dim lInputRaster As IRaster
        Dim lRasDs As IRasterDataset2
        Dim lRasType As IRasterDataset2

        Dim lMxApp As IApplication
        Dim lMxDoc As IMxDocument
        Dim lMap As IMap

        Dim lMessage As String
        Dim lFormerror As Boolean

        Dim lText As String

        lMxApp = CType(m_App, IApplication)
        lMxDoc = CType(lMxApp.Document, IMxDocument)
        lMap = lMxDoc.FocusMap
        lText = Me.Text
        Dim lLayerName As String
        Dim lResultName As String
        Dim lResultLayer As String
        Dim lResultPath As String
        Dim lInLayer As String
        Dim lRasLayer As IRasterLayer

        lLayerName = cmbLay.Text
        lResultName = txtResult.Text
        lResultLayer = String.Empty
        lResultPath = String.Empty
        lInLayer = String.Empty
        lFormerror = False
        ' lResultLayer, lResultPath and lInLayer start empty and are used later by the clip and
        ' the map add, so their values come from this call along with the returned message. Any
        ' message other than cETSuccess is shown and stops the run before any raster is opened.
        lMessage = ETG_IsValidRasterName(lResultName, lResultLayer, lResultPath, lInLayer, lFormerror, True)
        Try
            '-----------------------------------------------------------------------------------------------------
            ' Validations for User name
            '-----------------------------------------------------------------------------------------------------
            Select Case lMessage
                Case cETSuccess
                    'Valid Name

                Case Else
                    Dim lS As MsgBoxResult = MsgBox(lMessage, MsgBoxStyle.OkOnly)
                    Exit Sub
            End Select

            ' A missing layer or raster ends the run with no message, and the form stays open.
            lRasLayer = ET_GetRasterLayer(cmbLay.Text)
            If lRasLayer Is Nothing Then
                Exit Sub
            End If

            lInputRaster = ETG_OpenRasterFromLayer(lRasLayer)

            If lInputRaster Is Nothing Then
                Exit Sub
            End If

            Dim lSuppMessage As String

            lSuppMessage = System.String.Empty

            Dim lExtentHeader As String
            lExtentHeader = "CLIP_EXTENT"
            ' Opens the log record for this run under the wizard's title; each path that reaches
            ' the summary writes a result entry and an exit entry after it.
            ET_WriteLogEntry(lExtentHeader, lText, True)

            '-------------------------------------------------------------------------------------------------------
            'Create a temporary data set if there is a need
            'If there is a need to change the Type(e.g. from int to float)
            '--------------------------------------------------------------------------------------------------------
            lRasDs = Nothing

            Dim lYmax As Double
            Dim lYmin As Double
            Dim lXmax As Double
            Dim lXmin As Double
            Dim lEnv As IEnvelope
            Dim lResultBoolean As Boolean
            Dim lCanChange As Boolean
            Dim lRasterSize As Double
            Dim lPixelType As Double
            Dim lNewResultLayer2 As String
            Dim lNewResultPath2 As String

            ' IsNumeric was checked on each text change, but CType uses the current culture and
            ' throws on bad text. The Catch below then shows the error and ends the run.
            lXmin = CType(Me.XminTextBox.Text, Double)
            lXmax = CType(Me.XmaxTextBox.Text, Double)
            lYmin = CType(Me.YminTextBox.Text, Double)
            lYmax = CType(Me.YmaxTextBox.Text, Double)
            lEnv = New Envelope
            ' Repeats the page check because the text boxes may have changed since. For example,
            ' Xmin 500 and Xmax 500 stop the run here, because a zero-width envelope is refused.
            If lXmax <= lXmin Or lYmax <= lYmin Then
                Dim lS As MsgBoxResult = MsgBox(cETGWizardPage2Error, MsgBoxStyle.OkOnly)
                Exit Sub
            End If
            lEnv.XMin = lXmin
            lEnv.XMax = lXmax
            lEnv.YMin = lYmin
            lEnv.YMax = lYmax
            lRasType = Nothing
            ' When the input's pixel type must change, the raster is first copied to 32-bit float
            ' in a temporary file geodatabase raster with a random name; that copy is clipped and
            ' then deleted. If ETG_CanChangeType says no, lRasDs stays Nothing and the summary
            ' reports no result.
            If ETG_NeedToChangeType(lInputRaster) = True Then
                lCanChange = ETG_CanChangeType(lInputRaster, CShort(0), cET_32BitFloat, lRasterSize, lPixelType)
                If lCanChange = True Then

                    lNewResultLayer2 = ET_GetNewRandomNumber()

                    lNewResultPath2 = ETG_GetTempRasterName(cET_FileGDBFormat, "")

                    lRasType = ETG_ChangeDataType(lInputRaster, lNewResultLayer2, _
                                lNewResultPath2, lInLayer, cET_32BitFloat, _
                                  False, False, lText)


                    lInputRaster = Nothing
                    ' Clips the whole converted dataset rather than the original raster, so the
                    ' output carries the float type.
                    lInputRaster = lRasType.CreateFullRaster
                    lRasDs = CoreEngine.ClipRasterWithEnvelope(lInputRaster, lEnv, _
                                                                    lResultLayer, lResultPath, lInLayer, lSuppMessage)
                    lResultBoolean = ETG_DeleteTempRaster(lRasType)

                End If

            Else
                lRasDs = CoreEngine.ClipRasterWithEnvelope(lInputRaster, lEnv, lResultLayer, lResultPath, lInLayer, lSuppMessage)

            End If

            '-------------------------------------------------------------------------------------------------------------------
            ' Add Layer to Map
            '------------------------------------------------------------------------------------------------------------------
            Dim lWizardSummary As ResultForm
            lWizardSummary = New ResultForm

            lWizardSummary.Text = lText

            ' A Nothing result means the clip produced nothing. The summary then shows
            ' lSuppMessage if the engine filled it, else cET_NoResult, and the error entry is
            ' logged instead of the success entry.
            If Not lRasDs Is Nothing Then

                ET_AddRasterLayerToMap(lResultPath, lRasDs, lMap)
                lWizardSummary.wpLastpage.Text = cET_SummaryMessage
                lExtentHeader = cETGMessage
                ET_WriteLogEntry(lExtentHeader, lText, True)
                lExtentHeader = cETGExitMessage
                ET_WriteLogEntry(lExtentHeader, "", False)

            Else

                If lSuppMessage = String.Empty Then
                    lWizardSummary.wpLastpage.Text = cET_NoResult
                Else
                    lWizardSummary.wpLastpage.Text = lSuppMessage
                End If
                lExtentHeader = cETGErrorMessage
                ET_WriteLogEntry(lExtentHeader, lText, True)
                lExtentHeader = cETGExitMessage
                ET_WriteLogEntry(lExtentHeader, "", False)

            End If
            ' The summary opens over the wizard at its current position, and the wizard closes
            ' only after the summary is dismissed.
            lWizardSummary.StartPosition = FormStartPosition.Manual
            lWizardSummary.Left = Me.Left
            lWizardSummary.Top = Me.Top
            Dim result As System.Windows.Forms.DialogResult = lWizardSummary.ShowDialog()
            Me.Close()
        Catch ex As Exception
            ' Any exception, including a failed coordinate conversion, is shown with the wizard
            ' title, and the form stays open for correction.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, lText)
        Finally
            ' lMxDoc and lMap are set before the Try, so they are released on every exit from it,
            ' including the early Exit Sub paths inside it.
            ETReleaseObject(lMxDoc)
            ETReleaseObject(lMap)
        End Try
    End Sub

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click

        Dim lCancel As Boolean
        Dim lPath As String
        Dim lDataset As String
        Dim lFeatures As String
        Dim lFileFormat As String
        Dim lStatus As String

        lDataset = String.Empty
        lStatus = String.Empty
        lPath = String.Empty
        lFileFormat = String.Empty

        ' An empty return leaves the result field and the Next state untouched. A status other
        ' than cETSuccess clears the result name.
        lFeatures = ETG_GetUserRasterName(cET_ResultRasterfName, lDataset, lPath, lFileFormat, lCancel, lStatus, Me)

        If lFeatures = String.Empty Then
            Exit Sub
        End If

        If lStatus <> cETSuccess Then
            Me.txtResult.Text = String.Empty
        Else
            Dim lString As String

            ' Looks only at the last four characters of the chosen name. Unless they contain
            ' cET_Grid, compared case-sensitively, the name is rewritten for the file geodatabase
            ' format and that format is selected; otherwise the format the dialog returned is
            ' kept.
            lString = lFeatures.Substring(Len(lFeatures) - 4)
            If InStr(lString, cET_Grid, CompareMethod.Binary) = 0 Then
                Dim lS As String
                lS = ETG_ChangeRasterFormat(lFeatures, cET_FileGDBFormat)
                Me.txtResult.Text = lS
                Me.cmbFormat.Text = cET_FileGDBFormat
            Else
                Me.cmbFormat.Text = lFileFormat
                Me.txtResult.Text = lFeatures

            End If
        End If

        ' Rechecks whether Next can be enabled, now that the result name may have changed.
        ET_FillResultLayer()

    End Sub

    ''' <summary>
    ''' Next is enabled only when cmbLay has a selection and the result name is not empty; if either
    ''' is missing, Next is disabled.
    ''' </summary>
    Private Sub ET_FillResultLayer()

        If Me.cmbLay.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        ElseIf Me.txtResult.Text = String.Empty Then
            Me.MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        Me.MainWizard.CurrentPage.NextEnabled = True
    End Sub

    Private Sub ET_ValidateEntries()
        Dim lFinishEnabled As Boolean

        ' True when any of the four boxes is not numeric. Or does not short-circuit, so all four
        ' are tested. A single blank box is enough to disable Finish, with no message.
        lFinishEnabled = Not IsNumeric(Me.XminTextBox.Text) Or Not IsNumeric(Me.XmaxTextBox.Text) Or _
                   Not IsNumeric(Me.YminTextBox.Text) Or Not IsNumeric(Me.YmaxTextBox.Text)

        If lFinishEnabled Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Dim lXmin As Double
        Dim lXMax As Double
        Dim lYmin As Double
        Dim lYMax As Double
        Dim lEnv As IEnvelope
        Dim lMsg As MsgBoxResult

        lXmin = CType(Me.XminTextBox.Text, Double)
        lXMax = CType(Me.XmaxTextBox.Text, Double)
        lYmin = CType(Me.YminTextBox.Text, Double)
        lYMax = CType(Me.YmaxTextBox.Text, Double)
        lEnv = New Envelope

        ' Equal bounds are rejected as well: for example, Ymin 10 and Ymax 10 shows
        ' cETGWizardPage2Error and disables Finish. Because this runs on every text change, a box
        ' holding a partly typed value can raise this message while the user is still typing.
        If lYmin >= lYMax Or lXmin >= lXMax Then

            lMsg = MsgBox(cETGWizardPage2Error, MsgBoxStyle.OkOnly)
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If Me.m_SpatialRef Is Nothing Then
            MsgBox(cETGSpatialRefNothing, MsgBoxStyle.OkOnly)
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        ' Geographic and unknown systems are both refused, so only a reference of another kind,
        ' such as a projected one, reaches the line that enables Finish.
        If TypeOf Me.m_SpatialRef Is IGeographicCoordinateSystem Or TypeOf Me.m_SpatialRef Is IUnknownCoordinateSystem Then

            MsgBox(cETGSpatialRefNoLayer, MsgBoxStyle.OkOnly)
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Me.MainWizard.CurrentPage.FinishEnabled = True
    End Sub

    Private Sub cmbFormat_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cmbFormat.KeyPress
        ' Marks every typed character handled, so the format can only be chosen from the list.
        eventArgs.Handled = True
    End Sub

    Private Sub cmbFormat_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbFormat.SelectedIndexChanged
        Dim lS As String
        ' Rewrites the result name for the newly chosen format so that txtResult matches
        ' cmbFormat.
        lS = ETG_ChangeRasterFormat(Me.txtResult.Text, Me.cmbFormat.Text)
        Me.txtResult.Text = lS
    End Sub

    Private Sub Coordinates_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles YmaxTextBox.KeyPress, YminTextBox.KeyPress, _
                   XminTextBox.KeyPress, XmaxTextBox.KeyPress
        Dim lTextBox As System.Windows.Forms.TextBox = CType(eventSender, System.Windows.Forms.TextBox)
        Dim KeyAscii As Char = eventArgs.KeyChar
        ' A True return marks the key handled and drops it, keeping non-numeric input out of the
        ' coordinate boxes.
        eventArgs.Handled = SpatialFunctions.FilterNumericKey(lTextBox, KeyAscii, False)
    End Sub

    Private Sub Coordinates_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles YmaxTextBox.TextChanged, YminTextBox.TextChanged, _
   XminTextBox.TextChanged, XmaxTextBox.TextChanged
        ' Each edit recomputes whether Finish is allowed.
        ET_ValidateEntries()
    End Sub

    Private Sub cmbLayExtent_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLayExtent.SelectedIndexChanged
        ' Reloads the coordinates from the layer picked as the extent source; both polygon and
        ' raster layers are listed there.
        ET_FillXYCoordsFromLayer()
    End Sub

End Class
