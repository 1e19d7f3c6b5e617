' A wizard form that applies either a constant offset or a multiplier to the Z values of a
' ZM-enabled feature layer, writes the result to a new feature class, and adds that class to the
' focus map. The constructor receives the mode string, fills the layer combo and sets captions and
' help text for that mode. The same mode string later picks the help topic and the core engine
' call made on Finish. Finish stays disabled until setFinishEnabled, which runs whenever the
' layer, output location or value text changes, finds all inputs valid. m_ClassDetails is filled
' by the output-location dialog and read on Finish.
Option Explicit On

Imports System.Windows.Forms
Imports System
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports App

Public Class frmMultiplyOffsetZs
    ''' <summary>
    ''' Filled by ChooseFeatureClassLocation in cmdResultShape_Click. Finish reads fullName,
    ''' classReplace, locationPath, baseName and locationCategory from it.
    ''' </summary>
    Private m_ClassDetails As ETHelperFunctions.FCdetails
    'sFun determines the function parameter
    'sFun = "Multiply" or "Offset"
    Private sFunction As String
    ''' <summary>
    ''' sFun must equal one of the two language strings tested below. If it matches neither,
    ''' captions keep their designer values and Finish calls neither engine method.
    ''' </summary>
    Sub New(ByVal sFun As String)

        ' This call is required by the Windows Form Designer.
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        sFunction = sFun

        'Get Feature Layers
        Dim FLayersCol As New Collection
        Dim I As Integer

        FLayersCol = LayerFinder.ET_GetZMFeatureLayers(StringTable.g_sLanguage(28743)) 'Feature layers with ZM enabled
        ' A Nothing collection and an empty collection are handled the same way: the message is
        ' shown, the form is closed and the constructor returns before the combo is filled.
        If FLayersCol Is Nothing Then
            Dim result = MsgBox(StringTable.g_sLanguage(82996), MsgBoxStyle.OkOnly, StringTable.g_sLanguage(83055))
            Me.Close()
            Exit Sub
        Else
            'Look if FLayersCol is empty
            If FLayersCol.Count = 0 Then
                Dim result = MsgBox(StringTable.g_sLanguage(82996), MsgBoxStyle.OkOnly, StringTable.g_sLanguage(83055))
                Me.Close()
                Exit Sub
            End If
        End If

        ' A VB Collection is 1-based, so the loop runs from 1 to Count.
        For I = 1 To FLayersCol.Count
            cmbLay.Items.Add(FLayersCol.Item(I))
        Next I


        ' The core engine is created only once and shared through WindowInterop. Finish calls
        ' OffsetZ or MultiplyZ on it.
        If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass

        'Initialize controls
        If sFunction = StringTable.g_sLanguage(109615) Then
            labOffset.Text = StringTable.g_sLanguage(128698)
            Me.Text = StringTable.g_sLanguage(16400)
            Wizard1.HelpTitle = StringTable.g_sLanguage(16400)
            WizardPage1.HelpText = StringTable.g_sLanguage(128836)
        ElseIf sFunction = StringTable.g_sLanguage(109602) Then
            labOffset.Text = StringTable.g_sLanguage(129096)
            Me.Text = StringTable.g_sLanguage(16213)
            Wizard1.HelpTitle = StringTable.g_sLanguage(16213)
            WizardPage1.HelpText = StringTable.g_sLanguage(16232)
        End If
    End Sub
    Private Sub frmMultiplyOffsetZs_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' F1 opens the same help topic as the wizard's Help button, again chosen by mode.
        Select Case e.KeyCode

            Case Keys.F1
                ' HELP!
                If sFunction = StringTable.g_sLanguage(109615) Then
                    HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, StringTable.g_sLanguage(128766))
                ElseIf sFunction = StringTable.g_sLanguage(109602) Then
                    HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, StringTable.g_sLanguage(128803))
                End If
        End Select
    End Sub
    Private Sub Wizard1_HelpClick() Handles Wizard1.HelpClick
        'cmdHelp Click
        If sFunction = StringTable.g_sLanguage(109615) Then
            HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, StringTable.g_sLanguage(128766))
        ElseIf sFunction = StringTable.g_sLanguage(109602) Then
            HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, StringTable.g_sLanguage(128803))
        End If
        Exit Sub
    End Sub

    Private Sub Wizard1_CancelClick() Handles Wizard1.CancelClick

        Dim result As MsgBoxResult
        result = MsgBox(StringTable.g_sLanguage(50884), MsgBoxStyle.Question + MsgBoxStyle.YesNo, StringTable.g_sLanguage(50969))
        ' Only a Yes answer closes the wizard. No leaves it open with all inputs kept.
        If result <> MsgBoxResult.Yes Then Exit Sub
        Me.Close()
    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal nextPage As NorlaTro.WizardPage) Handles Wizard1.OnMoveNext

    End Sub

    Private Sub Wizard1_FinishClick() Handles Wizard1.FinishClick

        Dim pApp As IApplication
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pFeatCls As IFeatureClass
        Dim pFeatLayer As IFeatureLayer = Nothing


        pApp = CType(ETHelperFunctions.m_App, IApplication)
        pMxDoc = CType(pApp.Document, IMxDocument)
        pMap = pMxDoc.FocusMap()

        Dim sTitle As String = Me.Text
        ' The layer is looked up by the combo's display text. Finish can only be enabled after a
        ' layer has been selected.
        pFeatLayer = LayerFinder.ET_getLayer(cmbLay.Text)
        pFeatCls = pFeatLayer.FeatureClass

        Dim sFullName As String = m_ClassDetails.fullName
        Dim pCreFeatCls As IFeatureClass = Nothing

        Try
            ' When the user chose to replace an existing target, it is deleted first. If deletion
            ' fails, a red message is shown and txtResult is cleared, so setFinishEnabled disables
            ' Finish until an output location is chosen again.
            If m_ClassDetails.classReplace = True Then
                'Delete target feature class
                Dim DelRetVal = ETHelperFunctions.ET_DeleteFC(m_ClassDetails.locationPath, m_ClassDetails.baseName, m_ClassDetails.locationCategory)
                If DelRetVal = False Then
                    Wizard1.labDescription.Text = StringTable.g_sLanguage(30255) & m_ClassDetails.fullName & StringTable.g_sLanguage(118189)
                    Wizard1.labDescription.ForeColor = Color.Red
                    txtResult.Text = ""
                    setFinishEnabled()
                    Exit Sub
                End If
            End If

            ' setFinishEnabled has already required IsNumeric on this text. Any conversion error
            ' still lands in the Catch block.
            Dim dOffset As Double = CDbl(OffsetTextBox.Text) 'Offset or multiply value
            Dim sPathRecord As String
            Dim MyActivity As ResultForm
            Dim sErrDesc As String = String.Empty

            'Write to log file
            sPathRecord = StringTable.g_sLanguage(28968)
            Dim sLogFile As String = StringTable.g_sLanguage(29319)
            ' A header entry is written before the operation runs. After it, either a success
            ' entry or a failure entry is written, each followed by the same closing entry.
            Dim RetVal = LogFile.ET_WriteLogEntry(sLogFile, sTitle, True)
            MyActivity = New ResultForm
            With MyActivity
                .Text = sTitle
            End With

            'Offset Z or Multiply Z
            If sFunction = StringTable.g_sLanguage(109602) Then
                pCreFeatCls = WindowInterop.CoreEngine.OffsetZ(pFeatCls, sFullName, dOffset, sErrDesc)
            ElseIf sFunction = StringTable.g_sLanguage(109615) Then
                pCreFeatCls = WindowInterop.CoreEngine.MultiplyZ(pFeatCls, sFullName, dOffset, sErrDesc)
            End If

            'Check if layer has been successfully created
            If pCreFeatCls IsNot Nothing Then
                LayerFinder.ET_AddLayerToMap(pCreFeatCls, pMap)
                MyActivity.labStatus.Text = StringTable.g_sLanguage(83838)
                RetVal = LogFile.ET_WriteLogEntry(StringTable.g_sLanguage(83907), sTitle, True)
                RetVal = LogFile.ET_WriteLogEntry(StringTable.g_sLanguage(83943), "", False)
            Else
                If Not sErrDesc = String.Empty Then
                    MyActivity.labStatus.Text = sErrDesc
                Else
                    MyActivity.labStatus.Text = StringTable.g_sLanguage(85285)
                End If
                RetVal = LogFile.ET_WriteLogEntry(StringTable.g_sLanguage(84143), sTitle, True)
                RetVal = LogFile.ET_WriteLogEntry(StringTable.g_sLanguage(83943), "", False)
            End If

            'Show status
            MyActivity.StartPosition = FormStartPosition.Manual
            MyActivity.Left = Me.Left
            MyActivity.Top = Me.Top
            Dim RetVal1 = MyActivity.ShowDialog()
            MyActivity.Dispose()

            Me.Close()
            Exit Sub

        Catch ex As Exception
            ' An exception is reported and the wizard stays open, so the user can adjust the
            ' inputs and retry.
            MsgBox(ex.Message, MsgBoxStyle.Critical, sTitle)
            Exit Sub
        Finally
            ' These COM references are released on every path out of the Try, including early Exit
            ' Sub and exceptions.
            SpatialFunctions.ETReleaseObject(CObj(pMxDoc))
            SpatialFunctions.ETReleaseObject(CObj(pMap))
        End Try
    End Sub

    ''' <summary>
    ''' Selecting a layer reveals the output and value controls, which are presumably hidden until
    ''' then.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbLay.SelectedIndexChanged
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True
        labOffset.Visible = True
        OffsetTextBox.Visible = True
        setFinishEnabled()
    End Sub


    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' An output location is only offered once a source layer is selected.
        If cmbLay.SelectedIndex < 0 Then
            Dim response = MsgBox(StringTable.g_sLanguage(85507), MsgBoxStyle.OkOnly, StringTable.g_sLanguage(214))
            Exit Sub
        End If

        ' The location dialog returns True and fills m_ClassDetails when a target is chosen.
        ' Otherwise the path box is cleared, which blocks Finish.
        If ETHelperFunctions.ChooseFeatureClassLocation(StringTable.g_sLanguage(76822), m_ClassDetails, Me) Then
            txtResult.Text = m_ClassDetails.fullName
        Else
            txtResult.Text = String.Empty
        End If
        'Check if finish shall be enabled
        setFinishEnabled()
    End Sub
    ''' <summary>
    ''' Finish is enabled only when all three checks pass: a layer is selected, an output path is
    ''' set, and the value is numeric. For example, "1.5" passes, while "abc" or an empty box fails.
    ''' </summary>
    Private Sub setFinishEnabled()

        If cmbLay.SelectedIndex < 0 Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If txtResult.Text = String.Empty Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If Not IsNumeric(OffsetTextBox.Text) Then
            Wizard1.CurrentPage.FinishEnabled = False
            Exit Sub
        End If


        Wizard1.CurrentPage.FinishEnabled = True
    End Sub

    ''' <summary>
    ''' The check runs on every keystroke, so Finish follows the value box as it is typed.
    ''' </summary>
    Private Sub OffsetTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OffsetTextBox.TextChanged
        setFinishEnabled()
    End Sub
End Class
