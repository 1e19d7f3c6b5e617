' Runs a zonal-statistics wizard: the user picks a feature layer and a raster layer from the
' current map, chooses an output feature class and a field prefix, and the result is added to the
' map. The constructor fills the two layer combo boxes and closes the form when either lookup
' returns nothing or an empty collection. Every change to a selection or to the output name goes
' through changeWizardProperty, which decides whether Finish is enabled. On Finish, any existing
' output is deleted first. The raster's data type is converted into a temporary dataset when
' needed, the core engine runs, the temporary raster is deleted, log entries are written, and a
' results dialog is shown before the wizard closes.
Imports ETS30_100
Imports App

Imports ESRI.ArcGIS.Geodatabase

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI


Public Class frmZonalStatistics


#Region "Form's local variables"
    ''' <summary>
    ''' Filled by ChooseFeatureClassLocation when the output button is clicked. Finish reads the
    ''' output's full name, location, base name, category and whether an existing class must be
    ''' replaced.
    ''' </summary>
    Private m_CFDetails As ETHelperFunctions.FCdetails
#End Region

    Public Sub New()
        '----------------------------
        ' Purpose: Form overwritten New event
        '-----------------------------
        Application.DoEvents()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim bolHasZ As Boolean, iReply As Integer, FCollection As Collection
        Dim i As Integer
        bolHasZ = False
        FCollection = New Collection
        ' Creates the shared engine only once, so the ZonalStatistics call in the Finish handler
        ' always finds an instance.
        If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS_Core

        '-----------------
        ' load feature layers
        FCollection = LayerFinder.ET_GetProjectedFL(StringTable.sw(50994), bolHasZ)
        ' A missing collection and an empty one are handled the same way: a message is shown and
        ' the form closes without filling any combo box.
        If FCollection Is Nothing Then
            '-----------------------------
            ' no feature layers present in Table Of Content
            MsgBox(StringTable.sw(82996), MsgBoxStyle.OkOnly, StringTable.sw(83055))
            Me.Close()
            Exit Sub
        End If
        ' The lookup sets bolHasZ; a Z-aware layer only produces a warning, and loading continues.
        If bolHasZ Then
            MsgBox(StringTable.sw(120258))
        End If
        If FCollection.Count = 0 Then
            MsgBox(StringTable.sw(82996), MsgBoxStyle.OkOnly, StringTable.sw(83055))
            Me.Close()
            Exit Sub
        End If
        ' fill combo box
        For i = 1 To FCollection.Count
            ' The VB Collection is 1-based, so the loop runs from 1 to Count inclusive.
            Me.cmbLay.Items.Add(FCollection.Item(i))
        Next
        ' surface layers
        iReply = 0
        ' The collection variable is reused for the surface layers. A positive iReply returned by
        ' the lookup triggers a warning but does not stop loading.
        FCollection = LayerFinder.ET_GfenlaNiaLayers(StringTable.sw(45294), False, iReply)
        If FCollection Is Nothing Then
            '-----------------------------
            ' no surface layers present in Table Of Content
            MsgBox(StringTable.sw(82996), MsgBoxStyle.OkOnly, StringTable.sw(83055))
            Me.Close()
            Exit Sub
        End If
        If iReply > 0 Then
            MsgBox(StringTable.sw(120600))
        End If
        If FCollection.Count = 0 Then
            MsgBox(StringTable.sw(82996), MsgBoxStyle.OkOnly, StringTable.sw(83055))
            Me.Close()
            Exit Sub
        End If
        ' fill combo box
        Me.cmbRasterLay.Items.Clear()
        For i = 1 To FCollection.Count
            Me.cmbRasterLay.Items.Add(FCollection.Item(i))
        Next
        ' The window title also serves as the function name in the Finish handler, for log entries
        ' and message box captions.
        Me.Text = StringTable.sw(26380)
        Me.SurveyWizard.HelpTitle = StringTable.sw(26380)
        Me.SettingsPage.HelpText = StringTable.sw(26413)
    End Sub

#Region "Handles help-help context"
    Private Sub frmZonalStatistics_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        '----------------------------------
        ' Purpose: handles Key Down event
        ' Input: sender, e (Event variable)
        '----------------------------------
        Select Case e.KeyCode
            ' F1 opens the same help topic as the wizard's Help button.
            Case System.Windows.Forms.Keys.F1 ' shows help
                '----------------------------------
                HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, StringTable.sw(145158))
        End Select
    End Sub
#End Region


#Region "Wizard's interf procedures"
    Private Sub Wizard1_HelpClick() Handles SurveyWizard.HelpClick
        '------------------
        ' Purpose: handles Help button click event
        '--------------------
        HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, StringTable.sw(145158))

    End Sub

    Private Sub Wizard1_CancelClick() Handles SurveyWizard.CancelClick
        Dim iReply As Integer

        ' The wizard closes only on Yes; No leaves every selection as it was.
        iReply = MsgBox(StringTable.sw(50884), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, StringTable.sw(50969))
        If iReply = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal NewPage As NorlaTro.WizardPage) Handles SurveyWizard.OnMoveNext

    End Sub

    Private Sub Wizard1_FinishClick() Handles SurveyWizard.FinishClick
        Dim pApp As IApplication
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap

        ' The focus map of the host's active document receives the output layer; the document and
        ' map references are released in the Finally block.
        pApp = ETHelperFunctions.m_App
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap

        Dim sFunctionName As String
        Dim pFeatClass As IFeatureClass
        Dim sValueField As String
        Dim sResultTable As String

        ' cmbLay.Text holds the selected feature layer's name, which is resolved to a layer
        ' further down despite the variable name.
        sFunctionName = Me.Text
        sValueField = cmbLay.Text
        sResultTable = m_CFDetails.fullName

        pFeatClass = Nothing

        ' The Finally block releases pMxDoc and pMap on every path, including the early Exit Sub
        ' returns and caught exceptions.
        Try
            ' If replacement was requested and the delete fails, the error is shown in red in the
            ' wizard and the output box is cleared. Nothing further runs, so no engine call or log
            ' entry happens.
            If m_CFDetails.classReplace Then
                If Not ETHelperFunctions.ET_DeleteFC(m_CFDetails.locationPath, m_CFDetails.baseName, m_CFDetails.locationCategory) Then
                    Me.SurveyWizard.labDescription.Text = StringTable.sw(30255) & m_CFDetails.fullName & StringTable.sw(118189)
                    Me.SurveyWizard.labDescription.ForeColor = Color.Red
                    Me.txtResult.Text = ""
                    Exit Sub
                End If
            End If

            Dim sCategoryName, sGP_RetMsg As String
            Dim bOk As Boolean
            Dim pOutFeatClass As IFeatureClass
            Dim sValueFieldRaster, sPrefix As String

            Dim frmResults As ResultForm 'for results form
            Dim sErrorMsg As String = String.Empty

            'Assign names and Category name
            sCategoryName = StringTable.sw(28968)

            ' Start results form and write first log file line
            '**************************************
            Dim sLogMsg, sModule As String
            Dim bAddDetails As Boolean
            sModule = StringTable.sw(29319)
            bAddDetails = True
            ' The opening log entry records the module and the function name with details.
            bOk = LogFile.ET_WriteLogEntry(sModule, sFunctionName, bAddDetails)

            ' The results form is created before the layers are resolved, so the early exits below
            ' leave without showing it and without closing the wizard.
            frmResults = New ResultForm
            frmResults.Text = sFunctionName


            Dim pFLayer As IFeatureLayer
            pFLayer = LayerFinder.ET_getLayer(sValueField)
            If pFLayer Is Nothing Then
                Exit Sub
            End If
            pFeatClass = pFLayer.FeatureClass
            If pFeatClass Is Nothing Then
                Exit Sub
            End If

            sValueFieldRaster = Me.cmbRasterLay.Text
            Dim pRLayer As IRasterLayer
            pRLayer = LayerFinder.ET_GetRasterLayer(CType(sValueFieldRaster, String))

            If pRLayer Is Nothing Then
                Exit Sub
            End If
            sPrefix = Me.PrefixBox.Text

            '*************************************************************
            ' change the data type if needed
            Dim pInRaster As IRaster
            Dim sOutRaster As String
            Dim sWorkspace As String
            Dim bDeleted As Boolean
            Dim pOutDS As IRasterDataset2
            Dim dLowValue, dHighValue As Double
            pInRaster = RasterHelpers.ETG_OpenRasterFromLayer(pRLayer)
            pOutDS = Nothing
            ' When a conversion is needed and possible, the raster is copied into a temporary
            ' dataset in the workspace returned by LicenseChecks.cc(), and the engine then reads
            ' from that copy. If the conversion is not possible, the original raster is passed on
            ' unchanged.
            If GridUtilities.ETG_NeedToChangeType(pInRaster) = True Then
                sWorkspace = LicenseChecks.cc()
                sOutRaster = RasterFileUtils.ETG_GetTempRasterName(StringTable.sw(30896), "")
                dLowValue = 0
                dHighValue = 0
                If GridUtilities.ETG_CanChangeType(pInRaster, 0, StringTable.sw(30923), dLowValue, dHighValue) = True Then
                    pOutDS = GridUtilities.ETG_ChangeDataType(pInRaster, sWorkspace, sOutRaster, StringTable.sw(30896), StringTable.sw(30923), False, False, sFunctionName, StringTable.sw(30932))
                    pInRaster = Nothing
                    ' The full raster is built from the converted dataset, and the temporary
                    ' dataset is deleted only after the engine has used it.
                    pInRaster = pOutDS.CreateFullRaster
                End If
            End If
            '*************************************************************

            pOutFeatClass = WindowInterop.CoreEngine.ZonalStatistics(pFeatClass, pInRaster, sResultTable, sPrefix, sErrorMsg)
            ' pOutDS is set only when a conversion took place, so the temporary dataset is deleted
            ' only in that case, and only after the engine has finished reading it.
            If Not pOutDS Is Nothing Then
                bDeleted = RasterFileUtils.ETG_DeleteTempRaster(pOutDS)
            End If

            ' On success the output layer is added to the map and two log entries are written: the
            ' first with details, the second without details and with an empty message. On
            ' failure, the engine's error text is shown if it set one; otherwise a generic message
            ' is shown.
            If Not (pOutFeatClass Is Nothing) Then
                LayerFinder.ET_AddLayerToMap(pOutFeatClass, pMap)

                frmResults.dwf.Text = StringTable.sw(83838)

                sLogMsg = StringTable.sw(83907)
                bAddDetails = True
                bOk = LogFile.ET_WriteLogEntry(sLogMsg, sFunctionName, bAddDetails)
                sLogMsg = StringTable.sw(83943)
                sGP_RetMsg = "" ' string is empty because details were processed above
                bAddDetails = False
                bOk = LogFile.ET_WriteLogEntry(sLogMsg, sGP_RetMsg, bAddDetails)
            Else
                If sErrorMsg = String.Empty Then
                    frmResults.dwf.Text = StringTable.sw(85285)
                Else
                    frmResults.dwf.Text = sErrorMsg
                End If
                sGP_RetMsg = StringTable.sw(84143)
                bAddDetails = True
                LogFile.ET_WriteLogEntry(sGP_RetMsg, sFunctionName, bAddDetails)
                sGP_RetMsg = StringTable.sw(83943)
                sLogMsg = ""
                bAddDetails = False
                LogFile.ET_WriteLogEntry(sGP_RetMsg, sLogMsg, bAddDetails)
            End If


            ' The results dialog opens at the wizard's position. The wizard closes only after the
            ' user dismisses that dialog.
            frmResults.StartPosition = FormStartPosition.Manual
            frmResults.Left = Me.Left
            frmResults.Top = Me.Top

            Dim iRet As DialogResult = frmResults.ShowDialog()
            Me.Close()

        Catch ex As Exception
            ' Any exception is reported in a message box captioned with the function name, and the
            ' wizard stays open so the user can retry.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, sFunctionName)
        Finally
            '----------------------------
            SpatialFunctions.ETReleaseObject(pMxDoc)
            SpatialFunctions.ETReleaseObject(pMap)
        End Try
    End Sub

#End Region

#Region "Form's interf procedures"
    ''' <summary>
    ''' Choosing a feature layer makes the raster, prefix and output controls visible, then
    ''' re-evaluates whether Finish is available.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        labS1.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True
        Me.labTIN.Visible = True
        Me.cmbRasterLay.Visible = True
        Me.PrefixBox.Visible = True
        Me.PrefixLabel.Visible = True
        changeWizardProperty()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        '-----------------------------------
        ' Purpose: this event handles click event for create a new shapefile command button
        ' Input: sender, e (Click events argument variables)
        '-----------------------------------
        Dim i As Integer
        ' An output location can be chosen only after a feature layer is selected.
        i = Me.cmbLay.SelectedIndex
        If i < 0 Then
            MsgBox(StringTable.sw(85507), MsgBoxStyle.OkOnly, StringTable.sw(214))
            Exit Sub
        End If

        ' If the location dialog is cancelled or fails, the output text is cleared, which keeps
        ' Finish disabled.
        If ETHelperFunctions.ChooseFeatureClassLocation(StringTable.sw(76822), m_CFDetails, Me) Then
            Me.txtResult.Text = m_CFDetails.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If
        changeWizardProperty()

    End Sub

    ''' <summary>
    ''' Finish is enabled only when a feature layer is selected, the output name is not empty and a
    ''' raster layer is selected. The checks run in that order and stop at the first one that fails.
    ''' For example, with both layers chosen but no output name set, Finish stays disabled.
    ''' </summary>
    Private Sub changeWizardProperty()


        Dim i As Integer
        If Me.cmbLay.SelectedIndex < 0 Then
            Me.SurveyWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If Me.txtResult.Text = String.Empty Then
            Me.SurveyWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        i = Me.cmbRasterLay.SelectedIndex
        If i < 0 Then
            Me.SurveyWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Me.SurveyWizard.CurrentPage.FinishEnabled = True

    End Sub

    ''' <summary>
    ''' A raster selection change re-checks the Finish conditions, like the other two triggers.
    ''' </summary>
    Private Sub cmbRasterLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRasterLay.SelectedIndexChanged
        changeWizardProperty()
    End Sub


#End Region


End Class
