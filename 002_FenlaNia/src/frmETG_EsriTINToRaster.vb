' Converts a TIN layer chosen from the focus map into a raster dataset through a wizard. The
' constructor fills the layer and format lists and makes sure the shared core engine exists.
' Choosing a layer reveals the output controls, and picking a raster name lets CheckEntries enable
' Next. On the cell-size page, CheckCellSizeEntry enables Finish only for a parsable nonzero size.
' Finished validates the name, which yields the path, dataset name and info values, then passes
' them with the TIN and cell size to the core engine, adds any new raster to the map, and logs and
' reports the outcome before closing.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports FenlaNia.ETHelperFunctions
Imports App


Public Class frmETG_EsriTINToRaster

    Dim pFC As FCdetails

    Public Sub New()
        Application.DoEvents()
        InitializeComponent()

        Dim i As Integer
        Dim colLayers As New Collection
        ' A Nothing result and an empty collection are handled the same way: the same message is
        ' shown and the form is closed.
        colLayers = LayerFinder.ET_GfenlaNiaLayers(gETBreakDelineateType, False, 0)
        If colLayers Is Nothing Then
            Dim msg As MsgBoxResult = MsgBox("There are no TIN layers in the current map.", MsgBoxStyle.OkOnly, "No TIN Layers")
            Me.Close()
            Exit Sub
        End If

        If colLayers.Count = 0 Then
            MsgBox("There are no TIN layers in the current map.", MsgBoxStyle.OkOnly, "No TIN Layers")
            Me.Close()
            Exit Sub
        End If

        ' A VB Collection is indexed from 1, so the loop runs from 1 to Count.
        For i = 1 To colLayers.Count
            cmbLay.Items.Add(colLayers(i))
        Next

        cmbFormat.Items.Clear()
        ' GRID is a resource string, and cmdResultShape_Click sets cmbFormat.Text to that same
        ' string, so the list entry and that code must use the same key.
        cmbFormat.Items.Add(ET.Resources.Instance.GetString("GRID"))
        cmbFormat.Items.Add("IMAGINE Image")
        cmbFormat.Items.Add("TIFF")

        ' The core engine is shared through WindowInterop and is created only when no earlier
        ' caller has set it; Finished depends on it being present.
        If WindowInterop.CoreEngine Is Nothing Then
            WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass
        End If

        Me.Text = "Generate Raster from TIN"
        ExportWizard.HelpTitle = "Generate Raster from TIN"
        FormatPage.HelpText = "Please enter a name for the Raster Dataset that you wish to generate from the TIN."
        CellSizePage.HelpText = FormatPage.HelpText
    End Sub

    ''' <summary>
    ''' F1 opens the same help index topic as the wizard's Help button.
    ''' </summary>
    Private Sub frmETE_PreSetRasterHeight_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim eventKeyCode As System.Windows.Forms.Keys = eventArgs.KeyCode

        Select Case eventKeyCode
            Case System.Windows.Forms.Keys.F1
                HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, "ET_HELP_INDEX.htm")
        End Select
    End Sub

    Private Sub HelpRequested() Handles ExportWizard.HelpClick
        HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, "ET_HELP_INDEX.htm")
    End Sub

    Private Sub CancelClicked() Handles ExportWizard.CancelClick
        ' Only a Yes answer closes the form; No leaves the wizard where it was.
        Dim msg As MsgBoxResult = MsgBox(ET.Resources.Instance.GetString("Do_u_want_to_cancel_and_exit_"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, ET.Resources.Instance.GetString("Cancel"))
        If msg = MsgBoxResult.Yes Then Me.Close()
    End Sub

    ''' <summary>
    ''' The Finish state is recomputed on arriving at the cell-size page, so a value typed earlier
    ''' counts without waiting for a new text change.
    ''' </summary>
    Private Sub PageMoveNext(ByVal NewPage As NorlaTro.WizardPage) Handles ExportWizard.OnMoveNext
        If NewPage Is Me.CellSizePage Then
            CheckCellSizeEntry()
        End If
    End Sub

    Private Sub Finished() Handles ExportWizard.FinishClick

        Dim lPcode As Boolean
        Dim dCellSize As Double

        Dim pApp As ESRI.ArcGIS.Framework.IApplication = m_App
        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pMxDoc.FocusMap

        Dim sProcName As String = Me.Text

        Dim sTINLayerName As String
        Dim sRasterFilename As String
        sTINLayerName = cmbLay.Text
        sRasterFilename = txtResult.Text
        ' Finish is enabled only after CheckCellSizeEntry has parsed this text as a nonzero
        ' double, so the conversion normally sees a valid number.
        dCellSize = Convert.ToDouble(CellSizeTextBox.Text)

        Dim sPath As String
        Dim sRasterDSName As String
        Dim sInfo As String

        sPath = String.Empty
        sRasterDSName = String.Empty
        sInfo = String.Empty
        lPcode = False


        Dim sResult As String
        ' Returns rsValidRasterName on success and otherwise the message to show. It also
        ' fills sPath, sRasterDSName, sInfo and lPcode by reference, and the conversion below uses
        ' those values.
        sResult = RasterFileUtils.ETG_IsValidRasterName(sRasterFilename, sPath, sRasterDSName, sInfo, lPcode, True)

        Try
            ' Any result other than rsValidRasterName is shown to the user, and the wizard stays
            ' open so the name can be corrected.
            If sResult <> rsValidRasterName Then
                Dim msg = MsgBox(sResult)
                Exit Sub
            End If

            Dim lResult As Integer

            Dim dNoDataValue As Double
            Dim sResultFilename As String
            Dim pTinLayer As ITinLayer
            Dim pTin As ITin
            Dim pRasterDS2 As IRasterDataset2
            Dim sMsg0 As String
            Dim sMsg1 As String


            'Convert the TIN to a Raster
            sResultFilename = String.Empty
            sMsg0 = ET.Resources.Instance.GetString("Results")
            sMsg1 = ET.Resources.Instance.GetString("Started_Converting_TIN_to_Raster")
            LogFile.ET_WriteLogEntry(sMsg1, sProcName, True)

            pTinLayer = LayerFinder.ET_GetTinLayer(sTINLayerName)
            ' If the layer or its dataset cannot be found, the sub returns without a result form;
            ' the Finally block still runs.
            If pTinLayer Is Nothing Then Exit Sub
            pTin = pTinLayer.Dataset
            If pTin Is Nothing Then Exit Sub

            dNoDataValue = -1000000000

            ' The engine returns the new dataset or Nothing. On failure sResultFilename may hold
            ' text to show: if it is empty, a generic error is shown, and otherwise that text is
            ' shown as is.
            pRasterDS2 = WindowInterop.CoreEngine.EsriTIN2Raster(pTin, sPath, sRasterDSName, sInfo, dCellSize, sResultFilename)
            Dim fResultForm As New ResultForm
            fResultForm.Text = sProcName

            If Not pRasterDS2 Is Nothing Then
                ' The raster is added to the focus map under the dataset name that
                ' ETG_IsValidRasterName produced.
                Call RasterFileUtils.ET_AddRasterLayerToMap(sRasterDSName, pRasterDS2, pMap)
                fResultForm.rtfMsg.Text = ET.Resources.Instance.GetString("A_new_Raster_Dataset_was_created_Raster_Dataset_")

                sMsg1 = ET.Resources.Instance.GetString("Ended_Converting_TIN_to_Raster")
                LogFile.ET_WriteLogEntry(sMsg1, sProcName, True)
                sMsg1 = ET.Resources.Instance.GetString("Results")
                ' Both branches end with the same pair of log entries: an end or error line tagged
                ' with the process name, then a Results line without one.
                LogFile.ET_WriteLogEntry(sMsg1, "", False)
            Else
                If sResultFilename = String.Empty Then
                    fResultForm.rtfMsg.Text = ET.Resources.Instance.GetString("Ended_with_Errors_") & vbCrLf & ET.Resources.Instance.GetString("Error_Creating_Raster_Layer_from_Temp_Data_")
                Else
                    fResultForm.rtfMsg.Text = sResultFilename
                End If

                sMsg1 = ET.Resources.Instance.GetString("Error_Converting_TIN_to_Raster")
                LogFile.ET_WriteLogEntry(sMsg1, sProcName, True)
                sMsg1 = ET.Resources.Instance.GetString("Results")
                LogFile.ET_WriteLogEntry(sMsg1, "", False)
            End If

            ' The result dialog opens at the wizard's top-left corner rather than at a default
            ' position.
            fResultForm.StartPosition = FormStartPosition.Manual
            fResultForm.Left = Me.Left
            fResultForm.Top = Me.Top

            ' ShowDialog blocks, so the wizard closes only after the user dismisses the result
            ' form.
            lResult = fResultForm.ShowDialog()
            fResultForm.Dispose()

            Me.Close()

        Catch ex As Exception
            ' Errors raised inside the Try are shown in a message box and the wizard is left open.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, ET.Resources.Instance.GetString("Error"))

        Finally
            ' Finally runs on every exit, including the early Exit Sub paths, so the document and
            ' map references are always released.
            SpatialFunctions.ETReleaseObject(pMxDoc)
            SpatialFunctions.ETReleaseObject(pMap)
        End Try

    End Sub

    Private Sub cmbLay_SelectedChangedIndexed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim pTinLayer As ITinLayer
        Dim pGeoDataset As IGeoDataset
        Dim pSpatialReference As ISpatialReference
        Dim pTin As ITin

        ' The TIN's spatial reference supplies the coordinate units shown beside the cell size.
        ' The output controls stay hidden until a layer has been chosen.
        pTinLayer = LayerFinder.ET_GetTinLayer(cmbLay.Text)
        pTin = pTinLayer.Dataset
        pGeoDataset = CType(pTin, IGeoDataset)
        pSpatialReference = pGeoDataset.SpatialReference
        UnitsLabel.Text = SpatialFunctions.ET_GetCoordUnits(pSpatialReference)
        cmdResultShape.Visible = True
        txtResult.Visible = True
        labS1.Visible = True
        labS4.Visible = True
        cmbFormat.Visible = True

        CheckEntries()

    End Sub

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        '********************************************************************************
        '* Get the Result Raster Name and Complete Path 
        '*  where the user wants the new Raster dataset created
        '********************************************************************************
        Dim sPathForNewName As String
        Dim sDefaultName As String
        Dim pCancel As Boolean

        Dim sFormat As String
        Dim sMsg As String
        Dim sFile As String

        sPathForNewName = String.Empty
        sMsg = String.Empty
        sDefaultName = String.Empty
        sFormat = String.Empty

        Dim lSelNdx As Integer
        lSelNdx = cmbLay.SelectedIndex
        If lSelNdx < 0 Then
            MsgBox(ET.Resources.Instance.GetString("Surface_dataset_not_selected_"), MsgBoxStyle.OkOnly, ET.Resources.Instance.GetString("Error"))
            Exit Sub
        End If


        ' sMsg equal to "true" signals a usable choice. Anything else clears txtResult, which
        ' makes CheckEntries disable Next.
        sFile = RasterFileUtils.ETG_GetUserRasterName(ET.Resources.Instance.GetString("Specify_the_Raster_Dataset_Path_and_Name_"), sPathForNewName, sDefaultName, sFormat, pCancel, sMsg, Me)
        If sMsg <> "true" Then
            txtResult.Text = String.Empty 'previous file name is invalid
        Else
            Dim sExt As String
            ' Only the last four characters are checked for a dot. "C:\out\dem" ends in "\dem", so
            ' it is treated as GRID, while "C:\out\dem.tif" ends in ".tif", so the format returned
            ' by the dialog is kept.
            sExt = Strings.Right(sFile, 4)
            If InStr(sExt, ".") = 0 Then
                Dim sResultFile As String
                sResultFile = RasterFileUtils.ETG_ChangeRasterFormat(sFile, ET.Resources.Instance.GetString("GRID"))
                txtResult.Text = sResultFile
                ' txtResult is set before cmbFormat, so if changing the format text changes the
                ' selection, cmbFormat_SelectedIndexChanged rewrites the new name rather than the
                ' old one.
                cmbFormat.Text = ET.Resources.Instance.GetString("GRID")
            Else
                cmbFormat.Text = sFormat
                txtResult.Text = sFile
            End If
        End If


        CheckEntries()

    End Sub

    ''' <summary>
    ''' Enables Next on the current page only when a layer is selected and a result name is present;
    ''' either missing one disables it again.
    ''' </summary>
    Private Sub CheckEntries()
        Dim lSelNdx As Integer
        lSelNdx = cmbLay.SelectedIndex
        If lSelNdx < 0 Then
            ExportWizard.CurrentPage.NextEnabled = False
            Exit Sub 'use has not selected an entry yet
        End If

        If txtResult.Text = String.Empty Then
            ExportWizard.CurrentPage.NextEnabled = False
            Exit Sub 'use has not selected an entry yet
        End If

        ExportWizard.CurrentPage.NextEnabled = True
    End Sub

    Private Sub txtCellSize_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CellSizeTextBox.KeyPress
        Dim KeyChar As Char
        ' The implicit cast of eventSender to TextBox compiles because Option Strict is Off.
        Dim txt As Windows.Forms.TextBox = eventSender
        KeyChar = eventArgs.KeyChar
        ' Setting Handled to True drops the key, so FilterNumericKey decides which characters
        ' reach the cell-size box.
        eventArgs.Handled = SpatialFunctions.FilterNumericKey(txt, KeyChar, False)
    End Sub

    Private Sub txtCellSize_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CellSizeTextBox.TextChanged
        CheckCellSizeEntry()
    End Sub

    Private Sub txtResult_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        CheckCellSizeEntry()
    End Sub

    ''' <summary>
    ''' Enables Finish only when the text is a nonzero double: empty text, "abc", "0" and "0.0"
    ''' disable it, while "2.5" enables it.
    ''' </summary>
    Private Sub CheckCellSizeEntry()
        If CellSizeTextBox.Text = String.Empty Then
            ExportWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Dim dValue As Double
        If Not Double.TryParse(CellSizeTextBox.Text, dValue) OrElse dValue = 0 Then
            ExportWizard.CurrentPage.FinishEnabled = False
        Else
            ExportWizard.CurrentPage.FinishEnabled = True
        End If
    End Sub

    ''' <summary>
    ''' Marking every key as handled blocks typing, so the format can change only by choosing from
    ''' the list.
    ''' </summary>
    Private Sub cmbFormat_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cmbFormat.KeyPress
        eventArgs.Handled = True
    End Sub

    ''' <summary>
    ''' The current result name is rewritten for the newly chosen format, so the path always matches
    ''' the selected format.
    ''' </summary>
    Private Sub cmbFormat_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbFormat.SelectedIndexChanged
        Dim sResultFile As String
        sResultFile = RasterFileUtils.ETG_ChangeRasterFormat(txtResult.Text, cmbFormat.Text)
        txtResult.Text = sResultFile
    End Sub

End Class
