' Wizard dialog that clips or erases a raster layer with the polygons of a feature class, writes
' the result as a new raster dataset and adds it to the focus map. The constructor receives the
' mode string, kept in fun, and fills the feature layer, raster layer and output format lists. fun
' then picks the captions, the help page and whether the clip or the erase engine call runs.
' Choosing layers or an output name runs CheckOutputs, which enables Finish only once both layers
' and a result name are set. On Finish the name is validated, the raster is converted to unsigned
' byte when needed, the shared core engine produces the output, and a result form reports the
' outcome before the wizard closes.
Imports System.Math
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports App

Public Class frmETG_ClipEraseRaster

    Private pFCDetails As ETHelperFunctions.FCdetails
    ''' <summary>
    ''' Mode string passed to the constructor. It is compared with the str_ClipText and
    ''' str_EraseText resources to set the captions, pick the help page and choose which operation
    ''' Finish runs.
    ''' </summary>
    Private fun As String


    ''' <summary>
    ''' Builds the wizard for one mode. A failed layer lookup or an empty list shows an error,
    ''' closes the form and returns, so the combos filled after that point stay empty.
    ''' </summary>
    Public Sub New(ByVal sFun As String)

        System.Windows.Forms.Application.DoEvents()

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        fun = sFun

        'fill layer combo
        Dim pLayColl As Collection = New Collection
        Dim lErrNum As Integer
        Dim i As Integer
        Dim bIsFM As Boolean
        ' bIsFM is set by this call and only drives the warning below.
        pLayColl = LayerFinder.ET_GetProjectedFL(gETBreakAreaLayerType_CNA, bIsFM)
        ' Layers left out for their projection only warn. The dialog still opens if the collection
        ' has entries.
        If bIsFM Then
            MsgBox("There are no Feature Layers with an equal projection ('projected') as the MapDocument in the map!")
        End If
        If pLayColl Is Nothing Then
            MsgBox("Could not access the Layers in the MapDocument in the map!", MsgBoxStyle.OkOnly, "Error")
            Call Me.Close()
            Exit Sub
        End If
        If pLayColl.Count = 0 Then
            MsgBox("Could not access the Layers in the MapDocument in the map!", MsgBoxStyle.OkOnly, "Error")
            Call Me.Close()
            Exit Sub
        Else
            ' Collection indexes start at 1, so the loop runs from 1 to Count.
            For i = 1 To pLayColl.Count
                'Add data to controls
                cmbLay.Items.Add(pLayColl.Item(i))
            Next
        End If

        ' These three entries are the formats the format combo offers. Picking one rewrites the
        ' result name to that format.
        Call cmbFormat.Items.Clear()
        Call cmbFormat.Items.Add(pStrings.GetString("str_ImgName"))
        Call cmbFormat.Items.Add(pStrings.GetString("str_GridNameGrid"))
        Call cmbFormat.Items.Add(pStrings.GetString("str_TifName"))


        pLayColl = LayerFinder.ETG_GetRasterLayers(False, lErrNum, pStrings.GetString("str_BS29"))
        If pLayColl Is Nothing Then
            MsgBox("Could not access the Layers in the MapDocument in the map!", MsgBoxStyle.OkOnly, "Error")
            Call Me.Close()
            Exit Sub
        End If

        ' A positive lErrNum only warns. The empty-collection test below decides whether the
        ' dialog closes.
        If lErrNum > 0 Then
            MsgBox("No Raster Layers are in the MapDocument. You need a Raster Layer to proceed with this function!")
        End If
        If pLayColl.Count = 0 Then
            MsgBox("Could not access the Layers in the MapDocument in the map!", MsgBoxStyle.OkOnly, "Error")
            Call Me.Close()
            Exit Sub
        Else
            'Add data to controls
            For i = 1 To pLayColl.Count
                Call cmbRasterLay.Items.Add(pLayColl.Item(i))
            Next
        End If

        ' The engine is created once and kept on WindowInterop, so later dialogs reuse it. Finish
        ' calls its clip or erase method.
        If WindowInterop.CoreEngine Is Nothing Then
            WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass
        End If

        ' If fun matches neither resource, the designer captions and help text stay unchanged.
        Select Case fun
            Case pStrings.GetString("str_ClipText")
                Me.Text = "Clip"
                ResultWizard.HelpTitle = "Clip"
                labS0.Text = "Name of Clip features:"
                labS2.Text = "Name of Raster dataset (RGB Image to be clipped):"
                ResultPage.HelpText = "If the Clip Features are defined in a Feature Layer, select the desired Feature Layer.  If the Clip Features are defined in a graphic layer, select New Polygon.  If the Clip Features are defined in an existing geodatabase, select Existing Features."

            Case pStrings.GetString("str_EraseText")
                Me.Text = "Erase"
                ResultWizard.HelpTitle = "Erase"
                labS0.Text = "Name of Erase Features"
                labS2.Text = "Name of Raster dataset (RGB Image to be erased):"
                ResultPage.HelpText = "If the Erase Features are defined in a Feature Layer, select the desired Feature Layer and mask fields.  If the Erase Features are defined in a graphic layer, select New Polygon.  If the Erase Features are defined in an existing geodatabase, select Existing Features."
        End Select

    End Sub
    Private Sub Form_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        ' F1 opens the same pages as the Help button, with one page for Clip and one for Erase.
        ' Any other mode opens nothing.
        If e.KeyCode = Keys.F1 Then
            Select Case fun
                Case pStrings.GetString("str_ClipText")
                    Call HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, "frmETG_ClipCurve.htm")
                Case pStrings.GetString("str_EraseText")
                    Call HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, "frmETG_EraseCurve.htm")
            End Select
        End If

    End Sub
    Private Sub ResultWizard_HelpClick() Handles ResultWizard.HelpClick
        Select Case fun
            Case pStrings.GetString("str_ClipText")
                Call HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, "frmETG_ClipCurve.htm")
            Case pStrings.GetString("str_EraseText")
                Call HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32, "frmETG_EraseCurve.htm")
        End Select
    End Sub

    Private Sub ResultWizard_CancelClick() Handles ResultWizard.CancelClick
        ' Only a Yes answer closes the wizard. No leaves the wizard and its inputs as they were.
        Dim res As MsgBoxResult = MsgBox(pStrings.GetString("str_WantToStop"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, pStrings.GetString("str_Stop"))
        Select Case res
            Case MsgBoxResult.Yes
                Call Me.Close()
        End Select

    End Sub

    Private Sub ResultWizard_OnMoveNext(ByVal CurrentPage As NorlaTro.WizardPage) Handles ResultWizard.OnMoveNext

    End Sub

    ''' <summary>
    ''' Runs the operation in order: validate the output name, open the chosen layers, convert the
    ''' raster type if needed, call the engine, show the result, then clean up in Finally.
    ''' </summary>
    Private Sub ResultWizard_FinishClick() Handles ResultWizard.FinishClick
        'First copy datasets then change them
        Dim bExists As Boolean
        'Initial Section
        Dim pApp As ESRI.ArcGIS.Framework.IApplication = CType(ETHelperFunctions.m_App, ESRI.ArcGIS.Framework.IApplication)
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = CType(pApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
        pMap = pMxDoc.FocusMap
        Dim sApp As String = Me.Text
        Dim sFType, nam As String
        Dim layName As String = cmbLay.Text
        nam = txtResult.Text
        Dim sName As String
        Dim sPath As String = String.Empty
        sName = String.Empty
        sFType = String.Empty
        bExists = False
        ' sPath, sName and sFType start empty. They are the values later handed to the engine
        ' call, and sName also becomes the name of the added layer.
        Dim nRes As String = RasterFileUtils.ETG_IsValidRasterName(nam, sPath, sName, sFType, bExists, True)
        Dim pCopy2 As IRasterDataset2 = Nothing
        Try
            ' Only the str_NoError result continues. Any other returned text is shown as the
            ' message and Finish stops.
            Select Case nRes
                Case pStrings.GetString("str_NoError")

                Case Else
                    MsgBox(nRes)
                    Exit Sub
            End Select

            Dim bAns As Boolean
            Dim lOutEnv As Double
            Dim nCopyType As String
            Dim fFinalForm As ResultForm
            Dim pFclass As IFeatureClass
            Dim pLayer As IFeatureLayer
            Dim pRaster1 As IRaster
            Dim pNewRaster As IRasterDataset2
            Dim sNewRasterName As String = String.Empty
            nCopyType = "RGB"
            Dim pRLayer As IRasterLayer
            Dim sTempPath, sRaster As String

            'Second Section...Get Dataset to be worked on
            Call LogFile.ET_WriteLogEntry(pStrings.GetString("str_BS11"), sApp, True)
            ' A missing layer or feature class ends Finish without a message. The Finally block
            ' still runs.
            pLayer = LayerFinder.ET_getLayer(layName)
            If pLayer Is Nothing Then
                Exit Sub
            End If

            pFclass = pLayer.FeatureClass
            If pFclass Is Nothing Then
                Exit Sub
            End If

            lOutEnv = -10 ^ 9

            If Len(Trim(cmbRasterLay.Text)) > 0 Then
                pRLayer = LayerFinder.ET_GetRasterLayer(cmbRasterLay.Text)
                If pRLayer Is Nothing Then
                    pRaster1 = Nothing
                End If
                pRaster1 = RasterHelpers.ETG_OpenRasterFromLayer(pRLayer)
            Else
                pRaster1 = Nothing
            End If

            pNewRaster = Nothing
            pCopy2 = Nothing

            'Section 3: convert the dataset to be used if needed
            If GridUtilities.ETG_NeedToChangeType(pRaster1) Then
                If GridUtilities.ETG_CanChangeType(pRaster1, 0, My.Resources.Byte_Unsigned, 0, 0) Then
                    sTempPath = LicenseChecks.cc()
                    sRaster = RasterFileUtils.ETG_GetTempRasterName(My.Resources.Text_Type, "")
                    pCopy2 = GridUtilities.ETG_ChangeDataType(pRaster1, sTempPath, sRaster, sFType, My.Resources.Byte_Unsigned, False, False, sApp, "")
                    pRaster1 = Nothing
                    pRaster1 = pCopy2.CreateFullRaster
                End If
            End If

            'handle Clip or Erase
            If fun = pStrings.GetString("str_ClipText") Then
                ' sNewRasterName is passed to the engine. When no raster comes back, its text, if
                ' any, becomes the failure message.
                pNewRaster = WindowInterop.CoreEngine.ClipRasterWithFeatures(pRaster1, pFclass, sPath, sName, sFType, sNewRasterName)
            ElseIf fun = pStrings.GetString("str_EraseText") Then
                pNewRaster = WindowInterop.CoreEngine.EraseRasterWithFeatures(pRaster1, pFclass, sPath, sName, sFType, sNewRasterName)
            End If

            fFinalForm = New ResultForm
            fFinalForm.Text = sApp
            ' On success the new raster is added to the focus map under sName and the success
            ' entry is logged, followed by an empty entry.
            If pNewRaster IsNot Nothing Then
                Call RasterFileUtils.ET_AddRasterLayerToMap(sName, pNewRaster, pMap)
                fFinalForm.txtMessage.Text = pStrings.GetString("str_BS30")
                Call LogFile.ET_WriteLogEntry(pStrings.GetString("str_Msg1"), sApp, True)
                Call LogFile.ET_WriteLogEntry("", "", False)

            Else
                ' When no text came back, the generic msg_TIN_GE_7 string is shown instead.
                If sNewRasterName = String.Empty Then
                    fFinalForm.txtMessage.Text = pStrings.GetString("msg_TIN_GE_7")
                Else
                    fFinalForm.txtMessage.Text = sNewRasterName
                End If
                Call LogFile.ET_WriteLogEntry(pStrings.GetString("str_ErrorFC"), sApp, True)
                Call LogFile.ET_WriteLogEntry("", "", False)

            End If

            ' The result form opens at this wizard's top-left corner.
            fFinalForm.StartPosition = FormStartPosition.Manual
            fFinalForm.Left = Me.Left
            fFinalForm.Top = Me.Top

            Call fFinalForm.ShowDialog()
            ' The wizard closes only after the result form is dismissed.
            Call Me.Close()

            ' The temp copy is deleted in Finally, whether or not anything above threw.

        Catch ex As Exception
            ' Any exception is logged and shown, and the wizard stays open so the inputs can be
            ' changed.
            Call LogFile.ET_WriteLogEntry(ex.Message, sApp, True)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Error")

        Finally
            ' Finally also runs on the early Exit Sub branches above, so the document and map
            ' references are released on every path.
            Call RasterFileUtils.ETG_DeleteTempRaster(pCopy2)
            SpatialFunctions.ETReleaseObject(CObj(pMxDoc))
            SpatialFunctions.ETReleaseObject(CObj(pMap))
        End Try


    End Sub

    ''' <summary>
    ''' Shows the output controls once a feature layer is chosen, then rechecks whether Finish may
    ''' be enabled.
    ''' </summary>
    Private Sub cmbLay_SelectedIndexChanged1(sender As Object, e As EventArgs) Handles cmbLay.SelectedIndexChanged
        'show new name
        Dim pLayer As IFeatureLayer
        Dim pGDs As IGeoDataset
        Dim pSR As ISpatialReference
        Dim pFclass As IFeatureClass

        pLayer = LayerFinder.ET_getLayer(cmbLay.Text)
        pFclass = pLayer.FeatureClass
        pGDs = pFclass
        pSR = pGDs.SpatialReference

        cmdResultShape.Visible = True
        txtResult.Visible = True
        labS1.Visible = True
        labS2.Visible = True
        labS4.Visible = True
        cmbRasterLay.Visible = True
        cmbFormat.Visible = True
        Call CheckOutputs()

    End Sub

    ''' <summary>
    ''' Asks for the output raster name. A feature layer must be chosen first.
    ''' </summary>
    Private Sub cmdResultShape_Click(sender As Object, e As EventArgs) Handles cmdResultShape.Click
        'get new raster name
        Dim bShow As Boolean
        Dim sPath As String = String.Empty
        Dim sFType As String = String.Empty
        Dim sName As String = String.Empty
        Dim sRaster As String = String.Empty
        If cmbLay.SelectedIndex < 0 Then
            Call MsgBox("You must choose a Feature Layer prior to giving the new Raster dataset name!", MsgBoxStyle.OkOnly, "Error!")
            Exit Sub
        End If
        ' IMG is the type offered by default. sFType is then compared with str_NoError, and any
        ' other value clears the result name and disables Finish.
        Dim sresult As String = RasterFileUtils.ETG_GetUserRasterName("IMG", sPath, sName, sRaster, bShow, sFType, Me)
        If sFType <> pStrings.GetString("str_NoError") Then
            txtResult.Text = String.Empty
            Call CheckOutputs()
            Exit Sub
        End If

        ' The last four characters decide the branch. C:\data\out.gdb gives .gdb and is kept as it
        ' is, with the format combo set from sRaster. C:\data\out.tif gives .tif and is rewritten
        ' to the IMG format. The comparison is binary and therefore case-sensitive, so only
        ' lower-case gdb matches.
        Dim sExtension As String = sresult.Substring(Len(sresult) - 4)

        If InStr(sExtension, "gdb", CompareMethod.Binary) = 0 Then
            Dim sNew As String = RasterFileUtils.ETG_ChangeRasterFormat(sresult, pStrings.GetString("str_ImgName"))
            txtResult.Text = sNew
            cmbFormat.Text = pStrings.GetString("str_ImgName")
        Else
            cmbFormat.Text = sRaster
            txtResult.Text = sresult
        End If

        Call CheckOutputs()
    End Sub
    ''' <summary>
    ''' Finish is enabled only when a feature layer, a raster layer and a result name are all set.
    ''' Each failing test disables Finish and returns.
    ''' </summary>
    Private Sub CheckOutputs()
        If cmbLay.SelectedIndex < 0 Then
            ResultWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If cmbRasterLay.SelectedIndex < 0 Then
            ResultWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If txtResult.Text = String.Empty Then
            ResultWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        ResultWizard.CurrentPage.FinishEnabled = True

    End Sub

    Private Sub cmbFormat_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbFormat.KeyPress
        ' Typing is swallowed, so the format can only be picked from the list.
        e.Handled = True
    End Sub

    Private Sub cmbFormat_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbFormat.SelectedIndexChanged
        ' Rewrites the current result name to match the format just chosen.
        Dim nnew As String = RasterFileUtils.ETG_ChangeRasterFormat(txtResult.Text, cmbFormat.Text)
        txtResult.Text = nnew
    End Sub

    Private Sub labS2_SelectedIndexChanged(sender As Object, e As EventArgs)
        Call CheckOutputs()
    End Sub

    Private Sub cmbRasterLay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRasterLay.SelectedIndexChanged
        ' Each raster layer choice rechecks whether Finish may be enabled.
        Call CheckOutputs()
    End Sub


End Class
