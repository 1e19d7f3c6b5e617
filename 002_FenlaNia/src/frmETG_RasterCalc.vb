' Windows form for a raster calculator: the user builds an expression from up to four raster
' layers picked in combos A to D plus button-inserted numbers, operators and functions, and the
' form checks it live and, on Go, writes a new raster and adds it to the map. OnLoad must run
' first because it creates the parser, sets the decimal and delimiter buttons from the system
' decimal sign, and fills CmbA with the map's raster layers. Every edit of TxtExpression and every
' combo event ends in RaiseExpression, which opens the chosen rasters, runs the checker and sets
' LabResult and CmdGo.Enabled. Combo choices cascade: B lists A's items without A's pick, C lists
' B's without B's pick, and D lists C's without C's pick. cmdGo_Click reopens the rasters itself,
' calls ETG_CalcRastersA with the lower-cased expression, and adds the result layer to the focus
' map.
Option Strict Off
Option Explicit On 

Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports App


Public Class frmETG_RasterCalc

    ''' <summary>
    ''' Built once in OnLoad with the current decimal sign and passed to every check in
    ''' RaiseExpression, so validation depends on OnLoad having run.
    ''' </summary>
    Private m_pParser As muWrapper.Parser
    ''' <summary>
    ''' A single ToolTip component holds all button hints; SetToolTip keeps one text per control, so
    ''' a later call for the same button replaces the earlier one.
    ''' </summary>
    Private ToolTip1 As New ToolTip

    ''' <summary>
    ''' Order matters: the parser and the delimiter button text must exist before the tooltips quote
    ''' the delimiter, and the layer list is read last so the form can close itself when no raster
    ''' is available.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        Dim sDecimal As String
        Dim sLabel As String

        ' This sign drives both the parser's number format and the choice of argument delimiter
        ' below.
        sDecimal = ET_GetDecimalSign()

        m_pParser = App.ExpressionEvaluator.ETG_InitParser(sDecimal)

        'declare custom tooltips:
        If sDecimal = ds.sETDefaultDecimalSeperator Then
            ' When the decimal sign equals ds.sETDefaultDecimalSeperator, function arguments are
            ' separated by a comma; any other sign gets ds.sSemicolon. Tag mirrors Text, so the
            ' inserted text and the stored value agree.
            sLabel = ","
            CmdDecimal.Text = sDecimal
            CmdDecimal.Tag = sDecimal

            CmdDelimiter.Text = ","
            CmdDelimiter.Tag = ","
        Else
            sLabel = ds.sSemicolon
            CmdDecimal.Text = sDecimal
            CmdDecimal.Tag = sDecimal

            CmdDelimiter.Text = ds.sSemicolon
            CmdDelimiter.Tag = ds.sSemicolon

        End If

        ' The tooltips embed sLabel so they show the delimiter that CmdDelimiter really inserts,
        ' e.g. with a comma the hint reads "If(condition, true value, false value)".
        ToolTip1.SetToolTip(Me.CmdIF, "Use If(condition" & sLabel & " true value" & sLabel & " false value) to choose between two values")
        ToolTip1.SetToolTip(Me.CmdAVG, "Average of the values, e.g. Average(A" & sLabel & " B" & sLabel & " C" & sLabel & " D)")
        ToolTip1.SetToolTip(Me.CmdSUM, "Sum of the values, e.g. Sum(A" & sLabel & " B" & sLabel & " C" & sLabel & " D)")
        ToolTip1.SetToolTip(Me.CmdMin, "Minimum of the values, e.g. Min(A" & sLabel & " B" & sLabel & " C" & sLabel & " D)")
        ToolTip1.SetToolTip(Me.CmdMax, "Maximum of the values, e.g. Max(A" & sLabel & " B" & sLabel & " C" & sLabel & " D)")
        ToolTip1.SetToolTip(Me.CmdDecimal, "Decimal separator")
        ToolTip1.SetToolTip(Me.CmdDelimiter, "Separates the arguments of a function")
        ToolTip1.SetToolTip(Me.CmdLn, "Natural logarithm, e.g. Ln(A)")
        ToolTip1.SetToolTip(Me.CmdLog, "Logarithm, e.g. Log(A)")
        ToolTip1.SetToolTip(Me.CmdLog10, "Logarithm to base 10, e.g. Log10(A)")
        ToolTip1.SetToolTip(Me.CmdExp, "Exponential function, e.g. Exp(A)")
        ToolTip1.SetToolTip(Me.CmdFloor, "Rounds down to the nearest integer")
        ' This text replaces the one set on the line above, because both target CmdFloor.
        ToolTip1.SetToolTip(Me.CmdFloor, "Rounds a value down to the nearest integer, e.g. Int(A)")
        ToolTip1.SetToolTip(Me.CmdRound, "Rounds a value to the nearest integer, e.g. Round(A)")
        ToolTip1.SetToolTip(Me.CmdABS, "Absolute value, e.g. Abs(A)")
        ToolTip1.SetToolTip(Me.CmdSin, "Sine of an angle in radians")
        ToolTip1.SetToolTip(Me.CmdCos, "Cosine of an angle in radians")
        ToolTip1.SetToolTip(Me.CmdTan, "Tangent of an angle in radians")
        ToolTip1.SetToolTip(Me.CmdASIN, "Arc sine, returns an angle in radians")
        ToolTip1.SetToolTip(Me.CmdACOS, "Arc cosine, returns an angle in radians")
        ToolTip1.SetToolTip(Me.CmdATAN, "Arc tangent, returns an angle in radians")
        ToolTip1.SetToolTip(Me.CmdNE, "Use this operator to compare two numbers for inequality, e.g. 123. <> 456 (equals True if 123 is not equal to 456)")
        ToolTip1.SetToolTip(Me.CmdPower, "Raises a value to a power")
        ToolTip1.SetToolTip(Me.CmdRad, "Converts an angle from degrees to radians")
        ToolTip1.SetToolTip(Me.CmdPi, "The constant Pi")
        ToolTip1.SetToolTip(Me.CmdSqrt, "Square root, e.g. Sqrt(A)")
        ToolTip1.SetToolTip(Me.CmdSqr, "Square, e.g. Sqr(A)")

        ' Attaches txt_Change to TextChanged; RemoveCombos detaches the same handler.
        Call InitializeCombos()
        Dim lRasterLayers As Collection

        Dim iError As Integer
        lRasterLayers = New Collection
        ' The empty Collection is replaced by the returned one; a Nothing result means the layers
        ' could not be read at all.
        lRasterLayers = ETG_GetRasterLayers(False, iError, "")
        If lRasterLayers Is Nothing Then
            Dim lAnswer As MsgBoxResult = MsgBox("An error occurred reading raster layers from the map." & vbNewLine & "A Raster calculation is not possible", MsgBoxStyle.OkOnly, "Error")
            'dispose and close:
            Me.Close()
            Exit Sub
        End If

        ' An iError of 1 or more only shows a warning; whether the form closes is decided by the
        ' count check that follows.
        If iError >= 1 Then
            Dim lAnswer As MsgBoxResult = MsgBox("At least one open layer with raster type is required to calculate a new raster.", MsgBoxStyle.OkOnly)
        End If
        ' Zero raster layers leaves nothing to calculate with, so the form closes just as in the
        ' read-failure case.
        If lRasterLayers.Count = 0 Then
            Dim lAnswer As MsgBoxResult = MsgBox("An error occurred reading raster layers from the map." & vbNewLine & "A Raster calculation is not possible", MsgBoxStyle.OkOnly, "Error")
            'dispose and close:
            Me.Close()
            Exit Sub
        End If

        Dim j As Long

        ' Only CmbA is filled here; B, C and D receive items later from the cascading
        ' SelectedIndexChanged handlers. Combo texts are resolved back to layers by name through
        ' ET_GetRasterLayer.
        If lRasterLayers.Count > 0 Then
            For j = 1 To lRasterLayers.Count
                CmbA.Items.Add(lRasterLayers.Item(j))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Hooks live validation to the expression box, so each change of its text, typed or set by a
    ''' button, reaches RaiseExpression.
    ''' </summary>
    Private Sub InitializeCombos()

        AddHandler TxtExpression.TextChanged, AddressOf Me.txt_Change
    End Sub
    ''' <summary>
    ''' Counterpart of InitializeCombos; detaches the same TextChanged handler.
    ''' </summary>
    Private Sub RemoveCombos()

        RemoveHandler TxtExpression.TextChanged, AddressOf Me.txt_Change

    End Sub

    ''' <summary>
    ''' Passes the sender's current text, which after a button insert is the complete new
    ''' expression.
    ''' </summary>
    Private Sub txt_Change(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtExpression.TextChanged
        Dim sText As String = CType(sender, TextBox).Text

        RaiseExpression(sText)
    End Sub

    ''' <summary>
    ''' Validates Expression against the rasters chosen in A to D and reports through LabResult (red
    ''' for failure, green for success) and CmdGo.Enabled; it returns nothing. Each early exit
    ''' leaves CmdGo disabled, so Go is enabled only after a numeric checker result.
    ''' </summary>
    Private Sub RaiseExpression(ByVal Expression As String)
        Dim pRasterA As IRaster
        Dim pRasterB As IRaster
        Dim pRasterC As IRaster
        Dim pRasterD As IRaster
        Dim pRasterLayer As IRasterLayer

        Dim sLayerA As String
        Dim sLayerB As String
        Dim sLayerC As String
        Dim sLayerD As String
        Dim sErrorMessage As String = ""
        Dim sWarning As String = ""
        Dim sExpression As String = ""
        Dim sRes As String
        Dim sInfo As String = ""

        Try
            sLayerA = CmbA.Text
            sLayerB = CmbB.Text
            sLayerC = CmbC.Text
            sLayerD = CmbD.Text
            ' Raster A is mandatory; without it the check stops before B to D are opened.
            pRasterLayer = ET_GetRasterLayer(sLayerA)
            If pRasterLayer Is Nothing Then
                pRasterA = Nothing
                CmdGo.Enabled = False
                LabResult.Text = "No Layer selected as A"
                LabResult.ForeColor = Color.Red
                Exit Sub
            Else
                pRasterA = ETG_OpenRasterFromLayer(pRasterLayer)
            End If
            'proceed opening the other rasters:
            pRasterLayer = ET_GetRasterLayer(sLayerB)
            If pRasterLayer Is Nothing Then
                pRasterB = Nothing
            Else
                pRasterB = ETG_OpenRasterFromLayer(pRasterLayer)
            End If
            pRasterLayer = ET_GetRasterLayer(sLayerC)
            If pRasterLayer Is Nothing Then
                pRasterC = Nothing
            Else
                pRasterC = ETG_OpenRasterFromLayer(pRasterLayer)
            End If
            pRasterLayer = ET_GetRasterLayer(sLayerD)
            If pRasterLayer Is Nothing Then
                pRasterD = Nothing
            Else
                pRasterD = ETG_OpenRasterFromLayer(pRasterLayer)
            End If

            ' LabNoData is filled from raster A's NoData value when A is selected and is cleared
            ' when A cannot be resolved, so an empty label fails here. For example "-9999" or
            ' "-3.400000e+038" passes IsNumeric, while "" does not.
            If Not IsNumeric(LabNoData.Text) Then
                CmdGo.Enabled = False
                LabResult.Text = "Invalid Target NoData Value"
                LabResult.ForeColor = Color.Red
                Exit Sub
            End If

            Dim dTargetNoData As Double = CDbl(LabNoData.Text)
            ' Of the values handed to the checker, only its return value sRes and sWarning are
            ' read afterwards.
            sRes = ETUW_CheckRasterFunctionExpression(m_pParser, pRasterA, pRasterB, pRasterC, pRasterD, dTargetNoData, Expression, sExpression, sWarning, sErrorMessage, sInfo)

            ' A numeric result means the expression passed. That value is shown as the layer count
            ' in the status text. The empty and invalid codes are told apart below; any other
            ' result shows the warning from the checker.
            If Not IsNumeric(sRes) AndAlso sRes <> ds.sEmpty AndAlso sRes <> ds.sCancel Then
                CmdGo.Enabled = False
                LabResult.Text = sWarning
                LabResult.ForeColor = Color.Red
                Exit Sub
            End If

            ' Only the two status codes are handled here; a numeric sRes falls through to Case
            ' Else and on to the success branch.
            Select Case sRes
                Case ds.sEmpty
                    CmdGo.Enabled = False
                    LabResult.Text = "Empty Expression"
                    LabResult.ForeColor = System.Drawing.Color.Red
                    Exit Sub
                Case ds.sCancel
                    CmdGo.Enabled = False
                    LabResult.Text = "Invalid expression"
                    LabResult.ForeColor = System.Drawing.Color.Red
                    Exit Sub
                Case Else

            End Select

            ' Reached only with a numeric sRes, e.g. "2" shows "No errors found - Layers: 2" in
            ' green.
            CmdGo.Enabled = True
            LabResult.Text = "No errors found - Layers: " & sRes
            LabResult.ForeColor = Color.Green

        Catch
            ' Any exception from resolving layers, opening rasters or the checker ends here: its
            ' description goes to LabResult and Go stays disabled.
            LabResult.ForeColor = Color.Green
            LabResult.Text = Err.Description
            CmdGo.Enabled = False
            Exit Sub
        End Try
    End Sub
    
    ''' <summary>
    ''' Runs the calculation: lower-cases the expression, revalidates it so LabResult is refreshed,
    ''' reopens every chosen raster, computes into a generated output name and adds the result to
    ''' the focus map, logging start and outcome.
    ''' </summary>
    Private Sub cmdGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdGo.Click
        ' The expression is lower-cased before both the check and the calculation, so function
        ' names typed in any case reach ETG_CalcRastersA in lower case.
        Dim sExpression As String = LCase(TxtExpression.Text)
        Dim pRaster0 As IRaster = Nothing
        Dim pRaster1 As IRaster = Nothing
        Dim pRaster2 As IRaster = Nothing
        Dim pRaster3 As IRaster = Nothing
        Dim pMap As IMap
        Dim pMxDocument As IMxDocument
        Dim pApplication As IApplication
        Dim pRasterLayer As IRasterLayer
        Dim pSR As ISpatialReference2 = Nothing
        Dim pEnv As IEnvelope = Nothing
        Dim pRasterDataset As IRasterDataset
        Dim sTargetWS As String
        Dim sOutputRaster As String

        ' The new layer goes into the document's focus map, i.e. the active data frame.
        pApplication = ETHelperFunctions.m_App
        pMxDocument = pApplication.Document
        pMap = pMxDocument.FocusMap

        Try
            RaiseExpression(sExpression)
            ' Rasters are reopened from the combo texts here rather than reused from
            ' RaiseExpression, whose rasters are local to that method.
            pRasterLayer = ET_GetRasterLayer(CmbA.Text)
            If pRasterLayer Is Nothing Then
                MsgBox("No Layer selected as A")
                Exit Sub
            Else
                pRaster0 = ETG_OpenRasterFromLayer(pRasterLayer)
            End If
            ' A layer can be found by name while its raster still fails to open; that case is
            ' reported separately.
            If pRaster0 Is Nothing Then
                Dim lAnswer As MsgBoxResult = MsgBox("An error occurred opening the Input Raster." & vbNewLine & "A Raster calculation is not possible", MsgBoxStyle.OkOnly)
                Exit Sub
            End If

            sTargetWS = LicenseChecks.cc()
            ' sOutputRaster is both the name of the dataset written by ETG_CalcRastersA and the
            ' layer name used when adding it to the map.
            sOutputRaster = ETG_GetCalcRasterName(ds.sRaster, "")

            'proceed opening the other rasters:
            If ET_GetRasterLayer(CmbB.Text) IsNot Nothing Then
                ' B to D are opened only when their combo resolves; otherwise they keep their
                ' Nothing initialisers and reach the calculation as absent rasters.
                pRasterLayer = ET_GetRasterLayer(CmbB.Text)
                pRaster1 = ETG_OpenRasterFromLayer(pRasterLayer)
            End If

            If ET_GetRasterLayer(CmbC.Text) IsNot Nothing Then
                pRasterLayer = ET_GetRasterLayer(CmbC.Text)
                pRaster2 = ETG_OpenRasterFromLayer(pRasterLayer)
            End If

            If ET_GetRasterLayer(CmbD.Text) IsNot Nothing Then
                pRasterLayer = ET_GetRasterLayer(CmbD.Text)
                pRaster3 = ETG_OpenRasterFromLayer(pRasterLayer)
            End If

            'call the raster function here:
            ET_WriteLogEntry("I", "Start raster function " & sExpression, True)
            ' The result is the new dataset or Nothing; Nothing is treated as failure, with
            ' details left to the log.
            pRasterDataset = ETG_CalcRastersA(sTargetWS, sOutputRaster, ds.sRaster, pRaster0, pRaster1, pRaster2, pRaster3, sExpression, False, False, False)
            If Not pRasterDataset Is Nothing Then
                ' Adds the dataset as a layer named sOutputRaster to the focus map.
                ET_AddRasterLayerToMap(sOutputRaster, pRasterDataset, pMap)
                LabResult.ForeColor = Color.Green
                LabResult.Text = "Raster created successfully!"
                Call ET_WriteLogEntry("I", "Raster created successfully!", True)
                Call ET_WriteLogEntry("I", "", False)
            Else
                LabResult.ForeColor = Color.Red
                LabResult.Text = "Raster Calculation failed. See in log file"
                Call ET_WriteLogEntry("I", "Raster Calculation failed. See in log file", True)
                Call ET_WriteLogEntry("I", "", False)
            End If

        Catch
            ' Errors during the run are shown in a message box, unlike validation errors, which
            ' only go to LabResult.
            Dim lAnswer As MsgBoxResult = MsgBox(Err.Description)
        Finally
            ' pMxDocument and pMap are assigned before the Try, so they are always set here and
            ' released whether the run succeeds, fails or throws.
            ETReleaseObject(pMxDocument)
            ETReleaseObject(pMap)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a raster letter at the caret. The letter is the last character of the button's text,
    ''' so a button whose text ends in "B" inserts "B". A letter is refused when its combo does not
    ''' resolve to a layer.
    ''' </summary>
    Private Sub Raster_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdA.Click, CmdD.Click, CmdC.Click, CmdB.Click

        Dim sTextLeft As String
        Dim sTextRight As String

        Dim sText As String = Me.TxtExpression.Text
        Dim iCurrentCursor As Integer = Me.TxtExpression.SelectionStart
        Dim iCurrentSelectionCount As Integer = Me.TxtExpression.SelectionLength

        Dim sInsert As String
        Dim sChar As String = CType(sender, Button).Text
        sInsert = sChar.Substring(Len(sChar) - 1, 1)
        Dim iLenTextBeforeInsert As Integer = Len(sText)

        Try
            'a raster can only be inserted if a layer is selected for it
            Select Case sInsert
                Case "A"
                    If ET_GetRasterLayer(CmbA.Text) Is Nothing Then
                        Dim lAnswer As MsgBoxResult = MsgBox("At least one Raster is needed for calculation.", MsgBoxStyle.OkOnly)
                        Exit Sub
                    End If

                Case "B"
                    If ET_GetRasterLayer(CmbB.Text) Is Nothing Then
                        Dim lAnswer As MsgBoxResult = MsgBox("If you add a raster you must select a valid layer.", MsgBoxStyle.OkOnly)
                        Exit Sub
                    End If

                Case "C"
                    If ET_GetRasterLayer(CmbC.Text) Is Nothing Then
                        Dim lAnswer As MsgBoxResult = MsgBox("If you add a raster you must select a valid layer.", MsgBoxStyle.OkOnly)
                        Exit Sub
                    End If

                Case "D"
                    If ET_GetRasterLayer(CmbD.Text) Is Nothing Then
                        Dim lAnswer As MsgBoxResult = MsgBox("If you add a raster you must select a valid layer.", MsgBoxStyle.OkOnly)
                        Exit Sub
                    End If
            End Select

            'Check the string length to determine how to insert the character
            If iLenTextBeforeInsert = 0 Then 'Empty textbox, set the text to the sInsert value
                TxtExpression.Text = sInsert
            ElseIf iCurrentSelectionCount = 0 Then 'text already there, no selection 
                sTextLeft = sText.Substring(0, iCurrentCursor)
                sTextRight = sText.Substring(iCurrentCursor, iLenTextBeforeInsert - iCurrentCursor)
                TxtExpression.Text = sTextLeft & sInsert & sTextRight
            ElseIf iCurrentSelectionCount > 0 Then 'text already there, something selected 
                sTextLeft = sText.Substring(0, iCurrentCursor)
                sTextRight = sText.Substring(iCurrentCursor + iCurrentSelectionCount, iLenTextBeforeInsert - iCurrentCursor - iCurrentSelectionCount)
                TxtExpression.Text = sTextLeft & sInsert & sTextRight
            End If

            'after insert we should place the cursor after the inserted text
            TxtExpression.Focus()
            ' One character was inserted, so the caret moves one place right of where it was; from
            ' an empty box it goes from 0 to 1.
            TxtExpression.SelectionStart = iCurrentCursor + 1
            TxtExpression.SelectionLength = 0
        Catch
            ' An out-of-range Substring or caret value lands here and puts the caret at the start.
            TxtExpression.SelectionStart = 0
            TxtExpression.SelectionLength = 0
        End Try

        'Causes check for valid data. Pass in the new string to check against
        CheckData()
    End Sub

    ''' <summary>
    ''' Inserts a logical operator padded with a space on each side so it stays apart from its
    ''' operands. If the button text is "AND", sInsert is " AND " and the caret moves 5 places.
    ''' </summary>
    Private Sub OperatorCmd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdXOR.Click, CmdOR.Click, CmdAND.Click

        Dim iLenTextBeforeInsert As Integer

        Dim sTextLeft As String
        Dim sTextRight As String

        Dim sText As String = Me.TxtExpression.Text
        Dim iCurrentCursor As Integer = Me.TxtExpression.SelectionStart
        Dim iCurrentSelectionCount As Integer = Me.TxtExpression.SelectionLength

        Dim sInsert As String = " " & CType(sender, Button).Text & " "
        iLenTextBeforeInsert = Len(sText)
        Try
            'Check the string length to determine how to insert the character
            If iLenTextBeforeInsert = 0 Then 'Empty textbox, set the text to the sInsert value
                TxtExpression.Text = sInsert
            ElseIf iCurrentSelectionCount = 0 Then 'text already there, no selection 
                sTextLeft = sText.Substring(0, iCurrentCursor)
                sTextRight = sText.Substring(iCurrentCursor, iLenTextBeforeInsert - iCurrentCursor)
                TxtExpression.Text = sTextLeft & sInsert & sTextRight
            ElseIf iCurrentSelectionCount > 0 Then 'text already there, something selected 
                sTextLeft = sText.Substring(0, iCurrentCursor)
                sTextRight = sText.Substring(iCurrentCursor + iCurrentSelectionCount, iLenTextBeforeInsert - iCurrentCursor - iCurrentSelectionCount)
                TxtExpression.Text = sTextLeft & sInsert & sTextRight
            End If

            'after insert we should place the cursor after the inserted text
            TxtExpression.Focus()
            ' The caret skips the whole inserted text including both spaces, ready for the next
            ' operand.
            TxtExpression.SelectionStart = iCurrentCursor + Len(sInsert)
            TxtExpression.SelectionLength = 0
        Catch
            TxtExpression.SelectionStart = 0
            TxtExpression.SelectionLength = 0
        End Try

    End Sub

    ''' <summary>
    ''' Inserts the button text verbatim with no padding: digits, arithmetic and comparison
    ''' operators, brackets, Pi, NoData, and the decimal and delimiter buttons whose Text OnLoad
    ''' set. For "&gt;=" the caret advances 2 places.
    ''' </summary>
    Private Sub Key_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cmd7.Click, Cmd0.Click, Cmd1.Click, Cmd2.Click, Cmd3.Click, _
                Cmd6.Click, Cmd5.Click, Cmd4.Click, Cmd9.Click, Cmd8.Click, CmdMultiply.Click, CmdDivide.Click, CmdDecimal.Click, _
                CmdMinus.Click, CmdPlus.Click, CmdPower.Click, CmdG.Click, CmdGE.Click, CmdE.Click, CmdLE.Click, CmdL.Click, _
                CmdLeft.Click, CmdRight.Click, CmdNE.Click, CmdDelimiter.Click, CmdPi.Click, CmdNoData.Click

        Dim sInsert As String
        Dim iLenTextBeforeInsert As Integer

        Dim sTextLeft As String
        Dim sTextRight As String

        Dim sText As String = Me.TxtExpression.Text
        Dim iCurrentCursor As Integer = Me.TxtExpression.SelectionStart
        Dim iCurrentSelectionCount As Integer = Me.TxtExpression.SelectionLength

        ' For CmdDecimal and CmdDelimiter this text comes from OnLoad, so the inserted sign
        ' matches the parser's setup.
        sInsert = CType(sender, Button).Text
        iLenTextBeforeInsert = Len(sText)
        Try
            'Check the string length to determine how to insert the character
            If iLenTextBeforeInsert = 0 Then 'Empty textbox, set the text to the sInsert value
                TxtExpression.Text = sInsert
            ElseIf iCurrentSelectionCount = 0 Then 'text already there, no selection 
                sTextLeft = sText.Substring(0, iCurrentCursor)
                sTextRight = sText.Substring(iCurrentCursor, iLenTextBeforeInsert - iCurrentCursor)
                TxtExpression.Text = sTextLeft & sInsert & sTextRight
            ElseIf iCurrentSelectionCount > 0 Then 'text already there, something selected 
                sTextLeft = sText.Substring(0, iCurrentCursor)
                sTextRight = sText.Substring(iCurrentCursor + iCurrentSelectionCount, iLenTextBeforeInsert - iCurrentCursor - iCurrentSelectionCount)
                TxtExpression.Text = sTextLeft & sInsert & sTextRight
            End If

            'after insert we should place the cursor after the inserted text
            TxtExpression.Focus()
            TxtExpression.SelectionStart = iCurrentCursor + Len(sInsert)
            TxtExpression.SelectionLength = 0
        Catch

            TxtExpression.SelectionStart = 0
            TxtExpression.SelectionLength = 0

        End Try
    End Sub

    ''' <summary>
    ''' Inserts the button's function name followed by "()" and leaves the caret between the
    ''' brackets so the argument can be typed straight away.
    ''' </summary>
    Private Sub FunctionCmd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdTan.Click, CmdCos.Click, CmdSin.Click, CmdNOT.Click, _
                CmdIF.Click, CmdASIN.Click, CmdACOS.Click, CmdATAN.Click, CmdFloor.Click, CmdRound.Click, CmdCeiling.Click, CmdMax.Click, _
                CmdMin.Click, CmdLog.Click, CmdLog10.Click, CmdLn.Click, CmdExp.Click, CmdAVG.Click, CmdSUM.Click, CmdABS.Click, _
                CmdRad.Click, CmdSqrt.Click, CmdSqr.Click

        Dim sInsert As String
        Dim iLenTextBeforeInsert As Integer

        Dim sTextLeft As String
        Dim sTextRight As String

        Dim sText As String = Me.TxtExpression.Text
        Dim iCurrentCursor As Integer = Me.TxtExpression.SelectionStart
        Dim iCurrentSelectionCount As Integer = Me.TxtExpression.SelectionLength

        sInsert = CType(sender, Button).Text & "()"
        ' Trim makes whitespace-only text count as empty, so such text is replaced outright; the
        ' Substring calls below still use the untrimmed length.
        iLenTextBeforeInsert = Len(Trim(sText))
        Try
            'Check the string length to determine how to insert the function
            If iLenTextBeforeInsert = 0 Then 'Empty textbox, set the text to the sInsert value
                TxtExpression.Text = sInsert
            ElseIf iCurrentSelectionCount = 0 Then 'text already there, no selection 
                sTextLeft = sText.Substring(0, iCurrentCursor)
                sTextRight = sText.Substring(iCurrentCursor, Len(sText) - iCurrentCursor)
                TxtExpression.Text = sTextLeft & sInsert & sTextRight
            ElseIf iCurrentSelectionCount > 0 Then 'text already there, something selected 
                sTextLeft = sText.Substring(0, iCurrentCursor)
                sTextRight = sText.Substring(iCurrentCursor + iCurrentSelectionCount, Len(sText) - iCurrentCursor - iCurrentSelectionCount)
                TxtExpression.Text = sTextLeft & sInsert & sTextRight
            End If

            'after insert we place the cursor inside the brackets
            TxtExpression.Focus()
            ' Puts the caret one place before the end of the inserted text, i.e. just after "(".
            ' E.g. "Sin()" at caret 3 gives 3 + 5 - 1 = 7.
            TxtExpression.SelectionStart = iCurrentCursor + Len(Trim(sInsert)) - 1
            TxtExpression.SelectionLength = 0
        Catch

            TxtExpression.SelectionStart = 0
            TxtExpression.SelectionLength = 0

        End Try
    End Sub

    ''' <summary>
    ''' Revalidates the current box text; the insert buttons and combo events use it so the status
    ''' also follows layer choices, not just edits.
    ''' </summary>
    Private Sub CheckData()

        'Causes check for valid data. Pass in the new string to check against

        Dim sNewData As String = TxtExpression.Text
        RaiseExpression(sNewData)

    End Sub
    ''' <summary>
    ''' Revalidates on every click, even before an item is chosen, so the status reflects A being
    ''' empty.
    ''' </summary>
    Private Sub cmbA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbA.Click
        CheckData()
    End Sub
    ''' <summary>
    ''' Choosing A loads A's NoData value into LabNoData, rebuilds B's list from A's items without
    ''' the chosen one, and empties the item lists of C and D, so later choices must be made again
    ''' in order.
    ''' </summary>
    Private Sub cmbA_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbA.SelectedIndexChanged
        Dim i As Integer
        Dim sz As String
        Dim sTmp As String = CmbA.Text

        Try

            Dim pRasterLayer As IRasterLayer = ET_GetRasterLayer(sTmp)
            If pRasterLayer Is Nothing Then
                ' When A does not resolve, the expression and NoData label are cleared; clearing
                ' the text raises TextChanged, and the empty NoData label makes later checks fail.
                TxtExpression.Text = String.Empty
                LabNoData.Text = String.Empty
                Exit Sub
            End If
            Dim pRaster As IRaster = pRasterLayer.Raster
            If pRaster Is Nothing Then
                TxtExpression.Text = String.Empty
                LabNoData.Text = String.Empty
                Exit Sub
            End If
            Dim dND As Double = ETG_GetNoDataValue(pRaster, 0)
            ' Values up to 1e9 in magnitude are shown plainly, larger ones in exponential form:
            ' -9999 shows as "-9999", -3.4E+38 as "-3.400000e+038". Both forms pass IsNumeric and
            ' CDbl in RaiseExpression.
            If Math.Abs(dND) <= 1000000000 Then
                LabNoData.Text = dND.ToString
            Else
                LabNoData.Text = dND.ToString("e")
            End If

            CmbB.Items.Clear()
            CmbC.Items.Clear()
            CmbD.Items.Clear()

            ' Comparison is by item text, e.g. items L1, L2, L3 with L2 chosen give B the list L1,
            ' L3; identically named items would all be left out.
            For i = 0 To CmbA.Items.Count - 1
                sz = CmbA.Items(i).ToString

                If Not sz = sTmp Then
                    CmbB.Items.Add(sz)
                End If
            Next i
            CheckData()
        Catch

        End Try
    End Sub

    '=========================================================================
    Private Sub cmbB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbB.Click

        ' B needs a selection in A first; otherwise B's text is cleared, and the check below still
        ' runs.
        If CmbA.SelectedIndex < 0 Then
            Dim lAnswer As MsgBoxResult = MsgBox("A row must be selected first.", MsgBoxStyle.OkOnly)
            CmbB.Text = String.Empty
        End If
        CheckData()

    End Sub
    '=========================================================================
    Private Sub cmbB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbB.SelectedIndexChanged

        Dim i As Integer
        Dim sz As String
        Dim sTmp As String = CmbB.Text

        ' C and D are rebuilt from B's items minus B's choice, so each later list is shorter: A =
        ' L2 leaves B {L1, L3}, choosing L1 leaves C {L3}, and D then gets nothing.
        CmbC.Items.Clear()
        CmbD.Items.Clear()

        For i = 0 To CmbB.Items.Count - 1
            sz = CmbB.Items(i).ToString

            If Not sz = sTmp Then
                CmbC.Items.Add(sz)
            End If
        Next i
        CheckData()
    End Sub


    '=========================================================================
    Private Sub cmbC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbC.Click

        ' C needs selections in both A and B; either missing clears C's text.
        If CmbA.SelectedIndex < 0 Or CmbB.SelectedIndex < 0 Then
            Dim lAnswer As MsgBoxResult = MsgBox("You must select a raster in row A before a raster can be selected in row B.", MsgBoxStyle.OkOnly)
            CmbC.Text = String.Empty
        End If
        CheckData()
    End Sub
    '=========================================================================
    Private Sub cmbC_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbC.SelectedIndexChanged

        Dim i As Integer
        Dim sz As String
        Dim sTmp As String = CmbC.Text

        ' D is rebuilt from C's items minus C's choice; nothing comes after D.
        CmbD.Items.Clear()

        For i = 0 To CmbC.Items.Count - 1
            sz = CmbC.Items(i).ToString

            If Not sz = sTmp Then
                CmbD.Items.Add(sz)
            End If
        Next i
        CheckData()
    End Sub
    '================================================================
    Private Sub cmbD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbD.Click
        ' D needs selections in A, B and C; any missing clears D's text.
        If CmbA.SelectedIndex < 0 Or CmbB.SelectedIndex < 0 Or CmbC.SelectedIndex < 0 Then
            Dim lAnswer As MsgBoxResult = MsgBox("A raster must be selected in rows A,B and C.", MsgBoxStyle.OkOnly)
            CmbD.Text = String.Empty
        End If
        CheckData()

    End Sub
    '=================================================================
    '=========================================================================
    Private Sub cmbD_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbD.SelectedIndexChanged
        ' D ends the cascade, so choosing it only revalidates.
        CheckData()
    End Sub
    Private Sub cmdViewLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdViewLog.Click
        ' The log viewer opens modally, so the calculator waits until it is closed.
        Dim frmLog As New LogForm
        If Not frmLog Is Nothing Then
            If Not frmLog.Disposing Then
                frmLog.ShowDialog()
            End If
        End If
    End Sub
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdHelp.Click

        ' Opens the help page for this calculator through HelpInvoker with a fixed topic path.
        HelpInvoker.ET_ShowHelp(0, "/idh_kp_raster_calculator.htm")

    End Sub
End Class
