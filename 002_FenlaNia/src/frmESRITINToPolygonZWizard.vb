' Wizard that takes a layer name chosen from the map, an output feature class location and a set
' of surface attributes (elevation, slope, aspect, hillshade, area), then runs the core engine
' conversion and adds the result to the map. The constructor fills the layer list and makes sure
' the shared engine exists. validar2 decides when Next is enabled on the first page, and validar4
' decides when Finish is enabled on the second. cmdResultShape_Click fills fcOut, which
' Wizard1_FinishClick later reads for the output name, location and replace flag.
Option Explicit On

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports App

Public Class frmESRITINToPolygonZWizard

    Dim fcDef As ETHelperFunctions.FCdetails
    ''' <summary>
    ''' Output target filled by ChooseFeatureClassLocation in cmdResultShape_Click.
    ''' Wizard1_FinishClick reads fullName, classReplace and the location fields from it.
    ''' </summary>
    Dim fcOut As ETHelperFunctions.FCdetails

    Sub New()

        Application.DoEvents()

        'Call a Windows Forms Designer-required method
        InitializeComponent()

        Dim LayerCombo As New Collection
        Dim cont As Integer

        ' The returned Collection may be Nothing or empty. Both cases show the same message and
        ' close the form.
        LayerCombo = LayerFinder.ET_GfenlaNiaLayers(StringTable.sw(45307), False, 0)

        If LayerCombo Is Nothing Then
            Dim response As MsgBoxResult
            response = MsgBox(StringTable.sw(82996), vbOKOnly, StringTable.sw(83055))
            Me.Close()
            Exit Sub
        ElseIf LayerCombo.Count = 0 Then
            Dim response As MsgBoxResult
            response = MsgBox(StringTable.sw(82996), vbOKOnly, StringTable.sw(83055))
            Me.Close()
            Exit Sub
        End If

        ' VB Collection indexes start at 1, hence the loop from 1 to Count.
        For cont = 1 To LayerCombo.Count
            cmbLay.Items.Add(LayerCombo.Item(cont))
        Next cont

        ' The engine is created lazily and kept on WindowInterop, so later wizards reuse it;
        ' Wizard1_FinishClick calls EsriTIN2TIN on it.
        If WindowInterop.CoreEngine Is Nothing Then
            WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass
        End If

        FirstPage.HelpText = StringTable.sw(6036)
        ' Both pages show the same help text.
        SecondPage.HelpText = FirstPage.HelpText

    End Sub

#Region "Windows Form Designer generated code "

    Private Sub frmESRITINToPolygonZWizard_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode

        If KeyCode = System.Windows.Forms.Keys.F1 Then
            ' F1 opens the same help topic as the wizard's Help button.
            Call HelpInvoker.ET_ShowHelp(Handle.ToInt32, StringTable.sw(118150))
        End If
    End Sub

#End Region

    Private Sub Wizard1_HelpClick() Handles MainWizard.HelpClick
        Call HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, StringTable.sw(118150))
    End Sub

    Private Sub Wizard1_CancelClick() Handles MainWizard.CancelClick
        Dim response As MsgBoxResult

        response = MsgBox(StringTable.sw(50884), vbQuestion + vbYesNo, StringTable.sw(50969))

        ' Only an explicit Yes closes the wizard; No leaves it as it was.
        If response = vbYes Then
            Me.Close()
        End If
    End Sub

    Private Sub Wizard1_OnMoveNext(ByVal sender As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        ' Re-running validar4 here sets FinishEnabled from the checkbox and text state already on
        ' the page, since those controls may not change again before Finish.
        If sender Is SecondPage Then
            validar4()
        End If

    End Sub

    Private Sub Wizard1_FinishClick() Handles MainWizard.FinishClick
        Dim m_App As ESRI.ArcGIS.Framework.IApplication
        m_App = ETHelperFunctions.m_App

        Dim pMxDocument As ESRI.ArcGIS.ArcMapUI.IMxDocument = m_App.Document
        Dim pMap As ESRI.ArcGIS.Carto.IMap = pMxDocument.FocusMap

        Dim cad_1 As ITin
        Dim cad_2 As IFeatureClass
        Dim tinlayer As ITinLayer

        Dim Caption As String

        Caption = Me.Text

        Dim SurfaceName As String = Me.cmbLay.Text

        '****Variables of Checkboxes whether selected or not
        Dim Elevation, Slope, Aspect, Area, HillShade As Boolean
        Dim Azimuth, Altitude As Double

        Dim strError As String = String.Empty
        Dim OutputName As String = fcOut.fullName

        ' When replacing was requested, the existing class is deleted first. If deletion fails, a
        ' red message is shown, the output path text is cleared and nothing is generated.
        If fcOut.classReplace Then

            If Not ETHelperFunctions.ET_DeleteFC(fcOut.locationPath, fcOut.baseName, fcOut.locationCategory) Then
                MainWizard.labDescription.Text = StringTable.sw(30255) + fcOut.fullName + StringTable.sw(118189)
                MainWizard.labDescription.ForeColor = Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If

        HillShade = HillCheckBox.Checked
        Area = AreaCheckBox.Checked
        Aspect = AspectCheckBox.Checked
        Slope = SlopeCheckBox.Checked
        Elevation = ElevationCheckBox.Checked

        '**** Parameters of HillShading
        If HillShade Then
            Azimuth = Convert.ToDouble(AzimuthBox.Text)
            Altitude = Convert.ToDouble(AltitudeBox.Text)
        End If

        tinlayer = LayerFinder.ET_GetTinLayer(SurfaceName)

        ' An unresolved layer name ends the click silently, leaving the wizard open.
        If tinlayer Is Nothing Then
            Exit Sub
        End If

        cad_1 = tinlayer.Dataset
        strError = String.Empty

        LogFile.ET_WriteLogEntry(StringTable.sw(29319), Caption, True)

        ' The engine returns the new feature class, or Nothing on failure; strError is then read
        ' as the failure text.
        cad_2 = WindowInterop.CoreEngine.EsriTIN2TIN(cad_1, OutputName, StringTable.sw(28968), Elevation, Slope, Aspect, HillShade, Azimuth, Altitude, Area, strError)

        With New ResultForm
            .Text = Caption
            ' Success adds the new class to the focus map. On failure, the engine's error text is
            ' shown, or a generic message when strError is empty; both paths write two log
            ' entries.
            If Not cad_2 Is Nothing Then
                LayerFinder.ET_AddLayerToMap(cad_2, pMap)
                .dwf.Text = StringTable.sw(83838)
                LogFile.ET_WriteLogEntry(StringTable.sw(83907), Caption, True)
                LogFile.ET_WriteLogEntry(StringTable.sw(83943), "", False)
            Else
                If strError = String.Empty Then
                    .dwf.Text = StringTable.sw(85285)
                Else
                    .dwf.Text = strError
                End If
                LogFile.ET_WriteLogEntry(StringTable.sw(84143) & strError, Caption, True)
                LogFile.ET_WriteLogEntry(StringTable.sw(83943), "", False)
            End If

            ' The result dialog opens at the wizard's top-left corner.
            .StartPosition = FormStartPosition.Manual
            .Left = Me.Left
            .Top = Me.Top

            .ShowDialog()

            ' The wizard closes only after the modal result dialog is dismissed.
            Me.Close()
        End With

        ' Releases the COM references taken from the application document.
        SpatialFunctions.ETReleaseObject(pMxDocument)
        SpatialFunctions.ETReleaseObject(pMap)

    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        ' The output path controls stay hidden until a layer has been picked.
        PromptLabel1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True

        validar2()

    End Sub

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click

        ' An output location cannot be chosen before a layer is selected.
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(StringTable.sw(85507), MsgBoxStyle.OkOnly, StringTable.sw(214))
            Exit Sub
        End If

        ' A cancelled choice clears the path, so validar2 then disables Next.
        If ETHelperFunctions.ChooseFeatureClassLocation(StringTable.sw(76822), fcOut, Me) Then
            txtResult.Text = fcOut.fullName
        Else
            txtResult.Text = String.Empty
        End If

        validar2()

    End Sub

    ''' <summary>
    ''' Next is enabled only when a layer is selected and an output path is present. For example,
    ''' with a layer chosen but an empty path, Next stays disabled.
    ''' </summary>
    Private Sub validar2()
        Dim Surface As String = String.Empty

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

    ''' <summary>
    ''' Setting Handled to True discards the typed character. The filtering is decided by FilterNumericKey.
    ''' </summary>
    Private Sub txtAltitude_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AltitudeBox.KeyPress
        Dim KeyAscii As Char
        Dim Eje As System.Windows.Forms.TextBox = eventSender
        KeyAscii = eventArgs.KeyChar
        eventArgs.Handled = SpatialFunctions.FilterNumericKey(Eje, KeyAscii, False)
    End Sub

    Private Sub txtAzimuth_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AzimuthBox.KeyPress
        Dim KeyAscii As Char
        Dim Eje As System.Windows.Forms.TextBox = eventSender
        KeyAscii = eventArgs.KeyChar
        eventArgs.Handled = SpatialFunctions.FilterNumericKey(Eje, KeyAscii, False)
    End Sub

    ''' <summary>
    ''' Finish needs a selected layer, at least one of the five attribute checkboxes, and, when
    ''' hillshade is on, non-empty azimuth and altitude. For example, with only hillshade checked,
    ''' azimuth "315" and an empty altitude, Finish stays disabled.
    ''' </summary>
    Private Sub validar4()
        If cmbLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If Not AreaCheckBox.Checked And Not AspectCheckBox.Checked And Not ElevationCheckBox.Checked And Not HillCheckBox.Checked And Not SlopeCheckBox.Checked Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If HillCheckBox.Checked Then
            ' Only emptiness is checked here; numeric content relies on the KeyPress filters.
            If AzimuthBox.Text = String.Empty Or AltitudeBox.Text = String.Empty Then
                MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If


        MainWizard.CurrentPage.FinishEnabled = True
    End Sub

    Private Sub chkHill_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles HillCheckBox.CheckedChanged
        ' The azimuth and altitude inputs are shown only while hillshade is checked.
        If HillCheckBox.Checked Then
            HillGroup.Visible = True
        Else
            HillGroup.Visible = False
        End If
        validar4()
    End Sub

    Private Sub chkArea_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AreaCheckBox.CheckedChanged
        validar4()
    End Sub

    Private Sub chkAspect_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AspectCheckBox.CheckedChanged
        validar4()
    End Sub

    Private Sub chkSlope_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SlopeCheckBox.CheckedChanged
        validar4()
    End Sub

    Private Sub chkElevation_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ElevationCheckBox.CheckedChanged
        validar4()
    End Sub

    Private Sub txtAltitude_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AltitudeBox.TextChanged
        ' Clearing either hillshade field re-runs validar4, which disables Finish again.
        validar4()
    End Sub

    Private Sub txtAzimuth_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AzimuthBox.TextChanged
        validar4()
    End Sub
End Class
