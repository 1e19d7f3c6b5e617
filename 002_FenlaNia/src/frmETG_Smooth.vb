' Runs a two-mode raster wizard that either smooths a raster layer or generalizes it by cleaning
' its boundaries, depending on the mode string passed to the constructor. The constructor fills
' the layer list and the output format list. The layer and output-name handlers show the controls
' and enable Finish only when both are set. The Finish handler validates the output name, runs the
' matching routine on the shared core engine, adds any result to the focus map and reports the
' outcome in a modal result window. The mode string set at construction is read by every handler
' that differs between smoothing and generalizing.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Framework
Imports App

Partial Public Class frmETG_Smooth
    Dim pFrom_FC As ETHelperFunctions.FCdetails
    ''' <summary>
    ''' Mode set once in the constructor and compared against conETG_Smooth or conETG_Generalize to
    ''' pick captions, the layer filter, the help topic, whether the neighbourhood group is shown
    ''' and which processing branch Finish runs.
    ''' </summary>
    Dim soft_fun As String

    Public Sub New(ByVal sFun As String)
        MyBase.New()
        Dim i As Integer
        Dim rasterCount As Integer

        System.Windows.Forms.Application.DoEvents()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        soft_fun = sFun
        ' Starts as an empty collection, so a mode matching neither constant leaves it empty and
        ' the form closes through the Count = 0 branch below.
        Dim pErrorStack As New Collection


        If soft_fun = conETG_Smooth Then
            Me.Text = "هموار کردن سطح"
            WizardControl.HelpTitle = "هموار کردن سطح"
            ResultPage.HelpText = "هموار کردن یک پوشش سلولی به گونه‌ای که؟"

            pErrorStack = LayerFinder.ETG_GetRasterLayers(True, rasterCount, conETRasterFilter)
        ElseIf soft_fun = conETG_Generalize Then
            Me.Text = "تعمیم یک سطح"
            WizardControl.HelpTitle = "تعمیم یک سطح"
            ResultPage.HelpText = "تبدیل یک سطح با رزولوشن بالا به یک سطح با رزولوشن پایین می‌باشد."
            pErrorStack = LayerFinder.ETG_GetRasterLayers(True, rasterCount, conETFeatLay)

        End If
        ' A Nothing result and an empty result both show the no-raster message and close the form
        ' before any controls are filled.
        If pErrorStack Is Nothing Then
            MsgBox(conProcNoRasterLayer, MsgBoxStyle.OkOnly, conProcNoRasterLayerTitle)
            Me.Close()
            Exit Sub
        End If
        ' The multi-layer message is shown whenever at least one raster was counted, before the
        ' list is filled.
        If rasterCount >= 1 Then
            Dim ret As MsgBoxResult
            ret = MsgBox(conMsgMultilayer, MsgBoxStyle.OkOnly)
        End If
        If pErrorStack.Count = 0 Then
            MsgBox(conProcNoRasterLayer, MsgBoxStyle.OkOnly, conProcNoRasterLayerTitle)
            Me.Close()
            Exit Sub
        Else
            ' Collection items are 1-based, so the loop runs from 1 to Count.
            For i = 1 To pErrorStack.Count
                cmbLay.Items.Add(pErrorStack.Item(i))

            Next i

            cmbFormat.Items.Clear()
            cmbFormat.Items.Add(conGRIDFormat)
            cmbFormat.Items.Add(conIMAGINEFormat)
            cmbFormat.Items.Add(conASCIIFormat)
            ' The core engine is created only on first use and then shared through WindowInterop
            ' by later runs.
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass
        End If
    End Sub

    Private Sub frmETG_Smooth_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        ' F1 opens a help topic chosen by the mode. Any other mode value shows nothing.
        If KeyCode = System.Windows.Forms.Keys.F1 Then
            Select Case soft_fun
                Case conETG_Smooth
                    HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, "ETSKH_Smooth_RasterSurface.htm")
                Case conETG_Generalize
                    HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, "ETSKH_Surface_Simplifier.htm")
            End Select

        End If
    End Sub

    Private Sub Wizard1_HelpClick() Handles WizardControl.HelpClick
        Select Case soft_fun
            Case conETG_Smooth
                HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, "ETSKH_Smooth_RasterSurface.htm")
            Case conETG_Generalize
                HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, "ETSKH_Surface_Simplifier.htm")
        End Select
    End Sub
    Private Sub Wizard1_CancelClick() Handles WizardControl.CancelClick
        Dim Ret As MsgBoxResult

        ' The wizard closes only on Yes. No leaves the form open with its inputs intact.
        Ret = MsgBox(conMsgWouldYouStop, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, conMsgTitleStop)
        If Ret = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    Private Sub Wizard1_FinishClick() Handles WizardControl.FinishClick
        Dim pApp As ESRI.ArcGIS.Framework.IApplication = ETHelperFunctions.m_App
        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pMap As IMap
        Dim vbApr As MsgBoxResult

        pMap = pMxDoc.FocusMap
        Dim layername As String
        Dim resultname As String
        Dim folderName As String
        Dim rasname As String
        Dim Raster_Value As String
        layername = cmbLay.Text
        resultname = txtResult.Text
        folderName = String.Empty
        rasname = String.Empty
        Raster_Value = String.Empty

        Dim vbIsValid As String
        ' The three strings start empty and are passed to the core engine afterwards, with rasname
        ' also used as the layer name when the result is added to the map.
        vbIsValid = RasterFileUtils.ETG_IsValidRasterName(resultname, folderName, rasname, Raster_Value, False, True)

        Try
            ' Any status other than conSubOK is the message to show, and the run stops. An early
            ' Exit Sub inside Try still runs the Finally block.
            If vbIsValid <> conSubOK Then
                vbApr = MsgBox(vbIsValid)
                Exit Sub
            End If

            Dim sApp As String = ""
            Dim pOutputRaster As IRaster
            Dim pOutTmpRaster As IRaster
            Dim pOutputRasterDataset As IRasterDataset2
            Dim pOutputRasterDatasetTmp As IRasterDataset2
            Dim pSrcRasterLyr As IRasterLayer
            ' get processor name from the form
            sApp = Me.Text
            LogFile.ET_WriteLogEntry(conETLogTab_1 & conApplicationStarted, sApp, True)
            ' The layer is looked up again by its combo-box text, and a missing layer or raster
            ' ends the run silently.
            pSrcRasterLyr = LayerFinder.ET_GetRasterLayer(cmbLay.Text)
            If pSrcRasterLyr Is Nothing Then Exit Sub
            pOutputRaster = RasterHelpers.ETG_OpenRasterFromLayer(pSrcRasterLyr)
            If pOutputRaster Is Nothing Then Exit Sub

            Dim bNewRaster As Boolean
            Dim sNewName As String
            Dim theMsg As String
            Dim Str_InputRasterFileB As String
            Dim pOutputDType As Short
            Dim vbOutput As Boolean

            ' The 3 option selects conETG_Neighbor_3, and any other choice selects
            ' conETG_Neighbor_5. The value is used only by the smoothing call.
            If Op3Radio.Checked = True Then
                Str_InputRasterFileB = conETG_Neighbor_3
            Else
                Str_InputRasterFileB = conETG_Neighbor_5
            End If

            pOutputRasterDataset = Nothing
            pOutputRasterDatasetTmp = Nothing
            sNewName = ""
            theMsg = ""

            Dim bOutput As String
            ' get the pixel type of source raster 
            bOutput = RasterHelpers.ETG_GetPixelType(pOutputRaster, pOutputDType)
            If soft_fun = conETG_Smooth Then
                pOutputRasterDataset = WindowInterop.CoreEngine.SmoothRaster(pOutputRaster, folderName, rasname, Raster_Value, Str_InputRasterFileB, theMsg)
            ElseIf soft_fun = conETG_Generalize Then
                ' Generalizing may first convert the raster to conFGDBRasterType through a
                ' temporary dataset, because CleanBoundaries is then given the converted raster.
                bNewRaster = GridUtilities.ETG_NeedToChangeType(pOutputRaster)
                ' check to see if raster can be changed type, just in case
                If bNewRaster = True Then
                    Dim dMinValue As Double = 0
                    Dim dMaxValue As Double = 0
                    ' If the type cannot be changed, pOutputRasterDataset stays Nothing and theMsg
                    ' stays empty, so the result window shows conEzErrorMsg.
                    If GridUtilities.ETG_CanChangeType(pOutputRaster, 0, conFGDBRasterType, dMinValue, dMaxValue) = True Then
                        pOutputRasterDatasetTmp = GridUtilities.ETG_ChangeDataType(pOutputRaster, LicenseChecks.cc(), RasterFileUtils.ETG_GetTempRasterName(My.Resources.Text_Type, ""), My.Resources.Text_Type, conFGDBRasterType, False, False, sApp, conOPtrGeoBE)
                        ' Create the Raster after the datatype change
                        pOutTmpRaster = Nothing
                        ' The temporary dataset is read back as a full raster before cleaning, and
                        ' it is deleted only after CleanBoundaries has returned.
                        pOutTmpRaster = pOutputRasterDatasetTmp.CreateFullRaster

                        ' create the cleared unwanted values from raster
                        pOutputRasterDataset = WindowInterop.CoreEngine.CleanBoundaries(pOutTmpRaster, folderName, rasname, Raster_Value, theMsg)
                        ' delete the temp Data set from Geodatabase
                        vbOutput = RasterFileUtils.ETG_DeleteTempRaster(pOutputRasterDatasetTmp)
                    End If
                Else
                    ' if no datatype changes required,
                    ' create the cleared unwanted values from raster
                    pOutputRasterDataset = WindowInterop.CoreEngine.CleanBoundaries(pOutputRaster, folderName, rasname, Raster_Value, theMsg)
                End If
            End If

            ' create a dialog window
            Dim Ctrfrm As New ResultForm
            ' The result window takes the wizard caption, which is also the application name
            ' written to the log.
            Ctrfrm.Text = sApp
            ' add the layer to map
            If Not (pOutputRasterDataset Is Nothing) Then
                RasterFileUtils.ET_AddRasterLayerToMap(rasname, pOutputRasterDataset, pMap)
                Ctrfrm.txtSuc.Text = conOPtrComplete
                LogFile.ET_WriteLogEntry(conETLogTab_1 & conProcComplete, sApp, True)
                LogFile.ET_WriteLogEntry(conETLogTab_1 & conETLineSeparator, "", False)
            Else
                If theMsg = String.Empty Then
                    Ctrfrm.txtSuc.Text = conEzErrorMsg
                Else
                    Ctrfrm.txtSuc.Text = theMsg
                End If

                ' create the error log
                LogFile.ET_WriteLogEntry(conProcError & " " & conOverallResults, sApp, True)
                LogFile.ET_WriteLogEntry(conETLogTab_1 & conETLineSeparator, "", False)
            End If

            ' Manual start position places the result window over the wizard's top-left corner.
            ' The wizard closes only after the modal window is dismissed.
            Ctrfrm.StartPosition = System.Windows.Forms.FormStartPosition.Manual
            Ctrfrm.Left = Me.Left
            Ctrfrm.Top = Me.Top
            Ctrfrm.ShowDialog()
            Me.Close()
        Catch ex As Exception
            ' exit gracefully if there is an error
            LogFile.ET_WriteLogEntry(conProcError & " " & ex.Message, Me.Text, True)
            LogFile.ET_WriteLogEntry(conETLogTab_1 & conETLineSeparator, "", False)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, Me.Text)
            Exit Sub
        Finally
            ' Both COM references are released on every exit path, including early Exit Sub and
            ' exceptions.
            SpatialFunctions.ETReleaseObject(pMxDoc)
            SpatialFunctions.ETReleaseObject(pMap)
        End Try
    End Sub

    ''' <summary>
    ''' Choosing a layer reveals the output controls, and only smoothing shows the neighbourhood
    ''' options. Finish is then rechecked.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged

        cmdResultShape.Visible = True
        txtResult.Visible = True
        labS1.Visible = True
        labS4.Visible = True
        cmbFormat.Visible = True
        If soft_fun = conETG_Smooth Then
            NeighborGroup.Visible = True
        ElseIf soft_fun = conETG_Generalize Then
            NeighborGroup.Visible = False
        End If
        P_Check_Ctrls()
    End Sub
    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        Dim sPath As String
        Dim sFile As String
        Dim vbOutput As String
        Dim sExt As String
        Dim sStatus As String
        Dim bIsMem As Boolean

        sFile = String.Empty
        sStatus = String.Empty
        sExt = String.Empty
        vbOutput = String.Empty

        ' An output name is requested only after a layer is chosen.
        If cmbLay.SelectedIndex < 0 Then
            MsgBox(conProcNoRasterSelected, MsgBoxStyle.OkOnly, conMsgTitle)
            Exit Sub
        End If

        sPath = RasterFileUtils.ETG_GetUserRasterName(conProcSaveName, sFile, sExt, vbOutput, bIsMem, sStatus, Me)
        ' An empty path means the save dialog was cancelled, and the current output name is kept.
        If sPath = String.Empty Then Exit Sub

        ' A non-OK status clears the output name, which in turn disables Finish through
        ' P_Check_Ctrls.
        If sStatus <> conSubOK Then
            txtResult.Text = String.Empty
        Else
            Dim newext As String
            ' The last four characters of the path are searched for the IMAGINE extension. Any
            ' other ending is rewritten as a GRID name, with the format list set to GRID to match.
            newext = sPath.Substring(Len(sPath) - 4)
            If InStr(newext, conIMAGINEExtension) = 0 Then
                Dim newname As String
                newname = RasterFileUtils.ETG_ChangeRasterFormat(sPath, conGRIDFormat)
                txtResult.Text = newname
                cmbFormat.Text = conGRIDFormat
            Else
                cmbFormat.Text = vbOutput
                txtResult.Text = sPath
            End If
        End If

        P_Check_Ctrls()

    End Sub
    ''' <summary>
    ''' Finish is enabled only when a layer is selected and the output name is non-empty. Each check
    ''' returns early so that either failure disables it.
    ''' </summary>
    Private Sub P_Check_Ctrls()
        If cmbLay.SelectedIndex < 0 Then
            WizardControl.CurrentPage.FinishEnabled = False
            Return
        End If
        If txtResult.Text = String.Empty Then
            WizardControl.CurrentPage.FinishEnabled = False
            Return
        End If
        WizardControl.CurrentPage.FinishEnabled = True
    End Sub
    Private Sub txtResult_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Char
        Dim sourceText As System.Windows.Forms.TextBox = CType(eventSender, System.Windows.Forms.TextBox)
        KeyAscii = eventArgs.KeyChar
        ' The key is suppressed whenever KeyCancel returns True for the current text and
        ' character.
        eventArgs.Handled = SpatialFunctions.KeyCancel(sourceText, KeyAscii, False)
    End Sub
    Private Sub cmbFormat_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cmbFormat.KeyPress
        ' Every keystroke is swallowed, so the format can only be picked from the list.
        eventArgs.Handled = True
    End Sub

    Private Sub cmbFormat_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbFormat.SelectedIndexChanged
        Dim newname As String
        ' Changing the format rewrites the current output name to suit that format, which keeps
        ' the name and format list consistent.
        newname = RasterFileUtils.ETG_ChangeRasterFormat(txtResult.Text, cmbFormat.Text)
        txtResult.Text = newname
    End Sub
End Class
