' A wizard form that writes a copy of a map raster layer with a different pixel data type. The
' constructor fills the layer list and the output format list. Picking a layer reads its pixel
' type and fills the output type list. The output path comes from a file dialog or is typed, and
' the format list rewrites its extension. After each of these changes SetFinishButtonProperties
' decides whether Finish is enabled. Finish validates the path, runs
' GridUtilities.ETG_ChangeDataType, adds the result to the focus map, logs the outcome, shows a
' ResultForm and closes the wizard.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ETHelperFunctions
Imports App

Public Class frmETG_ChangeRasterType

    Private MyFCs As FCdetails

    Public Sub New()
        MyBase.New()

        System.Windows.Forms.Application.DoEvents()

        'This call is required by the designer.
        InitializeComponent()

        Dim i As Integer
        Dim cnt As Integer
        Dim myColl As New Collection

        ' The form caption and the wizard help title share one string table entry; the page help
        ' text comes from another.
        Me.Text = StringTable.LOADSTRING(135420)
        MainWizard.HelpTitle = StringTable.LOADSTRING(135420)
        WizardPage.HelpText = StringTable.LOADSTRING(7960)

        'fill the combo box with the raster layers in the TOC
        myColl = LayerFinder.ETG_GetRasterLayers(False, cnt, StringTable.LOADSTRING(28743))

        ' A Nothing collection and an empty one get the same message. The form then closes from
        ' inside its constructor, and Exit Sub skips the format list and engine setup below.
        If myColl Is Nothing Then
            Dim res As MsgBoxResult = MsgBox(StringTable.LOADSTRING(82996), MsgBoxStyle.OkOnly, StringTable.LOADSTRING(83055))

            Me.Close()
            Exit Sub
        End If

        ' A count of one or more only shows a notice. cmbLay is left with no selection, so
        ' SetFinishButtonProperties keeps Finish disabled until the user picks a layer.
        If cnt >= 1 Then
            'get here if currently selected (active) layer is a raster, but don't select it in the combo box
            MsgBox(StringTable.LOADSTRING(83080))
        End If

        If myColl.Count = 0 Then
            Dim res As MsgBoxResult = MsgBox(StringTable.LOADSTRING(82996), MsgBoxStyle.OkOnly, StringTable.LOADSTRING(83055))
            Me.Close()
            Exit Sub
        End If

        ' VB Collection indexes start at 1, so the loop runs from 1 to Count inclusive.
        For i = 1 To myColl.Count
            cmbLay.Items.Add(myColl.Item(i))
        Next i

        ' The first entry (30896) is also the format that cmdResultShape_Click forces when the
        ' chosen file name lacks the expected extension.
        cmbFormat.Items.Clear()
        cmbFormat.Items.Add(StringTable.LOADSTRING(30896))
        cmbFormat.Items.Add(StringTable.LOADSTRING(85885))
        'FOREIGN FORMAT BRANCHING
        cmbFormat.Items.Add(StringTable.LOADSTRING(85894))

        ' The shared core engine is created only when none exists, so an existing instance is
        ' kept.
        If WindowInterop.CoreEngine Is Nothing Then
            WindowInterop.CoreEngine = New ETS30_100.ETS_Core
        End If
    End Sub


    ''' <summary>
    ''' F1 and the wizard Help button open the same help topic, passing this form's window handle.
    ''' </summary>
    Private Sub frmETG_ChangeRasterType_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As System.Windows.Forms.Keys = eventArgs.KeyCode

        If KeyCode = System.Windows.Forms.Keys.F1 Then
            Call HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, StringTable.LOADSTRING(135268))
        End If

    End Sub

    Private Sub frmETG_ChangeRasterType_HelpClick() Handles MainWizard.HelpClick
        Call HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, StringTable.LOADSTRING(135268))
    End Sub

    ''' <summary>
    ''' Closing needs a Yes; No leaves the wizard open with its current choices.
    ''' </summary>
    Private Sub frmETG_ChangeRasterType_CancelClick() Handles MainWizard.CancelClick
        Dim response As MsgBoxResult = MsgBox(StringTable.LOADSTRING(50884), MsgBoxStyle.YesNo + MsgBoxStyle.Question, StringTable.LOADSTRING(50969))
        If response = MsgBoxResult.Yes Then Me.Close()

    End Sub

    Private Sub frmETG_ChangeRasterType_FinishClick() Handles MainWizard.FinishClick
        Dim pRaster As IRaster
        Dim pOutRasterDataset As IRasterDataset2
        Dim pInRasterLayer As IRasterLayer
        Dim res_file_name As String
        Dim msg As String
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim m_App As IApplication
        Dim pRasterDatasetIn As IRasterDataset2
        Dim lPropVal As Short

        Dim strPath As String
        Dim strrst As String
        Dim strExt As String
        Dim IsForeignFormat As Boolean

        m_App = CType(ETHelperFunctions.m_App, IApplication)
        pMxDoc = CType(m_App.Document, IMxDocument)
        pMap = pMxDoc.FocusMap

        Dim strText As String = Text
        Dim strSelRaster As String
        Dim strOutput As String
        strSelRaster = cmbLay.Text
        strOutput = txtResult.Text
        Dim strFolder As String = String.Empty
        Dim strBaseName As String = String.Empty
        Dim strResultExt As String = String.Empty

        Dim bForeignFormat As Boolean = False
        ' The folder, base name and extension variables are handed on to ETG_ChangeDataType, so
        ' they carry the parts split out of strOutput here. This call sits outside the Try, so an
        ' exception raised by it is not caught below.
        Dim result As String = RasterFileUtils.ETG_IsValidRasterName(strOutput, strFolder, strBaseName, strResultExt, bForeignFormat, True)

        Try
            ' Only the string table success text (30084) counts as valid; any other return is
            ' shown to the user as the error message. The Exit Sub still runs the Finally block.
            If result <> StringTable.LOADSTRING(30084) Then
                Dim response As MsgBoxResult = MsgBox(result)
                Exit Sub
            End If

            Dim strOutputAdded As String = String.Empty
            ' This default is overwritten by the output type combo text before the conversion
            ' call.
            Dim sOutType As String = StringTable.LOADSTRING(28968)
            Dim msgtxt As String
            Dim successful As Boolean
            Dim myWizard As ResultForm

            msgtxt = StringTable.LOADSTRING(29319)
            LogFile.ET_WriteLogEntry(msgtxt, strText, True)

            ' The layer is looked up again by its combo text. A missing layer or raster ends the
            ' handler silently with the wizard still open.
            pInRasterLayer = LayerFinder.ET_GetRasterLayer(cmbLay.Text)
            If pInRasterLayer Is Nothing Then
                Exit Sub
            End If
            pRaster = RasterHelpers.ETG_OpenRasterFromLayer(pInRasterLayer)
            If pRaster Is Nothing Then
                Exit Sub
            End If

            pOutRasterDataset = Nothing
            pRasterDatasetIn = Nothing

            sOutType = OutputTypeComboBox.Text
            ' call the function of your analysis class that passes as 
            ' parameters the input raster, and path/root name for result

            pOutRasterDataset = GridUtilities.ETG_ChangeDataType(pRaster, strFolder, strBaseName, strResultExt, sOutType, True, False, StringTable.LOADSTRING(35763), StringTable.LOADSTRING(35830))
            ' Only the local reference to the input raster is dropped once the output dataset has
            ' been returned.
            pRaster = Nothing

            myWizard = New ResultForm
            myWizard.Text = strText
            ' A Nothing dataset is treated as failure. On success the new dataset is added to the
            ' focus map together with the base name.
            If Not (pOutRasterDataset Is Nothing) Then
                Call RasterFileUtils.ET_AddRasterLayerToMap(strBaseName, pOutRasterDataset, pMap)
                myWizard.lblResultText.Text = StringTable.LOADSTRING(83838)
                msgtxt = StringTable.LOADSTRING(83907)
                Call LogFile.ET_WriteLogEntry(msgtxt, strText, True)
                msgtxt = StringTable.LOADSTRING(83943)
                Call LogFile.ET_WriteLogEntry(msgtxt, "", False)

            Else
                If strOutputAdded = String.Empty Then
                    'action already logged: need to overwrite the default message
                    myWizard.lblResultText.Text = StringTable.LOADSTRING(85285)
                Else
                    'action not yet logged: print default message and additional message
                    myWizard.lblResultText.Text = strOutputAdded
                End If
                ' Failure writes the same two log entries (84143, then 83943 with an empty title)
                ' as the Catch block below.
                msgtxt = StringTable.LOADSTRING(84143)
                Call LogFile.ET_WriteLogEntry(msgtxt, strText, True)
                msgtxt = StringTable.LOADSTRING(83943)
                Call LogFile.ET_WriteLogEntry(msgtxt, "", False)

            End If

            ' reminder... show wizard complete message box...
            myWizard.StartPosition = FormStartPosition.Manual
            ' The result form opens at this wizard's position and is modal. The wizard closes
            ' after it, whatever dialog result is returned.
            myWizard.Left = Me.Left
            myWizard.Top = Me.Top

            Dim res As DialogResult = myWizard.ShowDialog

            Me.Close()

        Catch ex As Exception
            ' An error is shown to the user and recorded as a failed outcome in the log.
            MsgBox(ex.Message)
            Call LogFile.ET_WriteLogEntry(StringTable.LOADSTRING(84143), strText, True)
            Call LogFile.ET_WriteLogEntry(StringTable.LOADSTRING(83943), "", False)
        Finally
            ' The map document and map references are released on every exit from the Try,
            ' including the early Exit Sub paths.
            SpatialFunctions.ETReleaseObject(pMxDoc)
            SpatialFunctions.ETReleaseObject(pMap)
        End Try
    End Sub

    ''' <summary>
    ''' Output controls become visible on any selection, even one whose raster then fails to open.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim pRasterLayer As IRasterLayer
        Dim pRaster As IRaster
        Dim lyrname As String
        Dim i As Short

        cmdResultShape.Visible = True
        txtResult.Visible = True
        labS1.Visible = True
        labS4.Visible = True
        cmbFormat.Visible = True

        pRaster = Nothing
        Try

            pRasterLayer = LayerFinder.ET_GetRasterLayer(cmbLay.Text)
            If pRasterLayer Is Nothing Then Exit Sub
            pRaster = RasterHelpers.ETG_OpenRasterFromLayer(pRasterLayer)
            If pRaster Is Nothing Then Exit Sub
            ' If the pixel type text equals entry 28292, the output type group is hidden, which
            ' keeps Finish disabled.
            lyrname = RasterHelpers.ETG_GetPixelType(pRaster, i)

            'If the initial raster caanot be converted to integer the it is float or double hence disable the coversion.
            If lyrname <> StringTable.LOADSTRING(28292) Then
                Me.InputTypeLabel.Text = lyrname
                ' Clearing the list drops any earlier choice, so SelectedIndex becomes -1. Finish
                ' then stays disabled until a new output type is picked.
                OutputTypeComboBox.Items.Clear()
                OutputTypeComboBox.Items.Add(StringTable.LOADSTRING(35717))
                OutputTypeComboBox.Items.Add(StringTable.LOADSTRING(35726))
                OutputTypeComboBox.Items.Add(StringTable.LOADSTRING(30923))
                OutputTypeComboBox.Items.Add(StringTable.LOADSTRING(35737))
                OutputTypeComboBox.Items.Add(StringTable.LOADSTRING(35750))
                NeighborGroup.Visible = True
            Else
                NeighborGroup.Visible = False
            End If

            Call SetFinishButtonProperties()

        Catch

            ' Any failure while reading the layer hides the type group, so Finish cannot be
            ' enabled for that layer.
            pRaster = Nothing
            NeighborGroup.Visible = False
            Call SetFinishButtonProperties()

        End Try

    End Sub

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        Dim Name As String
        Dim myFileName As String
        Dim myPath As String
        Dim myFileNameExt As String
        Dim newfile As Boolean

        Dim strFile As String = String.Empty
        myPath = String.Empty
        Dim strPath As String = String.Empty
        Dim strExt As String = String.Empty
        Dim i As Integer = cmbLay.SelectedIndex
        ' With no layer chosen the dialog is not opened.
        If i < 0 Then
            Dim res As MsgBoxResult = MsgBox(StringTable.LOADSTRING(85507), MsgBoxStyle.OkOnly, StringTable.LOADSTRING(214))
            Exit Sub
        End If

        Name = RasterFileUtils.ETG_GetUserRasterName(StringTable.LOADSTRING(85558), strFile, strPath, strExt, newfile, myPath, Me)

        ' An empty name ends the handler without touching txtResult or the Finish state.
        If Name = String.Empty Then Exit Sub

        ' myPath is compared to the same success text used by ETG_IsValidRasterName; any other
        ' value clears the output box.
        If myPath <> StringTable.LOADSTRING(30084) Then
            'get into this branch when invalid file name is chosen in file dialog
            txtResult.Text = String.Empty
        Else
            ' Takes the last four characters as the extension to test. For "C:\out\dem.tif" this
            ' gives ".tif".
            Dim sName As String = Name.Substring(Len(Name) - 4)
            ' InStr returns 0 when entry 27863 is not in those four characters. The path is then
            ' converted to format 30896. Because txtResult is set before cmbFormat.Text, a
            ' SelectedIndexChanged raised by that assignment reformats the path already in the
            ' box.
            If InStr(sName, StringTable.LOADSTRING(27863)) = 0 Then

                'FOREIGN FORMAT BRANCHING
                Dim path As String = RasterFileUtils.ETG_ChangeRasterFormat(Name, StringTable.LOADSTRING(30896))
                txtResult.Text = path
                cmbFormat.Text = StringTable.LOADSTRING(30896)
                'NOTE: InStr is case sensitive

            Else
                'user selected a file dialog ending with .bmp, .gif, .jpg, or .tga.  And don't want to change format.

                cmbFormat.Text = strExt

                ' The dialog name is kept as chosen, with the format list showing the extension
                ' the dialog returned.
                txtResult.Text = Name

            End If
        End If

        Call SetFinishButtonProperties()
    End Sub

    ''' <summary>
    ''' Four checks run in order, and the first failure disables Finish. For example, a chosen layer
    ''' and output path with a hidden type group still leave Finish disabled.
    ''' </summary>
    Private Sub SetFinishButtonProperties()

        If cmbLay.SelectedIndex < 0 Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If txtResult.Text = String.Empty Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If NeighborGroup.Visible = False Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        If OutputTypeComboBox.SelectedIndex < 0 Then
            MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        MainWizard.CurrentPage.FinishEnabled = True
    End Sub

    Private Sub txtResult_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Char
        Dim tb As TextBox

        tb = eventSender
        KeyAscii = eventArgs.KeyChar
        ' A True result from the validator marks the key as handled, so that character is not
        ' entered.
        eventArgs.Handled = SpatialFunctions.ValidateNameFileKeyPress(tb, KeyAscii, False)
    End Sub

    Private Sub cmbFormat_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbFormat.KeyPress
        ' Prevents from keyboard editing.
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Runs for list picks and for code that sets cmbFormat.Text. It only rewrites the path and
    ''' does not refresh the Finish state.
    ''' </summary>
    Private Sub cmbFormat_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbFormat.SelectedIndexChanged
        ' FOREIGN FORMAT BRANCHING
        Dim Name_Renamed As String = RasterFileUtils.ETG_ChangeRasterFormat(txtResult.Text, cmbFormat.Text)
        txtResult.Text = Name_Renamed
    End Sub

    Private Sub OutputTypeComboBox_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OutputTypeComboBox.SelectedIndexChanged
        Dim pRaster As IRaster = Nothing
        Dim rasterlayer As IRasterLayer
        Try
            rasterlayer = LayerFinder.ET_GetRasterLayer(cmbLay.Text)
            If rasterlayer Is Nothing Then Exit Sub

            pRaster = RasterHelpers.ETG_OpenRasterFromLayer(rasterlayer)
            If pRaster Is Nothing Then Exit Sub

            ' A failed type check only shows a message. SetFinishButtonProperties still runs, so
            ' Finish can be enabled for that pair.
            If GridUtilities.ETG_CanChangeType(pRaster, 0, OutputTypeComboBox.Text, 0, 0) = False Then
                Dim res As MsgBoxResult = MsgBox(StringTable.LOADSTRING(135317) _
                                                     & InputTypeLabel.Text & StringTable.LOADSTRING(77081) & OutputTypeComboBox.Text)
            End If
            Call SetFinishButtonProperties()
        Catch
            ' Errors here are swallowed without refreshing the Finish state.
            pRaster = Nothing
        End Try
    End Sub
End Class
