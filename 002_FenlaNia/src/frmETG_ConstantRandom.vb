' Wizard form that builds either a random raster or a constant raster, depending on the code
' passed to the constructor ("GR" or "GC"), and adds the result to the focus map. The constructor
' fills the layer and format lists and starts m_SpRef as an unknown coordinate system. The
' output-name button and the random range boxes call TestNext, which shows the option group for
' the mode and controls the Next button. The cell size box and the coordinate-system button call
' TestFinish, which controls Finish. Wizard1_FinishClick checks the inputs again and passes the
' extent, m_SpRef and the values to the shared core engine. It then shows the outcome in a
' ResultForm and writes log entries.
Option Explicit On

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports App

Public Class frmETG_ConstantRandom

    Dim m_FCdet As ETHelperFunctions.FCdetails
    ''' <summary>
    ''' Mode code set once by the constructor: "GR" means random, "GC" means constant, and every
    ''' Select in the form branches on it. Any other value leaves the titles and help unset, and
    ''' Finish creates nothing, so fGridDataset stays Nothing and the failure text is shown.
    ''' </summary>
    Dim m_Fun As String
    ''' <summary>
    ''' Spatial reference given to the new raster. It starts as an unknown coordinate system and
    ''' changes only through OutputCsButton.
    ''' </summary>
    Dim m_SpRef As ISpatialReference

    Public Sub New(ByVal sFun As String)

        ' Lets pending window messages be processed before the designer controls are built.
        Application.DoEvents()

        ' This call is required by win form designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_Fun = sFun

        Dim i As Integer, iNum As Integer
        Dim colLayers As New Collection
        Dim bIsempty As Boolean

        ' Only the title and help texts depend on the mode here. Both wizard pages share the same
        ' help text.
        Select Case m_Fun
            Case "GR"

                Me.Text = "Generating a random raster"
                MainWizard.HelpTitle = "Generating a random raster"
                FirstPage.HelpText = "Specifies the extent of the random raster you want to create. The extent will be defined by X and Y values generated randomly within the range values defined, the same occurs for the raster values."
                SecondPage.HelpText = FirstPage.HelpText

            Case "GC"

                Me.Text = "Generating a constant raster"
                MainWizard.HelpTitle = "Generating a constant raster"
                FirstPage.HelpText = "Specifies the extent of the constant raster you want to create. The extent will be defined by X and Y values which are available to be specified."
                SecondPage.HelpText = FirstPage.HelpText

        End Select

        ' bIsempty reports whether any projected feature layer was found. The message is
        ' informational only, and the combo is still filled from whatever collection comes back.
        colLayers = LayerFinder.ET_GetProjectedFL(gETEventLayerType_CNA, bIsempty)
        If bIsempty Then
            Dim iMsgBox As MsgBoxResult
            iMsgBox = MsgBox("There are no feature layers in the map.", MsgBoxStyle.OkOnly)
        End If

        ' VB Collection items are 1-based, so the loop runs from 1 to Count.
        For i = 1 To colLayers.Count
            cmbLay.Items.Add(colLayers.Item(i))
        Next

        ' Raster layers are appended after the feature layers, so cmbLay holds both kinds in that
        ' order.
        colLayers = LayerFinder.ETG_GetRasterLayers(True, iNum, gETAllLayerType)

        If iNum > 0 Then
            Dim iMsgBox As MsgBoxResult
            iMsgBox = MsgBox("There are no feature layers in the map.", MsgBoxStyle.OkOnly)
        End If
        If colLayers.Count > 0 Then
            For i = 1 To colLayers.Count
                cmbLay.Items.Add(colLayers.Item(i))
            Next
        End If

        'define the spatial reference for the new raster as an UnknownCoordinateSystemClass
        m_SpRef = New UnknownCoordinateSystemClass
        UpdateLayerInfo()

        ' The three formats are added in a fixed order. Picking one later renames the output path
        ' through cmbFormat_SelectedIndexChanged.
        cmbFormat.Items.Clear()
        cmbFormat.Items.Add("ESRI Grid")
        Dim gridIndex1 = cmbFormat.Items.Add("GeoTIFF")
        Dim gridIndex2 = cmbFormat.Items.Add("IMAGINE Image")

        ' The engine is shared through WindowInterop and created only when no instance exists yet,
        ' so an existing one is reused.
        If WindowInterop.CoreEngine Is Nothing Then
            WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass
        End If

    End Sub

#Region "Handles Block"

    ''' <summary>
    ''' F1 opens the same help topic as the wizard help button for the current mode. Other keys are
    ''' ignored.
    ''' </summary>
    Private Sub FormKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                Select Case m_Fun
                    Case "GR"
                        Call HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32(), "HS_GR_Create_a_Random_Raster_167.htm")
                    Case "GC"
                        Call HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32(), "HS_Generating_a_Constant_Raster_332.htm")
                End Select
        End Select
    End Sub

    Private Sub Wizard1_HelpClick() Handles MainWizard.HelpClick

        '*******************************************************************
        '  Shows the help
        '*******************************************************************
        Select Case m_Fun
            Case "GR"
                Call HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32(), "HS_GR_Create_a_Random_Raster_167.htm")
            Case "GC"
                Call HelpInvoker.ET_ShowHelp(Me.Handle.ToInt32(), "HS_Generating_a_Constant_Raster_332.htm")
        End Select
    End Sub

    ''' <summary>
    ''' Closes only on Yes. No keeps every entry as it is.
    ''' </summary>
    Private Sub Wizard1_CancelClick() Handles MainWizard.CancelClick
        '*******************************************************************
        '  Close the form
        '*******************************************************************
        Dim iAns As MsgBoxResult

        iAns = MsgBox("Are you sure you want to cancel?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Warning")
        If iAns = MsgBoxResult.Yes Then
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Checks the name, extent and cell size again instead of relying on the Finish button state.
    ''' TestFinish runs only when the cell size or the coordinate system changes, so the extent
    ''' boxes can be edited after Finish was enabled.
    ''' </summary>
    Private Sub Wizard1_FinishClick() Handles MainWizard.FinishClick

        Dim mMap As IMap
        Dim pMxdoc As IMxDocument
        Dim pApp As IApplication

        pApp = ETHelperFunctions.m_App
        pMxdoc = pApp.Document
        ' The document and map are obtained before the Try, so the Finally block can release them
        ' on every path.
        mMap = pMxdoc.FocusMap

        Dim sTitle As String = Me.Text

        '*************************************************************************
        'check that all input parameters are OK
        '*************************************************************************

        Dim sPath As String = String.Empty
        Dim sName As String = String.Empty
        Dim sFormat As String = String.Empty
        Dim bIsBinary As Boolean = False

        ' Splits txtResult.Text into the sPath, sName and sFormat used by the engine call and the
        ' layer name below, and returns a message. String-table entry 30084 marks success.
        Dim sErrorMessage As String = RasterFileUtils.ETG_IsValidRasterName(txtResult.Text, sPath, sName, sFormat, bIsBinary, True)

        Try

            ' Any other message is shown and nothing is created. The wizard stays open for
            ' correction.
            If sErrorMessage <> StringTable.sw(30084) Then
                Dim iMsgBox As MsgBoxResult
                iMsgBox = MsgBox(sErrorMessage, MsgBoxStyle.OkOnly)
                Exit Sub
            End If

            Dim iMin As Int32, iMax As Int32
            Dim dCellSize As Double
            Dim sValueT As String
            Dim dYmin As Double, dYmax As Double
            Dim dXmin As Double, dXMax As Double
            Dim vConstant As Single
            Dim sOutput As String = String.Empty
            Dim fGridDataset As IRasterDataset2 = Nothing
            Dim pEnv As IEnvelope

            ' Logged before the coordinates are read. The implicit Double conversions below throw
            ' on non-numeric text; the Catch then logs the failure and shows the exception
            ' message.
            LogFile.ET_WriteLogEntry("Process started.", sTitle, True)

            'Read the required information
            dXmin = MinXTextBox.Text
            dXMax = MaxXTextBox.Text
            dYmin = MinYTextBox.Text
            dYmax = MaxYTextBox.Text

            pEnv = New Envelope
            ' Equal bounds are refused as well, so the envelope always has positive width and
            ' height. For example, X 0 to 100 with Y 50 to 50 stops here.
            If dXmin >= dXMax Or dYmin >= dYmax Then
                Dim iMsgBox As MsgBoxResult
                iMsgBox = MsgBox("The extent defined by the coordinates is not valid since min. values must be less than max. values. Please verify the entered coordinates.", MsgBoxStyle.OkOnly)
                Exit Sub
            Else
                pEnv.XMin = dXmin
                pEnv.XMax = dXMax
                pEnv.YMin = dYmin
                pEnv.YMax = dYmax
            End If

            ' IsNumeric is checked first so CDbl cannot throw. A value such as "0" passes this
            ' step and is refused at the next one.
            If Not IsNumeric(CellSizeTextBox.Text) Then
                Dim iMsgBox As MsgBoxResult
                iMsgBox = MsgBox("Cell size must be a positive non-0 numeric value. Increase the number of decimals of the value entered if necessary.", MsgBoxStyle.OkOnly)
                Exit Sub
            Else
                dCellSize = CDbl(CellSizeTextBox.Text)
            End If

            ' Zero and negative sizes such as -5 are refused, because the engine receives
            ' dCellSize as the cell edge length.
            If dCellSize <= 0 Then
                Dim iMsgBox As MsgBoxResult
                iMsgBox = MsgBox("Cell size must be a positive non-0 numeric value. Increase the number of decimals of the value entered if necessary.", MsgBoxStyle.OkOnly)
                Exit Sub
            End If

            '*************************************************************************
            'create the new raster
            '*************************************************************************
            Select Case m_Fun

                ' Under "GC" (constant) the dataset comes from CreateConstantRaster, using
                ' ConstantValueTextBox and the Integer/Float option. TestNext shows
                ' ConstantOptionsGroup for the same code, so the two Select blocks must be changed
                ' together.
                Case "GC"
                    'Read the information required
                    If IntOption.Checked Then
                        ' sValueT tells the engine whether the constant raster stores integer or
                        ' floating-point cells.
                        sValueT = "INTEGER"
                    Else
                        sValueT = "FLOAT"
                    End If

                    ' CSng throws on non-numeric text, which goes to the Catch. TestNext only
                    ' ensures that the box is not blank.
                    vConstant = CSng(ConstantValueTextBox.Text)

                    ' sOutput receives the engine's message, which is shown below if no dataset
                    ' comes back.
                    fGridDataset = WindowInterop.CoreEngine.CreateConstantRaster(sPath, sName, sFormat, pEnv, m_SpRef, _
                                                                sValueT, dCellSize, vConstant, sOutput)

                ' Under "GR" CreateRandomRaster takes the integer range, and TestNext shows
                ' RandomGroup for this code.
                Case "GR"

                    ' Implicit Int32 conversions. TestNext has already required both values to be
                    ' numeric, within the Integer range and with min below max, e.g. 1 and 10.
                    iMax = RandomMaxTextBox.Text
                    iMin = RandomMinTextBox.Text

                    fGridDataset = WindowInterop.CoreEngine.CreateRandomRaster(sPath, sName, sFormat, pEnv, m_SpRef, _
                                                                dCellSize, iMin, iMax, sOutput)

            End Select


            ' The result form is shown for both success and failure, with the wizard title.
            Dim pfrm As ResultForm
            pfrm = New ResultForm
            pfrm.Text = sTitle

            ' A Nothing dataset means failure. On success the layer is added to the focus map
            ' under sName.
            If Not fGridDataset Is Nothing Then

                'Add the dataset
                RasterFileUtils.ET_AddRasterLayerToMap(sName, fGridDataset, mMap)
                pfrm.dwf.Text = "The raster was created successfully."
                'Log file
                LogFile.ET_WriteLogEntry("Process completed successfully.", sTitle, True)   'SUCCESSFUL WRITING
                LogFile.ET_WriteLogEntry("End of process.", "", False)
            Else
                ' The engine's own message is preferred. The generic text is used only when the
                ' engine returned none.
                If sOutput = String.Empty Then
                    pfrm.dwf.Text = "The raster could not be created."
                Else
                    pfrm.dwf.Text = sOutput
                End If
                'Log file
                LogFile.ET_WriteLogEntry("Process failed.", sTitle, True)   'NOT SUCCESSFUL WRITING
                LogFile.ET_WriteLogEntry("End of process.", "", False)
            End If

            ' Manual positioning places the result window over the wizard's top-left corner.
            pfrm.StartPosition = FormStartPosition.Manual
            pfrm.Left = Me.Left
            pfrm.Top = Me.Top
            pfrm.ShowDialog()

            ' The wizard closes only after the modal result form is dismissed.
            Me.Close()

        Catch ex As Exception
            ' This path writes only the failure entry, with no "End of process" line, and leaves
            ' the wizard open.
            LogFile.ET_WriteLogEntry("Process failed.", sTitle, True)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, sTitle)
        Finally
            ' Runs on every exit from the Try, including the early Exit Sub validation paths.
            Call SpatialFunctions.ETReleaseObject(pMxdoc)
            Call SpatialFunctions.ETReleaseObject(mMap)
        End Try

    End Sub

    Private Sub cmdResultShape_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdResultShape.Click
        '********************************************************************************
        'set up output raster dataset : Save Dialog to open the shapefile
        '********************************************************************************
        Dim iResp As String
        Dim sPath As String, sName As String, sFormat As String
        Dim bIsbinary As Boolean
        Dim sPathName As String

        sPath = String.Empty
        iResp = String.Empty
        sName = String.Empty
        sFormat = String.Empty

        ' Shows the save dialog and fills the path, name and format. An empty return means nothing
        ' was chosen, and the current output is kept.
        sPathName = RasterFileUtils.ETG_GetUserRasterName("RANDOM or CONSTANT output", sPath, sName, sFormat, bIsbinary, iResp, Me)

        If sPathName = String.Empty Then Exit Sub

        ' A non-OK response clears the output name, which makes the TestNext call below disable
        ' Next.
        If Not iResp = "OK" Then
            txtResult.Text = String.Empty
        Else
            ' Looks for a dot in the last four characters. "C:\out\r.tif" gives ".tif", which has
            ' a dot, so the dialog's format is kept. "C:\data\grid1" gives "rid1", which has none,
            ' so the name is converted to ESRI Grid.
            Dim iLen As Int32 = Len(sPathName) - 4
            Dim sExt As String = sPathName.Substring(iLen)
            Dim iTemp As Int32 = InStr(sExt, ".", CompareMethod.Binary)
            If iTemp = 0 Then
                'the format selected in the form does not make sense when running the analysis
                Dim sAux As String = RasterFileUtils.ETG_ChangeRasterFormat(sPathName, "ESRI Grid")
                txtResult.Text = sAux
                cmbFormat.Text = "ESRI Grid"
            Else
                'the format selected in the form is the one presented
                cmbFormat.Text = sFormat
                txtResult.Text = sPathName
            End If
        End If
        ' Runs after every outcome, including a cleared output, so the Next state always matches
        ' txtResult.
        Call TestNext()

    End Sub

    ''' <summary>
    ''' Controls Next on the current page. It needs an output name first, then the values for the
    ''' mode. It is also where the option group for the mode is made visible.
    ''' </summary>
    Private Sub TestNext()

        ' Returns before the mode Select, so with no output name the option groups keep their
        ' previous visibility.
        If txtResult.Text = String.Empty Then
            Me.MainWizard.CurrentPage.NextEnabled = False
            Exit Sub
        End If

        Select Case m_Fun

            Case "GC"

                ConstantOptionsGroup.Visible = True
                RandomGroup.Visible = False

                ' Only blankness is checked here. The text is converted to a number only at
                ' Finish.
                If Len(Trim(ConstantValueTextBox.Text)) = 0 Then
                    Me.MainWizard.CurrentPage.NextEnabled = False
                    Exit Sub
                End If

            Case "GR"

                RandomGroup.Visible = True
                ConstantOptionsGroup.Visible = False

                If Not IsNumeric(RandomMinTextBox.Text) Or Not IsNumeric(RandomMaxTextBox.Text) Then
                    Me.MainWizard.CurrentPage.NextEnabled = False
                    Exit Sub
                End If

                ' CInt would throw on non-numeric text, so the IsNumeric check above must come
                ' first, and on values past the Integer range, which are refused before it. Equal
                ' values are refused, so the range is never empty.
                If Math.Abs(CDbl(RandomMinTextBox.Text)) > Integer.MaxValue OrElse Math.Abs(CDbl(RandomMaxTextBox.Text)) > Integer.MaxValue OrElse _
                    CInt(RandomMinTextBox.Text) >= CInt(RandomMaxTextBox.Text) Then
                    Me.MainWizard.CurrentPage.NextEnabled = False
                    Exit Sub
                End If

        End Select

        ' Reached only when every check for the mode has passed.
        Me.MainWizard.CurrentPage.NextEnabled = True

    End Sub

    ''' <summary>
    ''' Controls Finish. It needs a numeric cell size, a numeric extent with min below max, and a
    ''' projected spatial reference. Each failed check that shows a message will show it again on
    ''' every call.
    ''' </summary>
    Private Sub TestFinish()

        Dim pEnv As IEnvelope
        Dim dYmin As Double
        Dim dYmax As Double, dXmin As Double, dXmax As Double

        If Not IsNumeric(CellSizeTextBox.Text) Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        ' All four boxes must be numeric before the implicit Double conversions below, otherwise
        ' those conversions would throw.
        If Not IsNumeric(MinXTextBox.Text) Or Not IsNumeric(MaxXTextBox.Text) Or _
         Not IsNumeric(MinYTextBox.Text) Or Not IsNumeric(MaxYTextBox.Text) Then
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        'Read the required information
        dXmin = MinXTextBox.Text
        dXmax = MaxXTextBox.Text
        dYmin = MinYTextBox.Text
        dYmax = MaxYTextBox.Text

        pEnv = New Envelope
        ' Uses the same rule as Finish: equal or reversed bounds keep Finish disabled.
        If dXmin >= dXmax Or dYmin >= dYmax Then
            Dim iMsgBox As MsgBoxResult
            iMsgBox = MsgBox("The extent defined by the coordinates is not valid since min. values must be less than max. values. Please verify the entered coordinates.", MsgBoxStyle.OkOnly)
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        If m_SpRef Is Nothing Then
            MsgBox("No spatial reference set (world coordinates are used). " & vbCrLf & _
                    "Please click on Change... button and specify a valid project coordinate system in the Projected Coordinate System folder of the Coordinate Systems folder.")
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        'if it is not an projected coordinate system display a warning message
        If (TypeOf m_SpRef Is IGeographicCoordinateSystem Or TypeOf m_SpRef Is IUnknownCoordinateSystem) Then
            MsgBox("It is recommended to use a PROJECTED coordinate system in order to obtain reliable results. " & vbCrLf & _
                    "Please click on Change... button and specify a valid project coordinate system in the Projected Coordinate System folder of the Coordinate Systems folder.")
            Me.MainWizard.CurrentPage.FinishEnabled = False
            Exit Sub
        End If

        Me.MainWizard.CurrentPage.FinishEnabled = True
    End Sub
#End Region

#Region "controls"
    ''' <summary>
    ''' Shared key filter for the constant and cell size boxes. Setting Handled to True discards the
    ''' key, as FilterNumericKey decides.
    ''' </summary>
    Private Sub txtConstant_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ConstantValueTextBox.KeyPress, CellSizeTextBox.KeyPress
        Dim KeyAscii As Char
        Dim txtBox As System.Windows.Forms.TextBox = CType(eventSender, System.Windows.Forms.TextBox)
        KeyAscii = eventArgs.KeyChar
        eventArgs.Handled = SpatialFunctions.FilterNumericKey(txtBox, KeyAscii, False)
    End Sub
    ''' <summary>
    ''' The random range boxes use the integer filter, so their text stays suitable for the CInt
    ''' checks in TestNext.
    ''' </summary>
    Private Sub txtRange_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RandomMaxTextBox.KeyPress, RandomMinTextBox.KeyPress
        Dim KeyAscii As Char
        Dim txtBox As System.Windows.Forms.TextBox = CType(eventSender, System.Windows.Forms.TextBox)
        KeyAscii = eventArgs.KeyChar
        eventArgs.Handled = SpatialFunctions.ET_CheckInteger(txtBox, KeyAscii)
    End Sub
    ''' <summary>
    ''' Discards every key press, so the format can only be picked from the list and cmbFormat.Text
    ''' stays one of the three entries.
    ''' </summary>
    Private Sub ComboBox1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cmbFormat.KeyPress
        eventArgs.Handled = True
    End Sub
    ''' <summary>
    ''' Rewrites the output path for the chosen format. Next is not re-evaluated here.
    ''' </summary>
    Private Sub cmbFormat_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbFormat.SelectedIndexChanged
        Dim sAux As String = RasterFileUtils.ETG_ChangeRasterFormat(txtResult.Text, cmbFormat.Text)
        txtResult.Text = sAux
    End Sub

    Private Sub txtCellSize_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CellSizeTextBox.TextChanged
        TestFinish()
    End Sub
    Private Sub cmbLay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLay.SelectedIndexChanged
        UpdateLayerInfo()
    End Sub
    Private Sub btnOutCS_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OutputCsButton.Click

        '********************************************************************************
        'set the spatial reference of the output raster: allows to select a spatial reference
        'to express the raster to be created with a different SpatReference from the input layers.
        '********************************************************************************

        Dim pTmpSpRef As ISpatialReference = m_SpRef
        ' Passes the current reference and its precision flags to the picker. A Nothing result
        ' restores the previous reference, so m_SpRef is never Nothing after this handler.
        m_SpRef = SpatialFunctions.ET_GetUserSRef(pTmpSpRef, pTmpSpRef.HasXYPrecision(), pTmpSpRef.HasZPrecision(), pTmpSpRef.HasMPrecision(), Me.Handle.ToInt32())
        If Not m_SpRef Is Nothing Then
            Dim sCoordU As String = SpatialFunctions.ET_GetCoordUnits(m_SpRef)
            ' The labels change only when a new reference was returned.
            SpatialRefLabel.Text = m_SpRef.Name
            UnitsLabel.Text = sCoordU
        Else
            m_SpRef = pTmpSpRef
        End If

        ' Re-evaluated because the projected-system check in TestFinish depends on m_SpRef.
        TestFinish()

    End Sub
    ''' <summary>
    ''' Any edit to either range bound re-runs TestNext, so Next follows the min-below-max rule as
    ''' the user types.
    ''' </summary>
    Private Sub txtMin_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RandomMinTextBox.TextChanged
        TestNext()
    End Sub
    Private Sub txtMax_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RandomMaxTextBox.TextChanged
        TestNext()
    End Sub

#End Region

End Class
