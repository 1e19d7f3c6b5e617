' Runs a wizard that computes a volume raster from a chosen map raster layer and a reference
' level, then adds the result to the focus map. The constructor fills the layer and format lists
' and makes sure the shared core engine exists. The layer, browse and level handlers all call
' FinishClicked, which enables Finish only when a layer, a result name and a numeric level are
' present. Finish checks the result name, may copy the raster to a temporary Esri GRID, runs the
' volume, deletes that copy, shows a result dialog and closes the wizard.
#Region "Imports"
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesGDB

Imports ESRI.ArcGIS.DataSourcesRaster
Imports App
#End Region
Public Class frmETG_RasterVolume

    Private m_FCdetails As ETHelperFunctions.FCdetails

    Public Sub New()
        Dim iLayerCount As Integer
        System.Windows.Forms.Application.DoEvents()
        InitializeComponent()
        Dim i As Integer
        Dim colLayers As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection
        Me.Text = ""
        HelpWizard.HelpTitle = ""
        ParametersPage.HelpText = ""
        ' Fills iLayerCount by reference alongside the layer collection; a Nothing collection
        ' closes the form before any list is filled.
        colLayers = ETG_GetRasterLayers(True, iLayerCount, "")
        If colLayers Is Nothing Then
            MsgBox("", MsgBoxStyle.OkOnly, "")
            Me.Close()
            Exit Sub
        End If
        ' A non-zero count only shows a message; the wizard still opens if layers were returned.
        If iLayerCount >= 1 Then
            MsgBox("", MsgBoxStyle.OkOnly)
        End If
        If colLayers.Count = 0 Then
            MsgBox("", MsgBoxStyle.OkOnly, "")
            Me.Close()
            Exit Sub
        End If
        ' Visual Basic Collection indexes start at 1, so the loop runs from 1 to Count.
        For i = 1 To colLayers.Count
            cmbLay.Items.Add(colLayers(i))
        Next
        cmbFormat.Items.Clear()
        ' Esri GRID is the first entry and the format that the browse handler and the type
        ' conversion fall back to.
        cmbFormat.Items.Add("Esri GRID")
        cmbFormat.Items.Add("")
        cmbFormat.Items.Add("")
        ' The engine is shared and created only when none exists yet; Finish calls VolumeOfRaster
        ' on it.
        If WindowInterop.CoreEngine Is Nothing Then
            WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass
        End If
    End Sub

    ''' <summary>
    ''' F1 opens the same help topic as the wizard's help button.
    ''' </summary>
    Private Sub frmETG_RasterVolume_KeyDown(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, "Learn_DataGra.htm#45")
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles HelpWizard.HelpClick
        HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, "Learn_DataGra.htm#45")
    End Sub

#Region "Wizard1_CancelClick"

    ''' <summary>
    ''' Asks for confirmation and closes only on Yes.
    ''' </summary>
    Private Sub Wizard1_CancelClick() Handles HelpWizard.CancelClick
        Dim Response As MsgBoxResult = _
            MsgBox("Are you sure you want to exit this wizard?", _
            MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Cancel Wizard")

        If Response = MsgBoxResult.Yes Then Me.Close()
    End Sub

#End Region

#Region "Wizard1_FinishClick"

#Region "Finish"
    Private Sub Wizard1_FinishClick() Handles HelpWizard.FinishClick
        Dim enumPixelType As Short
        Dim pApp As IApplication = m_App
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        'Declarations
        Dim sThisForm As String = Me.Text
        Dim sLayer As String = cmbLay.Text
        Dim sResult As String = txtResult.Text
        Dim sLocation As String
        Dim sName As String
        Dim sExt As String
        Dim bExt As Boolean
        Dim sTest As String
        sLocation = String.Empty
        sName = String.Empty
        sExt = String.Empty
        bExt = False
        ' Splits the result path into location, name and extension by reference; the returned
        ' status equals StringTable.sw(30084) when the code treats the name as usable, and any
        ' other text is shown as the error.
        sTest = ETG_IsValidRasterName(sResult, sLocation, sName, sExt, bExt, True)
        Try
            Select Case sTest
                Case Is <> StringTable.sw(30084)
                    'MsgBox if InValid
                    MsgBox(sTest)
                    ' Leaving from inside Try still runs Finally, so the document and map are
                    ' released on every path.
                    Exit Sub
                Case Is = StringTable.sw(30084)
                    Dim sSurfaceType As String
                    Dim dInput As Double
                    Dim sFactor As String = String.Empty
                    Dim sUnit As String = ""
                    Dim sVolName As String

                    'Table Date Gathering Stage
                    ET_WriteLogEntry("General", sThisForm, True)
                    '--------START PHASE I -----------
                    Dim pRasterLyr As IRasterLayer
                    pRasterLyr = ET_GetRasterLayer(Me.cmbLay.Text)
                    ' A missing layer or raster ends Finish without a message and leaves the
                    ' wizard open.
                    If pRasterLyr Is Nothing Then Exit Sub
                    Dim pRaster As IRaster = ETG_OpenRasterFromLayer(pRasterLyr)
                    If pRaster Is Nothing Then Exit Sub 'No data
                    ' If neither Below nor Above is checked, the volume is computed for both sides
                    ' of the level.
                    If BelowRadio.Checked = True Then
                        sSurfaceType = "BELOW"
                    ElseIf AboveRadio.Checked = True Then
                        sSurfaceType = "ABOVE"
                    Else
                        sSurfaceType = "BOTH"
                    End If
                    Dim pRasterDatasetOut As IRasterDataset2 = Nothing
                    sVolName = ETG_GetPixelType(pRaster, enumPixelType)
                    ' Implicit string-to-Double conversion; Finish is enabled only when IsNumeric
                    ' passes, so "12.5" becomes 12.5.
                    dInput = LevelTextBox.Text
                    '-----------Start Phase II ----
                    Dim poutname As String
                    Dim podirname As String
                    Dim pOrasterDataset As IRasterDataset2 = Nothing
                    Dim pTempDeleted As Boolean
                    ' When the pixel type needs changing, the raster is copied into a temporary
                    ' Esri GRID and pRaster is replaced by that copy's full raster, so the volume
                    ' uses the converted data. If the conversion is not allowed, the original
                    ' raster is used.
                    If ETG_NeedToChangeType(pRaster) = True Then
                        poutname = LicenseChecks.cc()
                        podirname = ETG_GetTempRasterName("Esri GRID", "")
                        If ETG_CanChangeType(pRaster, 0, "", 0, 0) = True Then
                            pOrasterDataset = ETG_ChangeDataType(pRaster, poutname, _
                            podirname, "Esri GRID", "", False, False, sThisForm, "")
                            pRaster = Nothing
                            pRaster = pOrasterDataset.CreateFullRaster
                        End If
                    End If
                    ' Output goes to the location, name and extension parsed above. When this
                    ' returns Nothing, a non-empty sFactor is shown as the failure text.
                    pRasterDatasetOut = WindowInterop.CoreEngine.VolumeOfRaster(pRaster, sLocation, sName, sExt, sSurfaceType, dInput, sFactor)
                    'Delete Newly Created Raster Layer
                    If Not pOrasterDataset Is Nothing Then
                        pTempDeleted = ETG_DeleteTempRaster(pOrasterDataset)
                    End If
                    '-----------With Any luck We should have Results Ok then------------
                    Dim SuccessForm As New ResultForm
                    SuccessForm.Text = sThisForm
                    If Not pRasterDatasetOut Is Nothing Then
                        ' Only a non-Nothing result is added to the map, under the parsed name.
                        ET_AddRasterLayerToMap(sName, pRasterDatasetOut, pMap)
                        SuccessForm.dwf.Text = "Extraction Successful"
                        ET_WriteLogEntry("Extraction Completed Successfully", sThisForm, True)
                        ET_WriteLogEntry("InLineMessage", "", False)
                    Else
                        If sFactor = String.Empty Then
                            SuccessForm.dwf.Text = "Extraction was Not Successful"
                        Else
                            SuccessForm.dwf.Text = sFactor
                        End If
                        ET_WriteLogEntry("Extraction Failed to return result", sThisForm, True)
                        ET_WriteLogEntry("InLineMessage", "", False)
                    End If
                    ' Manual start position places the result dialog at the wizard's top-left
                    ' corner.
                    SuccessForm.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                    SuccessForm.Left = Me.Left
                    SuccessForm.Top = Me.Top
                    Dim sr As DialogResult
                    sr = SuccessForm.ShowDialog()
                    ' The wizard closes after the dialog whether the volume succeeded or failed.
                    Me.Close() 'Exit Wizard
                    Exit Sub
            End Select
        Catch ex As Exception
            ' Errors are logged and shown, and the wizard stays open so the user can retry.
            ET_WriteLogEntry(ex.Message, sThisForm, True)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, sThisForm)
        Finally
            ETReleaseObject(pMxDoc)
            ETReleaseObject(pMap)
        End Try
    End Sub
#End Region

#End Region

    ''' <summary>
    ''' Selecting a layer reveals the remaining inputs and re-checks whether Finish can be enabled.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        'Just mark the control as visible no matter what
        Me.cmdResultShape.Visible = True
        Me.txtResult.Visible = True
        Me.labS1.Visible = True
        Me.labS2.Visible = True
        Me.labS4.Visible = True
        Me.LevelTextBox.Visible = True
        Me.cmbFormat.Visible = True
        Me.OptionGroup.Visible = True
        FinishClicked()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click

        Dim sFileName As String = String.Empty
        Dim sStatus As String = String.Empty
        Dim sPathName As String = String.Empty
        Dim sExt As String = String.Empty
        Dim bIsOverwrite As Boolean
        Dim sFullPath As String
        Dim sMessage As String = "Please enter result filename to save as."
        'get list of all files filtered
        If cmbLay.SelectedIndex < 0 Then
            MsgBox("Invalid GRID layer selection to use.", MsgBoxStyle.OkOnly, "Error")
            Exit Sub
        End If
        sFullPath = ETG_GetUserRasterName(sMessage, sFileName, sPathName, sExt, bIsOverwrite, sStatus, Me)
        ' An empty path ends the handler and leaves the current result name unchanged.
        If sFullPath = String.Empty Then Exit Sub
        If sStatus <> StringTable.sw(30084) Then
            ' A rejected name clears the result box, which keeps Finish disabled.
            txtResult.Text = String.Empty
        Else
            ' Only the last four characters are searched for a dot. "C:\out\vol.tif" gives ".tif"
            ' and keeps its extension, while "C:\out\volume" gives "lume" and is turned into a
            ' GRID path.
            Dim sFormat As String = sFullPath.Substring(Len(sFullPath) - 4)
            If InStr(sFormat, ".") = 0 Then 'Format not specified
                Dim sValidFullPath As String = ETG_ChangeRasterFormat(sFullPath, "Esri GRID")
                txtResult.Text = sValidFullPath
                ' Setting the combo text can fire cmbFormat_SelectedIndexChanged, which rewrites
                ' txtResult again for that format.
                cmbFormat.Text = "Esri GRID"
            Else 'File Format is included
                ' The format is set before the path, so any rewrite made by the format handler is
                ' replaced by the chosen full path.
                cmbFormat.Text = sExt
                txtResult.Text = sFullPath
            End If
        End If
        FinishClicked()
    End Sub
    ''' <summary>
    ''' Each check turns Finish off and stops at the first failure; Finish is enabled only when a
    ''' layer is selected, a result name exists and the level is numeric.
    ''' </summary>
    Private Sub FinishClicked()
        If cmbLay.SelectedIndex < 0 Then
            HelpWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If txtResult.Text = String.Empty Then
            HelpWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If Not IsNumeric(LevelTextBox.Text) Then
            HelpWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        Else
            HelpWizard.CurrentPage.FinishEnabled = True
        End If
    End Sub
#Region "Format Options"
    Private Sub txtBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim txt As TextBox
        txt = CType(sender, TextBox)
        e.Handled = SpatialFunctions.FilterNumericKey(txt, e.KeyChar, False)
    End Sub
    ''' <summary>
    ''' Every key press is swallowed, so a format can only be picked from the list.
    ''' </summary>
    Private Sub cmbFormat_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbFormat.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Changing the format rewrites the result path to suit the newly chosen format.
    ''' </summary>
    Private Sub cmbFormat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFormat.SelectedIndexChanged
        Dim sValidFileName As String
        sValidFileName = ETG_ChangeRasterFormat(txtResult.Text, cmbFormat.Text)
        txtResult.Text = sValidFileName
    End Sub

    Private Sub txtLevel_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles LevelTextBox.KeyPress
        Dim txt As TextBox
        txt = CType(sender, TextBox)
        ' FilterNumericKey's result decides whether the key is rejected (True) or kept.
        e.Handled = SpatialFunctions.FilterNumericKey(txt, e.KeyChar, False)
    End Sub

    ''' <summary>
    ''' Each edit to the level re-checks whether Finish can be enabled.
    ''' </summary>
    Private Sub txtLevel_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LevelTextBox.TextChanged
        FinishClicked()
    End Sub

#End Region


End Class
