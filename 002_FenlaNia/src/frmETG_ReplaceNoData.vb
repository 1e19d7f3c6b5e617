' Takes a raster layer from the map, passes it with either a second raster or a constant to a
' NoData-replacement routine, writes the result to a new raster file and adds that file to the
' focus map. The constructor fills the input-layer and format lists and creates the shared core
' engine if needed. Choosing an input layer fills the replacement list from the remaining layers.
' The output name comes from the browse button and the format combo, and every relevant change
' re-runs ETG_ReplaceNoData_SetRasterName, the only code here that enables Finish. FinishClick
' validates the name, resolves the replacement source, runs the calculation, reports and logs the
' result, and closes the wizard.
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports FenlaNia.ETHelperFunctions
Imports App

Public Class frmETG_ReplaceNoData

    Private FCdetails As FCdetails

    ''' <summary>
    ''' Builds the wizard by loading eligible raster layers into LayerComboBox, filling the output
    ''' formats and making sure the shared core engine exists.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()

        Dim I As Integer 'raster count
        Dim pColl As New Collection 'raster layer collection

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = "Replace No Data"

        Me.MainWizard.HelpTitle = "Replace No Data"
        ParameterPage.HelpText = "Replace values on a raster layer with NoData or another value"

        'Init dialog
        ' Load rasters
        pColl = LayerFinder.ETG_GetRasterLayers(True, I, "Select raster layer to process")
        ' A Nothing collection and an empty one both count as no usable layers; either way the
        ' form closes and the constructor returns before any later setup runs.
        If pColl Is Nothing Then
            MsgBox("Sorry - There are no raster layers in the TOC that meet processing requirements!", MsgBoxStyle.OkOnly, "Replace No Data")
            Me.Close()
            Exit Sub
        End If

        If I >= 1 Then
            MsgBox("Zero valid input surfaces found.")
        End If
        If pColl.Count = 0 Then
            MsgBox("Sorry - There are no raster layers in the TOC that meet processing requirements!", MsgBoxStyle.OkOnly, "Replace No Data")
            Me.Close()
            Exit Sub
        End If

        For I = 1 To pColl.Count
            LayerComboBox.Items.Add(pColl.Item(I))
        Next I

        ' Clear and set raster format
        cmbFormat.Items.Clear()
        ' These texts are passed unchanged to ETG_ChangeRasterFormat by
        ' cmbFormat_SelectedIndexChanged, and the browse handler also sets "Grid" directly.
        cmbFormat.Items.Add("Grid")
        cmbFormat.Items.Add("IMAGINE Image")
        cmbFormat.Items.Add("TIFF")


        'Create new ETS_Core COM object if neccessary
        If WindowInterop.CoreEngine Is Nothing Then
            ' The engine is kept on WindowInterop and is created only when none exists yet, so
            ' opening the form again reuses the same one.
            WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass
        End If

    End Sub

    Private Sub frmETG_ReplaceNoData_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                ' F1 opens the same help topic as the wizard's Help button.
                Call HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, "ET_Generic3D_Surface_ReplaceNoData")
        End Select
    End Sub

    'HELP
    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        Call HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, "ET_Generic3D_Surface_ReplaceNoData")
    End Sub

    ' CANCEL
    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        Dim ret As MsgBoxResult

        ' The wizard closes only on Yes; any other answer leaves it open with its entries intact.
        ret = MsgBox("Are you sure you want to cancel?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Replace No Data")
        Select Case ret
            Case MsgBoxResult.Yes
                Me.Close()
            Case Else 'do nothing
        End Select
    End Sub

    ' DO STUFF
    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
        ' Add the new raster to map
        ' project
        Dim pApp As IApplication = m_App
        ' pDoc and pMap are released in the Finally block, so they are freed on every path through
        ' the Try, including the early Exit Sub returns.
        Dim pDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pDoc.FocusMap
        Dim pValueRaster As IRaster
        Dim ProjName As String = Me.Text
        Dim InputRaster As String = LayerComboBox.Text
        Dim OutputRaster As String = txtResult.Text
        Dim OutputRasterPath As String = String.Empty
        Dim OutputRasterName As String = String.Empty
        Dim OutputRasterFormat As String = String.Empty
        Dim ErrCode As String
        Dim Overwrite As Boolean = False
        Dim ReplaceValue As Double
        Dim PixelType As Short

        ' ETG_IsValidRasterName splits the full output path into folder, name and format through
        ' its ByRef arguments and returns a status text; those parts feed ETG_ReplaceNoDataValues
        ' and the new layer's name. The call sits before the Try, so an exception here is not
        ' caught by the handler below.
        ErrCode = RasterFileUtils.ETG_IsValidRasterName(OutputRaster, OutputRasterPath, OutputRasterName, OutputRasterFormat, Overwrite, True)
        pValueRaster = Nothing

        Try

            'Test for valid raster name
            If Not ErrCode = StringTable.sw(30084) Then
                ' Any status other than the string-table success entry is shown as-is, and
                ' processing stops.
                MsgBox(ErrCode)
                Exit Sub
            End If

            Dim ErrorMessage As String = String.Empty
            Dim DataPath, PixelTypeText As String

            DataPath = "No data path set"

            'Write to log file
            LogFile.ET_WriteLogEntry("Comment", ProjName, True)

            'Get input raster
            Dim pRasLyr As IRasterLayer = LayerFinder.ET_GetRasterLayer(LayerComboBox.Text)
            ' The layer is looked up by its display name; if it can't be found, the method ends
            ' without a message.
            If pRasLyr Is Nothing Then
                Exit Sub
            End If
            Dim pRaster As IRaster = RasterHelpers.ETG_OpenRasterFromLayer(pRasLyr)
            If pRaster Is Nothing Then Exit Sub

            'Get value raster
            Dim pValueRasLyr As IRasterLayer = LayerFinder.ET_GetRasterLayer(cmbReplaceRaster.Text)
            ' If the name in cmbReplaceRaster resolves to a layer whose raster opens, pValueRaster
            ' is used and ReplaceValue stays 0. Otherwise txtValue must parse as a number: for
            ' example, an unmatched replacement name and txtValue "-9999" give pValueRaster
            ' Nothing and ReplaceValue -9999.0.
            If pValueRasLyr Is Nothing Then
                If Not IsNumeric(txtValue.Text) Then
                    MsgBox("The value you have entered is not a valid number!")
                    Exit Sub
                End If
                ReplaceValue = CDbl(txtValue.Text)
            Else
                pValueRaster = RasterHelpers.ETG_OpenRasterFromLayer(pValueRasLyr)
                If pValueRaster Is Nothing Then
                    If Not IsNumeric(txtValue.Text) Then
                        MsgBox("The value you have entered is not a valid number!")
                        Exit Sub
                    End If
                    ReplaceValue = CDbl(txtValue.Text)
                End If
            End If

            ' Create new raster
            Dim pNewRasterFromExisting As IRasterDataset2 = Nothing
            Dim pNewRasterLayer As IRasterDataset2 = Nothing
            PixelTypeText = RasterHelpers.ETG_GetPixelType(pRaster, PixelType)
            ' Both pValueRaster and ReplaceValue are passed, and the branch above decides which
            ' one is set. A Nothing result selects the failure branch below.
            pNewRasterFromExisting = RasterCalculator.ETG_ReplaceNoDataValues(OutputRasterPath, OutputRasterName, OutputRasterFormat, pRaster, pValueRaster, ReplaceValue, True, False)

            ' Add new raster
            Dim frmBox As New ResultForm
            frmBox.Text = ProjName

            ' Each outcome writes a status entry under the project name, then an "Error" entry
            ' with empty text and a False flag.
            If Not pNewRasterFromExisting Is Nothing Then
                RasterFileUtils.ET_AddRasterLayerToMap(OutputRasterName, pNewRasterFromExisting, pMap)
                frmBox.lblMessage.Text = "Successfully performed"
                LogFile.ET_WriteLogEntry("Success", ProjName, True)
                LogFile.ET_WriteLogEntry("Error", "", False)
            Else
                If ErrorMessage <> String.Empty Then
                    frmBox.lblMessage.Text = ErrorMessage
                Else
                    frmBox.lblMessage.Text = "Surface not processed; ErrorCode not returned!"
                End If
                LogFile.ET_WriteLogEntry("Error", ProjName, True)
                LogFile.ET_WriteLogEntry("Error", "", False)
            End If

            ' The result dialog opens modally at the wizard's top-left corner and is then
            ' disposed, after which the wizard closes whether or not the run succeeded.
            frmBox.StartPosition = FormStartPosition.Manual
            frmBox.Left = Me.Left
            frmBox.Top = Me.Top
            frmBox.ShowDialog()
            frmBox.Dispose()
            Me.Close()

        Catch ex As Exception
            ' After an exception the message is shown and logged, but the wizard stays open so the
            ' user can change inputs and try again.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, ProjName)
            LogFile.ET_WriteLogEntry("Error", ProjName, True)
        Finally
            Call SpatialFunctions.ETReleaseObject(pDoc)
            Call SpatialFunctions.ETReleaseObject(pMap)
        End Try

    End Sub

    ''' <summary>
    ''' Selecting an input layer reveals the output and replacement controls, then rebuilds the
    ''' replacement list from the other entries so the input can't be its own replacement source.
    ''' </summary>
    Private Sub LayerComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LayerComboBox.SelectedIndexChanged
        Dim pRasLay As IRasterLayer
        Dim pRaster As IRaster
        Dim InputRaster As String
        Dim I As Integer

        ' Set outputs on
        Me.cmdResultShape.Visible = True
        Me.txtResult.Visible = True
        Me.StatusLabel1.Visible = True
        Me.StatusLabel4.Visible = True
        Me.StatusLabel5.Visible = True
        Me.StatusLabel6.Visible = True
        Me.txtValue.Visible = True
        Me.cmbReplaceRaster.Visible = True
        Me.cmbFormat.Visible = True

        InputRaster = LayerComboBox.Text
        Try
            ' Get the raster from the selected layer
            pRasLay = LayerFinder.ET_GetRasterLayer(InputRaster)
            ' If the name no longer resolves or the layer has no raster, the controls stay visible
            ' but the list rebuild and Finish check are skipped; the empty Catch discards any
            ' exception.
            If pRasLay Is Nothing Then
                Exit Sub
            End If
            pRaster = pRasLay.Raster
            If pRaster Is Nothing Then
                Exit Sub
            End If

            ' Populate replace raster combo
            cmbReplaceRaster.Items.Clear()
            ' The comparison is by display text, so any other layer with the same name as the
            ' input is also left out.
            For I = 0 To LayerComboBox.Items.Count - 1
                Dim RasterName As String = LayerComboBox.Items.Item(I).ToString
                If RasterName <> InputRaster Then
                    cmbReplaceRaster.Items.Add(RasterName)
                End If
            Next
            ' Set raster name
            Call ETG_ReplaceNoData_SetRasterName()

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Asks for an output path and sets txtResult and cmbFormat to match; an input layer must be
    ''' selected first.
    ''' </summary>
    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        Dim UserRasterName, OutputRaster As String
        Dim CancelDialog As Boolean
        Dim RasterNamePath As String = String.Empty
        Dim RasterName As String = String.Empty
        Dim DisableCheck As String = String.Empty
        Dim SelectedRasterDatatype As String = String.Empty

        ' Check input raster selection
        If LayerComboBox.SelectedIndex < 0 Then
            MsgBox("Input raster not selected.", MsgBoxStyle.OkOnly, "Error")
            Exit Sub
        End If

        ' Get raster name
        UserRasterName = RasterFileUtils.ETG_GetUserRasterName("Specify output raster", RasterNamePath, RasterName, SelectedRasterDatatype, CancelDialog, DisableCheck, Me)
        ' An empty return leaves the current output name unchanged.
        If UserRasterName = String.Empty Then Exit Sub

        ' Set output on success
        If DisableCheck = "True" Then

            ' Set raster formats
            OutputRaster = UserRasterName.Substring(Len(UserRasterName) - 4)
            ' The last four characters decide the format. For "C:\out\fill.img" they are ".img",
            ' so the chosen type and name are kept; any other path, such as "C:\out\fill", is
            ' converted to Grid. When DisableCheck isn't "True", the output is cleared, which
            ' turns Finish off.
            If InStr(OutputRaster, ".img") <> 0 Then
                Me.cmbFormat.Text = SelectedRasterDatatype
                Me.txtResult.Text = UserRasterName
            Else
                Dim NewRasterName As String = RasterFileUtils.ETG_ChangeRasterFormat(UserRasterName, "Grid")
                Me.txtResult.Text = NewRasterName
                ' Setting Text to a listed format can select that item and raise
                ' cmbFormat_SelectedIndexChanged, which then runs the output path through
                ' ETG_ChangeRasterFormat again.
                Me.cmbFormat.Text = "Grid"
            End If
        Else
            txtResult.Text = String.Empty
        End If
        Call ETG_ReplaceNoData_SetRasterName()
    End Sub
    ' Function to ensure control is set properly
    Private Sub ETG_ReplaceNoData_SetRasterName()

        ' Finish is enabled only when an input layer is selected, an output name is set, and
        ' either a replacement raster is selected or txtValue is numeric; the first failing check
        ' disables it and returns.
        Dim I As Integer
        ' Check layer combo index
        I = LayerComboBox.SelectedIndex
        If I < 0 Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        ' Check result textbox
        If Me.txtResult.Text = String.Empty Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        ' With no replacement raster selected, txtValue "abc" or an empty value keeps Finish off,
        ' while "5" allows it.
        If (Me.cmbReplaceRaster.SelectedIndex < 0) And Not IsNumeric(Me.txtValue.Text) Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Me.MainWizard.CurrentPage.FinishEnabled = True

    End Sub
    Private Sub ETG_txtResult_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        ' FilterNumericKey's result marks the key as handled, and a handled key is not entered
        ' into the box.
        e.Handled = SpatialFunctions.FilterNumericKey(DirectCast(sender, TextBox), e.KeyChar, False)

    End Sub

    Private Sub cmbFormat_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbFormat.KeyPress
        ' Treating every key as handled blocks typing, so the text changes only when a listed
        ' format is picked.
        e.Handled = True
    End Sub

    Private Sub cmbFormat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFormat.SelectedIndexChanged

        Dim Newraster As String

        ' Converts the current output path to the newly selected format, keeping txtResult
        ' consistent with cmbFormat.
        Newraster = RasterFileUtils.ETG_ChangeRasterFormat(txtResult.Text, cmbFormat.Text)
        Me.txtResult.Text = Newraster
    End Sub

    Private Sub txtValue_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtValue.KeyPress
        ' Keystrokes are filtered to numeric input, but pasted text skips KeyPress, so FinishClick
        ' still checks the value with IsNumeric.
        e.Handled = SpatialFunctions.FilterNumericKey(DirectCast(sender, TextBox), e.KeyChar, False)
    End Sub

    Private Sub txtValue_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtValue.TextChanged
        ' Re-evaluates Finish, since a numeric value alone can satisfy the replacement condition.
        Call ETG_ReplaceNoData_SetRasterName()
    End Sub

    Private Sub cmbReplaceRaster_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbReplaceRaster.KeyPress
        ' As with cmbFormat, the replacement can only be picked from the list, not typed.
        e.Handled = True
    End Sub

    Private Sub cmbReplaceRaster_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbReplaceRaster.SelectedIndexChanged
        ' Selecting a different replacement raster can satisfy or break the Finish condition, so
        ' the check runs again.
        Call ETG_ReplaceNoData_SetRasterName()
    End Sub

    Private Sub cmbReplaceRaster_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbReplaceRaster.TextChanged
        Call ETG_ReplaceNoData_SetRasterName()
    End Sub
End Class
