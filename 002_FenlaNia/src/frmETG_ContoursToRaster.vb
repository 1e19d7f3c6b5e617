' Builds a two-page wizard that rasterises an attribute field of a feature layer, chosen from
' those returned by LayerFinder.ET_GetProjectedFL. Choosing a layer fills the field list and a
' default cell size. Choosing an output name enables Next. On the field page, zFinishState allows
' Finish only for a non-zero numeric cell size and a chosen field. FinishClick validates the
' output name, runs the shared core engine's ContoursToRaster, adds any resulting raster to the
' focus map, logs the outcome and shows a result dialog.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Editor
Imports App

Public Class frmETG_ContoursToRaster

    Inherits System.Windows.Forms.Form
#Region "Members"
    Private m_FCdetails As ETHelperFunctions.FCdetails
#End Region

    Public Sub New()
        MyBase.New()

        System.Windows.Forms.Application.DoEvents()

        InitializeComponent()

        Dim Cancelled As Boolean
        'Make sure user has a projected coordinate system defined
        Dim pAv As Collection = LayerFinder.ET_GetProjectedFL(ET_Qry, Cancelled)
        ' A cancelled layer search only shows a message; the null and empty checks below still
        ' decide whether the form goes on.
        If Cancelled = True Then
            Dim intAns As MsgBoxResult = MsgBox(ET_Msg01)
        End If
        ' With no usable layer the constructor returns early, so the format list stays empty and
        ' the core engine is not created here.
        If pAv Is Nothing Then
            Dim intAns As MsgBoxResult = MsgBox(ET_Msg15, , Title)
            Me.Close()
            Exit Sub
        End If
        If pAv.Count = 0 Then
            MsgBox(ET_Msg15, , Title)
            Me.Close()
            Exit Sub
        End If

        Dim pCount As Integer
        ' VB Collection items are 1-based, so the loop runs from 1 to Count.
        For pCount = 1 To pAv.Count
            Me.cmbLay.Items.Add(pAv.Item(pCount))
        Next

        ' The three formats offered here are what cmbFormat_SelectedIndexChanged uses to rewrite
        ' the output name's extension.
        Me.cmbFormat.Items.Clear()
        Me.cmbFormat.Items.Add(ET_GM)
        Me.cmbFormat.Items.Add(ET_JPG)
        Me.cmbFormat.Items.Add(ET_TIF)

        ' The engine is held in WindowInterop and created only when none exists yet; FinishClick
        ' calls ContoursToRaster on it.
        If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_Core

        ' Both pages share one help text, which zFinishState copies into the wizard's description
        ' label.
        Me.FormatPage.HelpText = ET_Msg26
        Me.FieldPage.HelpText = Me.FormatPage.HelpText
    End Sub

    ''' <summary>
    ''' F1 opens the same help file as the wizard's Help button.
    ''' </summary>
    Private Sub frmETG_ContoursToRaster_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case eventArgs.KeyCode
            Case System.Windows.Forms.Keys.F1
                HelpInvoker.ET_ShowHelp((Me.Handle.ToInt32), ET_HelpFile)
        End Select
    End Sub

    Private Sub MainWizard_FinishClick() Handles MainWizard.FinishClick
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = CType(m_App.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
        Dim pActiveView As ESRI.ArcGIS.Carto.IMap = pMxDoc.FocusMap

        Dim pTitle As String = Me.Text

        Dim pInputLayerName As String = Me.cmbLay.Text
        Dim pRString As String = Me.txtResult.Text
        ' Under Option Strict Off the text converts implicitly to Double; Finish is only enabled
        ' after zFinishState has checked it is numeric and non-zero.
        Dim pCellSize As Double = Me.CellSizeBox.Text
        ' zFinishState requires non-empty field text before Finish is enabled.
        Dim pField As String = Me.FieldCombo.Items(Me.FieldCombo.SelectedIndex).ToString

        Dim pPath As String = String.Empty
        Dim pGDB As String = String.Empty
        Dim pName As String = String.Empty
        Dim bAppendToSuffix As Boolean = False

        ' The validator splits the output text into path, name and geodatabase through its ByRef
        ' arguments. A return equal to ET_Msg30 means valid; any other return is the message shown
        ' to the user.
        Dim s As String = RasterFileUtils.ETG_IsValidRasterName(pRString, pPath, pName, pGDB, bAppendToSuffix, True)
        Try
            If s <> ET_Msg30 Then 'Not valid
                Dim intAns As MsgBoxResult = MsgBox(s)
                Exit Sub
            End If

            Dim pErrStr As String = String.Empty
            LogFile.ET_WriteLogEntry(ET_Msg41, pTitle, True)

            Dim pFLayer As ESRI.ArcGIS.Carto.IFeatureLayer = LayerFinder.ET_getLayer(pInputLayerName)
            ' A missing layer or feature class leaves the wizard open with no message; the Finally
            ' block still releases the map references.
            If pFLayer Is Nothing Then Exit Sub
            Dim pFCl As ESRI.ArcGIS.Geodatabase.IFeatureClass = pFLayer.FeatureClass

            If pFCl Is Nothing Then Exit Sub

            Dim pRDS As ESRI.ArcGIS.Geodatabase.IRasterDataset2
            ' Failure is signalled by a Nothing result, with any engine message placed in pErrStr.
            pRDS = WindowInterop.CoreEngine.ContoursToRaster(pFCl, pPath, pName, pGDB, pField, pCellSize, pErrStr)

            Dim pFrm As New ResultForm
            pFrm.Text = pTitle
            ' On success the new raster is added to the focus map under the validated name, and a
            ' success entry plus a separator line are logged.
            If Not pRDS Is Nothing Then
                RasterFileUtils.ET_AddRasterLayerToMap(pName, pRDS, pActiveView)
                pFrm.txtReturnData.Text = ET_Msg19
                LogFile.ET_WriteLogEntry(ET_Msg42, pTitle, True)
                LogFile.ET_WriteLogEntry(ET_Line01, "", False)
            Else
                ' The engine's own error text is preferred; ET_Msg47 is the fallback when it
                ' returned none.
                If pErrStr <> System.String.Empty Then
                    pFrm.txtReturnData.Text = pErrStr
                Else
                    pFrm.txtReturnData.Text = ET_Msg47
                End If
                LogFile.ET_WriteLogEntry(ET_Msg43, pTitle, True)
                LogFile.ET_WriteLogEntry(ET_Line01, "", False)
            End If

            ' The modal result dialog opens at the wizard's top-left corner, and the wizard closes
            ' only after that dialog is dismissed.
            pFrm.StartPosition = FormStartPosition.Manual
            pFrm.Left = Me.Left
            pFrm.Top = Me.Top
            Dim sAns As System.Windows.Forms.DialogResult = pFrm.ShowDialog()

            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message, , Title)
        Finally
            ' Runs on every path, including the early Exit Sub returns and caught exceptions.
            SpatialFunctions.ETReleaseObject(pMxDoc)
            SpatialFunctions.ETReleaseObject(pActiveView)
        End Try
    End Sub

    Private Sub MainWizard_CancelClick() Handles MainWizard.CancelClick
        ' Cancel closes the wizard only after a Yes confirmation.
        Dim intAns As MsgBoxResult = MsgBox(ET_Msg03, MsgBoxStyle.YesNo + MsgBoxStyle.Question, Title)
        Select Case intAns
            Case MsgBoxResult.Yes
                Me.Close()
        End Select
    End Sub

    Private Sub MainWizard_HelpClick() Handles MainWizard.HelpClick
        HelpInvoker.ET_ShowHelp((Me.Handle.ToInt32), ET_HelpFile)
    End Sub


    Private Sub MainWizard_OnMoveNext(ByVal NextPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext
        ' Finish state is first evaluated on entering the field page; later edits to the field or
        ' cell size re-evaluate it.
        Select Case NextPage Is Me.FieldPage
            Case True
                Call zFinishState()
        End Select
    End Sub

    ''' <summary>
    ''' Each failed check disables Finish and leaves the description label unchanged. For example,
    ''' "0" or "abc" disables it, while "25" with a chosen field enables it.
    ''' </summary>
    Private Sub zFinishState()
        If Me.CellSizeBox.Text = String.Empty Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If
        ' OrElse keeps CDbl from running on non-numeric text.
        If Not IsNumeric(Me.CellSizeBox.Text) OrElse CDbl(Me.CellSizeBox.Text) = 0.0 Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If Me.FieldCombo.Text = String.Empty Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Me.MainWizard.labDescription.Text = Me.MainWizard.CurrentPage.HelpText
        Me.MainWizard.labDescription.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MainWizard.CurrentPage.FinishEnabled = True
    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        Dim pFL As ESRI.ArcGIS.Carto.IFeatureLayer = LayerFinder.ET_getLayer(cmbLay.Text)
        Dim pGeodataset As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim pSpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference
        Dim pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = pFL.FeatureClass
        pGeodataset = pFC
        pSpatialReference = pGeodataset.SpatialReference
        ' The units label shows the layer's coordinate units, the units the cell size is entered
        ' in.
        Me.UnitsLabel.Text = SpatialFunctions.ET_GetCoordUnits(pSpatialReference)
        ' The output controls stay hidden until a layer is chosen.
        Me.cmdResultShape.Visible = True
        Me.txtResult.Visible = True
        Me.ResultLabel.Visible = True
        Me.FormatLabel.Visible = True
        Me.cmbFormat.Visible = True
        Call Me.zPopulateLists(Me.cmbLay.Text)
        Call Me.zHasFileName()
    End Sub

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        Dim bAppendToSuffix As Boolean = False
        Dim pPath As String = String.Empty
        Dim pMsg As String = String.Empty
        Dim pGDB As String = String.Empty
        Dim pName As String = String.Empty
        If Me.cmbLay.SelectedIndex < 0 Then
            MsgBox(ET_Msg23, , Title)
            Exit Sub
        End If
        ' The dialog returns the full output name and sets pMsg to ET_Msg30 when the chosen name
        ' is valid.
        Dim s As String = RasterFileUtils.ETG_GetUserRasterName(ET_DefaultRasterName, pPath, pGDB, pName, bAppendToSuffix, pMsg, Me)
        If pMsg <> ET_Msg30 Then
            Me.txtResult.Text = System.String.Empty
        Else 'Valid
            ' Only the last four characters are checked, e.g. "dem.tif" gives ".tif". A name
            ' without ET_tif there is converted to the ET_GM format.
            Dim pStr As String = s.Substring(Len(s) - 4)
            If InStr(pStr, ET_tif, CompareMethod.Binary) = 0 Then
                Dim sR As String = RasterFileUtils.ETG_ChangeRasterFormat(s, ET_GM)
                Me.txtResult.Text = sR
                Me.cmbFormat.Text = ET_GM
            Else
                Me.cmbFormat.Text = pName
                Me.txtResult.Text = s
            End If
        End If
        Call Me.zHasFileName()
    End Sub

    ''' <summary>
    ''' Next requires both a selected layer and a non-empty output name.
    ''' </summary>
    Private Sub zHasFileName()
        If Me.cmbLay.SelectedIndex < 0 Then
            Me.MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        If Me.txtResult.Text = String.Empty Then
            Me.MainWizard.CurrentPage.NextEnabled = False
        Else
            Me.MainWizard.CurrentPage.NextEnabled = True
        End If
    End Sub

    Private Sub CellSizeBox_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CellSizeBox.KeyPress
        Dim pTextBox As System.Windows.Forms.TextBox = CType(eventSender, System.Windows.Forms.TextBox)
        Dim KeyChar As Char = eventArgs.KeyChar
        ' Setting Handled to the filter's result suppresses any key FilterNumericKey rejects.
        eventArgs.Handled = SpatialFunctions.FilterNumericKey(pTextBox, KeyChar, False)
    End Sub


    Private Sub FieldCombo_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FieldCombo.SelectedIndexChanged
        Call Me.zFinishState()
    End Sub

    Private Sub CellSizeBox_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CellSizeBox.TextChanged
        Call Me.zFinishState()
    End Sub

    'Get relevant fields and attach to combobox
    Private Sub zPopulateLists(ByVal s As String)
        Dim pFLayer As ESRI.ArcGIS.Carto.IFeatureLayer = LayerFinder.ET_getLayer(s)
        Dim pFCl As ESRI.ArcGIS.Geodatabase.IFeatureClass = pFLayer.FeatureClass
        Dim pFields As ESRI.ArcGIS.Geodatabase.IFields = pFCl.Fields
        Dim j As Integer
        Dim pField As ESRI.ArcGIS.Geodatabase.IField = Nothing

        Me.FieldCombo.Items.Clear()

        ' Z-aware classes that are not polygons get ET_Length3D offered ahead of the attribute
        ' fields.
        If SpatialFunctions.ET_FCHasZ(pFCl) = True Then 'Modify options to make room for length(Z) field
            If SpatialFunctions.ET_GetShapeType(pFCl) <> ET_Polygon Then Me.FieldCombo.Items.Add(ET_Length3D)
        End If
        For j = 0 To pFields.FieldCount - 1
            pField = pFields.Field(j)
            'Filter fields by type
            If pField.Type < ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString Then
                Me.FieldCombo.Items.Add(pField.Name)
            End If
        Next
        'Set default cell size
        Me.CellSizeBox.Text = GridUtilities.ETG_GetDefaultCellSize(pFCl).ToString
    End Sub

    Private Sub cmbFormat_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cmbFormat.KeyPress
        ' Swallowing every key makes the format selectable only from the list.
        eventArgs.Handled = True
    End Sub

    Private Sub cmbFormat_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbFormat.SelectedIndexChanged
        ' The output name's extension is rewritten to match the chosen format.
        Dim s As String = RasterFileUtils.ETG_ChangeRasterFormat(Me.txtResult.Text, Me.cmbFormat.Text)
        Me.txtResult.Text = s
    End Sub
End Class
