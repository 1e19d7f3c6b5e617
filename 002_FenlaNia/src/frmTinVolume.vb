' A wizard dialog that works out volume figures for a chosen surface layer against a level the
' user types, then writes the results to a text file. The constructor fills the layer list and
' makes sure the shared core engine in WindowInterop.CoreEngine exists. Choosing a layer, picking
' an output file and editing the level all call CheckFinished, which gates the Finish button.
' FinishClick picks one of two engine volume methods by the layer's type string, creates or
' appends the result file, logs the outcome and shows ResultForm before the wizard closes.
Imports System.IO
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports App

Public Class frmTinVolume

    Private FCT As ETHelperFunctions.FCdetails


    Public Sub New()

        MyBase.New()

        System.Windows.Forms.Application.DoEvents()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Dim i As Integer
        Dim SurfArr As Collection = New Collection
        ' The returned Collection is 1-based, so the fill loop runs from 1 to Count; Nothing and
        ' an empty collection both show the same message and close the form.
        SurfArr = LayerFinder.ET_GfenlaNiaLayers(ie012slo23, False, 0)
        If SurfArr Is Nothing Then
            Dim Answer As MsgBoxResult
            Answer = MsgBox(ie012slo23a, vbOKOnly, ie012slo23b)
            Me.Close()
            Exit Sub
        ElseIf SurfArr.Count = 0 Then
            Dim Answer As MsgBoxResult
            Answer = MsgBox(ie012slo23a, vbOKOnly, ie012slo23b)
            Me.Close()
            Exit Sub
        End If
        For i = 1 To SurfArr.Count
            cmbLay.Items.Add(SurfArr(i))
        Next

        ' The engine is created only when none is set yet, so an existing shared instance is
        ' reused and FinishClick always has one to call.
        Dim coreObject As ETS30_100.ETS_Core = WindowInterop.CoreEngine


        If coreObject Is Nothing Then
            WindowInterop.CoreEngine = New ETS30_100.ETS_Core
        End If

        ' set the title bar text for the form
        Text = ie013

        SetupWizard.HelpTitle = ie013
        ResultPage.HelpText = ie0134smiley


    End Sub

    ' shows the help topic when F1 is pressed
    Private Sub frmTinVolume_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                'Display the help topic for this dialog
                HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, ie000)
        End Select

    End Sub

    Private Sub SetupWizard_HelpClick() Handles SetupWizard.HelpClick

        HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, ie000)
    End Sub
    ''' <summary>
    ''' Cancel asks for confirmation, and only a Yes answer closes the wizard.
    ''' </summary>
    Private Sub SetupWizard_CancelClick() Handles SetupWizard.CancelClick
        Dim Msg As MsgBoxResult

        Msg = MsgBox(ie1445, vbQuestion + vbYesNo, ie050)
        If Msg = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    Private Sub SetupWizard_FinishClick() Handles SetupWizard.FinishClick
        Dim pApp As IApplication
        Dim Sx As Double
        Dim cx As Double
        Dim Cy As Double
        Dim cz As Double
        Dim bResult As Boolean
        Dim Outfile As String
        Dim fso As FileInfo

        ' pDoc and pmap are released in the Finally block, which also runs on the early Exit Sub
        ' paths below.
        pApp = ETHelperFunctions.m_App
        Dim pDoc As IMxDocument
        pDoc = pApp.Document
        Dim pmap As IMap
        pmap = pDoc.FocusMap

        Dim msgTitle As String = Me.Text
        Dim msgText As String
        Dim msgText3 As String
        Dim pFC As IFeatureClass
        Dim layName As String
        Dim i9 As Double
        Dim T3 As String
        ' The labels of the four values: an Esri TIN's engine method gives other values in the same
        ' places (see frmTinVolume_Names).
        Dim sLabels() As String = {ie1663, ie1664, ie1665, ie1666}
        pFC = Nothing

        Try

            layName = cmbLay.Text
            Outfile = txtResult.Text
            Dim l8 As String = LayerFinder.ET_SurfaceLayerType(layName)
            Dim sLogFile As String = String.Empty

            'Write to the logfile
            msgText = ie00A
            LogFile.ET_WriteLogEntry(msgText, msgTitle, True)

            Dim frm2 As New ResultForm
            frm2.Text = msgTitle
            T3 = LayerFinder.ET_SurfaceLayerType(layName)

            ' An empty or non-numeric level makes CDbl throw; the Catch block logs the message and
            ' shows it, and the wizard stays open.
            i9 = CDbl(LevelTextBox.Text)
            ' If T3 matches neither type, no engine call runs and bResult keeps its default False,
            ' so the failure branch reports it with an empty sLogFile.
            If T3 = ArcScan Then
                Dim pArcTIN As ITin
                Dim pArcTINlay As ITinLayer
                pArcTINlay = LayerFinder.ET_GetTinLayer(layName)
                If pArcTINlay Is Nothing Then Exit Sub
                pArcTIN = pArcTINlay.Dataset
                ' The Esri TIN branch swaps in EsriTinLabels so the file labels match what that
                ' engine method returns.
                sLabels = EsriTinLabels

                ' Results come back in cx, Cy, Sx and cz; sLogFile goes in empty and, if the call
                ' fails and it comes back non-empty, it becomes the result message.
                bResult = WindowInterop.CoreEngine.VolumeOfEsriTin(pArcTIN, i9, cx, Cy, Sx, cz, sLogFile)

            ElseIf T3 = ETT Then
                Dim pFT As IFeatureLayer = LayerFinder.ET_getLayer(layName)
                If pFT Is Nothing Then Exit Sub

                pFC = pFT.FeatureClass

                bResult = WindowInterop.CoreEngine.VolumeOfETTin(pFC, i9, cx, Cy, Sx, cz, sLogFile)
            End If

            If bResult = True Then

                ' Both branches write the same six-line block; only CreateText versus AppendText
                ' differs, so repeated runs stack blocks in one file. Labels pair with values in
                ' the order Cy, cx, cz, Sx, not the engine's argument order, and a label change
                ' must keep that pairing.
                fso = New FileInfo(Outfile)
                If fso.Exists = False Then
                    Using writer As System.IO.StreamWriter = System.IO.File.CreateText(Outfile)
                        With writer
                            .WriteLine(ie1662 & i9)
                            .WriteLine(sLabels(0) & Cy)
                            .WriteLine(sLabels(1) & cx)
                            .WriteLine(sLabels(2) & cz)
                            .WriteLine(sLabels(3) & Sx)
                            .WriteLine(ie1667)
                            .Close()
                        End With
                    End Using
                    fso = New FileInfo(Outfile)
                Else
                    Using writer As System.IO.StreamWriter = System.IO.File.AppendText(Outfile)
                        With writer
                            .WriteLine(ie1662 & i9)
                            .WriteLine(sLabels(0) & Cy)
                            .WriteLine(sLabels(1) & cx)
                            .WriteLine(sLabels(2) & cz)
                            .WriteLine(sLabels(3) & Sx)
                            .WriteLine(ie1667)
                            .Close()
                        End With
                    End Using
                End If

                frm2.txtmessage.Text = ie00B

                'Write to the logfile
                msgText = ie00B
                LogFile.ET_WriteLogEntry(msgText, msgTitle, True)
                msgText3 = ie00F
                msgText = String.Empty
                LogFile.ET_WriteLogEntry(msgText3, msgText, False)

            Else
                'Write to the logfile
                If sLogFile = String.Empty Then
                    frm2.txtmessage.Text = ie00B & vbCrLf & ie227
                Else
                    frm2.txtmessage.Text = sLogFile
                End If

                msgText = ie08C
                LogFile.ET_WriteLogEntry(msgText, msgTitle, True)
                msgText3 = ie00F

                LogFile.ET_WriteLogEntry(msgText3, String.Empty, False)

            End If

            ' Manual start position is needed for Left and Top to take effect, placing the result
            ' form over the wizard's corner; ShowDialog blocks until it closes, and then the
            ' wizard closes too.
            frm2.StartPosition = FormStartPosition.Manual
            frm2.Left = Me.Left
            frm2.Top = Me.Top

            Dim di As DialogResult
            di = frm2.ShowDialog()
            Me.Close()
        Catch ex As Exception
            LogFile.ET_WriteLogEntry(ex.Message, msgTitle, True)
            MsgBox(ex.Message, vbOKOnly, msgTitle)
        Finally
            SpatialFunctions.ETReleaseObject(CObj(pDoc))
            SpatialFunctions.ETReleaseObject(CObj(pmap))
        End Try
    End Sub


    ''' <summary>
    ''' Selecting a layer reveals the output-file and level controls, then re-checks whether Finish
    ''' may be enabled.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        labS2.Visible = True
        LevelTextBox.Visible = True
        CheckFinished()
    End Sub


    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click

        ' An output file can only be chosen after a layer is selected.
        If cmbLay.SelectedIndex < 0 Then
            Dim Answer As MsgBoxResult
            Answer = MsgBox(ie138, vbOKOnly, ie014)
            Exit Sub
        End If
        ' Whatever path ET_CreateTextFile returns goes straight into txtResult; an empty return
        ' leaves Finish disabled.
        txtResult.Text = ETHelperFunctions.ET_CreateTextFile(ie142, Me)
        CheckFinished()


    End Sub

    ''' <summary>
    ''' Finish is enabled only when a layer is selected and the output path is non-empty; the level
    ''' text is not checked here, so FinishClick's Catch handles a bad level.
    ''' </summary>
    Private Sub CheckFinished()
        If cmbLay.SelectedIndex >= 0 Then
            If Not txtResult.Text = String.Empty Then
                SetupWizard.CurrentPage.FinishEnabled = True
            Else
                SetupWizard.CurrentPage.FinishEnabled = False
            End If
        Else
            SetupWizard.CurrentPage.FinishEnabled = False
        End If
    End Sub

    ' numeric only textbox
    Private Sub LevelTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles LevelTextBox.KeyPress
        ' Setting Handled to True suppresses the key, so keys for which FilterNumericKey returns True
        ' never reach the text box.
        e.Handled = SpatialFunctions.FilterNumericKey(CType(sender, TextBox), e.KeyChar, False)
    End Sub

    ''' <summary>
    ''' Runs the same gate on each level edit, although the gate does not read the level.
    ''' </summary>
    Private Sub LevelTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LevelTextBox.TextChanged
        CheckFinished()
    End Sub
End Class
