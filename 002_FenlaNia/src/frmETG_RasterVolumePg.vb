' Runs a two-page wizard that builds a cut/fill raster from a projected feature layer, one of its
' numeric fields and a raster layer. The constructor fills the layer and format combo boxes and
' closes the form when no suitable layers exist. On page one, NextEnable decides whether Next is
' enabled; on page two, InitForm2 decides whether Finish is enabled. Finish validates the output
' name, may convert the input raster to a temporary native copy, calls the shared
' WindowInterop.CoreEngine, adds the result to the focus map and reports the outcome in a
' ResultForm.
Imports App

Public Class frmETG_RasterVolumePg
    Dim FCdetails As ETHelperFunctions.FCdetails
    Sub New()

        ' Lets pending window messages be processed before the designer-built controls are
        ' created.
        Application.DoEvents()

        ' Cet appel est exigé par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez le code d'initialisation après l'appel InitializeComponent().
        Dim x As Integer
        Dim i As Integer
        Dim success As Boolean
        Dim Layers As New Collection

        ' A false success flag only produces a warning; the returned collection is still checked
        ' and used below.
        Layers = ET_GetProjectedFL(ETbarr.head, success)
        If success = False Then
            MsgBox(ETbarr.SRnoProjected)
        End If
        ' A missing collection and an empty collection get the same warning, and the constructor
        ' stops before the raster lists are filled.
        If Layers Is Nothing Then
            MsgBox(ETbarr.RasterNoOpenMxd, , ETbarr.WarningCap)
            Me.Close()
            Exit Sub
        Else
            If Layers.Count = 0 Then
                MsgBox(ETbarr.RasterNoOpenMxd, , ETbarr.WarningCap)
                Me.Close()
                Exit Sub
            End If
        End If

        ' VB Collection items are 1-based, so the loop runs from 1 to Count.
        For i = 1 To Layers.Count
            cmbLay.Items.Add(Layers.Item(i))
        Next


        Me.cmbFormat.Items.Clear()
        Me.cmbFormat.Items.Add(ETbarr.RasterNative)
        Me.cmbFormat.Items.Add(ETbarr.ImgRaster)
        Me.cmbFormat.Items.Add(ETbarr.GridRaster)


        'get all raster layers
        Layers = ETG_GetRasterLayers(True, x, ETbarr.KeyRasterLayer)
        If Layers Is Nothing Then
            MsgBox(ETbarr.RasterNoOpenMxd, , ETbarr.WarningCap)
            Me.Close()
            Exit Sub
        End If
        If x < 1 Then
            MsgBox(ETbarr.NoRasterL, , Nothing)
        End If
        If Layers.Count = 0 Then
            MsgBox(ETbarr.RasterNoOpenMxd, , ETbarr.WarningCap)
            Me.Close()
            Exit Sub
        Else
            For i = 1 To Layers.Count
                cmbRasterLay.Items.Add(Layers.Item(i))
            Next
        End If

        ' The engine is created at most once and kept in shared state, so later forms reuse it;
        ' Wizard_FinishClick depends on it being non-null.
        If WindowInterop.CoreEngine Is Nothing Then
            WindowInterop.CoreEngine = New ETS30_100.ETS_Core
        End If

        'Aide 
        Me.Text = ETbarr.CutFillRaster
        ' Both pages show the same help text, which InitForm2 also copies into the wizard
        ' description label.
        Wizard.HelpTitle = ETbarr.CutFillRaster
        WizardPage1.HelpText = ETbarr.KeyCF_RasterVolume
        WizardPage2.HelpText = WizardPage1.HelpText

    End Sub

    Private Sub FrmVol_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Windows.Forms.Keys.F1
                HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, KeyFrameWork)
        End Select
    End Sub
    Private Sub Wizard_HelpClick() Handles Wizard.HelpClick
        HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, KeyFrameWork)
    End Sub
    Private Sub Wizard_CancelClick() Handles Wizard.CancelClick
        Dim Response As MsgBoxResult
        ' The form closes only when the user answers Yes; No leaves the wizard where it was.
        Response = MsgBox(ETbarr.ABORT, MsgBoxStyle.YesNo + MsgBoxStyle.Question, ETbarr.UserAbort)
        If Response = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    Private Sub wizR_OnMoveNext(ByVal newPage As NorlaTro.WizardPage) Handles Wizard.OnMoveNext
        ' Entering page two runs InitForm2, so Finish starts disabled unless a field is already
        ' selected.
        If newPage Is WizardPage2 Then
            InitForm2()
        End If
    End Sub

    Private Sub Wizard_FinishClick() Handles Wizard.FinishClick
        Dim success As Boolean
        Dim pApp As ESRI.ArcGIS.Framework.IApplication = CType(ETHelperFunctions.m_App, ESRI.ArcGIS.Framework.IApplication)
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = CType(pApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
        Dim pMap As ESRI.ArcGIS.Carto.IMap = CType(pMxDoc.FocusMap, ESRI.ArcGIS.Carto.IMap)
        Dim key As String = Me.Text

        Dim Item As String, FieldV As String, ResultName As String
        Dim LayerName As String = cmbLay.Text
        ResultName = txtResult.Text
        ' The Finish button is enabled only after InitForm2 sees text in FieldList, which is why
        ' the selected field is read without a check.
        Item = FieldList.Items(FieldList.SelectedIndex).ToString
        Dim ResultV As String
        Dim InputRaster2 As String = String.Empty
        ResultV = String.Empty
        FieldV = String.Empty
        success = False
        ' Returns ETbarr.ProgramStart when the name is accepted and also fills InputRaster2,
        ' ResultV and FieldV, which are later passed to the engine; any other return value is a
        ' message that is shown before the run stops.
        Dim ValidResult As String = ETG_IsValidRasterName(ResultName, InputRaster2, ResultV, FieldV, success, True)

        Try
            If ValidResult <> ETbarr.ProgramStart Then
                MsgBox(ValidResult, , Nothing)
                Exit Sub
            End If

            Dim outRasterDataset As ESRI.ArcGIS.Geodatabase.IRasterDataset2
            Dim fs As ESRI.ArcGIS.Geodatabase.IFeatureClass
            Dim InputRaster As ESRI.ArcGIS.Geodatabase.IRaster
            Dim localResult As String = String.Empty
            Dim CommandLine As String = ETbarr.RasterCom 'ANSI 
            Dim rRasterLayerReq As ESRI.ArcGIS.Carto.IRasterLayer
            Dim changeRaster As ESRI.ArcGIS.Geodatabase.IRasterDataset2
            Dim TempPath As String
            Dim TempName As String
            Dim Deleted As Boolean

            ET_WriteLogEntry(ETbarr.relation, key, True)


            Dim lf As ESRI.ArcGIS.Carto.IFeatureLayer
            lf = ET_getLayer(LayerName)
            ' An early Exit Sub here still runs the Finally block, so the document and map
            ' references are released on every path.
            If lf Is Nothing Then Exit Sub
            fs = lf.FeatureClass
            If fs Is Nothing Then Exit Sub
            Dim MinValue As Double = -1000000000.0

            ' A blank combo box or an unresolved layer name leaves InputRaster as Nothing, and
            ' that value is passed to the type check and the engine.
            If Len(Trim(cmbRasterLay.Text)) > 0 Then
                rRasterLayerReq = ET_GetRasterLayer(Me.cmbRasterLay.Text)
                If rRasterLayerReq IsNot Nothing Then
                    InputRaster = ETG_OpenRasterFromLayer(rRasterLayerReq)
                Else
                    InputRaster = Nothing
                End If
            Else
                InputRaster = Nothing
            End If

            changeRaster = Nothing

            ' When the raster type must change, a native-format copy is made in the temp location.
            ' The full raster is built from that copy, and the temp dataset is deleted only after
            ' the engine call. If ETG_CanChangeType refuses, the original raster is used unchanged.
            If ETG_NeedToChangeType(InputRaster) = True Then
                TempPath = LicenseChecks.cc()
                TempName = ETG_GetTempRasterName(ETbarr.RasterNative, "")
                If ETG_CanChangeType(InputRaster, 0, ETbarr.RasterGranger, Nothing, Nothing) Then
                    changeRaster = ETG_ChangeDataType(InputRaster, TempPath, TempName, ETbarr.RasterNative, ETbarr.RasterGranger, False, False, key)
                    InputRaster = Nothing
                    InputRaster = changeRaster.CreateFullRaster
                End If
            End If

            ' A Nothing dataset means failure, and in that case localResult may hold the engine's
            ' own explanation.
            outRasterDataset = WindowInterop.CoreEngine.CutFillRaster(fs, InputRaster, InputRaster2, ResultV, FieldV, Item, localResult)
            If Not changeRaster Is Nothing Then
                ' The temporary copy is deleted after the engine call whether or not it succeeded;
                ' the returned flag is not acted on.
                Deleted = ETG_DeleteTempRaster(changeRaster)
            End If


            ' The results dialog uses the wizard title as its caption and opens modally at the
            ' wizard's screen position.
            Dim f As New ResultForm
            f.Text = key
            If Not outRasterDataset Is Nothing Then
                ET_AddRasterLayerToMap(ResultV, outRasterDataset, pMap)
                f.dwf.Text = ETbarr.RasterOK
                ET_WriteLogEntry(ETbarr.Done, key, True)
                ET_WriteLogEntry(ETbarr.FILE_CREATED, "", False)
            Else
                If localResult <> String.Empty Then
                    ' An engine message takes priority over the generic raster error text.
                    f.dwf.Text = localResult
                Else
                    f.dwf.Text = ETbarr.RasterError
                End If
                ET_WriteLogEntry(ETbarr.Failed, key, True)
                ET_WriteLogEntry(ETbarr.FILE_CREATED, "", False)
            End If
            f.StartPosition = FormStartPosition.Manual
            f.Left = Me.Left
            f.Top = Me.Top
            Dim result As DialogResult = f.ShowDialog
            f.Dispose()

            ' The wizard closes after the results dialog; when an exception occurs it stays open,
            ' so the user can change inputs and retry.
            Me.Close()
        Catch ex As Exception
            ET_WriteLogEntry(ETbarr.Failed, key, True)
            MsgBox(ex.Message, , ETbarr.WarningCap)
        Finally
            ETReleaseObject(CObj(pMxDoc))
            ETReleaseObject(CObj(pMap))
        End Try
    End Sub

    ''' <summary>
    ''' Choosing a feature layer reveals the remaining page-one controls, refills the numeric field
    ''' list for page two and re-evaluates Next.
    ''' </summary>
    Private Sub cmb_Lay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged


        Dim lf As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim fc As ESRI.ArcGIS.Geodatabase.IFeatureClass

        Dim ds As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim sr As ESRI.ArcGIS.Geometry.ISpatialReference


        lf = ET_getLayer(Me.cmbLay.Text)
        fc = lf.FeatureClass
        ds = fc
        sr = ds.SpatialReference


        Me.cmdResultShape.Visible = True
        Me.txtResult.Visible = True
        Me.labS1.Visible = True
        Me.labS2.Visible = True
        Me.labS4.Visible = True
        Me.cmbRasterLay.Visible = True
        Me.cmbFormat.Visible = True

        Fill_fieldList(Me.cmbLay.Text)

        NextEnable()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        Dim Newname As String
        Dim valid As Boolean, Format As String, extension As String, result As String = String.Empty
        Dim AFC As String = String.Empty

        Format = String.Empty
        extension = String.Empty

        If cmbLay.SelectedIndex < 0 Then
            MsgBox(ETbarr.SelectLayerRaster, , ERR_HEADER)
            Exit Sub
        End If

        ' The dialog returns the chosen name and fills extension and result; only a result equal
        ' to ETbarr.ProgramStart counts as accepted.
        Newname = ETG_GetUserRasterName(ETbarr.TurningBandResult, AFC, Format, extension, valid, result, Me)

        If result <> ETbarr.ProgramStart Then
            ' Clearing the result name makes NextEnable disable Next.
            Me.txtResult.Text = String.Empty
        Else
            ' The last four characters decide the case: "cutfill" gives "tfil", which has no dot,
            ' so the name is converted to the native format; "out.img" gives ".img", so the name
            ' is kept and its extension is shown as the format.
            Dim tmp = Strings.Right(Newname, 4)
            If InStr(tmp, ".") = 0 Then
                Dim test = ETG_ChangeRasterFormat(Newname, ETbarr.RasterNative)
                Me.txtResult.Text = test
                Me.cmbFormat.Text = ETbarr.RasterNative
            Else
                Me.cmbFormat.Text = extension
                Me.txtResult.Text = Newname
            End If
        End If

        NextEnable()
    End Sub
    ''' <summary>
    ''' Next is enabled only when a feature layer and a raster layer are selected and a result name
    ''' is present; the first missing input disables it.
    ''' </summary>
    Private Sub NextEnable()
        If cmbLay.SelectedIndex < 0 Then
            Me.Wizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If cmbRasterLay.SelectedIndex < 0 Then
            Me.Wizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If Me.txtResult.Text = String.Empty Then
            Me.Wizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        Me.Wizard.CurrentPage.NextEnabled = True
    End Sub
    ''' <summary>
    ''' Selecting a field re-runs the Finish check on the current page.
    ''' </summary>
    Private Sub FinishEnable(ByVal sender As Object, ByVal e As System.EventArgs) Handles FieldList.SelectedIndexChanged
        InitForm2()
    End Sub
    Private Sub InitForm2()
        ' An empty field selection keeps Finish disabled and leaves the description label
        ' unchanged.
        If Me.FieldList.Text = String.Empty Then
            Me.Wizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        Me.Wizard.labDescription.Text = Me.Wizard.CurrentPage.HelpText
        Me.Wizard.labDescription.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Wizard.CurrentPage.FinishEnabled = True
    End Sub
    ''' <summary>
    ''' Rebuilds FieldList for the chosen layer.
    ''' </summary>
    Private Sub Fill_fieldList(ByVal NomLayer As String)

        Dim FLay As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim fc As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim Fields As ESRI.ArcGIS.Geodatabase.IFields
        Dim Field As ESRI.ArcGIS.Geodatabase.IField = Nothing
        Dim i As Integer

        FLay = ET_getLayer(NomLayer)
        fc = FLay.FeatureClass
        Fields = fc.Fields

        Me.FieldList.Items.Clear()

        For i = 0 To Fields.FieldCount - 1
            Field = Fields.Field(i)
            ' In esriFieldType, the values below esriFieldTypeString are the small integer,
            ' integer, single and double types, so only numeric fields are listed.
            If Field.Type < ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString Then
                Me.FieldList.Items.Add(Field.Name)
            End If
        Next


    End Sub

    Private Sub ET_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbFormat.KeyPress
        ' Discarding every keystroke means the format can be changed only by choosing a list item,
        ' never by typing.
        e.Handled = True
    End Sub


    Private Sub cmbFormat_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFormat.SelectedIndexChanged
        ' Rewrites the current result name to match the chosen format, so the name and the format
        ' stay consistent.
        Dim temp As String = ETG_ChangeRasterFormat(Me.txtResult.Text, Me.cmbFormat.Text)
        txtResult.Text = temp
    End Sub

    Private Sub cmb_Format_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        NextEnable()

    End Sub

    Private Sub cmbRasterLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRasterLay.SelectedIndexChanged
        ' Selecting a raster layer can complete the page-one inputs, so Next is re-evaluated.
        NextEnable()
    End Sub
End Class
