Imports System.Windows.Forms
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ETS30_100
Imports App

Public Class frmFeaturesTo3D
  ''' <summary>
  ''' This is filled by the save dialog in cmdResultShape_Click and read by Finish for the output
  ''' path and the replace flag.
  ''' </summary>
  Dim FC_Details As FCdetails

  Public Sub New()
    MyBase.New()

    System.Windows.Forms.Application.DoEvents()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call.
    Dim m_lay As Collection
    Dim i As Integer

    m_lay = New Collection

    Dim bShowMsg As Boolean
    bShowMsg = False

    ' The core engine is shared and created only once, then reused by later dialogs.
    If WindowInterop.CoreEngine Is Nothing Then
      WindowInterop.CoreEngine = New ETS30_100.ETS_Core
    End If
    'Get projected layers from the ArcMap TOC  which have coorect projection for the operation
    m_lay = ET_GetProjectedFL(ET_messages(ID_TOOL), bShowMsg)

    'return if no layers were found
    If m_lay Is Nothing Then
      MsgBox(ET_messages(ID_NO_LAYERS), , ET_messages(ID_NO_LAYERS_TITLE))
      Me.Close()
      Exit Sub
    End If
    'if some layers were found with correct coordsys but wrong units then print warning
    If bShowMsg = True Then
      Dim vbMsg As MsgBoxResult = MsgBox(ET_messages(ID_NOUNIT_LAYERS))
    End If
    'return if no layers were found
    If m_lay.Count = 0 Then
      MsgBox(ET_messages(ID_NO_LAYERS), , ET_messages(ID_NO_LAYERS_TITLE))
      Me.Close()
      Exit Sub
    End If

    'Populate input feature layer box
    For i = 1 To m_lay.Count
      cmbLay.Items.Add(m_lay(i))
    Next

    'Get surface layers from the ArcMap TOC
    Dim bWarning As Integer = 0
    m_lay = ET_GfenlaNiaLayers(ET_messages(ID_TIN), False, bWarning)
    If m_lay Is Nothing Then
      Dim vbMsg As MsgBoxResult = MsgBox(ET_messages(ID_NO_LAYERS), , ET_messages(ID_NO_LAYERS_TITLE))
      Me.Close()
      Exit Sub
    End If
    If bWarning > 0 Then
      Dim vbMsg As MsgBoxResult = MsgBox(ET_messages(ID_NOSPATIAL_SURFACE))
    End If

    'return if no layers were found
    If m_lay.Count = 0 Then
      MsgBox(ET_messages(ID_NO_LAYERS), , ET_messages(ID_NO_LAYERS_TITLE))
      Me.Close()
      Exit Sub
    End If

    ' Cleared so that only the surface layers from this lookup appear.
    cmbTINLay.Items.Clear()
    'Populate the TIN layers box
    For i = 1 To m_lay.Count
      cmbTINLay.Items.Add(m_lay(i))
    Next

    Me.Text = ET_messages(ID_FEATURES_TO_3D_TITLE)
    MainWizard.HelpTitle = ET_messages(ID_FEATURES_TO_3D_TITLE)
    DetailsPage.HelpText = ET_messages(ID_FEATURES_TO_3D_MSG)
  End Sub


#Region "Wizard Code"
  'F1 help handler
  Private Sub frmFeaturesTo3D_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    Select Case e.KeyCode
      Case Windows.Forms.Keys.F1
        Dim strHelpString As String
        HelpInvoker.ET_ShowHelp((Me.Handle.ToInt32), strHelpString)
    End Select

  End Sub
  'Help button handler
  Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
    Dim HelpValue As Integer
    HelpValue = (Me.Handle.ToInt32)
    Dim strHelpString As String
    HelpInvoker.ET_ShowHelp(HelpValue, strHelpString)
  End Sub

  'Cancel button handler
  Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
    Dim vbRes As MsgBoxResult
    vbRes = MsgBox(ET_messages(ID_STOP_MSG), MsgBoxStyle.YesNo + MsgBoxStyle.Question, ET_messages(ID_STOP_MSG_TITLE))
    Select Case vbRes
      Case MsgBoxResult.Yes
        Me.Close()
    End Select

  End Sub

  Private Sub MainWizard_OnMoveNext(ByVal newPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
  End Sub

  'Finish button handler
  Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick

    Dim pApp As IApplication = m_App
    Dim pMMdoc As IMxDocument = pApp.Document
    Dim pMap As IMap = pMMdoc.FocusMap

    'initialize variables
    Dim strTitle As String = Me.Text
    Dim inLayer As String = cmbLay.Text
    Dim strResultFile As String = FC_Details.fullName
    Dim vbRes As DialogResult
    Dim pOutFC As IFeatureClass = Nothing

    Try
      'check if "replace existing file" has been requested and if yes delete result file
      If FC_Details.classReplace = True Then
        ' Replacing an existing class deletes it before any processing. If that fails, the dialog
        ' stays open with a red notice and the result path is cleared.
        If ET_DeleteFC(FC_Details.locationPath, FC_Details.baseName, FC_Details.locationCategory) = False Then  'file couldn't be deleted, message user, clear result and exit
          MainWizard.labDescription.Text = "The existing version of file [" + FC_Details.fullName + "] is locked. Please remove the layer from view in Arc, if it is in the Map and re-run."
          MainWizard.labDescription.ForeColor = Color.Red
          txtResult.Text = ""
          Exit Sub
        End If
      End If

      'setup the result messages form
      Dim mess As String = String.Empty
      Dim LOG_APPNAME As String = ET_messages(26817)
      ET_WriteLogEntry(ET_messages(ID_LOG_OPERATION), strTitle, True)

      Dim m_frmLists As New ResultForm        'the messages form will be displayed when the finish button is clicked
      m_frmLists.Text = strTitle

      'open input feature class for extent reading
      Dim pLay As IFeatureLayer = ET_getLayer(inLayer)
      ' Each early exit leaves the dialog open without a message, and the Finally block still
      ' releases the map objects.
      If pLay Is Nothing Then Exit Sub
      Dim pFC As IFeatureClass = pLay.FeatureClass
      If pFC Is Nothing Then Exit Sub 'layer is invalid or file not found

      'read the layer that will be used as surface
      Dim surfaceLay As String = cmbTINLay.Text
      Dim layerType As String = ET_SurfaceLayerType(surfaceLay)
      Dim UseVertices As Boolean
      UseVertices = VerticesCheckBox.Checked

      ' Layer types are matched against message strings. A type that matches none leaves pOutFC as
      ' Nothing, and the failure branch below reports it.
      Select Case layerType
          'Process TIN 
        Case ET_messages(LAY_TIN)
          'open TIN dataset
          Dim pTinLayer As ITinLayer = ET_GetTinLayer(surfaceLay)
          If pTinLayer Is Nothing Then Exit Sub 'layer is invalid or file not found
          Dim pTin As ITin = pTinLayer.Dataset
          pOutFC = WindowInterop.CoreEngine.FeaturesTo3DEsriTin(pFC, pTin, strResultFile, UseVertices, mess)
          'Process Feature class TIN
        Case ET_messages(LAY_FCTIN)
          'open TIN dataset
          Dim pFCLayer As IFeatureLayer = ET_getLayer(surfaceLay)
          If pFCLayer Is Nothing Then Exit Sub 'layer is invalid or file not found
          Dim pTinFC As IFeatureClass = pFCLayer.FeatureClass
          pOutFC = WindowInterop.CoreEngine.FeaturesTo3DETTin(pFC, pTinFC, strResultFile, UseVertices, mess)
          'process raster surface
        Case ET_messages(LAY_RASTER)
          Dim pRasterLayer As IRasterLayer = ET_GetRasterLayer(surfaceLay)
          If pRasterLayer Is Nothing Then Exit Sub 'layer is invalid or file not found

          'read sample value
          Dim sampleValue As Double
          If UseVertices = True Then
            ' In vertex mode no sampling distance is used, so zero is passed to the raster
            ' routine.
            sampleValue = 0
          Else
            ' The text is converted straight to Double. Finish is enabled for a raster only when
            ' IsNumeric has passed in WizardStatus.
            sampleValue = SampleTextBox.Text
          End If

          'open raster dataset - ConvertRasterDatasetType data type if needed
          Dim pInRaster As IRaster = ETG_OpenRasterFromLayer(pRasterLayer)
          Dim pConvertedRaster As IRasterDataset2 = Nothing
          ' Integer conversion goes through a temporary raster. The full raster is created from it
          ' and processed before the temporary dataset is passed to delete, so keep that order.
          If ETG_NeedToChangeType(pInRaster) Then
            Dim strOutDir As String = LicenseChecks.cc()
            Dim strTempRasterName As String = ETG_GetTempRasterName(ET_messages(ID_TEMP_RASTER), "")
            ' If the type cannot be changed, Finish returns with no message and no result form,
            ' and the dialog stays open.
            If ETG_CanChangeType(pInRaster, 0, ET_messages(ID_INTEGER), 0, 0) = False Then Exit Sub
            pConvertedRaster = ETG_ChangeDataType(pInRaster, strOutDir, strTempRasterName, ET_messages(ID_TEMP_RASTER), ET_messages(ID_INTEGER), False, False, strTitle)
            pInRaster = Nothing
            pInRaster = pConvertedRaster.CreateFullRaster
          End If

          'Read raster surface
          pOutFC = WindowInterop.CoreEngine.FeaturesTo3DRaster(pFC, pInRaster, strResultFile, sampleValue, mess)
          If Not pConvertedRaster Is Nothing Then
            Dim vbRes0 As Boolean = ETG_DeleteTempRaster(pConvertedRaster)
          End If
      End Select

      'write messes to log file
      If Not pOutFC Is Nothing Then
        ET_AddLayerToMap(pOutFC, pMap)
        m_frmLists.txtResult.Text = ET_messages(ID_DONE_MSG)
        ET_WriteLogEntry(ET_messages(ID_LOG_OPERATION_STATUS), strTitle, True)
        ET_WriteLogEntry(ET_messages(ID_LOG_MESSAGES), "", False)
      Else
        ' A message from the core engine takes priority over the generic failure text.
        If mess <> String.Empty Then
          m_frmLists.txtResult.Text = mess
        Else
          m_frmLists.txtResult.Text = ET_messages(ID_FAILED_MSG)
        End If
        ET_WriteLogEntry(ET_messages(ID_LOG_OPERATION_STATUS), strTitle, True)
        ET_WriteLogEntry(ET_messages(ID_LOG_MESSAGES), "", False)
      End If

      'display the message form
      m_frmLists.StartPosition = FormStartPosition.Manual : m_frmLists.Left = Me.Left : m_frmLists.Top = Me.Top
      ' The result form is modal, so this dialog closes only after the user dismisses it.
      vbRes = m_frmLists.ShowDialog()
      m_frmLists.Dispose()
      Me.Close()
      Exit Sub

    Catch ex As Exception
      MsgBox(ET_messages(ID_FAILED_MSG) & vbCrLf & ex.Message, , strTitle)
      Exit Sub
    Finally
      ' The document and map are released on every path, including early exits and exceptions.
      ETReleaseObject(pMMdoc)
      ETReleaseObject(pMap)
    End Try

  End Sub

  ''' <summary>
  ''' Choosing an input layer reveals the output and surface controls. The units label follows the
  ''' input layer's coordinate units, which the sampling distance is given in.
  ''' </summary>
  Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
    Dim pLay As IFeatureLayer
    Dim pFC As IFeatureClass
    Dim pGeo As IGeoDataset
    Dim pSRef As ISpatialReference
    pLay = ET_getLayer(cmbLay.Text)
    pFC = pLay.FeatureClass
    pGeo = pFC
    pSRef = pGeo.SpatialReference

    'set shape units and type
    UnitsLabel.Text = ET_GetCoordUnits(pSRef)

    labS1.Visible = True
    txtResult.Visible = True
    cmdResultShape.Visible = True
    labTIN.Visible = True
    cmbTINLay.Visible = True
    VerticesCheckBox.Visible = True
    'evaluate status
    WizardStatus()
  End Sub

  'shows the save data set dialog 
  Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
    'check if a layer is selected in the combo box
    If cmbLay.SelectedIndex < 0 Then
      MsgBox(ET_messages(ID_NO_INPUT_LAYER), , ET_messages(ID_WARNING_TITLE))
      Exit Sub
    End If

    'read the result feature class and exit if no file is selected
    If ChooseFeatureClassLocation(ET_messages(ID_RES_SHAPE), FC_Details, Me) = True Then
      txtResult.Text = FC_Details.fullName
    Else
      ' A cancelled save dialog clears the path, which disables Finish.
      txtResult.Text = String.Empty
    End If
      'evaluate status
      WizardStatus()
  End Sub

  'Set Wizard status (for finish button)
  Private Sub WizardStatus()
    ' This is run after every input change. It enables Finish only when input, output and surface
    ' are all set, and for a raster without vertex mode, a numeric sampling distance. It also
    ' shows or hides the sampling controls.
    If cmbLay.SelectedIndex < 0 Then
      MainWizard.CurrentPage.FinishEnabled = False
      Exit Sub
    End If

    If txtResult.Text = String.Empty Then
      MainWizard.CurrentPage.FinishEnabled = False
      Exit Sub
    End If

    'TIN selection
    If cmbTINLay.SelectedIndex < 0 Then
      MainWizard.CurrentPage.FinishEnabled = False
      Exit Sub
    End If

    Dim surfaceLay As String = cmbTINLay.Text
    Dim layerType As String = ET_SurfaceLayerType(surfaceLay)
    Select Case layerType
      Case ET_messages(LAY_RASTER)
        'Get sampling value
        If VerticesCheckBox.Checked = True Then
          SampleTextBox.Visible = False
          SampleLabel.Visible = False
          UnitsLabel.Visible = False
        Else
          SampleTextBox.Visible = True
          SampleLabel.Visible = True
          UnitsLabel.Visible = True
          ' Finish converts this text directly to Double, so non-numeric text must keep Finish
          ' disabled.
          If IsNumeric(SampleTextBox.Text) = False Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
          End If
        End If
      Case Else
        SampleTextBox.Visible = False
        SampleLabel.Visible = False
        UnitsLabel.Visible = False
    End Select
    ' Reached only when every check above has passed.
    MainWizard.CurrentPage.FinishEnabled = True
  End Sub

  Private Sub cmbTINLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTINLay.SelectedIndexChanged
    WizardStatus()
  End Sub

  Private Sub SampleTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SampleTextBox.KeyPress
    Dim IB As TextBox = CType(sender, TextBox)
    ' Keystrokes are filtered here, but IsNumeric in WizardStatus still guards the final text.
    e.Handled = FilterNumericKey(IB, (e.KeyChar), False)
  End Sub

  Private Sub SampleTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SampleTextBox.TextChanged
    WizardStatus()
  End Sub

  Private Sub VerticesCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles VerticesCheckBox.CheckedChanged
    WizardStatus()
  End Sub

#End Region

End Class
