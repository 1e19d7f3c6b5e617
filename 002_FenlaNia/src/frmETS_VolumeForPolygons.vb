' A two-mode wizard form that takes a polygon layer, a TIN surface layer, a base level and an
' output feature class location, then asks the shared core engine for either polygon volumes or
' cut/fill. The constructor fills both layer combo boxes and sets titles by mode. Each input
' change calls DoVerif, which enables Finish only when every input is valid. cmdResultShape_Click
' fills FCdt, and FinishClickButtonWizard reads it, so Finish relies on an output having been
' chosen first. The mode string in what drives the titles, the help topic and the choice of engine
' call.
Imports App

Public Class frmETS_VolumeForPolygons
    ''' <summary>
    ''' Holds the output feature class details set by ChooseFeatureClassLocation. At Finish it
    ''' supplies the full output path, and a replace flag that makes the existing class be deleted
    ''' first.
    ''' </summary>
    Private FCdt As ETHelperFunctions.FCdetails
    ''' <summary>
    ''' Mode string passed to the constructor. It is compared against two StringTable entries, and a
    ''' value matching neither leaves the designer titles in place and produces no output at Finish.
    ''' </summary>
    Private what As String

#Region "Form Events"
    Sub New(ByVal sFun As String)
        MyBase.New()
        Application.DoEvents()
        InitializeComponent()
        Dim Cancel As Boolean
        Dim layersList As New Collection
        what = sFun
        Cancel = False
        ' The engine is created once and kept in WindowInterop, so later forms reuse it and
        ' FinishClickButtonWizard can call it.
        If WindowInterop.CoreEngine Is Nothing Then
            WindowInterop.CoreEngine = New ETS30_100.ETS_Core
        End If
        ' The Cancel flag is tested after this call. When it is set, the user is only warned that
        ' a planar system is assumed and construction continues.
        layersList = LayerFinder.ET_GetProjectedFL(StringTable.sw(28743), Cancel)
        If layersList Is Nothing Then
            Dim r As MsgBoxResult = MsgBox(StringTable.sw(82996), MsgBoxStyle.OkOnly, StringTable.sw(83055))
            ' A Nothing or empty list closes the form and returns before either combo box is
            ' filled.
            Me.Close()
            Exit Sub
        End If
        If Cancel Then
            Dim r2 As MsgBoxResult = MsgBox("The coordinate system is unknown." & vbCrLf & "A planar system is assumed.")
        End If
        If layersList.Count = 0 Then
            Dim r As MsgBoxResult = MsgBox(StringTable.sw(82996), MsgBoxStyle.OkOnly, StringTable.sw(83055))
            Me.Close()
            Exit Sub
        End If
        For i As Integer = 1 To layersList.Count
            LayerComboBox.Items.Add(layersList.Item(i))
        Next
        Dim iu As Integer = 0
        ' iu is read after this call. A positive value only triggers a notice that 3D layers are
        ' skipped, and it does not stop the form.
        layersList = LayerFinder.ET_GfenlaNiaLayers(StringTable.sw(94148), False, iu)
        If layersList Is Nothing Then
            MsgBox(StringTable.sw(82996), MsgBoxStyle.OkOnly, StringTable.sw(83055))
            Me.Close()
            Exit Sub
        End If
        If iu > 0 Then
            MsgBox("Les couches 3D ne seront pas traitées. ", MsgBoxStyle.OkOnly)
        End If
        If layersList.Count = 0 Then
            MsgBox(StringTable.sw(82996), MsgBoxStyle.OkOnly, StringTable.sw(83055))
            Me.Close()
            Exit Sub
        End If
        ' Cleared so that only surface layers from this call are offered.
        Me.TinLayerComboBox.Items.Clear()
        For i As Integer = 1 To layersList.Count
            Me.TinLayerComboBox.Items.Add(layersList.Item(i))
        Next
        ' Picks the window title and first-page help text for the mode. Any other mode value
        ' leaves both as designed.
        Select Case what
            Case StringTable.sw(108836)
                Me.Text = StringTable.sw(108799)
                Me.MainWizard.HelpTitle = StringTable.sw(142934)
                Me.FirstPage.HelpText = StringTable.sw(17668)
            Case StringTable.sw(108884)
                Me.Text = StringTable.sw(108960)
                Me.MainWizard.HelpTitle = StringTable.sw(108960)
                Me.FirstPage.HelpText = StringTable.sw(18306)
        End Select
    End Sub

    ''' <summary>
    ''' F1 opens the same per-mode help topics as the wizard's Help button, and other keys are
    ''' ignored.
    ''' </summary>
    Private Sub frmETS_VolumeForPolygons_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                Select Case what
                    Case StringTable.sw(108836)
                        HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, StringTable.sw(142762))
                    Case StringTable.sw(108884)
                        HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, StringTable.sw(142811))
                End Select
        End Select

    End Sub

    Private Sub HelpClickButtonWizard() Handles MainWizard.HelpClick
        Select Case what
            Case StringTable.sw(108836)
                HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, StringTable.sw(142762))
            Case StringTable.sw(108884)
                HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, StringTable.sw(142811))
        End Select
    End Sub

#End Region

#Region "Wizard Events"
    Private Sub CancelClickButtonWizard() Handles MainWizard.CancelClick
        ' Closes only on a Yes answer, and No leaves the wizard as it was.
        Dim r As MsgBoxResult = MsgBox(StringTable.sw(50884), MsgBoxStyle.YesNo Or _
                MsgBoxStyle.Question, StringTable.sw(50969))
        If r = MsgBoxResult.Yes Then
            Me.Close()
            Exit Sub
        End If
    End Sub

    Private Sub MoveNextPageWizard(ByVal page As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext

    End Sub

    ''' <summary>
    ''' Steps run in this order: delete an existing output if replacing, log the start, resolve the
    ''' polygon layer, read the surface type and level, call one of four engine methods, add the
    ''' result to the map, show ResultForm and close.
    ''' </summary>
    Private Sub FinishClickButtonWizard() Handles MainWizard.FinishClick
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        pMxDoc = CType(CType(ETHelperFunctions.m_App, ESRI.ArcGIS.Framework.IApplication).Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
        pMap = pMxDoc.FocusMap
        Dim pOutputFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing

        Dim previewTitle As String = Me.Text
        Dim layName As String = LayerComboBox.Text
        Dim offset As Double
        Dim outputPathName As String
        Dim fldLevelName As String = System.String.Empty
        Dim what0 As String
        Dim pTin As ESRI.ArcGIS.Geodatabase.ITin

        outputPathName = Me.FCdt.fullName

        Try

            ' If deleting the existing class fails, a red message is shown, txtResult is cleared
            ' and the method returns with the wizard still open and nothing computed.
            If Me.FCdt.classReplace Then
                Dim retour As Boolean = ETHelperFunctions.ET_DeleteFC(Me.FCdt.locationPath, Me.FCdt.baseName, Me.FCdt.locationCategory)
                If retour = False Then
                    Me.MainWizard.labDescription.Text = "Impossible de recréer la couche " & Me.FCdt.fullName & StringTable.sw(118189)
                    Me.MainWizard.labDescription.ForeColor = Color.Red
                    Me.txtResult.Text = ""
                    Exit Sub
                End If
            End If
            ' The engine methods receive what0 and may fill it with a message. Staying empty means
            ' no message, and the generic failure text is then shown.
            what0 = System.String.Empty
            LogFile.ET_WriteLogEntry(StringTable.sw(29319), previewTitle, True)
            Using dlgRes As New ResultForm
            dlgRes.Text = previewTitle
            Dim layer As ESRI.ArcGIS.Carto.IFeatureLayer
            Dim pFtCl As ESRI.ArcGIS.Geodatabase.IFeatureClass
            layer = LayerFinder.ET_getLayer(layName)
            ' A missing layer or feature class ends the method silently. The Using block disposes
            ' the dialog and Finally still releases pMxDoc and pMap.
            If layer Is Nothing Then
                Exit Sub
            End If
            pFtCl = layer.FeatureClass
            If pFtCl Is Nothing Then
                Exit Sub
            End If
            Dim outputTinPathName As String = TinLayerComboBox.Text()
            Dim surfaceType As String = LayerFinder.ET_SurfaceLayerType(outputTinPathName)
            ' Two level modes apply. With the box checked, offset is 0 and the level comes from
            ' the selected field. Unchecked, text "12.5" gives offset 12.5 with an empty field
            ' name. Non-numeric text makes CDbl throw, and the Catch below reports it.
            If VerticesCheckBox.Checked Then
                fldLevelName = cmbLevelFields.Text
                offset = 0
            Else
                offset = CDbl(LevelTextBox.Text)
                fldLevelName = ""
            End If
            ' The first surface type uses a TIN dataset and the second a TIN held as a feature
            ' class. Any other type leaves pOutputFC Nothing, which leads to the failure message.
            Select Case surfaceType
                Case StringTable.sw(45307)
                    Dim pTinL As ESRI.ArcGIS.Carto.ITinLayer
                    pTinL = LayerFinder.ET_GetTinLayer(outputTinPathName)
                    If pTinL Is Nothing Then
                        Exit Sub
                    End If
                    pTin = pTinL.Dataset()
                    If what = StringTable.sw(108836) Then
                        pOutputFC = WindowInterop.CoreEngine.VolumeOfPolygonsEsriTin(pFtCl, pTin, outputPathName, offset, fldLevelName, what0)
                    ElseIf what = StringTable.sw(108884) Then
                        pOutputFC = WindowInterop.CoreEngine.CutFillEsriTin(pFtCl, pTin, outputPathName, offset, fldLevelName, what0)
                    End If
                Case StringTable.sw(45314)
                    Dim pTinFc As ESRI.ArcGIS.Carto.IFeatureLayer
                    pTinFc = LayerFinder.ET_getLayer(outputTinPathName)
                    If pTinFc Is Nothing Then
                        Exit Sub
                    End If
                    Dim pTinFt As ESRI.ArcGIS.Geodatabase.IFeatureClass
                    pTinFt = pTinFc.FeatureClass
                    If what = StringTable.sw(108836) Then
                        pOutputFC = WindowInterop.CoreEngine.VolumeOfPolygonsETTin(pFtCl, pTinFt, outputPathName, offset, fldLevelName, what0)
                    ElseIf what = StringTable.sw(108884) Then
                        pOutputFC = WindowInterop.CoreEngine.CutFillETTin(pFtCl, pTinFt, outputPathName, offset, fldLevelName, what0)
                    End If
            End Select
            ' On success the new class is added to the focus map. Otherwise the engine's own
            ' message is shown if it gave one, else the generic failure text.
            If Not pOutputFC Is Nothing Then
                LayerFinder.ET_AddLayerToMap(pOutputFC, pMap)
                dlgRes.TextBoxResults.Text = StringTable.sw(83838)
                LogFile.ET_WriteLogEntry(StringTable.sw(83907), previewTitle, True)
                LogFile.ET_WriteLogEntry(StringTable.sw(83943), "", False)
            Else
                If what0 <> System.String.Empty Then
                    dlgRes.TextBoxResults.Text = what0
                Else
                    dlgRes.TextBoxResults.Text = StringTable.sw(85285)
                End If
                LogFile.ET_WriteLogEntry(StringTable.sw(84143), previewTitle, True)
                LogFile.ET_WriteLogEntry(StringTable.sw(83943), "", False)
            End If
            ' The result dialog opens at the wizard's top-left corner. The wizard closes once the
            ' dialog is dismissed, whichever button is used.
            dlgRes.StartPosition = FormStartPosition.Manual
            dlgRes.Left = Me.Left
            dlgRes.Top = Me.Top
            Dim dlgResult As DialogResult = dlgRes.ShowDialog
            Me.Close()
            End Using
        Catch ex As Exception
            ' Any exception is logged and shown, and the wizard stays open so inputs can be
            ' changed and Finish tried again.
            LogFile.ET_WriteLogEntry(ex.Message, previewTitle, True)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, previewTitle)
        Finally
            SpatialFunctions.ETReleaseObject(pMxDoc)
            SpatialFunctions.ETReleaseObject(pMap)
        End Try
    End Sub

#End Region

#Region "Event Form"
    ''' <summary>
    ''' Choosing a polygon layer reveals the rest of the inputs. It also rebuilds the level field
    ''' list from that layer, and shows either the field combo or the text box to match the
    ''' checkbox.
    ''' </summary>
    Private Sub LayerComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LayerComboBox.SelectedIndexChanged
        Me.Step1Label.Visible = True
        Me.txtResult.Visible = True
        Me.cmdResultShape.Visible = True
        Me.TinLabel.Visible = True
        Me.TinLayerComboBox.Visible = True
        Me.VerticesCheckBox.Visible = True
        Me.CheckButtonFinish(LayerComboBox.Text)
        Me.LevelLabel.Visible = True
        If Me.VerticesCheckBox.Checked Then
            Me.cmbLevelFields.Visible = True
            Me.LevelTextBox.Visible = False
        Else
            Me.cmbLevelFields.Visible = False
            Me.LevelTextBox.Visible = True
        End If
        DoVerif()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        ' An output location can be picked only after a polygon layer is selected.
        Dim idx As Integer = Me.LayerComboBox.SelectedIndex
        If idx < 0 Then
            Dim r As MsgBoxResult = MsgBox(StringTable.sw(85507), MsgBoxStyle.OkOnly, StringTable.sw(214))
            Exit Sub
        End If
        ' txtResult mirrors FCdt's name and doubles as the flag DoVerif checks. A cancelled choice
        ' empties it and so disables Finish.
        If ETHelperFunctions.ChooseFeatureClassLocation(StringTable.sw(76822), Me.FCdt, Me) Then
            Me.txtResult.Text = Me.FCdt.fullName
        Else
            Me.txtResult.Text = String.Empty
        End If
        DoVerif()
    End Sub

    ''' <summary>
    ''' Finish is enabled only when a polygon layer, an output name and a TIN layer are set, and the
    ''' level is valid: a selected field when checked, numeric text otherwise. For example,
    ''' unchecked with text "abc" keeps it disabled.
    ''' </summary>
    Private Sub DoVerif()
        Dim idx As Integer = Me.LayerComboBox.SelectedIndex
        If idx < 0 Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If Me.txtResult.Text = String.Empty Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If Me.TinLayerComboBox.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If Me.VerticesCheckBox.Checked Then
            Dim i As Integer = Me.cmbLevelFields.SelectedIndex
            If i < 0 Then
                Me.MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        Else
            If Not IsNumeric(Me.LevelTextBox.Text) Then
                Me.MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If
        Me.MainWizard.CurrentPage.FinishEnabled = True
    End Sub

    Private Sub TinLayerComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TinLayerComboBox.SelectedIndexChanged
        Me.DoVerif()
    End Sub

    Private Sub LevelTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles LevelTextBox.KeyPress
        ' Setting e.Handled to True rejects the key, so only characters that FilterNumericKey allows
        ' reach the box.
        e.Handled = SpatialFunctions.FilterNumericKey(CType(sender, TextBox), e.KeyChar, False)
    End Sub

    Private Sub LevelTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LevelTextBox.TextChanged
        Me.DoVerif()
    End Sub

    Private Sub VerticesCheckBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VerticesCheckBox.Click
        ' Swaps between field combo and text box, and relabels the level prompt, only while the
        ' checkbox is visible. DoVerif runs in every case.
        If Me.VerticesCheckBox.Visible Then
            If Me.VerticesCheckBox.Checked Then
                Me.cmbLevelFields.Visible = True
                Me.LevelTextBox.Visible = False
                Me.LevelLabel.Text = "Level (Z value) field name"
            Else
                Me.cmbLevelFields.Visible = False
                Me.LevelTextBox.Visible = True
                Me.LevelLabel.Text = "Base level (z value)"
            End If
        End If
        Me.DoVerif()
    End Sub

    Private Sub VerticesCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VerticesCheckBox.CheckedChanged

    End Sub

    ''' <summary>
    ''' Despite its name, this fills cmbLevelFields with the layer's field names, skipping string,
    ''' blob, geometry and raster types, so object ID, date and numeric fields are listed. With a
    ''' Double "Z" and a String "Name", only "Z" appears. Clearing the items drops any earlier field
    ''' selection.
    ''' </summary>
    Private Sub CheckButtonFinish(ByVal layname As String)
        Dim layer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim FtCl As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim fld As ESRI.ArcGIS.Geodatabase.IField = Nothing
        layer = LayerFinder.ET_getLayer(layname)
        FtCl = layer.FeatureClass
        Dim flds As ESRI.ArcGIS.Geodatabase.IFields = FtCl.Fields
        Me.cmbLevelFields.Items.Clear()
        For kk As Integer = 0 To flds.FieldCount - 1
            fld = flds.Field(kk)
            Select Case fld.Type
                Case ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeBlob, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeGeometry, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeRaster
                Case Else
                    Me.cmbLevelFields.Items.Add(fld.Name)
            End Select
        Next
    End Sub
#End Region

    ''' <summary>
    ''' A field selection can complete the inputs, so Finish is rechecked.
    ''' </summary>
    Private Sub cmbLevelFields_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLevelFields.SelectedIndexChanged
        Me.DoVerif()
    End Sub
End Class
