' A wizard form collects a Z-enabled line layer, whole-number linear and angle values, a NoData
' threshold and one or two output feature-class locations, then has the shared core engine split
' the polylines by slope. The constructor fills the layer list and creates the engine if needed.
' Each layer, path or text change re-runs checkstep, which gates Next, while cmdV, the checkbox
' and page moves re-run checkstep2, which gates Finish. Finish removes outputs marked for
' replacement, runs SplitPolylinesZBySlope, adds any results to the focus map, writes log entries
' and shows a modal ResultForm before closing.
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Display
Imports App

Public Class frmETS_PolylineZSlope

    ''' <summary>
    ''' Filled by ChooseFeatureClassLocation in cmdResultShape_Click; its fullName becomes the
    ''' output path, and classReplace makes Finish delete the existing class first.
    ''' </summary>
    Dim pFCResultShape As ETHelperFunctions.FCdetails 'Класс Line
    ''' <summary>
    ''' Filled only through cmdV and read only when VCheckBox is checked.
    ''' </summary>
    Dim pFCV As ETHelperFunctions.FCdetails 'Класс вешин

    Private Sub frmETS_PolylineZSlope_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                Dim windowHandle As Integer = Me.Handle.ToInt32
                HelpInvoker.ET_ShowHelp(windowHandle, "Разделение линейных объектов по углу")
        End Select
    End Sub

    Private Sub frmETS_PolylineZSlope_HelpClick() Handles MainWizard.HelpClick
        Dim windowHandle As Integer = Me.Handle.ToInt32
        HelpInvoker.ET_ShowHelp(windowHandle, "Разделение линейных объектов по углу")
    End Sub

    ''' <summary>
    ''' Answering No leaves the wizard open with its current inputs.
    ''' </summary>
    Private Sub frmETS_PolylineZSlope_CancelButtonClick() Handles MainWizard.CancelClick
        Dim messtext, title As String
        Dim style As MsgBoxStyle
        Dim response As MsgBoxResult
        messtext = "Уверены что хотите прекратить выполнение функции?" ' Define message.
        style = MsgBoxStyle.YesNo Or MsgBoxStyle.Question ' Define buttons.
        title = "Прекратить выполнение функции" ' Define title.

        response = MsgBox(messtext, style, title)
        If response = MsgBoxResult.Yes Then ' User chose Yes.
            Me.Close()

        End If

    End Sub

    ''' <summary>
    ''' Each move forward re-evaluates Finish through checkstep2 on the page the wizard reports as
    ''' current at that moment.
    ''' </summary>
    Private Sub frmETS_PolylineZSlope_OnMoveNext(ByVal CurrentPage As NorlaTro.WizardPage) Handles MainWizard.OnMoveNext

        checkstep2()

    End Sub

    Private Sub frmETS_PolylineZSlope_FinishButtonClick() Handles MainWizard.FinishClick
        Dim pApp As ESRI.ArcGIS.Framework.IApplication
        pApp = ETHelperFunctions.m_App
        Dim pMxDocument As IMxDocument
        Dim pMap As IMap
        pMxDocument = pApp.Document
        pMap = pMxDocument.FocusMap
        Dim ipIntersectFC, ipSlopeFC As IFeatureClass 'Результирующие классы

        Dim methodName As String = Me.Text 'Название текущей функции
        Dim LayerName As String = Me.cmbLay.Text ' Имя слоя

        Dim s0 As Long
        Dim s1 As Long
        Dim datatreshold As Double 'Порог NULL
        ' These boxes accept only keys passed by ET_CheckInteger, and checkstep requires both to
        ' be non-empty before Next is enabled.
        s0 = CLng(Me.LinearTextBox.Text)
        s1 = CLng(Me.AngleTextBox.Text)
        ' Text that is not numeric, such as a lone minus sign, falls back to -1000000000.
        If IsNumeric(NoDataTextBox.Text) Then
            datatreshold = CDbl(NoDataTextBox.Text)
        Else
            datatreshold = -1000000000
        End If
        Dim strSlopeFC As String = pFCResultShape.fullName
        ' If deletion fails, the run stops before any log entry is written, shows a red message
        ' and clears the path so it must be chosen again.
        If (pFCResultShape.classReplace) = True Then
            If ETHelperFunctions.ET_DeleteFC(pFCResultShape.locationPath, pFCResultShape.baseName, pFCResultShape.locationCategory) = False Then
                Me.MainWizard.labDescription.Text = "Ошибка: Слой " & pFCResultShape.fullName & " существует "
                Me.MainWizard.labDescription.ForeColor = Color.Red
                Me.txtResult.Text = ""
                Exit Sub
            End If
        End If
        ' Stays empty when the intersection output is not requested, and is passed to the engine
        ' that way.
        Dim strIntersectFC As String = String.Empty
        If VCheckBox.Checked = True Then
            strIntersectFC = pFCV.fullName
            If pFCV.classReplace = True Then
                If ETHelperFunctions.ET_DeleteFC(pFCV.locationPath, pFCV.baseName, pFCV.locationCategory) = False Then
                    Me.MainWizard.labDescription.Text = "Ошибка: Слой " & pFCV.fullName & " существует "
                    Me.MainWizard.labDescription.ForeColor = Color.Red

                    Me.txtV.Text = ""
                    Exit Sub
                End If
            End If
        End If
        Dim Mess As String
        Dim msg As String
        Mess = String.Empty
        msg = "Функция"
        ' A "start" entry is written only after the outputs are cleared; every run that gets here
        ' later writes "finish" or "error" plus a separator line.
        Call LogFile.ET_WriteLogEntry("start", methodName, True)

        Dim qpSourceFC As IFeatureClass = LayerFinder.ET_getLayer(LayerName).FeatureClass
        ' The radio button state is passed to the engine boxed as Object.
        Dim ObIsnt As Object = PercentRadio.Checked
        Dim pRes As ETS30_100.ETS_Core = WindowInterop.CoreEngine
        ' Success is judged only by whether a slope class comes back; ipIntersectFC and Mess are
        ' read afterwards for the optional layer and the error text.
        ipSlopeFC = pRes.SplitPolylinesZBySlope(qpSourceFC, strSlopeFC, s0, s1, datatreshold, ObIsnt, strIntersectFC, ipIntersectFC, Mess)

        Dim pApp2 As ResultForm = New ResultForm

        pApp2.Text = methodName
        If Not (ipSlopeFC Is Nothing) Then
            Call LayerFinder.ET_AddLayerToMap(ipSlopeFC, pMap)
            If (VCheckBox.Checked = True) Then
                ' The intersection layer is added only when it was requested and a class came
                ' back.
                If Not (ipIntersectFC Is Nothing) Then Call LayerFinder.ET_AddLayerToMap(ipIntersectFC, pMap)
            End If
            pApp2.lblResult.Text = "Функция выполнена. Результаты записаны в слои." & vbNewLine
            Call LogFile.ET_WriteLogEntry("finish", methodName, True)
            Call LogFile.ET_WriteLogEntry("========================================", "", False)
        Else
            ' A non-empty Mess replaces the generic text that points to the log file.
            If Mess = String.Empty Then
                pApp2.lblResult.Text = "Ошибка выполнения. Проверьте лог файл." & vbNewLine
            Else
                pApp2.lblResult.Text = Mess
            End If
            Call LogFile.ET_WriteLogEntry("error", methodName, True)
            Call LogFile.ET_WriteLogEntry("========================================", "", False)
        End If
        ' The result dialog opens at the wizard's top-left corner. The wizard closes only after it
        ' is dismissed, then releases the document and map references.
        pApp2.StartPosition = FormStartPosition.Manual
        pApp2.Left = Me.Left
        pApp2.Top = Me.Top
        Dim dResult As DialogResult = pApp2.ShowDialog()
        Me.Close()
        SpatialFunctions.ETReleaseObject(pMxDocument)
        SpatialFunctions.ETReleaseObject(pMap)

    End Sub

    Private Sub cmbLay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        ' The parameter and output controls stay hidden until a layer is chosen.
        labS1.Visible = True
        lblLin.Visible = True
        LinearTextBox.Visible = True
        lblAng.Visible = True
        AngleTextBox.Visible = True
        labS2.Visible = True
        NoDataTextBox.Visible = True
        labS3.Visible = True
        txtResult.Visible = True
        cmdResultShape.Visible = True

        checkstep()
    End Sub

    Private Sub cmdResultShape_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        Dim ll As Integer = cmbLay.SelectedIndex
        ' An output location can be picked only after a layer is selected.
        If ll < 0 Then
            Dim response1 As MsgBoxResult = MsgBox("Не выбран слой!", MsgBoxStyle.OkOnly, "Ошибка")
            Exit Sub
        End If


        If ETHelperFunctions.ChooseFeatureClassLocation("Линейные объекты по углу (Класс линий)", pFCResultShape, Me) = True Then
            txtResult.Text = pFCResultShape.fullName
        Else
            ' Clearing the path after a cancelled choice makes checkstep disable Next.
            txtResult.Text = String.Empty
        End If
        checkstep()
    End Sub

    Private Sub txNVetT_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles LinearTextBox.KeyPress, AngleTextBox.KeyPress
        ' Setting e.Handled to True drops the typed character, so only keys accepted by
        ' ET_CheckInteger reach the box.
        e.Handled = SpatialFunctions.ET_CheckInteger(CType(sender, TextBox), e.KeyChar)
    End Sub

    Private Sub txNVet_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AngleTextBox.TextChanged, LinearTextBox.TextChanged, NoDataTextBox.TextChanged
        checkstep()
    End Sub

    Private Sub txtNodata_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NoDataTextBox.KeyPress
        e.Handled = SpatialFunctions.FilterNumericKey(CType(sender, TextBox), e.KeyChar, False)
    End Sub

    ''' <summary>
    ''' Next is enabled only when a layer is selected, an output path is set and the NoData, linear
    ''' and angle boxes are not empty.
    ''' </summary>
    Private Sub checkstep()
        Dim ll As Integer = cmbLay.SelectedIndex
        If ll < 0 Then
            Me.MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        If txtResult.Text = String.Empty Then
            Me.MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If
        ' Only emptiness is checked here; Finish converts the values.
        If NoDataTextBox.Text = String.Empty OrElse LinearTextBox.Text = String.Empty OrElse AngleTextBox.Text = String.Empty Then
            Me.MainWizard.CurrentPage.NextEnabled = False
        Else
            Me.MainWizard.CurrentPage.NextEnabled = True
        End If
    End Sub

    Private Sub checkstep2()
        ' Finish stays disabled only when the intersection output is requested but has no path;
        ' otherwise it is enabled.
        If (VCheckBox.Checked = True) Then
            If txtV.Text = String.Empty Then
                Me.MainWizard.CurrentPage.FinishEnabled = False
                Exit Sub
            End If
        End If
        Me.MainWizard.CurrentPage.FinishEnabled = True
    End Sub

    Private Sub cmdV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdV.Click
        If ETHelperFunctions.ChooseFeatureClassLocation("Линейные объекты по углу (Класс линий пересечения)", pFCV, Me) = True Then
            txtV.Text = pFCV.fullName
        Else
            txtV.Text = String.Empty
        End If
        checkstep2()
    End Sub

    Private Sub chkV_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VCheckBox.CheckedChanged
        ' Unchecking hides the controls but keeps txtV's text. checkstep2 then re-enables Finish,
        ' because the path is ignored while unchecked.
        If VCheckBox.Checked = True Then
            labV.Visible = True
            txtV.Visible = True
            cmdV.Visible = True
        Else
            labV.Visible = False
            txtV.Visible = False
            cmdV.Visible = False
        End If
        checkstep2()

    End Sub


    Public Sub New()
        Application.DoEvents()

        ' Вызов метода InitializeComponent является обязательным для конструктора форм Windows Forms
        InitializeComponent()

        Dim pFeatureLayers0 As Collection = New Collection
        ' A result of Nothing and an empty collection are handled alike: the same message is shown
        ' and the list is not filled.
        pFeatureLayers0 = LayerFinder.ET_GetZFeatureLayers(gETBreakLineLayerType_CNA, False)

        If pFeatureLayers0 Is Nothing Then
            Dim response1 As MsgBoxResult = MsgBox("Не обнаружены линии для обработки!", MsgBoxStyle.OkOnly, "Ошибка")
            Me.Close()
            Exit Sub
        Else
            If pFeatureLayers0.Count = 0 Then
                Dim response1 As MsgBoxResult = MsgBox("Не обнаружены линии для обработки!", MsgBoxStyle.OkOnly, "Ошибка")
                Me.Close()
                Exit Sub
            End If

        End If

        ' The VB Collection is 1-based, so indexing runs from 1 to Count.
        For i As Integer = 1 To pFeatureLayers0.Count
            Me.cmbLay.Items.Add(pFeatureLayers0.Item(i))
        Next i
        ' The engine is shared through WindowInterop and created only when absent, so later runs
        ' reuse the same instance.
        If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass
        Me.LayerPage.HelpText = "Для разделения полилинейных объектов по углу. При этом выбранный слой должен иметь пространственную привязку к координатной системе, а сами данные могут быть представлены в виде цифровой матрицы взаимосвязанных ячеек (TIN)."
    End Sub
End Class
