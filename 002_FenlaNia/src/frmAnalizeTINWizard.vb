' A two-page wizard form that collects a source feature layer, an output feature class location
' and a set of surface analyses (elevation, slope, aspect, hillshade, area), then runs them
' through the shared core engine's AnalyzeETTin. Page 1 enables Next only when both a layer and an
' output location are set. Page 2 enables Finish only when at least one analysis is checked and,
' for hillshade, both sun angles are filled. The chooser on page 1 fills m_FC, which Finish later
' reads to replace any existing class and to name the output. On Finish the result is added to the
' focus map, logged and reported in a dialog, and then the wizard closes.
Option Strict Off
Option Explicit On

Imports ETS30_100
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports App

Public Class frmAnalizeTINWizard
    Private m_FCs As FCdetails
    ''' <summary>
    ''' Holds the output location picked in cmdResult_Click by ChooseFeatureClassLocation; Finish
    ''' reads its full name, replace flag, path, base name and category, so it must be set before
    ''' Finish runs.
    ''' </summary>
    Private m_FC As FCdetails


    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()



        'Add any initialization after the InitializeComponent() call.
        Dim lngCount As Int32
        Dim pFLs As New Collection
        Dim response As MsgBoxResult

        'Get the feature layers
        pFLs = LayerFinder.ET_GetZFeatureLayers(StringTable.GetStr(50994), False)
        ' A missing result and an empty collection both show the same message and stop
        ' construction early, so the combo is never filled.
        If pFLs Is Nothing Then
            response = MsgBox(StringTable.GetStr(82996), MsgBoxStyle.OkOnly, StringTable.GetStr(83055))
            Me.Close()
            Exit Sub
        End If

        If pFLs.Count = 0 Then
            response = MsgBox(StringTable.GetStr(82996), MsgBoxStyle.OkOnly, StringTable.GetStr(83055))
            Me.Close()
            Exit Sub
        End If

        'First Page

        'Fill the layer combo
        For lngCount = 1 To pFLs.Count
            ' Collection is 1-based, so the loop runs from 1 to Count inclusive.
            cmbLay.Items.Add(pFLs.Item(lngCount))
        Next lngCount

        ' The engine is created only once and kept on WindowInterop, so later runs reuse the same
        ' instance.
        If WindowInterop.CoreEngine Is Nothing Then
            WindowInterop.CoreEngine = New ETS_Core
        End If
        ' Both pages show the same help text.
        LayerPage.HelpText = StringTable.GetStr(126497)
        OptionsPage.HelpText = LayerPage.HelpText
    End Sub

#Region "Form Events"
    Private Sub frmAnalizeTINWizard_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            ' F1 opens the same help topic as the wizard's Help button.
            Case System.Windows.Forms.Keys.F1 : HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, StringTable.GetStr(126468))
        End Select

    End Sub
    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, StringTable.GetStr(126468))

    End Sub
    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        Dim response As MsgBoxResult
        ' Cancel needs confirmation, and only a Yes answer closes the form.
        response = MsgBox(StringTable.GetStr(50884), MsgBoxStyle.YesNo + MsgBoxStyle.Question, StringTable.GetStr(50969))
        If response = MsgBoxResult.Yes Then
            Me.Close()
        End If

    End Sub
    Private Sub MainWizard_OnMoveNext(ByVal CurrentPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        ' The Finish state is recomputed when moving on from the options page; the option controls
        ' also recompute it whenever they change.
        If CurrentPage Is Me.OptionsPage Then UpdateStatusOfWizardPage2()

    End Sub
    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
        Dim loc As String
        Dim Hillshade As Boolean
        Dim Aspect As Boolean
        Dim Slope As Boolean
        Dim Area As Boolean
        Dim Elevation As Boolean
        Dim Altitude As Double
        Dim Azimuth As Double
        Dim Simmetry As String
        Dim msg As String
        Dim m_Application As IApplication
        Dim pFeatw As IFeatureClass
        Dim pFlayer As IFeatureLayer
        Dim pDoc As IMxDocument
        Dim pMap As IMap
        Dim cancel As Boolean
        Dim outFC As IFeatureClass


        m_Application = m_App
        pDoc = m_Application.Document
        pMap = pDoc.FocusMap

        Dim myTitle As String
        Dim newname As String

        myTitle = Me.Text
        newname = cmbLay.Text
        loc = m_FC.fullName

        ' An existing class marked for replacement is deleted before the analysis runs. If the
        ' delete fails, a red message is shown and the output text is cleared, and the form stays
        ' open without running anything.
        If m_FC.classReplace Then
            If Not ET_DeleteFC(m_FC.locationPath, m_FC.baseName, m_FC.locationCategory) Then
                MainWizard.labDescription.Text = String.Concat(StringTable.GetStr(30255), m_FC.fullName, StringTable.GetStr(118189))
                MainWizard.labDescription.ForeColor = Drawing.Color.Red
                txtResult.Text = ""
                Exit Sub
            End If
        End If

        'get the option values
        Elevation = ElevationCheckBox.Checked
        Slope = SlopeCheckBox.Checked
        Aspect = AspectCheckBox.Checked
        Hillshade = HillCheckBox.Checked
        Area = AreaCheckBox.Checked
        ' The sun angles are read only for shaded relief; its boxes may be empty otherwise.
        If Hillshade Then
            ' Azimuth and Altitude stay 0 when hillshade is off. When hillshade is on, Finish can
            ' only be reached with both boxes non-empty, and the KeyPress filters limit what can
            ' be typed; CDbl still parses using the current culture.
            Azimuth = CDbl(Me.AzimuthTextBox.Text)
            Altitude = CDbl(Me.AltitudeTextBox.Text)
        End If

        ' Simmetry starts empty and is passed to the engine. If no class comes back and it is
        ' still empty, a generic failure text is shown; otherwise its own text becomes the
        ' message.
        Simmetry = String.Empty
        msg = StringTable.GetStr(28968)
        ' The start of the run is logged before the engine is called, and a success or failure
        ' entry plus a closing entry follow afterwards.
        cancel = LogFile.ET_WriteLogEntry(StringTable.GetStr(29319), myTitle, True)
        ' The source layer is looked up again by the combo's display text, so this relies on the
        ' layer still being found under that name.
        pFlayer = LayerFinder.ET_getLayer(newname)
        pFeatw = pFlayer.FeatureClass

        outFC = WindowInterop.CoreEngine.AnalyzeETTin(pFeatw, loc, Elevation, Slope, Aspect, _
                               Hillshade, Azimuth, Altitude, Area, Simmetry)

        ' The result dialog is placed at the wizard's top-left corner and shown modally, so the
        ' wizard closes only after the user dismisses it.
        Dim frmMsg As New ResultForm
        frmMsg.Text = myTitle


        If Not outFC Is Nothing Then

            Call LayerFinder.ET_AddLayerToMap(outFC, pMap)
            frmMsg.lblMessage.Text = StringTable.GetStr(83838)
            cancel = LogFile.ET_WriteLogEntry(StringTable.GetStr(83907), myTitle, True)
            cancel = LogFile.ET_WriteLogEntry(StringTable.GetStr(83943), "", False)
        Else
            If Simmetry = String.Empty Then
                frmMsg.lblMessage.Text = StringTable.GetStr(85285)
            Else
                frmMsg.lblMessage.Text = Simmetry
            End If
            cancel = LogFile.ET_WriteLogEntry(StringTable.GetStr(84143), myTitle, True)
            cancel = LogFile.ET_WriteLogEntry(StringTable.GetStr(83943), "", False)
        End If
        frmMsg.StartPosition = FormStartPosition.Manual
        frmMsg.Left = Me.Left
        frmMsg.Top = Me.Top
        Dim rDialog As DialogResult
        rDialog = frmMsg.ShowDialog()


        Me.Close()

        ' The document and map references taken at the start of Finish are released after the form
        ' has closed.
        SpatialFunctions.ETReleaseObject(pDoc)
        SpatialFunctions.ETReleaseObject(pMap)
    End Sub

#End Region

#Region "Wizard Page 1 Events"
    Private Sub cmbLayers_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim theFeatClass As IFeatureClass
        Dim theFeatLayer As IFeatureLayer
        Dim theDataset As IGeoDataset
        Dim sp2 As ISpatialReference2

        ' Picking a layer reveals the output label, text box and browse button, which stay hidden
        ' until then.
        labS1.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True

        theFeatLayer = LayerFinder.ET_getLayer(cmbLay.Text)


        theFeatClass = theFeatLayer.FeatureClass
        theDataset = theFeatClass
        sp2 = theDataset.SpatialReference

        ' The layer choice alone does not enable Next; an output location is also needed.
        wizard1_Page1Checker()


    End Sub
    Private Sub cmdResult_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        Dim response As MsgBoxResult
        ' The output chooser is refused until a layer has been picked.
        If cmbLay.SelectedIndex < 0 Then
            response = MsgBox(StringTable.GetStr(85507), MsgBoxStyle.OkOnly, StringTable.GetStr(214))
            Exit Sub
        End If

        ' If the chooser is cancelled, the text is cleared, so the checker below disables Next
        ' again.
        If ChooseFeatureClassLocation(StringTable.GetStr(76822), m_FC, Me) Then
            txtResult.Text = m_FC.fullName
        Else
            txtResult.Text = String.Empty
        End If
        wizard1_Page1Checker()
    End Sub
    ''' <summary>
    ''' Next is enabled only when a layer is selected and the output text is non-empty; either
    ''' missing leaves it disabled.
    ''' </summary>
    Private Sub wizard1_Page1Checker()
        Dim tmp As String
        tmp = String.Empty


        If cmbLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        ElseIf txtResult.Text = String.Empty Then
            MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        MainWizard.CurrentPage.NextEnabled = True
    End Sub
    Private Sub AltitudeTextBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles AltitudeTextBox.KeyPress
        Dim KeyChar As Char
        Dim textBox As TextBox = CType(sender, TextBox)

        KeyChar = e.KeyChar
        ' The filter's result becomes Handled, and True discards the keystroke.
        e.Handled = SpatialFunctions.FilterNumericKey(textBox, KeyChar, False)

    End Sub

#End Region

#Region "Wizard Page 2 Events"
    ''' <summary>
    ''' Finish needs a selected layer and at least one checked analysis. For example, with only
    ''' hillshade checked, Azimuth "315" and Altitude empty, Finish stays disabled until Altitude
    ''' gets a value.
    ''' </summary>
    Private Sub UpdateStatusOfWizardPage2()
        If cmbLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If ElevationCheckBox.Checked = False And SlopeCheckBox.Checked = False And AspectCheckBox.Checked = False And _
            HillCheckBox.Checked = False And AreaCheckBox.Checked = False Then
            MainWizard.CurrentPage.FinishEnabled = False
        ElseIf HillCheckBox.Checked = True Then

            ' The angle boxes are checked only when hillshade is ticked; with hillshade off they
            ' may be empty.
            If AzimuthTextBox.Text = String.Empty Or AltitudeTextBox.Text = String.Empty Then
                MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
            MainWizard.CurrentPage.FinishEnabled = True
        Else
            MainWizard.CurrentPage.FinishEnabled = True
        End If
    End Sub
    Private Sub chkHill_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles HillCheckBox.CheckedChanged
        ' The sun-angle group is shown only while hillshade is checked, and the Finish state is
        ' recomputed on every toggle.
        If HillCheckBox.Checked Then
            HillGroup.Visible = True
        Else
            HillGroup.Visible = False
        End If
        UpdateStatusOfWizardPage2()

    End Sub

    Private Sub chkSurface_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AreaCheckBox.CheckedChanged
        ' Each of the other analysis check boxes simply recomputes the Finish state.
        UpdateStatusOfWizardPage2()

    End Sub
    Private Sub chkAspect_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AspectCheckBox.CheckedChanged
        UpdateStatusOfWizardPage2()

    End Sub
    Private Sub chkSlope_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SlopeCheckBox.CheckedChanged
        UpdateStatusOfWizardPage2()

    End Sub
    Private Sub chkAnEllevation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ElevationCheckBox.CheckedChanged
        UpdateStatusOfWizardPage2()

    End Sub
    Private Sub AzimuthTextBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AzimuthTextBox.KeyPress
        Dim KeyChar As Char
        Dim textBox As TextBox = CType(eventSender, TextBox)

        KeyChar = eventArgs.KeyChar
        ' The Azimuth box uses the same numeric key filter as the Altitude box.
        eventArgs.Handled = SpatialFunctions.FilterNumericKey(textBox, KeyChar, False)

    End Sub
    Private Sub AzimuthTextBox_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AzimuthTextBox.TextChanged
        ' Editing either angle box recomputes Finish, so clearing one disables it at once while
        ' hillshade is checked.
        UpdateStatusOfWizardPage2()

    End Sub
    Private Sub AltitudeTextBox_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AltitudeTextBox.TextChanged
        UpdateStatusOfWizardPage2()

    End Sub
#End Region

End Class
