' Runs a wizard that, depending on the mode string given to the constructor, either turns
' multipatch features into polygons ("mptpol") or builds multipatches from polygons and a TIN
' surface ("tinpatch" and "tinpatchchrs"). The constructor fills the layer combo boxes for the
' chosen mode and closes the form when no usable layers are found. The selection handlers and the
' result-location button all end in SetupFinish, which enables Finish only once every needed
' choice is made. cmdFinish_Click reads the output details stored in m_FCdetails, calls the
' matching CoreEngine method, adds the new class to the focus map, logs the outcome and shows a
' modal result form.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports NorlaTro
Imports App
Imports ETH = FenlaNia.ETHelperFunctions
Imports ETM = FenlaNia.ETMessages

Public Class frmMultipatchToFromPolygon
    ''' <summary>
    ''' Output feature class details, filled only through ChooseFeatureClassLocation in
    ''' cmdResultShape_Click and read by cmdFinish_Click; Finish cannot be enabled before a
    ''' successful choice has put its fullName into txtResult.
    ''' </summary>
    Dim m_FCdetails As ETH.FCdetails
    ''' <summary>
    ''' Mode string checked throughout the form; any value other than the three handled ones leaves
    ''' both combos empty and the captions unchanged.
    ''' </summary>
    Dim m_Function As String
    Public Sub New(ByVal sFun As String)
        MyBase.New()
        System.Windows.Forms.Application.DoEvents()
        Me.InitializeComponent()
        Me.m_Function = sFun
        Dim cColl As New Collection
        Dim bEnvUsed As Boolean
        Dim i As Integer
        bEnvUsed = False
        ' The engine is created lazily and kept on WindowInterop, so every later call in
        ' cmdFinish_Click depends on this line having run.
        If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_Core
        If Me.m_Function = "mptpol" Then
            ' bEnvUsed starts False and is passed to ET_GetProjectedFL; when it comes back True a
            ' warning is shown, but the dialog still continues.
            cColl = LayerFinder.ET_GetProjectedFL(ETM.ET_OBJ_MULTIPATCH, bEnvUsed)
            'check for no feature layers 
            If cColl Is Nothing Then
                MsgBox(ETM.ET_ERR_NO_INPUTFEATURE_DATA, , ETM.ET_TITLE_INPUTDATA)
                ' Exit Sub after Close skips the rest of the setup, so no captions or help texts
                ' are set for a form without input layers.
                Me.Close()
                Exit Sub
            End If
            If bEnvUsed = True Then
                MsgBox(ETM.ET_ERR_PROJECTEDWITHENV)
            End If
            'check for no filtered features
            If cColl.Count = 0 Then
                MsgBox(ETM.ET_ERR_NO_INPUTFEATURE_DATA, , ETM.ET_TITLE_INPUTDATA)
                Me.Close()
                Exit Sub
            End If
            ' VB Collection items are 1-based, hence the loop from 1 to Count.
            For i = 1 To cColl.Count
                Me.cmbLay.Items.Add(cColl.Item(i))
            Next
            Me.labS0.Text = ETM.ET_CPTN_MULTIPATCH_LAYER
            Me.Text = ETM.ET_CPTN_MULTIPATCH_POLYGON
            Me.MainWizard.HelpTitle = ETM.ET_CPTN_MULTIPATCH_POLYGON
            Me.ResultPage.HelpText = ETM.ET_HELP_MULTIPATCH_TO_POLYGON
        ElseIf Me.m_Function = "tinpatch" Then
            ' Polygon input layers go into cmbLay; a second lookup then fills cmbTINLay with
            ' surface layers.
            cColl = LayerFinder.ET_GetProjectedFL(ETM.ET_OBJ_POLYGON, bEnvUsed)
            'check for no feature layers 
            If cColl Is Nothing Then
                MsgBox(ETM.ET_ERR_NO_INPUTFEATURE_DATA, , ETM.ET_TITLE_INPUTDATA)
                Me.Close()
                Exit Sub
            End If
            If bEnvUsed = True Then
                MsgBox(ETM.ET_ERR_PROJECTEDWITHENV)
            End If
            'check for no filtered features
            If cColl.Count = 0 Then
                MsgBox(ETM.ET_ERR_NO_INPUTFEATURE_DATA, , ETM.ET_TITLE_INPUTDATA)
                Me.Close()
                Exit Sub
            End If
            For i = 1 To cColl.Count
                Me.cmbLay.Items.Add(cColl.Item(i))
            Next
            Dim iNoSel As Integer
            iNoSel = 0
            ' iNoSel is reset to 0 before the call; a positive value afterwards only raises a
            ' warning and does not stop the dialog.
            cColl = LayerFinder.ET_GfenlaNiaLayers(ETM.ET_OBJ_TINS, False, iNoSel)
            'check for no feature layers 
            If cColl Is Nothing Then
                MsgBox(ETM.ET_ERR_NO_INPUTFEATURE_DATA, , ETM.ET_TITLE_INPUTDATA)
                Me.Close()
                Exit Sub
            End If
            If iNoSel > 0 Then
                MsgBox(ETM.ET_WAR_NO_SELECTED_FOR_MULTIPLE)
            End If
            'check for no filtered features
            If cColl.Count = 0 Then
                MsgBox(ETM.ET_ERR_NO_INPUTFEATURE_DATA, , ETM.ET_TITLE_INPUTDATA)
                Me.Close()
                Exit Sub
            End If
            ' The TIN combo is cleared before it is filled so its items come only from this
            ' lookup.
            Me.cmbTINLay.Items.Clear()
            For i = 1 To cColl.Count
                Me.cmbTINLay.Items.Add(cColl.Item(i))
            Next
            Me.Text = ETM.ET_CPTN_POLY_TIN_MULTP
            Me.MainWizard.HelpTitle = ETM.ET_CPTN_POLY_TIN_MULTP
            Me.ResultPage.HelpText = ETM.ET_HELP_POLY_TIN_MULTP
        ElseIf Me.m_Function = "tinpatchchrs" Then
            ' Same layer setup as "tinpatch"; only the captions, help texts and the engine methods
            ' called on Finish differ.
            cColl = LayerFinder.ET_GetProjectedFL(ETM.ET_OBJ_POLYGON, bEnvUsed)
            'check for no feature layers 
            If cColl Is Nothing Then
                MsgBox(ETM.ET_ERR_NO_INPUTFEATURE_DATA, , ETM.ET_TITLE_INPUTDATA)
                Me.Close()
                Exit Sub
            End If
            If bEnvUsed = True Then
                MsgBox(ETM.ET_ERR_PROJECTEDWITHENV)
            End If
            'check for no filtered features
            If cColl.Count = 0 Then
                MsgBox(ETM.ET_ERR_NO_INPUTFEATURE_DATA, , ETM.ET_TITLE_INPUTDATA)
                Me.Close()
                Exit Sub
            End If
            For i = 1 To cColl.Count
                Me.cmbLay.Items.Add(cColl.Item(i))
            Next

            Dim iNoSel As Integer
            iNoSel = 0
            cColl = LayerFinder.ET_GfenlaNiaLayers(ETM.ET_OBJ_TINS, False, iNoSel)
            'check for no feature layers 
            If cColl Is Nothing Then
                MsgBox(ETM.ET_ERR_NO_INPUTFEATURE_DATA, , ETM.ET_TITLE_INPUTDATA)
                Me.Close()
                Exit Sub
            End If
            If iNoSel > 0 Then
                MsgBox(ETM.ET_WAR_NO_SELECTED_FOR_MULTIPLE)
            End If
            'check for no filtered features
            If cColl.Count = 0 Then
                MsgBox(ETM.ET_ERR_NO_INPUTFEATURE_DATA, , ETM.ET_TITLE_INPUTDATA)
                Me.Close()
                Exit Sub
            End If
            Me.cmbTINLay.Items.Clear()
            For i = 1 To cColl.Count
                Me.cmbTINLay.Items.Add(cColl.Item(i))
            Next
            Me.Text = ETM.ET_CPTN_POLY_TIN_MULTP_3D
            Me.MainWizard.HelpTitle = ETM.ET_CPTN_POLY_TIN_MULTP_3D
            Me.ResultPage.HelpText = ETM.ET_HELP_POLY_TIN_MULTP_3D
        End If

    End Sub

    ''' <summary>
    ''' F1 maps the mode to the same help topics as the wizard Help button, and does nothing for an
    ''' unknown mode.
    ''' </summary>
    Private Sub ET_KeyDown(ByVal o As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                If Me.m_Function = "mptpol" Then
                    HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, ETM.ET_TOPICID_MULTIPATCH_POLYGON)
                ElseIf Me.m_Function = "tinpatch" Then
                    HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, ETM.ET_TOPICID_MULTPATCH_PTIN)
                ElseIf Me.m_Function = "tinpatchchrs" Then
                    HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, ETM.ET_TOPICID_MULTPATCH_PTIN_3D)
                End If
        End Select
    End Sub
    Private Sub cmdHelp_Click() Handles MainWizard.HelpClick
        If Me.m_Function = "mptpol" Then
            HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, ETM.ET_TOPICID_MULTIPATCH_POLYGON)
        ElseIf Me.m_Function = "tinpatch" Then
            HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, ETM.ET_TOPICID_MULTPATCH_PTIN)
        ElseIf Me.m_Function = "tinpatchchrs" Then
            HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, ETM.ET_TOPICID_MULTPATCH_PTIN_3D)
        End If
    End Sub
    Private Sub cmdCancel_Click() Handles MainWizard.CancelClick
        ' The wizard closes only on Yes; No leaves it open with all choices kept.
        Dim c As MsgBoxResult = MsgBox(ETM.ET_QUE_EXIT, vbYesNo + vbQuestion, ETM.ET_TITLE_EXIT)
        Select Case c
            Case vbYes
                Me.Close()
        End Select
    End Sub
    Private Sub cmdBack_Click(ByVal sender As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext

    End Sub
    Private Sub cmdFinish_Click() Handles MainWizard.FinishClick
        ' m_App is the hosting application; the focus map taken from its document receives the
        ' result layer.
        Dim pApp As ESRI.ArcGIS.Framework.IApplication = m_App
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        Dim pFCLayer As IFeatureClass
        Dim sCaption As String = Me.Text
        Dim sInFCLayer As String = Me.cmbLay.Text
        Dim sResFCName As String
        ' Finish is only enabled after a location has been chosen, so m_FCdetails already holds
        ' the output name here.
        sResFCName = Me.m_FCdetails.fullName
        Dim pInFCLayer As IFeatureClass
        pFCLayer = Nothing

        Try
            ' When an existing class is to be replaced, it is deleted first; if that fails, a red
            ' message is shown and txtResult is cleared so Finish stays disabled until a new
            ' location is picked.
            If Me.m_FCdetails.classReplace = True Then
                If ET_DeleteFC(Me.m_FCdetails.locationPath, Me.m_FCdetails.baseName, Me.m_FCdetails.locationCategory) = False Then
                    Me.MainWizard.labDescription.Text = ETM.ET_ERR_FCEXISTS1 & Me.m_FCdetails.fullName & ETM.ET_ERR_FCEXISTS2
                    Me.MainWizard.labDescription.ForeColor = Color.Red
                    Me.txtResult.Text = ""
                    Exit Sub
                End If
            End If


            Dim sResult As String = String.Empty
            Dim sFN As String = "cmdFinish_Click"
            ' The success flag returned by the logger is stored but never checked.
            Dim bRes As Boolean = LogFile.ET_WriteLogEntry(ETM.ET_INF_LOG_ENTER_FUNC, sCaption, True)
            Dim frmF As New ResultForm
            frmF.Text = sCaption
            Dim pInLayer As IFeatureLayer
            ' The input layer is found again by the name shown in cmbLay; if the layer or its
            ' feature class is missing, the method returns quietly with no result form, while
            ' Finally still releases the map objects.
            pInLayer = LayerFinder.ET_getLayer(sInFCLayer)
            If pInLayer Is Nothing Then
                Exit Sub
            End If
            pInFCLayer = pInLayer.FeatureClass
            If pInFCLayer Is Nothing Then
                Exit Sub
            End If
            ' Each engine call returns the new feature class or Nothing, and may leave an
            ' explanatory message in sResult, which the failure branch shows.
            If Me.m_Function = "mptpol" Then
                pFCLayer = WindowInterop.CoreEngine.MultipatchToPolygon(pInFCLayer, sResFCName, sResult)
            ElseIf Me.m_Function = "tinpatch" Then

                Dim sTINLayName As String
                Dim sTINLayType As String
                Dim pTINdataset As ITin
                Dim pTinLayer As ITinLayer
                Dim pInFC As IFeatureClass
                Dim pInFCLay As IFeatureLayer
                sTINLayName = Me.cmbTINLay.Text
                ' The surface type decides the call: an ESRI TIN layer passes its ITin dataset,
                ' while a feature-class TIN passes its feature class. Any other type leaves
                ' pFCLayer as Nothing and takes the failure path.
                sTINLayType = LayerFinder.ET_SurfaceLayerType(sTINLayName)
                If sTINLayType = ETM.ET_OBJ_GTIN Then
                    pTinLayer = LayerFinder.ET_GetTinLayer(sTINLayName)
                    If pTinLayer Is Nothing Then
                        Exit Sub
                    End If
                    pTINdataset = pTinLayer.Dataset
                    pFCLayer = WindowInterop.CoreEngine.PolygonToMultipatchEsriTin(pInFCLayer, pTINdataset, sResFCName, sResult)
                ElseIf sTINLayType = ETM.ET_OBJ_GFCTIN Then
                    pInFCLay = LayerFinder.ET_getLayer(sTINLayName)
                    If pInFCLay Is Nothing Then
                        Exit Sub
                    End If
                    pInFC = pInFCLay.FeatureClass
                    pFCLayer = WindowInterop.CoreEngine.PolygonToMultipatchETTin(pInFCLayer, pInFC, sResFCName, sResult)
                End If
            ElseIf Me.m_Function = "tinpatchchrs" Then
                ' Same TIN dispatch as "tinpatch", but the Polygon3DChars engine methods are
                ' called.
                Dim sTINLayName As String
                Dim sTINLayType As String
                Dim pTINdataset As ITin
                Dim pTinLayer As ITinLayer
                Dim pInFC As IFeatureClass
                Dim pInFCLay As IFeatureLayer
                sTINLayName = Me.cmbTINLay.Text
                sTINLayType = LayerFinder.ET_SurfaceLayerType(sTINLayName)
                If sTINLayType = ETM.ET_OBJ_GTIN Then
                    pTinLayer = LayerFinder.ET_GetTinLayer(sTINLayName)
                    If pTinLayer Is Nothing Then
                        Exit Sub
                    End If
                    pTINdataset = pTinLayer.Dataset
                    pFCLayer = WindowInterop.CoreEngine.Polygon3DCharsEsriTin(pInFCLayer, pTINdataset, sResFCName, sResult)
                ElseIf sTINLayType = ETM.ET_OBJ_GFCTIN Then
                    pInFCLay = LayerFinder.ET_getLayer(sTINLayName)
                    If pInFCLay Is Nothing Then
                        Exit Sub
                    End If
                    pInFC = pInFCLay.FeatureClass
                    pFCLayer = WindowInterop.CoreEngine.Polygon3DCharsETTin(pInFCLayer, pInFC, sResFCName, sResult)
                End If
            End If

            ' On success the class is added to the map and an OK entry plus a blank separator line
            ' are logged; on failure the engine message is shown, or a generic text if it is
            ' empty.
            If Not pFCLayer Is Nothing Then
                Call LayerFinder.ET_AddLayerToMap(pFCLayer, pMap)
                frmF.dwf.Text = ETM.ET_LOG_SUCCESS
                bRes = LogFile.ET_WriteLogEntry(ETM.ET_INF_LOG_OK, sCaption, True)
                bRes = LogFile.ET_WriteLogEntry(ETM.ET_ERR_BLANK, "", False)

            Else
                If sResult = String.Empty Then
                    frmF.dwf.Text = ETM.ET_ERR_OP_NOT_COMPLETED_1
                Else
                    frmF.dwf.Text = sResult
                End If
                bRes = LogFile.ET_WriteLogEntry(ETM.ET_LOG_FAILED_FORM, sCaption, True)
                bRes = LogFile.ET_WriteLogEntry(ETM.ET_ERR_BLANK, "", False)
            End If

            ' The result form opens at the wizard's top-left corner; after it is dismissed the
            ' wizard closes whatever the outcome.
            frmF.StartPosition = FormStartPosition.Manual
            frmF.Left = Me.Left
            frmF.Top = Me.Top
            Dim r As DialogResult = frmF.ShowDialog()
            Me.Close()
        Catch ex As Exception
            ' Any exception is shown to the user, and the logging below has its own Try so that a
            ' failure to log cannot escape the handler.
            MsgBox(ex.Message, vbCritical, sCaption)
            Try
                LogFile.ET_WriteLogEntry(ETM.ET_LOG_FAILED_FORM, sCaption, True)
                LogFile.ET_WriteLogEntry(ETM.ET_ERR_BLANK, "", False)
            Catch
            End Try
        Finally
            ' Runs on every exit from the Try, including the early Exit Sub returns; pMxDoc and
            ' pMap are assigned before the Try, so they are set here.
            SpatialFunctions.ETReleaseObject(pMxDoc)
            SpatialFunctions.ETReleaseObject(pMap)

        End Try
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        ' Picking an input layer reveals the result-location controls; the TIN controls are
        ' revealed only in the two TIN modes.
        Me.labS1.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True
        If Not Me.m_Function = "mptpol" Then
            Me.labTIN.Visible = True
            Me.cmbTINLay.Visible = True
        End If
        SetupFinish()
    End Sub
    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' A location is chosen only after an input layer is picked; without one, a message is
        ' shown and m_FCdetails is left untouched.
        If Me.cmbLay.SelectedIndex < 0 Then
            Dim b As MsgBoxResult = MsgBox(ETM.ET_ERR_NO_INPUT_LAYER, , "")
            Exit Sub
        End If
        If ChooseFeatureClassLocation(ETM.ET_PATH_POLYGON, Me.m_FCdetails, Me) = True Then
            Me.txtResult.Text = Me.m_FCdetails.fullName
        Else
            ' On cancel or failure the text is emptied, which makes SetupFinish disable Finish.
            Me.txtResult.Text = String.Empty
        End If
        SetupFinish()
    End Sub
    ''' <summary>
    ''' Recomputes the Finish button from the current choices. For example, in "tinpatch" with an
    ''' input layer and a result name chosen but no TIN selected, the TIN check fails and Finish
    ''' stays disabled; in "mptpol" the TIN check is skipped.
    ''' </summary>
    Private Sub SetupFinish()
        If Me.cmbLay.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If Me.txtResult.Text = String.Empty Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If Not Me.m_Function = "mptpol" Then
            If Me.cmbTINLay.SelectedIndex < 0 Then
                Me.MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If
        Me.MainWizard.CurrentPage.FinishEnabled = True
    End Sub
    Private Sub cmbTINLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTINLay.SelectedIndexChanged
        ' A TIN choice can complete the set of needed inputs, so Finish is re-evaluated here as
        ' well.
        SetupFinish()
    End Sub
End Class
