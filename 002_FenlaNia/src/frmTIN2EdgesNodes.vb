' A wizard dialog in which the user picks a surface layer from the map and an output feature
' class, then builds edge, node or peak-and-sink features from it through the shared core engine.
' The string passed to the constructor is kept in FunctionName, and every handler reads it to
' choose captions, combo entries, help topics and the engine method to call. The layer combo and
' the output-location button both feed ETEnableFinishButton, so Finish is enabled only after both
' are set. On Finish, the output details stored by the location chooser decide where the result
' goes. The new class is added to the focus map, and a modal result form reports the outcome.
Imports App

Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem

Public Class frmTIN2EdgesNodes

#Region "Members"
    ''' <summary>
    ''' Filled by ChooseFeatureClassLocation in cmdResultShape_Click and read in Wizard1_FinishClick
    ''' for the output name, the replace flag and the location used when deleting an existing class.
    ''' </summary>
    Dim m_ResultFCDetails As ETHelperFunctions.FCdetails
    ''' <summary>
    ''' Holds the constructor argument; it is compared with three StringTable entries, and a value
    ''' matching none of them leaves the default captions and an empty type combo.
    ''' </summary>
    Dim FunctionName As String
#End Region

#Region "Form Events"
    Public Sub New(ByVal sFun As String)
        System.Windows.Forms.Application.DoEvents()

        InitializeComponent()

        FunctionName = sFun
        Dim colLayers As New Collection

        ' Both a Nothing result and an empty collection lead to the same message and close the
        ' form before any control is filled.
        colLayers = LayerFinder.ET_GfenlaNiaLayers(StringTable.sw(94148), False, 0)

        If colLayers Is Nothing Then
            Dim m = MsgBox(StringTable.sw(82996), MsgBoxStyle.OkOnly, StringTable.sw(83055))
            Me.Close()
            Exit Sub
        End If

        If colLayers.Count = 0 Then
            Dim m = MsgBox(StringTable.sw(82996), MsgBoxStyle.OkOnly, StringTable.sw(83055))
            Me.Close()
            Exit Sub
        End If

        ' The VB Collection is 1-based, so the loop runs from 1 to Count inclusive.
        For i As Integer = 1 To colLayers.Count
            cmbLay.Items.Add(colLayers.Item(i))
        Next

        ' The engine is created on first use and kept in WindowInterop, so later forms reuse the
        ' same instance.
        If WindowInterop.CoreEngine Is Nothing Then _
            WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass

        ' Only the first and third cases fill the type combo; the second adds no entries, which
        ' matches cmbLay_SelectedIndexChanged keeping the type controls hidden for that function.
        Select Case FunctionName
            Case StringTable.sw(108372)
                Me.Text = StringTable.sw(108347)
                MainWizard.HelpTitle = StringTable.sw(108347)
                ResultPage.HelpText = StringTable.sw(122690)
                Dim Threeodele As Integer = TypeComboBox.Items.Add(StringTable.sw(28743))
                TypeComboBox.Items.Add(StringTable.sw(28750))
                Dim fullodel As Integer = TypeComboBox.Items.Add(StringTable.sw(28765))
                Dim triodeel As Integer = TypeComboBox.Items.Add(StringTable.sw(28774))
                TypeComboBox.Text = StringTable.sw(28743)
                TypeLabel.Text = StringTable.sw(122352)
            Case StringTable.sw(108408)
                Me.Text = StringTable.sw(108383)
                MainWizard.HelpTitle = StringTable.sw(108383)
                ResultPage.HelpText = StringTable.sw(123046)
            Case StringTable.sw(108788)
                Me.Text = StringTable.sw(123302)
                MainWizard.HelpTitle = StringTable.sw(123302)
                ResultPage.HelpText = StringTable.sw(123351)
                TypeComboBox.Items.Add(StringTable.sw(122647))
                Dim fullodel As Integer = TypeComboBox.Items.Add(StringTable.sw(123607))
                TypeComboBox.Text = StringTable.sw(122647)
                TypeLabel.Text = StringTable.sw(123652)
        End Select

    End Sub

    ''' <summary>
    ''' F1 opens the same help topic per function as the wizard's Help button.
    ''' </summary>
    Private Sub frmTIN2EdgesNodes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                If FunctionName = StringTable.sw(108372) Then
                    HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, StringTable.sw(122542))
                ElseIf FunctionName = StringTable.sw(108408) Then
                    HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, StringTable.sw(122577))
                ElseIf FunctionName = StringTable.sw(108788) Then
                    HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, StringTable.sw(122612))
                End If

        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles MainWizard.HelpClick
        Select Case FunctionName
            Case StringTable.sw(108372)
                HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, StringTable.sw(122542))
            Case StringTable.sw(108408)
                HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, StringTable.sw(122577))
            Case StringTable.sw(108788)
                HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, StringTable.sw(122612))
        End Select
    End Sub

    Private Sub Wizard1_CancelClick() Handles MainWizard.CancelClick
        ' Yes closes the wizard; No returns and leaves every entry unchanged.
        Dim message As Integer = MsgBox(StringTable.sw(50884), MsgBoxStyle.Question + MsgBoxStyle.YesNo, StringTable.sw(50969))
        Select Case message
            Case MsgBoxResult.Yes
                Me.Close()
            Case MsgBoxResult.No
                Exit Sub
        End Select
    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal PageIndex As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
    End Sub

    Private Sub Wizard1_FinishClick() Handles MainWizard.FinishClick

        Dim pApp As IApplication = ETHelperFunctions.m_App
        Dim pMxDoc As IMxDocument = CType(pApp.Document, IMxDocument)
        Dim pMap As IMap = pMxDoc.FocusMap
        Dim pNewFC As IFeatureClass
        Dim PrivTINLayername As String
        Try
            pNewFC = Nothing

            Dim sTemp As String = Me.Text
            Dim Tin As String = cmbLay.Text

            Dim f As String = m_ResultFCDetails.fullName

            Dim scls As String

            ' When the chosen output replaces an existing class, that class is deleted before
            ' anything is built; if deletion fails, a red message is shown, the output path is
            ' cleared and the run stops.
            If m_ResultFCDetails.classReplace = True Then
                If ETHelperFunctions.ET_DeleteFC(m_ResultFCDetails.locationPath, m_ResultFCDetails.baseName, m_ResultFCDetails.locationCategory) = False Then
                    MainWizard.labDescription.Text = StringTable.sw(30255) & m_ResultFCDetails.fullName & StringTable.sw(118189)
                    MainWizard.labDescription.ForeColor = Color.Red
                    Me.txtResult.Text = ""
                    Exit Sub
                End If
            End If

            Dim bCoinct As Boolean
            Dim bFull As Boolean

            Dim Our_type As String = TypeComboBox.Text
            ' bCoinct is true only when the combo shows the entry that the third function's setup
            ' adds first; it is passed only to the peak-and-sink engine calls.
            If TypeComboBox.Text = StringTable.sw(122647) Then
                bCoinct = True
            Else
                bCoinct = False
            End If
            bFull = ZCheckBox.Checked

            ' The surface type selects the source. One type reads the TIN dataset from a TIN
            ' layer, the other reads the feature class of a feature layer. Any other type calls no
            ' engine method, leaves pNewFC as Nothing and is reported as a failure.
            Dim tintype As String = LayerFinder.ET_SurfaceLayerType(Tin)
            ' Handed to every engine call; if it is non-empty afterwards and no class came back,
            ' its text replaces the generic failure status.
            PrivTINLayername = String.Empty
            scls = StringTable.sw(28968)
            Dim pMetadata As ITinLayer
            Dim pTinDataset As ITin
            Dim pFeatClass As IFeatureClass
            Dim pLayer As IFeatureLayer
            LogFile.ET_WriteLogEntry(StringTable.sw(29319), sTemp, True)
            Dim pfrmT2F As New ResultForm()
            pfrmT2F.Text = sTemp

            If tintype = StringTable.sw(45307) Then
                pMetadata = LayerFinder.ET_GetTinLayer(Tin)
                ' Exit Sub inside Try still runs the Finally block, but no result form is shown
                ' and the wizard stays open.
                If pMetadata Is Nothing Then Exit Sub
                pTinDataset = pMetadata.Dataset

                If FunctionName = StringTable.sw(108372) Then
                    ' Only the edge methods receive the type text, while both peak-and-sink
                    ' methods receive bCoinct instead.
                    pNewFC = WindowInterop.CoreEngine.EdgesFromEsriTin(pTinDataset, f, bFull, Our_type, PrivTINLayername)

                ElseIf FunctionName = StringTable.sw(108408) Then
                    pNewFC = WindowInterop.CoreEngine.NodesFromEsriTin(pTinDataset, f, bFull, PrivTINLayername)

                ElseIf FunctionName = StringTable.sw(108788) Then
                    pNewFC = WindowInterop.CoreEngine.PeaksAndSinksFromEsriTin(pTinDataset, f, bFull, bCoinct, PrivTINLayername)

                End If

            ElseIf tintype = StringTable.sw(45314) Then  'Master TIN
                pLayer = LayerFinder.ET_getLayer(Tin)
                If pLayer Is Nothing Then Exit Sub
                pFeatClass = pLayer.FeatureClass
                If FunctionName = StringTable.sw(108372) Then
                    pNewFC = WindowInterop.CoreEngine.EdgesFromETTin(pFeatClass, f, bFull, PrivTINLayername)
                ElseIf FunctionName = StringTable.sw(108408) Then
                    pNewFC = WindowInterop.CoreEngine.NodesFromETTin(pFeatClass, f, bFull, PrivTINLayername)
                ElseIf FunctionName = StringTable.sw(108788) Then
                    pNewFC = WindowInterop.CoreEngine.PeaksAndSinksFromETTin(pFeatClass, f, bFull, bCoinct, PrivTINLayername)

                End If
            End If

            ' A non-Nothing class counts as success and is added to the focus map; either way two
            ' log entries are written with the form caption.
            If Not (pNewFC Is Nothing) Then
                LayerFinder.ET_AddLayerToMap(pNewFC, pMap)
                pfrmT2F.strStatusLabel.Text = StringTable.sw(83838)
                LogFile.ET_WriteLogEntry(StringTable.sw(83907), sTemp, True)
                LogFile.ET_WriteLogEntry(StringTable.sw(83943), "", False)
            Else
                If PrivTINLayername = String.Empty Then
                    pfrmT2F.strStatusLabel.Text = StringTable.sw(85285)
                Else
                    pfrmT2F.strStatusLabel.Text = PrivTINLayername
                End If
                LogFile.ET_WriteLogEntry(StringTable.sw(84143), sTemp, True)
                LogFile.ET_WriteLogEntry(StringTable.sw(83943), "", False)
            End If

            ' Manual positioning places the result form at the wizard's top-left corner.
            pfrmT2F.StartPosition = FormStartPosition.Manual
            pfrmT2F.Left = Me.Left
            pfrmT2F.Top = Me.Top

            ' The result form is modal, so it is disposed and the wizard closed only after the
            ' user dismisses it.
            Dim Res As DialogResult = pfrmT2F.ShowDialog()
            pfrmT2F.Dispose()

            Me.Close()

        Catch ex As Exception
            ' On any exception, the message is logged and shown, and the wizard stays open so the
            ' user can retry.
            LogFile.ET_WriteLogEntry(StringTable.sw(84143), Me.Text, True)
            LogFile.ET_WriteLogEntry(ex.Message, "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        Finally
            ' Runs on every exit path, including the early Exit Sub calls, so the document and map
            ' references are always handed to the release helper.
            SpatialFunctions.ETReleaseObject(pMxDoc) : SpatialFunctions.ETReleaseObject(pMap)
        End Try
    End Sub

    ''' <summary>
    ''' The output and option controls stay hidden until a layer is picked.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        SecondaryLabel.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        Me.ZCheckBox.Visible = True

        ' The type controls are shown for every function except the one whose setup adds no type
        ' entries.
        If FunctionName <> StringTable.sw(108408) Then
            Me.TypeLabel.Visible = True
            Me.TypeComboBox.Visible = True
        End If
        ETEnableFinishButton()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click

        ' An output location is accepted only after a layer is chosen.
        If cmbLay.SelectedIndex < 0 Then
            Dim message As Integer = MsgBox(StringTable.sw(85507), MsgBoxStyle.OkOnly, _
                                        StringTable.sw(214))
            Exit Sub
        End If

        ' If the chooser returns False, the path text is cleared, so Finish becomes disabled
        ' again.
        If ETHelperFunctions.ChooseFeatureClassLocation(StringTable.sw(76822), m_ResultFCDetails, Me) Then
            txtResult.Text = m_ResultFCDetails.fullName
        Else
            txtResult.Text = String.Empty
        End If
        ETEnableFinishButton()
    End Sub

    ''' <summary>
    ''' Finish requires both a selected layer and a non-empty output path; for example, if a layer
    ''' is chosen but the location dialog is cancelled, the empty text keeps Finish disabled.
    ''' </summary>
    Private Sub ETEnableFinishButton()
        If cmbLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If txtResult.Text = String.Empty Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        MainWizard.CurrentPage.FinishEnabled = True
    End Sub
#End Region
End Class
