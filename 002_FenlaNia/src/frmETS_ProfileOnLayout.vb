' Draws the parent form's profile chart onto the ArcMap page layout as graphics held in one named
' group element. The constructor reads the focus map frame's scale and the map-to-page unit
' coefficient through getDataframeScale, fills in the scale and Z factor boxes, and picks a group
' name that no layout element uses yet. Preview deletes graphics with that name, creates a new
' GroupElement, and has Draw_Profile_Line draw the frame, both grids and every visible profile
' into it through the ETS_Draw helpers, then adds the group to the layout. The drawing routines
' share pHorzScale, pVertScale, pInputLineShiftY, pInputHeight, pInputLineLenX and
' pLayoutLinUnits, so getDataframeScale and the start of Draw_Profile_Line must run before any of
' them. Closing the form with any result other than OK removes the graphics again.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Framework
Imports App
Imports FenlaNia.ZalsaZo

Public Class frmETS_ProfileOnLayout
    Public pPolyline As IPolyline
    ''' <summary>
    ''' Parent profile form, set once in the constructor. Its cControl supplies the chart pane
    ''' ranges, axis settings, profile collections and symbology, and its DisplayType decides
    ''' whether the viewshed intervals are drawn.
    ''' </summary>
    Dim m_Parent As frmETS_Profile
    Dim pLayoutScale As Double = 0
    Dim pcsProfileGrLayer As String
    Dim plProfileBack As IPolyline
    Dim plProfileGround As List(Of IPolyline)
    Dim plProfileLayer As List(Of IPolyline)
    Dim plProfileVertical As List(Of IPolyline)
    Dim pcsLayerRef As String
    Dim bShowGround As Boolean
    Dim bShowLayers As Boolean
    Dim bShowPoints As Boolean
    Dim bShowLabels As Boolean
    'Base name of the layout group element which contains all profile graphics
    Const pcsETS_ProfileGraphLine = "ETSProfile_LayoutGraphics"
    'Vertical exaggeration coefficient
    Dim pVertScale As Double
    'Horizontal scale for layout
    Dim pHorzScale As Double
    'Page units of the layout
    Dim pLayoutLinUnits As Integer
    'Coefficient between map units and layout units
    Dim pUnitCoef As Double
    'Plot height
    Dim pInputHeight As Double
    'Plot width
    Dim pInputLineLenX As Double
    'Y coordinate shift factor (chart base)
    Dim pInputLineShiftY As Double
    'Layout group element which contains all profile grapic elements
    Private pGroupElement As IGroupElement
    'Name of the layout group element
    Dim pcsETS_GraphLayer As String
    'Create mapunitconverter object to convert units:
    Private pUnitConverter As IUnitConverter = New UnitConverter
    ''' <summary>
    ''' Takes the open profile form as its data source. It reads the layout scale, fills the input
    ''' boxes and settles a unique group element name before any drawing can happen. Each step sits
    ''' in one Try, so a failure here is only logged and the form still opens.
    ''' </summary>
    Public Sub New(ByRef mainForm As frmETS_Profile)
        'Class contructor
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Try

            m_Parent = mainForm
            Dim pcsBaseName As String
            ' The scale call on the next code line also sets pUnitCoef (passed ByRef) and
            ' pLayoutLinUnits, and it makes the page layout the active view. Every later
            ' conversion from map units or points to page units depends on those two fields, so
            ' that call has to stay ahead of any preview.
            Dim bAddIt As Boolean
            'Show ready drawing layer dataframe scale:
            Dim dScale As Double = getDataframeScale(pUnitCoef)
            ' The information box shows the frame scale to one decimal, while txtScale gets it
            ' rounded to a whole number, and that rounded text is what later drives pHorzScale. A
            ' frame at 1:12345.6 therefore previews at 1:12346 unless the user edits the box.
            txtDataframe.Text = (vbTab & "Selected detail-frame scale 1:") & dScale.ToString("0.0")
            'Map scale from Profile extent:
            txtScale.Text = dScale.ToString("0")
            'Z factor from the parent form:
            txtZFactor.Text = m_Parent.cControl.zScale.ToString("0")
            'Find first unused group element name
            Dim i As Integer
            Dim pAV As IActiveView
            Dim pApp As IApplication
            pApp = ETHelperFunctions.m_App
            Dim pGraphicsCon As IGraphicsContainer
            Dim pGrEl As IElement
            Dim pElProp As IElementProperties
            Dim pMxDoc As IMxDocument
            pMxDoc = pApp.Document
            pAV = pMxDoc.PageLayout
            pGraphicsCon = pMxDoc.PageLayout
            ' Repeats full scans of the layout's graphics container until the candidate name
            ' matches no element name. On each clash the candidate becomes the base name with the
            ' next counter appended. Example: if the base name and base name plus "1" are already
            ' in use, the candidates go base, base1, base2, and base2 is kept.
            bAddIt = True
            pcsBaseName = pcsETS_ProfileGraphLine
            pcsETS_GraphLayer = pcsBaseName
            i = 1
            Do While bAddIt
                ' Reset is required so each pass starts again from the first element. Without it,
                ' Next would carry on from where the previous pass stopped and could miss an
                ' earlier clash.
                pGraphicsCon.Reset()
                pGrEl = pGraphicsCon.Next
                bAddIt = False
                Do Until pGrEl Is Nothing
                    pElProp = pGrEl
                    ' Only the Name of each element returned by the container's Next is compared,
                    ' so a clash is found only among the elements that iteration yields.
                    If pElProp.Name = pcsETS_GraphLayer Then
                        bAddIt = True
                        Exit Do
                    End If
                    pGrEl = pGraphicsCon.Next
                Loop
                ' The counter advances only after a clash. A name that is free on its first check
                ' therefore keeps the plain base name with no suffix.
                If bAddIt Then
                    pcsETS_GraphLayer = pcsBaseName & i.ToString
                    i = i + 1
                End If
            Loop
            ' These lines are reached only when every step above succeeded. If anything throws
            ' first, the catch logs the error and the buttons keep whatever state they already
            ' had.
            cmdPreview.Enabled = True
            cmdOK.Enabled = True

        Catch ex As Exception
            ' The error text joins the shared error prefix, the exception message and the version
            ' string, and the log entry is tagged with the form name plus a message constant.
            ' Every handler in this form that logs errors follows the same pattern, each with its
            ' own message constant.
            Dim strError As String = gcsError1 & ex.Message _
                    & ET_GetVerString()
            ET_WriteLogEntry(strError, Me.Name & gcsMsg14, False)
        End Try
    End Sub
    ''' <summary>
    ''' Numeric input filter for the Z factor box. Whatever FilterNumericKey returns goes into
    ''' Handled, and a True value there stops WinForms from inserting the key into the box.
    ''' </summary>
    Private Sub txtZFactor_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtZFactor.KeyPress
        Try
            Dim KeyChar As Char
            '   Cast event sender to textbox
            Dim txtSender As TextBox = CType(eventSender, TextBox)
            KeyChar = eventArgs.KeyChar
            '   Call general ET numeric keypress handler
            eventArgs.Handled = SpatialFunctions.FilterNumericKey(txtSender, KeyChar, False)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Any edit to the scale text re-runs the button check, so Preview and OK follow the box
    ''' contents as the user types.
    ''' </summary>
    Private Sub txtScale_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtScale.TextChanged
        Try
            OK_Button_Enable_Disable()
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub
    Private Sub txtScale_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtScale.KeyPress
        Try
            Dim KeyChar As Char
            '   Cast event sender to textbox
            Dim txtSender As TextBox = CType(eventSender, TextBox)
            KeyChar = eventArgs.KeyChar
            '   Call general ET numeric keypress handler
            eventArgs.Handled = SpatialFunctions.FilterNumericKey(txtSender, KeyChar, False)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub txtZFactor_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtZFactor.TextChanged
        Try
            OK_Button_Enable_Disable()
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Shared by both TextChanged handlers. It first disables both buttons and then enables them
    ''' together, so the two buttons are always in the same state.
    ''' </summary>
    Private Sub OK_Button_Enable_Disable()
        Try
            cmdPreview.Enabled = False
            cmdOK.Enabled = False
            ' Only emptiness is tested here. Text that CDbl cannot convert still enables the
            ' buttons, and Draw_Profile_Line then logs the conversion error and stops before
            ' drawing anything.
            If txtZFactor.Text <> String.Empty AndAlso txtScale.Text <> String.Empty Then
                cmdPreview.Enabled = True
                cmdOK.Enabled = True
            End If
            Exit Sub
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Builds one complete preview. Graphics with the current group name are deleted first, a fresh
    ''' named group is filled by Draw_Profile_Line, and the group is then added to the layout.
    ''' Because the old group is removed by name first, pressing Preview again replaces the drawing
    ''' instead of stacking copies.
    ''' </summary>
    Private Sub cmdPreview_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPreview.Click
        '
        Dim pApp As IApplication
        pApp = ETHelperFunctions.m_App
        Dim pMxDoc As IMxDocument
        pMxDoc = pApp.Document
        Try
            ' Both casts are made on the same PageLayout object. One interface is used for
            ' refreshing the view and the other for adding elements to it.
            Dim pAV As IActiveView = CType(pMxDoc.PageLayout, IActiveView)
            Dim pGraphicsCon As IGraphicsContainer = CType(pMxDoc.PageLayout, IGraphicsContainer)
            Dim pElementProp As IElementProperties
            ' The extent is taken before anything is drawn and is the layout's visible area, so
            ' the partial refresh below covers what is on screen rather than the profile's own
            ' bounds.
            Dim pEnv As IEnvelope = pAV.Extent
            'Delete previously added objects from the layout
            ETS_DeleteProfile()
            'Create new group element
            pGroupElement = New GroupElement
            ' The group gets the name picked in the constructor. ETS_DeleteProfile finds the
            ' graphics by this name on the next Preview or on a cancelled close.
            pElementProp = pGroupElement
            pElementProp.Name = pcsETS_GraphLayer
            'Draw profile line graphics
            Draw_Profile_Line()
            'Add profile group element to the graphic level
            pGraphicsCon.AddElement(pGroupElement, 0)
            ' Only the graphics draw phase of that extent is refreshed.
            pAV.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pEnv)
        Catch ex As Exception
            Dim strError As String = gcsError1 & ex.Message _
                    & ET_GetVerString()
            ET_WriteLogEntry(strError, Me.Name & gcsMsg15, False)
        End Try
    End Sub
    ''' <summary>
    ''' OK draws nothing itself. Setting DialogResult to OK before closing makes Dlg_Closed_1 keep
    ''' whatever the last Preview added to the layout.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Try
            DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' A Cancel result makes Dlg_Closed_1 delete the previewed group when the form closes.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Try
            DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()

        Catch ex As Exception
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Turns the chart into page graphics with the chart's lower-left corner at the layout origin
    ''' (0,0). Stations map to X as station divided by pHorzScale, and heights map to Y as (height
    ''' minus chartBase) times pVertScale divided by pHorzScale. It draws the frame, the
    ''' horizontal-axis and vertical-axis grids, then each visible profile, then the viewshed, all
    ''' into pGroupElement.
    ''' </summary>
    Private Sub Draw_Profile_Line()
        Try
            Dim pPaneWidth As Double
            Dim pPaneHeight As Double
            Dim pInputLineBeg As Double
            Dim pInputLineEnd As Double
            Dim pLength10 As Double
            Dim pLength100 As Double

            'Get the chart data frame properties
            pPaneWidth = m_Parent.cControl.chartPane.paneWidth
            pPaneHeight = m_Parent.cControl.chartPane.paneHeight
            ' The pane's station range (xMin to xMax) and height range (yMin to yMax) set the size
            ' of the page rectangle drawn below.
            pInputLineBeg = m_Parent.cControl.chartPane.xMin
            pInputLineEnd = m_Parent.cControl.chartPane.xMax
            pLength10 = m_Parent.cControl.chartPane.yMin
            pLength100 = m_Parent.cControl.chartPane.yMax

            Dim pFillColor As Integer = m_Parent.cControl.chartFill.pColor.ToArgb
            Dim pLineColor As Integer = m_Parent.cControl.chartLine.color.ToArgb
            Dim pLineWidth As Integer = m_Parent.cControl.chartLine.width

            'Reads back ground value
            pInputLineShiftY = m_Parent.cControl.chartPane.chartBase
            'Draw chart fill and outline 
            Dim pFillSymbol As IFillSymbol = fillSymToFillSymbol(m_Parent.cControl.chartFill)
            ' The chart line style is used as the frame outline, so the rectangle is filled with
            ' the chart fill and bordered with the chart line.
            Dim outLineSym As ILineSymbol = lineSymToLineSymbol(m_Parent.cControl.chartLine)
            pFillSymbol.Outline = outLineSym
            'Calculate vertical and horizontal exaggeration scale      
            pVertScale = CDbl(txtZFactor.Text)
            ' pUnitCoef turns the typed scale into the divisor from map units to page units.
            ' Example: with the map in meters, the page in centimeters and scale 10000, pUnitCoef
            ' = 0.01 / 1 and pHorzScale = 100, so 1730 m of profile is 17.3 cm wide.
            pHorzScale = CDbl(txtScale.Text) * pUnitCoef
            'Height and width of the pane in layout units
            pInputHeight = (pLength100 - pLength10) * pVertScale / pHorzScale
            ' Example: xMin 200, xMax 1200 and pHorzScale 50 give a frame 20 page units wide. The
            ' width depends on the station range only, not on where that range starts.
            pInputLineLenX = (pInputLineEnd - pInputLineBeg) / pHorzScale


            'Create new input shape 
            Dim _ring As IGeometryCollection
            Dim pRingCol As IRing
            Dim pVertex As IPoint
            Dim pPointCol As IPointCollection
            ' Builds the frame ring from the corners (0,0), (0,H), (W,H) and (W,0). Close adds the
            ' final segment back to the start, and the ring is wrapped in a Polygon so a fill
            ' symbol can be applied to it.
            pPointCol = New Ring
            _ring = New Polygon
            pVertex = New Point
            pVertex.PutCoords(0, 0)
            pPointCol.AddPoint(pVertex)
            pVertex = New Point
            pVertex.PutCoords(0, pInputHeight)
            pPointCol.AddPoint(pVertex)
            pVertex = New Point
            pVertex.PutCoords(pInputLineLenX, pInputHeight)
            pPointCol.AddPoint(pVertex)
            pVertex = New Point
            pVertex.PutCoords(pInputLineLenX, 0)
            pPointCol.AddPoint(pVertex)
            pRingCol = pPointCol
            pRingCol.Close()
            _ring.AddGeometry(pRingCol)
            ' The frame is added to the group before the grids and profiles, so everything drawn
            ' afterwards is added to the group after it.
            ETS_DrawPolygon1(_ring, False, pcsETS_GraphLayer, pFillSymbol, pGroupElement)
            'Add Axis grids and labels

            DrawHGrids()
            DrawVGrids()
            'Draw ground
            Dim pProfDef As String
            Dim pProfile As Profile
            Dim pInterProf As pInter
            Dim pPPoint As pPoint
            Dim pSymb As profileSymbology
            Dim x As Integer
            ' Walks the profile names from last to first, so the last-named profile is drawn
            ' first. Each name looks up its object in ColProfiles, and the object's runtime type
            ' picks the routine: Profile, pInter or pPoint. Any other type is skipped, and so is
            ' any profile whose symbology is not visible.
            For x = m_Parent.cControl.colNames.Count - 1 To 0 Step -1
                pProfDef = m_Parent.cControl.colNames.Item(x).pName
                ' Profile, pInter and pPoint are tested in that order, and each branch looks up
                ' the symbology under the same name before drawing.
                If TypeOf m_Parent.cControl.ColProfiles.Item(pProfDef) Is Profile Then
                    pSymb = m_Parent.cControl.ColSymbology.Item(pProfDef)
                    If pSymb.visible = True Then
                        pProfile = m_Parent.cControl.ColProfiles.Item(pProfDef)
                        DrawProfile(pProfDef, pProfile, pSymb)
                    End If
                Else
                    If TypeOf m_Parent.cControl.ColProfiles.Item(pProfDef) Is pInter Then
                        pSymb = m_Parent.cControl.ColSymbology.Item(pProfDef)
                        If pSymb.visible = True Then
                            pInterProf = m_Parent.cControl.ColProfiles.Item(pProfDef)
                            DrawInterProfile(pProfDef, pInterProf, pSymb)
                        End If
                    Else
                        If TypeOf m_Parent.cControl.ColProfiles.Item(pProfDef) Is pPoint Then
                            pSymb = m_Parent.cControl.ColSymbology.Item(pProfDef)
                            If pSymb.visible Then
                                pPPoint = m_Parent.cControl.ColProfiles.Item(pProfDef)
                                DrawPPProfile(pProfDef, pPPoint, pSymb)
                            End If
                        End If
                    End If
                End If
            Next
            ' The viewshed intervals are drawn only when the parent's DisplayType equals this
            ' StringTable entry. They are drawn last, after every profile has been added to the
            ' group.
            If m_Parent.DisplayType = StringTable.sw(42539) Then
                DrawViewshed(m_Parent.cControl.visCollection, m_Parent.cControl.visSymbology)
            End If

            Exit Sub
        Catch ex As Exception
            Dim strError As String = gcsError1 & ex.Message _
                    & ET_GetVerString()
            ET_WriteLogEntry(strError, Me.Name & gcsMsg16, False)
            Exit Sub
        End Try


    End Sub
    ''' <summary>
    ''' Draws the vertical grid lines, the ticks below the chart and the labels along the station
    ''' axis. It picks a rounded major step, starts one step below xMin and walks upward in minor
    ''' steps, drawing only the positions that fall within the pane range.
    ''' </summary>
    Private Sub DrawHGrids()
        Dim pIntersectPt As IPoint
        Try
            Dim pXMin As Single
            Dim pXMax As Single
            Dim v As Single
            pIntersectPt = New Point
            pXMin = m_Parent.cControl.chartPane.xMin
            pXMax = m_Parent.cControl.chartPane.xMax
            v = pXMin
            Dim pIncrement As Single
            Dim dRange As Double
            'Calculate increment - number of graticules
            pIncrement = m_Parent.cControl.xAxis.numLabels
            ' Rounds the raw step up to 1, 2, 5 or 10 times a power of ten. Example: xMin 0, xMax
            ' 1730 and 5 labels give dRange 346, Fraction 2 and FracBase 100. FracFoot is then
            ' 3.46, which rounds to 5, so Result is 500.
            dRange = (pXMax - pXMin) / pIncrement
            Dim Fraction As Double
            ' Log10 of dRange puts FracFoot in the range 1 up to but not including 10. A FracFoot
            ' of exactly 1 matches none of the branches below and stays 1.
            Fraction = Math.Floor(Math.Log10(dRange))
            Dim FracBase As Double
            FracBase = Math.Pow(10, Fraction)
            Dim FracFoot As Double
            FracFoot = dRange / FracBase
            If FracFoot > 5 Then
                FracFoot = 10
            ElseIf FracFoot > 2 Then
                FracFoot = 5
            ElseIf FracFoot > 1 Then
                FracFoot = 2
            End If
            Dim Result As Single
            Result = CSng(FracFoot * FracBase)

            'Calculate minor scale
            Dim pMinorScale As Single
            pMinorScale = m_Parent.cControl.xAxis.minorScale
            Dim pPosCounter As Integer

            ' CInt rounds to the nearest integer, and subtracting 1 starts the walk at least one
            ' major step below the pane start. Example: xMin 1230 and Result 500 give CInt(2.46) =
            ' 2, so the walk starts at 500. Positions below xMin are stepped over without drawing.
            pPosCounter = CInt(pXMin / Result) - 1
            v = Result * pPosCounter
            Dim dPos As Double
            dPos = Result * pPosCounter
            Dim HLine As ILineSymbol
            Dim MHLine As ILineSymbol
            Dim hTickline As ILineSymbol
            Dim MhTickline As ILineSymbol
            Dim lbTickFont As ITextSymbol
            HLine = lineSymToLineSymbol(m_Parent.cControl.xAxis.majorGrid)
            MHLine = lineSymToLineSymbol(m_Parent.cControl.xAxis.minorGrid)
            hTickline = lineSymToLineSymbol(m_Parent.cControl.xAxis.majorTick)
            MhTickline = lineSymToLineSymbol(m_Parent.cControl.xAxis.minorTick)
            lbTickFont = TextSym(m_Parent.cControl.xAxis.axizFont, m_Parent.cControl.xAxis.tColor)
            Dim pLineGrids As IPolyline
            Dim pMLineGrids As IPolyline
            Dim pTick As Double
            Dim pmTick As Double
            lbTickFont.HorizontalAlignment = esriTextHorizontalAlignment.esriTHACenter
            lbTickFont.VerticalAlignment = esriTextVerticalAlignment.esriTVATop
            ' i counts the minor subdivisions, and i = 0 marks a major position. Because dPos
            ' starts on a multiple of Result, the major lines fall on multiples of Result.
            Dim i As Integer = 0
            ' The loop stops before reaching xMax, so a grid line exactly at xMax is not drawn
            ' even though the range test below would accept it.
            Do While dPos < pXMax
                'Draw major and minor grids
                If dPos >= pXMin And dPos <= pXMax Then
                    pLineGrids = New Polyline
                    pMLineGrids = New Polyline
                    Dim pXval As Double
                    ' Converts the station to a page X with the same divisor the profiles use, so
                    ' grid lines line up with the plotted stations.
                    pXval = dPos / pHorzScale

                    Dim pLbText As String
                    pIntersectPt = New Point
                    ' Each grid line spans the full frame height from the baseline (Y = 0) to
                    ' pInputHeight, and the tick shares the same starting point on the baseline.
                    pIntersectPt.PutCoords(pXval, 0)
                    pLineGrids.FromPoint = pIntersectPt
                    pMLineGrids.FromPoint = pIntersectPt
                    pIntersectPt = New Point
                    pIntersectPt.PutCoords(pXval, pInputHeight)
                    pLineGrids.ToPoint = pIntersectPt
                    pTick = m_Parent.cControl.xAxis.majorTickLength
                    pmTick = m_Parent.cControl.xAxis.minorTickLength

                    'Convert from pts to layout units:
                    pTick = pUnitConverter.ConvertUnits(CType(m_Parent.cControl.xAxis.majorTickLength, Double), esriUnits.esriPoints, pLayoutLinUnits)
                    pmTick = pUnitConverter.ConvertUnits(CType(m_Parent.cControl.xAxis.minorTickLength, Double), esriUnits.esriPoints, pLayoutLinUnits)
                    ' A major position gets the major grid and tick symbols plus a label. The tick
                    ' runs downward from the baseline to -pTick, and the label is anchored at the
                    ' tick end, centered and top-aligned, so the text hangs below the tick.
                    If i = 0 Then
                        pIntersectPt = New Point
                        pIntersectPt.PutCoords(pXval, -pTick)
                        pMLineGrids.ToPoint = pIntersectPt

                        If m_Parent.cControl.xAxis.majorGrid.visible Then
                            ETS_DrawPolyline1(pLineGrids, False, pcsETS_GraphLayer, HLine, pGroupElement)
                        End If
                        If m_Parent.cControl.xAxis.majorTick.visible Then
                            ETS_DrawPolyline1(pMLineGrids, False, pcsETS_GraphLayer, hTickline, pGroupElement)
                        End If
                        ' The label shows the station rounded to a whole number, whatever the step
                        ' size. A step below 1 therefore produces repeated labels.
                        pLbText = dPos.ToString("0")
                        Dim pLabelBox As IEnvelope
                        pLabelBox = ETS_GetTextSize(pIntersectPt, pLbText, lbTickFont)
                        ' The text symbol's center/top alignment was set before the loop, so the
                        ' label's position is just the tick end point with no extra offset.
                        ETS_DrawText1(pIntersectPt, pLbText, False, pcsETS_GraphLayer, lbTickFont, pGroupElement)
                    Else
                        pIntersectPt = New Point
                        pIntersectPt.PutCoords(pXval, -pmTick)
                        pMLineGrids.ToPoint = pIntersectPt
                        If m_Parent.cControl.xAxis.minorGrid.visible Then
                            ETS_DrawPolyline1(pLineGrids, False, pcsETS_GraphLayer, MHLine, pGroupElement)
                        End If
                        If m_Parent.cControl.xAxis.minorTick.visible Then
                            ETS_DrawPolyline1(pMLineGrids, False, pcsETS_GraphLayer, MhTickline, pGroupElement)
                        End If
                    End If

                End If
                i = i + 1
                ' Resets the cycle so every pMinorScale-th position is major. A minorScale of 1
                ' makes every position major, and with 5 and Result 500 lines come every 100 with
                ' a major line every 500.
                If i = pMinorScale Then i = 0
                ' The step is Result divided by pMinorScale. Example: Result 100 and minorScale 2
                ' give positions every 50 units, with the multiples of 100 drawn as major lines.
                dPos = dPos + Result / pMinorScale
            Loop

            Exit Sub
        Catch ex As Exception
            Dim strError As String = gcsError1 & ex.Message _
                   & ET_GetVerString()
            ET_WriteLogEntry(strError, Me.Name & gcsMsg17, False)
            Exit Sub

        End Try
    End Sub
    ''' <summary>
    ''' Mirrors DrawHGrids for the height axis. It draws horizontal grid lines across the frame,
    ''' ticks to the left of X = 0, and labels that end at the tick. Heights are placed using
    ''' chartBase and the vertical exaggeration, the same way the profiles place them.
    ''' </summary>
    Private Sub DrawVGrids()
        Dim pIntersectPt As IPoint
        Try
            Dim pYMin As Single
            Dim pYMax As Single
            Dim h As Single
            pIntersectPt = New Point

            pYMin = m_Parent.cControl.chartPane.yMin
            pYMax = m_Parent.cControl.chartPane.yMax
            h = pYMin
            Dim pIncrement As Single
            Dim dRange As Double
            'Calculate increment - number of graticules
            pIncrement = m_Parent.cControl.yAxis.numLabels
            ' Same rounding as the horizontal axis. Example: yMin 120, yMax 480 and 4 labels give
            ' dRange 90, FracBase 10 and FracFoot 9, which rounds to 10, so Result is 100.
            dRange = (pYMax - pYMin) / pIncrement
            Dim Fraction As Double
            Fraction = Math.Floor(Math.Log10(dRange))
            Dim FracBase As Double
            FracBase = Math.Pow(10, Fraction)
            Dim FracFoot As Double
            FracFoot = dRange / FracBase
            If FracFoot > 5 Then
                FracFoot = 10
            ElseIf FracFoot > 2 Then
                FracFoot = 5
            ElseIf FracFoot > 1 Then
                FracFoot = 2
            End If
            Dim Result As Single
            Result = CSng(FracFoot * FracBase)


            'Calculate minor scale
            Dim pMinorScale As Single
            pMinorScale = m_Parent.cControl.yAxis.minorScale
            Dim pPosCounter As Integer

            ' With yMin 120 and Result 100, CInt(1.2) - 1 = 0, so the walk starts at 0. With
            ' minorScale 2 the first line drawn is the minor line at 150, then the major line at
            ' 200.
            pPosCounter = CInt(pYMin / Result) - 1
            h = Result * pPosCounter
            Dim dPos As Double
            dPos = Result * pPosCounter
            Dim VLine As ILineSymbol
            Dim mVline As ILineSymbol
            Dim vTickline As ILineSymbol
            Dim MvTickline As ILineSymbol
            Dim lbTickFont As ITextSymbol
            VLine = lineSymToLineSymbol(m_Parent.cControl.yAxis.majorGrid)
            mVline = lineSymToLineSymbol(m_Parent.cControl.yAxis.minorGrid)
            vTickline = lineSymToLineSymbol(m_Parent.cControl.yAxis.majorTick)
            MvTickline = lineSymToLineSymbol(m_Parent.cControl.yAxis.minorTick)

            lbTickFont = TextSym(m_Parent.cControl.yAxis.axizFont, m_Parent.cControl.yAxis.tColor)
            Dim pLineGrids As IPolyline
            Dim pMLineGrids As IPolyline
            Dim pTick As Double
            Dim pmTick As Double
            ' Right/center alignment makes each label end at the tick's left tip and sit centered
            ' on the line's height.
            lbTickFont.HorizontalAlignment = esriTextHorizontalAlignment.esriTHARight
            lbTickFont.VerticalAlignment = esriTextVerticalAlignment.esriTVACenter
            Dim i As Integer = 0
            ' As on the other axis, the loop ends before yMax, so a line exactly at the top of the
            ' range is not drawn.
            Do While dPos < pYMax
                'Draw major and minor grids
                If dPos >= pYMin And dPos <= pYMax Then
                    pLineGrids = New Polyline
                    pMLineGrids = New Polyline
                    Dim pLbText As String
                    Dim pYval As Double
                    'Convert height value into Y coordinate
                    pYval = (dPos - pInputLineShiftY) * pVertScale / pHorzScale
                    pIntersectPt = New Point
                    pIntersectPt.PutCoords(0, pYval)
                    pLineGrids.FromPoint = pIntersectPt
                    pMLineGrids.FromPoint = pIntersectPt
                    pIntersectPt = New Point
                    pIntersectPt.PutCoords(pInputLineLenX, pYval)
                    pLineGrids.ToPoint = pIntersectPt
                    pTick = m_Parent.cControl.yAxis.majorTickLength
                    pmTick = m_Parent.cControl.yAxis.minorTickLength
                    'Convert major and minor tick length to layout units:
                    pTick = pUnitConverter.ConvertUnits(CType(m_Parent.cControl.yAxis.majorTickLength, Double), esriUnits.esriPoints, pLayoutLinUnits)
                    pmTick = pUnitConverter.ConvertUnits(CType(m_Parent.cControl.yAxis.minorTickLength, Double), esriUnits.esriPoints, pLayoutLinUnits)

                    ' A major position draws the grid line, a tick running left to -pTick and a
                    ' label at the tick end. A minor position draws only the minor grid line and
                    ' the shorter minor tick.
                    If i = 0 Then
                        pIntersectPt = New Point
                        pIntersectPt.PutCoords(-pTick, pYval)
                        pMLineGrids.ToPoint = pIntersectPt
                        If m_Parent.cControl.yAxis.majorGrid.visible Then
                            ETS_DrawPolyline1(pLineGrids, False, pcsETS_GraphLayer, VLine, pGroupElement)
                        End If

                        If m_Parent.cControl.yAxis.majorTick.visible Then
                            ETS_DrawPolyline1(pMLineGrids, False, pcsETS_GraphLayer, vTickline, pGroupElement)
                        End If

                        ' The height label is rounded to a whole number in the same way as the
                        ' station labels.
                        pLbText = dPos.ToString("0")

                        Dim pLabelBox As IEnvelope
                        pLabelBox = ETS_GetTextSize(pIntersectPt, pLbText, lbTickFont)
                        ETS_DrawText1(pIntersectPt, pLbText, False, pcsETS_GraphLayer, lbTickFont, pGroupElement)
                    Else
                        pIntersectPt = New Point
                        pIntersectPt.PutCoords(-pmTick, pYval)
                        pMLineGrids.ToPoint = pIntersectPt
                        If m_Parent.cControl.yAxis.minorGrid.visible Then
                            ETS_DrawPolyline1(pLineGrids, False, pcsETS_GraphLayer, mVline, pGroupElement)
                        End If

                        If m_Parent.cControl.yAxis.minorTick.visible Then
                            ETS_DrawPolyline1(pMLineGrids, False, pcsETS_GraphLayer, MvTickline, pGroupElement)
                        End If

                    End If
                End If
                i = i + 1
                If i = pMinorScale Then i = 0
                dPos = dPos + Result / pMinorScale
            Loop
            Exit Sub
        Catch ex As Exception
            Dim strError As String = gcsError1 & ex.Message _
                   & ET_GetVerString()
            ET_WriteLogEntry(strError, Me.Name & gcsMsg18, False)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Draws one ground-type profile. One pass over pointList builds the profile polyline and a
    ''' ring for the filled area, and collects vertical drop lines, marker points and labels
    ''' according to each point's Type flags. After the pass it draws the fill, the line, the
    ''' verticals, the labels and the markers in that order, and then any extra value labels stored
    ''' for the profile in ColLabelPoints.
    ''' </summary>
    Private Sub DrawProfile(ByVal pID As String, ByVal pProfile As Profile, ByVal pSymbols As profileSymbology)
        Try
            Dim pPriorX As Double
            Dim pIntersectPt As IPoint
            Dim ptList1 As List(Of profPoint)
            Dim plProfile As IPointCollection
            Dim pRing As IPointCollection
            Dim pNewX As Double
            Dim pNewY As Double
            Dim pFillSymbol As IFillSymbol
            Dim pImageList As List(Of IPoint)
            Dim pLabelList As List(Of LabelEntry)
            Dim pMarkerSymbol As IMarkerSymbol
            Dim pTextSymbol As ITextSymbol
            Dim DistCollection As List(Of IPolyline)
            Dim pGroundProfileSym As ILineSymbol
            Dim pRingG As IRing
            pIntersectPt = New Point
            'Data from the profile object
            ptList1 = pProfile.pointList
            plProfile = New Polyline
            pRing = New Ring
            DistCollection = New List(Of IPolyline)
            pImageList = New List(Of IPoint)
            pLabelList = New List(Of LabelEntry)
            ' The number format is the shared distance format prefix followed by the symbol's
            ' label precision, and it is used for both the vertex labels and the value labels.
            Dim format As String = gcsFormatDists & pSymbols.symbol.labelPrecision.ToString
            Dim pLastPnt As Boolean = False
            Dim lDataEnd As Integer = 0
            ' A height of -1.0E+09 is handled as missing and placed on the baseline. Entering a
            ' gap after data first adds a point at the previous X on the baseline, and leaving a
            ' gap adds (X,0) before the real point, so the line drops and rises vertically.
            ' Example with pHorzScale 100 and stations 0, 10 and 20 where the middle height is
            ' missing: (0,y1), (0,0), (0.1,0), (0.2,0), (0.2,y3).
            For Each ptStatHeight As profPoint In ptList1
                pNewX = ptStatHeight.Station / pHorzScale
                'If the profile begin or end with null then:
                If ptStatHeight.Height = -1.0E+09 Then
                    pNewY = 0
                    'Begin data chain with null:
                    If lDataEnd > 0 And pLastPnt = False Then
                        pIntersectPt = New Point
                        pIntersectPt.PutCoords(pPriorX, pNewY)
                        plProfile.AddPoint(pIntersectPt)
                        pRing.AddPoint(pIntersectPt)
                    End If
                    pLastPnt = True
                Else
                    ' Coming out of a gap, the baseline point at the current X comes first, so the
                    ' line rises straight up to the first real height.
                    If pLastPnt Then
                        'Finish data chain with null:
                        pIntersectPt = New Point
                        pIntersectPt.PutCoords(pNewX, 0)
                        plProfile.AddPoint(pIntersectPt)
                        pRing.AddPoint(pIntersectPt)
                    End If
                    pLastPnt = False
                    ' Only real heights take the chartBase shift and exaggeration. Missing heights
                    ' stay at Y = 0, which is the frame's bottom edge.
                    pNewY = (ptStatHeight.Height - pInputLineShiftY) * pVertScale / pHorzScale
                End If
                'Converted stationing to plan coordinate
                pIntersectPt = New Point
                pIntersectPt.PutCoords(pNewX, pNewY)

                plProfile.AddPoint(pIntersectPt)
                pRing.AddPoint(pIntersectPt)
                ' A point with Type 0 never gets a vertical, marker or label. Each visibility flag
                ' is used as a mask, and a point qualifies only if all of its Type bits are in
                ' that mask. Example: Type 6 with mask 2 gives 6 And 2 = 2, which is not 6, so it
                ' is skipped; with mask 7 the result is 6, so it is drawn.
                If ptStatHeight.Type <> 0 Then
                    ' Drop lines are only collected here and are drawn after the fill and the
                    ' ground line.
                    If (ptStatHeight.Type And pSymbols.symbol.verticalVisible) = ptStatHeight.Type Then
                        Dim pPlVert As IPolyline
                        pPlVert = New Polyline
                        pPlVert.FromPoint = pIntersectPt
                        Dim pToPt As IPoint = New Point
                        ' The drop line runs from the vertex straight down to Y = 0, the chart
                        ' base.
                        pToPt.PutCoords(pIntersectPt.X, 0)
                        pPlVert.ToPoint = pToPt
                        DistCollection.Add(pPlVert)
                    End If
                    If (ptStatHeight.Type And pSymbols.symbol.pointVisible) = ptStatHeight.Type Then
                        pImageList.Add(pIntersectPt)
                    End If
                    If (ptStatHeight.Type And pSymbols.symbol.labelVisible) = ptStatHeight.Type Then
                        Dim pStLabelString As String
                        ' Missing heights are labelled with gcsNoData. Otherwise Type bit 2 is
                        ' tested before bit 4, so a point with both bits gets the "Sta." form.
                        ' Both prefixed forms start with a line break so the text sits on a second
                        ' line.
                        If ptStatHeight.Height = -1.0E+09 Then
                            pStLabelString = gcsNoData
                        Else
                            ' Both the "Sta." and "Off." forms format ptStatHeight.Height with the
                            ' precision format.
                            If (ptStatHeight.Type And 2) = 2 Then
                                pStLabelString = vbCrLf & "Sta." & ptStatHeight.Height.ToString(format)
                            Else
                                If (ptStatHeight.Type And 4) = 4 Then
                                    pStLabelString = vbCrLf & "Off." & ptStatHeight.Height.ToString(format)
                                Else
                                    pStLabelString = ptStatHeight.Height.ToString(format)
                                End If
                            End If
                        End If
                        Dim um As New LabelEntry
                        um.labeltext = pStLabelString
                        um.labelPoint = pIntersectPt
                        pLabelList.Add(um)

                    End If
                End If
                pPriorX = pNewX
                lDataEnd += 1
            Next
            'Convert added points into the Geometry and draw fill symbol
            'Add final point
            pIntersectPt = New Point
            ' Closes the fill area along the baseline. After the last profile point the ring goes
            ' to (W,0), then to (0,0), and Close joins it back to the first profile point, so the
            ' fill lies between the profile and the frame bottom.
            pIntersectPt.PutCoords(pInputLineLenX, 0)
            pRing.AddPoint(pIntersectPt)
            pIntersectPt = New Point
            pIntersectPt.PutCoords(0, 0)
            pRing.AddPoint(pIntersectPt)
            ' The ring is closed and wrapped in a Polygon because ETS_DrawPolygon1 takes a polygon
            ' geometry.
            pRingG = pRing
            pRingG.Close()
            Dim pGeometryG As IGeometryCollection
            pGeometryG = New Polygon
            pGeometryG.AddGeometry(pRingG)
            pGroundProfileSym = lineSymToLineSymbol(pSymbols.line)
            pFillSymbol = fillSymToFillSymbol(pSymbols.fill)
            'Get symbols for vertical, marker, text and label fill
            Dim pGroundVertSym As ILineSymbol
            pGroundVertSym = lineSymToLineSymbol(pSymbols.symbol.Vertical)
            pMarkerSymbol = PointSymToPointSym(pSymbols.symbol)
            pTextSymbol = TextSymToTextSym(pSymbols.symbol)
            Dim pfillLabelSymbol As IFillSymbol
            pfillLabelSymbol = LabelFillSym(pSymbols.symbol)
            ' fillSymToFillSymbol returns Nothing for an unknown fill type or on error, so the
            ' fill is skipped then and only the line is drawn.
            If Not pFillSymbol Is Nothing Then
                ETS_DrawPolygon1(pGeometryG, False, pcsETS_GraphLayer, pFillSymbol, pGroupElement)
            End If
            ' The ground line is drawn whatever the symbol's visible flag is. That flag gates only
            ' the verticals, labels and markers below.
            ETS_DrawPolyline1(plProfile, False, pcsETS_GraphLayer, pGroundProfileSym, pGroupElement)
            ' Verticals, labels and markers are drawn in that order, so the markers are added to
            ' the group last.
            If pSymbols.symbol.visible = True Then
                'Draw ground dist
                If DistCollection.Count > 0 Then
                    For Each pPair As IPolyline In DistCollection
                        ETS_DrawPolyline1(pPair, False, pcsETS_GraphLayer, pGroundVertSym, pGroupElement)
                    Next
                End If
                'Draw labels
                If pLabelList.Count > 0 Then
                    Dim pVertexLabel As Integer
                    Dim pWallLabel As Boolean
                    Dim pSymbolSize As Double
                    Dim pTextSize, pLabelPos As Double
                    ' labelPosition works like a 3x3 keypad. 1/4/7 put the text left, 2/5/8
                    ' centered and 3/6/9 right, while 1–3 put it above, 4–6 vertically centered
                    ' and 7–9 below. The text symbol anchors at its lower-left corner, so the
                    ' values computed are that corner. Example: X 10, symbol size 0.2, box 2 by
                    ' 0.5 and position 1 give X 7.9 and Y + 0.1.
                    pVertexLabel = pSymbols.symbol.labelPosition
                    pWallLabel = pSymbols.symbol.labelBackDisplay
                    pSymbolSize = pUnitConverter.ConvertUnits(CType(pSymbols.symbol.Size, Double), esriUnits.esriPoints, pLayoutLinUnits)
                    For Each pLabelDrawn As LabelEntry In pLabelList
                        Dim pStLabelString As String = gcsOpenBr & pLabelDrawn.labeltext & gcsCloseBr
                        Dim pLabelBox As IEnvelope
                        ' Only the width and height of the returned envelope are used, both
                        ' already in page units. The envelope's origin is recomputed below from
                        ' the chosen keypad position.
                        pLabelBox = ETS_GetTextSize(pLabelDrawn.labelPoint, pStLabelString, pTextSymbol)
                        ' The left and right cases leave a gap of half the marker size, so the
                        ' text clears the symbol drawn at the vertex.
                        If pVertexLabel = 1 Or pVertexLabel = 4 Or pVertexLabel = 7 Then
                            pTextSize = pLabelDrawn.labelPoint.X - pSymbolSize / 2 - pLabelBox.Width
                        Else
                            If pVertexLabel = 2 Or pVertexLabel = 5 Or pVertexLabel = 8 Then

                                pTextSize = pLabelDrawn.labelPoint.X - pLabelBox.Width / 2
                            Else
                                If pVertexLabel = 3 Or pVertexLabel = 6 Or pVertexLabel = 9 Then
                                    pTextSize = pLabelDrawn.labelPoint.X + pSymbolSize / 2
                                End If
                            End If
                        End If
                        ' Above and below also offset by half the marker size, and the below case
                        ' subtracts the full text height because the anchor is the text's bottom
                        ' edge.
                        If pVertexLabel = 1 Or pVertexLabel = 2 Or pVertexLabel = 3 Then
                            pLabelPos = pLabelDrawn.labelPoint.Y + pSymbolSize / 2
                        Else
                            If pVertexLabel = 4 Or pVertexLabel = 5 Or pVertexLabel = 6 Then
                                pLabelPos = pLabelDrawn.labelPoint.Y - pLabelBox.Height / 2
                            Else
                                If pVertexLabel = 7 Or pVertexLabel = 8 Or pVertexLabel = 9 Then
                                    pLabelPos = pLabelDrawn.labelPoint.Y - pSymbolSize / 2 - pLabelBox.Height
                                End If
                            End If
                        End If
                        Dim pTextPointPos As IPoint
                        pTextPointPos = New Point
                        pTextPointPos.PutCoords(pTextSize, pLabelPos)
                        'Draw background
                        Dim pLabelBckgEnv As IEnvelope
                        ' The background rectangle is the measured text box placed at the computed
                        ' lower-left corner, so it frames the text exactly.
                        pLabelBckgEnv = New Envelope
                        pLabelBckgEnv.XMin = pTextSize
                        pLabelBckgEnv.YMin = pLabelPos
                        pLabelBckgEnv.Width = pLabelBox.Width
                        pLabelBckgEnv.Height = pLabelBox.Height
                        ' The background is drawn before its text, so the text is added to the
                        ' group after the box it sits on.
                        If pWallLabel = True Then
                            Dim pClndEnv As ISegmentCollection = New Polygon
                            pClndEnv.SetRectangle(pLabelBckgEnv)
                            Dim pClrScr As IPolygon = CType(pClndEnv, IPolygon)
                            ETS_DrawPolygon1(pClrScr, False, pcsETS_GraphLayer, pfillLabelSymbol, pGroupElement)
                        End If
                        ETS_DrawText1(pTextPointPos, pStLabelString, False, pcsETS_GraphLayer, pTextSymbol, pGroupElement)

                    Next
                End If
                'Draw point symbols
                If pImageList.Count > 0 Then
                    For Each pPointDraw As IPoint In pImageList
                        ETS_DrawPoint1(pPointDraw, False, pcsETS_GraphLayer, pMarkerSymbol, pGroupElement)
                    Next
                End If

            End If
            'Add value labels if this option is checked
            If m_Parent.cControl.ColLabelPoints.Contains(pID) Then

                ' Fetches the value-label list stored under pProfile.Name, after checking the
                ' collection for pID. Each stored point gets a height label and its own marker,
                ' drawn whether or not the symbol's visible flag is set.
                Dim pLabelPoints As List(Of profPoint) = CType(m_Parent.cControl.ColLabelPoints.Item(pProfile.Name), List(Of profPoint))
                If pLabelPoints.Count > 0 Then
                    Dim labelPos As Integer
                    Dim pTextSize As Double
                    labelPos = pSymbols.symbol.labelPosition
                    Dim labelback As Boolean = pSymbols.symbol.labelBackDisplay
                    Dim pVertexSize As Double
                    pVertexSize = pUnitConverter.ConvertUnits(CType(pSymbols.symbol.Size, Double), esriUnits.esriPoints, pLayoutLinUnits)
                    For Each labelPoint As profPoint In pLabelPoints
                        pNewX = labelPoint.Station / pHorzScale
                        Dim pNewPtY As Double
                        ' Missing heights are placed on the baseline, and their screen position
                        ' follows the same mapping as the profile vertices.
                        If labelPoint.Height = -1.0E+09 Then
                            pNewPtY = 0
                        Else
                            pNewPtY = (labelPoint.Height - pInputLineShiftY) * pVertScale / pHorzScale
                        End If
                        'Create profile vertex points
                        pIntersectPt = New Point
                        pIntersectPt.PutCoords(pNewX, pNewPtY)
                        Dim strLabelString As String = labelPoint.Height.ToString(format)
                        Dim pLabelBox As IEnvelope
                        pLabelBox = ETS_GetTextSize(pIntersectPt, strLabelString, pTextSymbol)
                        If labelPos = 1 Or labelPos = 4 Or labelPos = 7 Then
                            pTextSize = pIntersectPt.X - pVertexSize / 2 - pLabelBox.Width
                        Else
                            If labelPos = 2 Or labelPos = 5 Or labelPos = 8 Then
                                pTextSize = pIntersectPt.X - pLabelBox.Width / 2
                            Else
                                If labelPos = 3 Or labelPos = 6 Or labelPos = 9 Then
                                    pTextSize = pIntersectPt.X + pVertexSize / 2
                                End If
                            End If
                        End If
                        Dim pLabelPos As Double
                        If labelPos = 1 Or labelPos = 2 Or labelPos = 3 Then
                            pLabelPos = pIntersectPt.Y + pVertexSize / 2
                        Else
                            If labelPos = 4 Or labelPos = 5 Or labelPos = 6 Then
                                pLabelPos = pIntersectPt.Y - pLabelBox.Height / 2
                            Else
                                If labelPos = 7 Or labelPos = 8 Or labelPos = 9 Then
                                    pLabelPos = pIntersectPt.Y - pVertexSize / 2 - pLabelBox.Height
                                End If
                            End If
                        End If


                        Dim pTextPointPos As IPoint
                        pTextPointPos = New Point
                        pTextPointPos.PutCoords(pTextSize, pLabelPos)
                        'Draw background
                        Dim pLabelBckgEnv As IEnvelope
                        pLabelBckgEnv = New Envelope
                        pLabelBckgEnv.XMin = pTextSize
                        pLabelBckgEnv.YMin = pLabelPos
                        pLabelBckgEnv.Width = pLabelBox.Width
                        pLabelBckgEnv.Height = pLabelBox.Height
                        If labelback = True Then
                            Dim pClndEnv As ISegmentCollection = New Polygon
                            pClndEnv.SetRectangle(pLabelBckgEnv)
                            Dim pClrScr As IPolygon = CType(pClndEnv, IPolygon)
                            ETS_DrawPolygon1(pClrScr, False, pcsETS_GraphLayer, pfillLabelSymbol, pGroupElement)
                        End If
                        ' The text goes first and the marker for that point after it, so each
                        ' marker is added over its own label background.
                        ETS_DrawText1(pTextPointPos, strLabelString, False, pcsETS_GraphLayer, pTextSymbol, pGroupElement)
                        'Draw point
                        ETS_DrawPoint1(pIntersectPt, False, pcsETS_GraphLayer, pMarkerSymbol, pGroupElement)
                    Next
                End If

            End If

            Exit Sub
        Catch ex As Exception

            Dim strError As String = gcsError1 & ex.Message _
                    & ET_GetVerString()
            ET_WriteLogEntry(strError, Me.Name & gcsMsg19, False)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Draws an intersection profile in one of two modes chosen by its Type. Points mode puts a
    ''' marker, and optionally a label, at the first path point of each sInter. Polylines mode draws
    ''' each path as a line, with the same gap handling used for ground profiles. Path points carry
    ''' the station in X and the height in Y.
    ''' </summary>
    Private Sub DrawInterProfile(ByVal pID As String, ByVal pintersection As pInter, ByVal pSymbols As profileSymbology)
        'Draw point intersection profile
        Dim pNewX As Double
        Dim pNewY As Double
        Dim pSymbolSize As Double
        Dim pGroundFill As IFillSymbol
        Dim pGroundLine As ILineSymbol
        Dim pMarkerSymbol As IMarkerSymbol
        Dim pTextSymbol As ITextSymbol
        Dim pPriorX As Double
        Dim labelPos As Integer
        Dim pTextSize, pLabelPos As Double
        Try
            ' A Type matching neither constant draws nothing and leaves the method normally.
            If pintersection.Type = gcsPoints Then
                'Convert symbology into displayable symbols:
                pMarkerSymbol = PointSymToPointSym(pSymbols.symbol)
                pTextSymbol = TextSymToTextSym(pSymbols.symbol)
                pGroundFill = LabelFillSym(pSymbols.symbol)
                labelPos = pSymbols.symbol.labelPosition
                Dim labelBack As Boolean = pSymbols.symbol.labelBackDisplay
                pSymbolSize = pUnitConverter.ConvertUnits(CType(pSymbols.symbol.Size, Double), esriUnits.esriPoints, pLayoutLinUnits)
                ' Each intersection keeps its geometry as a GraphicsPath, and PathPoints returns a
                ' copy of its points; only the first point is used in this mode.
                For Each pp As sInter In pintersection.pointList
                    Dim pLayoutPoints() As PointF
                    Dim pPath As System.Drawing.Drawing2D.GraphicsPath
                    'Get geometry points and extract location points
                    pPath = pp.grPath
                    pLayoutPoints = pPath.PathPoints
                    ' A missing height puts the marker on the baseline, while the station still
                    ' sets its X position.
                    pNewX = pLayoutPoints(0).X / pHorzScale
                    If pLayoutPoints(0).Y = -1.0E+09 Then
                        pNewY = 0
                    Else
                        pNewY = (pLayoutPoints(0).Y - pInputLineShiftY) * pVertScale / pHorzScale
                    End If
                    Dim pIntPoint As IPoint
                    pIntPoint = New Point
                    pIntPoint.PutCoords(pNewX, pNewY)
                    ' With layerSymbol set, each point takes its colour from the ARGB integer on
                    ' the sInter. Only red, green and blue are copied, so any alpha is dropped.
                    ' The shared marker symbol is recoloured before every point.
                    If pSymbols.layerSymbol Then
                        Dim pNewColor As IRgbColor
                        pNewColor = New RgbColor
                        Dim pPathColor As System.Drawing.Color = System.Drawing.Color.FromArgb(pp.Color)
                        pNewColor.Red = pPathColor.R
                        pNewColor.Green = pPathColor.G
                        pNewColor.Blue = pPathColor.B
                        pMarkerSymbol.Color = pNewColor
                    End If
                    ' Labels use the keypad positions together with the marker size offsets, and
                    ' the label text is the intersection's Description in brackets.
                    If pSymbols.symbol.labelVisible > 0 Then
                        Dim pStLabelString As String = gcsOpenBr & pp.Description & gcsCloseBr
                        'Add label background-dataframe scale
                        Dim pLabelBox As IEnvelope
                        pLabelBox = ETS_GetTextSize(pIntPoint, pStLabelString, pTextSymbol)
                        If labelPos = 1 Or labelPos = 4 Or labelPos = 7 Then
                            pTextSize = pIntPoint.X - pSymbolSize / 2 - pLabelBox.Width
                        Else
                            If labelPos = 2 Or labelPos = 5 Or labelPos = 8 Then
                                pTextSize = pIntPoint.X - pLabelBox.Width / 2
                            Else
                                If labelPos = 3 Or labelPos = 6 Or labelPos = 9 Then
                                    pTextSize = pIntPoint.X + pSymbolSize / 2
                                End If
                            End If
                        End If
                        If labelPos = 1 Or labelPos = 2 Or labelPos = 3 Then
                            pLabelPos = pIntPoint.Y + pSymbolSize / 2
                        Else
                            If labelPos = 4 Or labelPos = 5 Or labelPos = 6 Then
                                pLabelPos = pIntPoint.Y - pLabelBox.Height / 2
                            Else
                                If labelPos = 7 Or labelPos = 8 Or labelPos = 9 Then
                                    pLabelPos = pIntPoint.Y - pSymbolSize / 2 - pLabelBox.Height
                                End If
                            End If
                        End If
                        Dim pTextPointPos As IPoint
                        pTextPointPos = New Point
                        pTextPointPos.PutCoords(pTextSize, pLabelPos)
                        'Draw background
                        Dim pLabelBckgEnv As IEnvelope
                        pLabelBckgEnv = New Envelope
                        pLabelBckgEnv.XMin = pTextSize
                        pLabelBckgEnv.YMin = pLabelPos
                        pLabelBckgEnv.Width = pLabelBox.Width
                        pLabelBckgEnv.Height = pLabelBox.Height
                        If labelBack = True Then
                            Dim pClndEnv As ISegmentCollection = New Polygon
                            pClndEnv.SetRectangle(pLabelBckgEnv)
                            Dim pClrScr As IPolygon = CType(pClndEnv, IPolygon)
                            ETS_DrawPolygon1(pClrScr, False, pcsETS_GraphLayer, pGroundFill, pGroupElement)
                        End If
                        ETS_DrawText1(pTextPointPos, pStLabelString, False, pcsETS_GraphLayer, pTextSymbol, pGroupElement)
                    End If
                    ' The marker is drawn after any label and background, so it is added over them
                    ' in the group.
                    ETS_DrawPoint1(pIntPoint, False, pcsETS_GraphLayer, pMarkerSymbol, pGroupElement)

                Next
            ElseIf pintersection.Type = gcsPolylines Then
                'Draw intersection lines 
                'Convert symbology into displayable symbols:
                pGroundLine = lineSymToLineSymbol(pSymbols.line)
                pTextSymbol = TextSymToTextSym(pSymbols.symbol)
                pGroundFill = LabelFillSym(pSymbols.symbol)

                labelPos = pSymbols.symbol.labelPosition
                ' In this mode labelPosition carries two digits. The tens digit picks the anchor
                ' on the line (0 start, 1 middle, 2 end), and the units digit is the keypad
                ' position 1–9. Example: 13 means the middle of the line with the text right and
                ' above.
                Dim vertexPos As Integer = labelPos \ 10
                Dim TypePos As Integer = labelPos Mod 10

                Dim labelBack As Boolean = pSymbols.symbol.labelBackDisplay
                pSymbolSize = pUnitConverter.ConvertUnits(CType(pSymbols.symbol.Size, Double), esriUnits.esriPoints, pLayoutLinUnits)
                ' Every sInter becomes its own polyline. Gaps inside a path drop to and rise from
                ' the baseline, and pPriorX carries the previous X across iterations of the inner
                ' loop.
                For Each pp As sInter In pintersection.pointList
                    'Define line and put into Polyline
                    Dim pPolyline As IPointCollection
                    pPolyline = New Polyline
                    Dim pLayoutPoints() As PointF
                    Dim pPath As System.Drawing.Drawing2D.GraphicsPath
                    'Get geometry points and extract location points
                    pPath = pp.grPath
                    pLayoutPoints = pPath.PathPoints
                    'Calculate X and Y coordinates
                    Dim bBreaksection As Boolean = False
                    ' Inner loop over the path points. Example with pHorzScale 1 and X values 0, 5
                    ' and 9, where the Y at X 5 is missing: (0,y0), (0,0), (5,0), (9,0), (9,y2). A
                    ' missing first point is simply placed at (X,0).
                    For pos As Integer = 0 To pLayoutPoints.Length - 1
                        pNewX = pLayoutPoints(pos).X / pHorzScale
                        If pLayoutPoints(pos).Y = -1.0E+09 Then
                            ' A missing point right after data first adds (prior X, 0), so the
                            ' line drops vertically. A second consecutive missing point adds only
                            ' its own baseline point.
                            If pos = 0 Then
                                pNewY = 0
                            ElseIf bBreaksection Then
                                pNewY = 0
                            Else
                                Dim pProfPoint As IPoint
                                pProfPoint = New Point
                                pProfPoint.PutCoords(pPriorX, 0)
                                pPolyline.AddPoint(pProfPoint)
                                pNewY = 0
                            End If
                            bBreaksection = True
                        Else
                            ' The first real point after a gap is preceded by (X,0), so the line
                            ' rises vertically.
                            If bBreaksection Then
                                Dim pZeroPoint As IPoint
                                pZeroPoint = New Point
                                pZeroPoint.PutCoords(pNewX, 0)
                                pPolyline.AddPoint(pZeroPoint)
                            End If
                            pNewY = (pLayoutPoints(pos).Y - pInputLineShiftY) * pVertScale / pHorzScale
                            bBreaksection = False
                        End If
                        Dim pVertexPoint As IPoint
                        pVertexPoint = New Point
                        pVertexPoint.PutCoords(pNewX, pNewY)
                        pPolyline.AddPoint(pVertexPoint)
                        pPriorX = pNewX
                    Next

                    ' Line colour can come per intersection from the ARGB integer (alpha dropped).
                    ' The symbol is shared, so the colour set here is the one used for this path's
                    ' polyline.
                    If pSymbols.layerSymbol Then
                        Dim pNewColor As IRgbColor
                        pNewColor = New RgbColor
                        Dim pPathColor As System.Drawing.Color = System.Drawing.Color.FromArgb(pp.Color)
                        pNewColor.Red = pPathColor.R
                        pNewColor.Green = pPathColor.G
                        pNewColor.Blue = pPathColor.B
                        pGroundLine.Color = pNewColor
                    End If
                    ETS_DrawPolyline1(pPolyline, False, pcsETS_GraphLayer, pGroundLine, pGroupElement)
                    If pSymbols.symbol.labelVisible > 0 Then
                        Dim pLabelPoint As IPoint
                        pLabelPoint = New Point
                        ' Start and end anchors are vertices of the built polyline, which may be
                        ' baseline points added for gaps.
                        If vertexPos = 0 Then
                            pLabelPoint = pPolyline.Point(0)
                        Else
                            If vertexPos = 1 Then
                                Dim pLine As IPolyline
                                pLine = pPolyline
                                ' QueryPoint with the ratio flag set and 0.5 writes the point
                                ' halfway along the line's length into the existing pLabelPoint.
                                ' That is why it was created as a new Point first.
                                pLine.QueryPoint(esriSegmentExtension.esriNoExtension, 0.5, True, pLabelPoint)
                            Else
                                If vertexPos = 2 Then
                                    pLabelPoint = pPolyline.Point(pPolyline.PointCount - 1)
                                End If
                            End If
                        End If


                        Dim pStLabelString As String = gcsOpenBr & pp.Description & gcsCloseBr


                        'Add label background-dataframe scale
                        Dim pLabelBox As IEnvelope
                        pLabelBox = ETS_GetTextSize(pLabelPoint, pStLabelString, pTextSymbol)

                        ' Unlike the point modes, these offsets ignore the symbol size. The text
                        ' is placed against the anchor point itself.
                        If TypePos = 1 Or TypePos = 4 Or TypePos = 7 Then
                            pTextSize = pLabelPoint.X - pLabelBox.Width
                        Else
                            If TypePos = 2 Or TypePos = 5 Or TypePos = 8 Then
                                pTextSize = pLabelPoint.X - pLabelBox.Width / 2
                            Else
                                If TypePos = 3 Or TypePos = 6 Or TypePos = 9 Then
                                    pTextSize = pLabelPoint.X
                                End If
                            End If
                        End If
                        If TypePos = 1 Or TypePos = 2 Or TypePos = 3 Then
                            pLabelPos = pLabelPoint.Y
                        Else
                            If TypePos = 4 Or TypePos = 5 Or TypePos = 6 Then
                                pLabelPos = pLabelPoint.Y - pLabelBox.Height / 2
                            Else
                                If TypePos = 7 Or TypePos = 8 Or TypePos = 9 Then
                                    pLabelPos = pLabelPoint.Y - pLabelBox.Height
                                End If
                            End If
                        End If
                        Dim pTextPointPos As IPoint
                        pTextPointPos = New Point
                        pTextPointPos.PutCoords(pTextSize, pLabelPos)
                        'Draw background
                        Dim pLabelBckgEnv As IEnvelope
                        pLabelBckgEnv = New Envelope
                        pLabelBckgEnv.XMin = pTextSize
                        pLabelBckgEnv.YMin = pLabelPos
                        pLabelBckgEnv.Width = pLabelBox.Width
                        pLabelBckgEnv.Height = pLabelBox.Height
                        If labelBack = True Then
                            Dim pClndEnv As ISegmentCollection = New Polygon
                            pClndEnv.SetRectangle(pLabelBckgEnv)
                            Dim pClrScr As IPolygon = CType(pClndEnv, IPolygon)
                            ETS_DrawPolygon1(pClrScr, False, pcsETS_GraphLayer, pGroundFill, pGroupElement)
                        End If
                        ETS_DrawText1(pTextPointPos, pStLabelString, False, pcsETS_GraphLayer, pTextSymbol, pGroupElement)

                    End If

                Next

            End If

            Exit Sub
        Catch ex As Exception
            Dim strError As String = gcsError1 & ex.Message _
                    & ET_GetVerString()
            ET_WriteLogEntry(strError, Me.Name & gcsMsg20, False)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Draws a point-type profile in one of three modes chosen by Type: markers (gcsPoints),
    ''' vertical segments between ground and back heights (gcsLines) or bars (gcsBars). In every
    ''' mode a point's category picks a graphDefinition whose label, symbol and size replace the
    ''' defaults, and the definition size decides whether the point is drawn.
    ''' </summary>
    Private Sub DrawPPProfile(ByVal pID As String, ByVal pProfile As pPoint, ByVal pSymbols As profileSymbology)
        Try
            ' A Type matching none of the three constants draws nothing.
            If pProfile.Type = gcsPoints Then
                'Convert symbology into displayable symbols:
                Dim pMarkerSymbol As IMarkerSymbol
                Dim pTextSymbol As ITextSymbol
                Dim pGroundFill As IFillSymbol

                pMarkerSymbol = PointSymToPointSym(pSymbols.symbol)
                pTextSymbol = TextSymToTextSym(pSymbols.symbol)
                pGroundFill = LabelFillSym(pSymbols.symbol)
                Dim labelPos As Integer = pSymbols.symbol.labelPosition
                Dim labelback As Boolean = pSymbols.symbol.labelBackDisplay
                Dim pSymbolSize As Double = pUnitConverter.ConvertUnits(CType(pSymbols.symbol.Size, Double), esriUnits.esriPoints, pLayoutLinUnits)
                Dim pDefSize As Integer
                Dim pTextSize As Double
                Dim pLabelPos As Double
                ' Points are taken in list order here, while the lines and bars modes walk the
                ' list from last to first.
                For Each pp As sPoint In pProfile.pointList
                    Dim pNewX As Double = pp.Station / pHorzScale
                    Dim pNewY As Double
                    If pp.pHeight = -1.0E+09 Then
                        pNewY = 0
                    Else
                        pNewY = (pp.pHeight - pInputLineShiftY) * pVertScale / pHorzScale
                    End If
                    Dim pPPVertex As IPoint
                    pPPVertex = New Point
                    pPPVertex.PutCoords(pNewX, pNewY)
                    'Define label
                    Dim pStProfText As String = gcsOpenBr & pp.Description & gcsCloseBr
                    ' An empty category keeps the bracketed Description as the label. The category
                    ' "Nodata" switches the label to gcsNoData. Any other category searches
                    ' definitionList for the first entry whose pField matches.
                    If pp.pCategory <> String.Empty Then
                        Select Case pp.pCategory
                            Case "Nodata"
                                pStProfText = gcsNoData
                            Case Else
                                ' The first matching definition sets the label (the point's
                                ' Description if labelFromName, otherwise the definition label),
                                ' the marker symbol and pDefSize, and the search stops there.
                                For Each pDef As graphDefinition In pProfile.definitionList
                                    If pDef.pField = pp.pCategory Then
                                        If pSymbols.symbol.labelFromName = True Then
                                            pStProfText = gcsOpenBr & pp.Description & gcsCloseBr
                                        Else
                                            pStProfText = gcsOpenBr & pDef.pLabel & gcsCloseBr
                                        End If
                                        pMarkerSymbol = PointSymToPointSym(pDef)
                                        pDefSize = pDef.pSize
                                        Exit For
                                    End If
                                Next
                        End Select
                    End If
                    ' Drawing is gated on pDefSize, which only a matching definition sets. While
                    ' it is 0, neither the label nor the marker is drawn for the point.
                    If pDefSize > 0 Then
                        If pSymbols.symbol.labelVisible > 0 Then
                            'Calculate start point of the label 
                            Dim pLabelBox As IEnvelope
                            pLabelBox = ETS_GetTextSize(pPPVertex, pStProfText, pTextSymbol)
                            If labelPos = 1 Or labelPos = 4 Or labelPos = 7 Then
                                pTextSize = pPPVertex.X - pSymbolSize / 2 - pLabelBox.Width
                            Else
                                If labelPos = 2 Or labelPos = 5 Or labelPos = 8 Then

                                    pTextSize = pPPVertex.X - pLabelBox.Width / 2
                                Else
                                    If labelPos = 3 Or labelPos = 6 Or labelPos = 9 Then
                                        pTextSize = pPPVertex.X + pSymbolSize / 2
                                    End If
                                End If
                            End If
                            If labelPos = 1 Or labelPos = 2 Or labelPos = 3 Then
                                pLabelPos = pPPVertex.Y + pSymbolSize / 2
                            Else
                                If labelPos = 4 Or labelPos = 5 Or labelPos = 6 Then
                                    pLabelPos = pPPVertex.Y - pLabelBox.Height / 2
                                Else
                                    If labelPos = 7 Or labelPos = 8 Or labelPos = 9 Then
                                        pLabelPos = pPPVertex.Y - pSymbolSize / 2 - pLabelBox.Height
                                    End If
                                End If
                            End If
                            Dim pTextPointPos As IPoint
                            pTextPointPos = New Point
                            pTextPointPos.PutCoords(pTextSize, pLabelPos)
                            'Draw background
                            Dim pLabelBckgEnv As IEnvelope
                            pLabelBckgEnv = New Envelope
                            pLabelBckgEnv.XMin = pTextSize
                            pLabelBckgEnv.YMin = pLabelPos
                            pLabelBckgEnv.Width = pLabelBox.Width
                            pLabelBckgEnv.Height = pLabelBox.Height
                            If labelback = True Then
                                Dim pClndEnv As ISegmentCollection = New Polygon
                                pClndEnv.SetRectangle(pLabelBckgEnv)
                                Dim pClrScr As IPolygon = CType(pClndEnv, IPolygon)
                                ETS_DrawPolygon1(pClrScr, False, pcsETS_GraphLayer, pGroundFill, pGroupElement)
                            End If

                            ETS_DrawText1(pTextPointPos, pStProfText, False, pcsETS_GraphLayer, pTextSymbol, pGroupElement)
                        End If
                        ETS_DrawPoint1(pPPVertex, False, pcsETS_GraphLayer, pMarkerSymbol, pGroupElement)
                    End If
                Next
            ElseIf pProfile.Type = gcsLines Then
                'Draw ppjoin lines
                Dim pLineSymbol As ILineSymbol
                Dim pTextSymbol As ITextSymbol
                Dim pGroundFill As IFillSymbol
                ' The line symbol starts from the profile's line style and is replaced by the
                ' matching definition's style for each categorized point.
                pLineSymbol = lineSymToLineSymbol(pSymbols.line)
                pTextSymbol = TextSymToTextSym(pSymbols.symbol)
                pGroundFill = LabelFillSym(pSymbols.symbol)
                Dim labelPos As Integer = pSymbols.symbol.labelPosition
                Dim labelback As Boolean = pSymbols.symbol.labelBackDisplay
                Dim pSymbolSize As Double = pUnitConverter.ConvertUnits(CType(pSymbols.symbol.Size, Double), esriUnits.esriPoints, pLayoutLinUnits)
                Dim pDefSize As Integer
                Dim pTextSize As Double
                Dim pLabelPos As Double
                ' Walks the list from last to first, so points later in the list are added to the
                ' group first.
                For lNum As Integer = pProfile.pointList.Count - 1 To 0 Step -1

                    Dim pp As sPoint = pProfile.pointList.Item(lNum)
                    ' Points whose category equals gcsAbove are skipped entirely.
                    If pp.pCategory = gcsAbove Then ' Above eye-Do nothing
                    Else
                        Dim pNewX As Double = pp.Station / pHorzScale
                        Dim pNewY As Double
                        Dim pBackY As Double
                        If pp.pHeight = -1.0E+09 Then
                            pNewY = 0
                        Else
                            pNewY = (pp.pHeight - pInputLineShiftY) * pVertScale / pHorzScale
                        End If
                        If pp.bHeight = -1.0E+09 Then
                            pBackY = 0
                        Else
                            pBackY = (pp.bHeight - pInputLineShiftY) * pVertScale / pHorzScale
                        End If
                        Dim pBGroundPnt As IPoint = New Point
                        pBGroundPnt.PutCoords(pNewX, pNewY)
                        Dim pBBackPnt As IPoint = New Point
                        pBBackPnt.PutCoords(pNewX, pBackY)
                        ' Each point becomes one vertical segment at its station, from the ground
                        ' height (pHeight) to the back height (bHeight). Either end drops to the
                        ' baseline when its height is missing.
                        Dim pPolyline As IPolyline = New Polyline
                        pPolyline.FromPoint = pBGroundPnt
                        pPolyline.ToPoint = pBBackPnt
                        Dim pPointPoly As IPoint 'For label positioning
                        pPointPoly = New Point
                        ' Example: with the ground end at Y 8 and the back end at Y 5, the label
                        ' anchor sits at Y 6.5, halfway along the segment.
                        pPointPoly.PutCoords(pNewX, (pNewY + pBackY) / 2) 'Center line between 2 points
                        Dim pStLabelString As String = gcsOpenBr & pp.Description & gcsCloseBr
                        If pp.pCategory <> String.Empty Then
                            Select Case pp.pCategory
                                Case "Nodata"
                                    pStLabelString = gcsNoData
                                Case Else
                                    For Each pDef As graphDefinition In pProfile.definitionList
                                        If pDef.pField = pp.pCategory Then
                                            If pSymbols.symbol.labelFromName = True Then
                                                pStLabelString = gcsOpenBr & pp.Description & gcsCloseBr
                                            Else
                                                pStLabelString = gcsOpenBr & pDef.pLabel & gcsCloseBr
                                            End If
                                            ' A matching definition also replaces the symbol size,
                                            ' so the label offsets below follow the definition
                                            ' size rather than the profile symbol's size.
                                            pLineSymbol = lineSymToLineSymbol(pDef)
                                            pSymbolSize = pUnitConverter.ConvertUnits(CType(pDef.pSize, Double), esriUnits.esriPoints, pLayoutLinUnits)
                                            pDefSize = pDef.pSize
                                            Exit For
                                        End If
                                    Next
                            End Select

                        End If
                        ' A size of zero or less draws neither the segment nor its label.
                        If pDefSize <= 0 Then
                            ' Don't draw anything - object is above the line of sight 
                        Else
                            ETS_DrawPolyline1(pPolyline, False, pcsETS_GraphLayer, pLineSymbol, pGroupElement)
                            If pSymbols.symbol.labelVisible > 0 Then

                                'Calculate label position
                                Dim pLabelBox As IEnvelope
                                pLabelBox = ETS_GetTextSize(pPointPoly, pStLabelString, pTextSymbol)

                                If labelPos = 1 Or labelPos = 4 Or labelPos = 7 Then
                                    pTextSize = pPointPoly.X - pSymbolSize / 2 - pLabelBox.Width
                                Else
                                    If labelPos = 2 Or labelPos = 5 Or labelPos = 8 Then
                                        pTextSize = pPointPoly.X - pLabelBox.Width / 2
                                    Else
                                        If labelPos = 3 Or labelPos = 6 Or labelPos = 9 Then
                                            pTextSize = pPointPoly.X + pSymbolSize / 2
                                        End If
                                    End If
                                End If
                                ' The top row is measured from the ground end, the middle row from
                                ' the segment centre and the bottom row from the back end, each
                                ' offset by half the symbol size.
                                If labelPos = 1 Or labelPos = 2 Or labelPos = 3 Then
                                    pLabelPos = pBGroundPnt.Y + pSymbolSize / 2
                                Else
                                    If labelPos = 4 Or labelPos = 5 Or labelPos = 6 Then
                                        pLabelPos = pPointPoly.Y - pLabelBox.Height / 2
                                    Else
                                        If labelPos = 7 Or labelPos = 8 Or labelPos = 9 Then
                                            pLabelPos = pBBackPnt.Y - pSymbolSize / 2 - pLabelBox.Height
                                        End If
                                    End If
                                End If
                                Dim pTextPointPos As IPoint
                                pTextPointPos = New Point
                                pTextPointPos.PutCoords(pTextSize, pLabelPos)
                                Dim pLabelBckgEnv As IEnvelope
                                'Draw background
                                pLabelBckgEnv = New Envelope
                                pLabelBckgEnv.XMin = pTextSize
                                pLabelBckgEnv.YMin = pLabelPos
                                pLabelBckgEnv.Width = pLabelBox.Width
                                pLabelBckgEnv.Height = pLabelBox.Height
                                If labelback = True Then
                                    Dim pClndEnv As ISegmentCollection = New Polygon
                                    pClndEnv.SetRectangle(pLabelBckgEnv)
                                    Dim pClrScr As IPolygon = CType(pClndEnv, IPolygon)
                                    ETS_DrawPolygon1(pClrScr, False, pcsETS_GraphLayer, pGroundFill, pGroupElement)
                                End If
                                ETS_DrawText1(pTextPointPos, pStLabelString, False, pcsETS_GraphLayer, pTextSymbol, pGroupElement)

                            End If
                        End If
                    End If
                Next
            ElseIf pProfile.Type = gcsBars Then
                'Draw bars between ground and back heights
                Dim pBarFill As IFillSymbol
                Dim pTextSymbol As ITextSymbol
                Dim pGroundFill As IFillSymbol
                ' The bar fill starts from the profile's fill and is replaced by the definition's
                ' solid fill and outline when the category matches.
                pBarFill = fillSymToFillSymbol(pSymbols.fill)
                pTextSymbol = TextSymToTextSym(pSymbols.symbol)
                pGroundFill = LabelFillSym(pSymbols.symbol)
                Dim labelPos As Integer = pSymbols.symbol.labelPosition
                Dim labelback As Boolean = pSymbols.symbol.labelBackDisplay
                Dim pSymbolSize As Double = pUnitConverter.ConvertUnits(CType(pSymbols.symbol.Size, Double), esriUnits.esriPoints, pLayoutLinUnits)
                Dim pDefSize As Integer
                Dim pTextSize As Double
                Dim pLabelPos As Double
                For lNum As Integer = pProfile.pointList.Count - 1 To 0 Step -1
                    Dim pp As sPoint = pProfile.pointList.Item(lNum)
                    If pp.pCategory <> gcsAbove Then
                        Dim pNewX As Double = pp.Station / pHorzScale
                        Dim pNewY As Double
                        Dim pBackY As Double
                        If pp.pHeight = -1.0E+09 Then
                            pNewY = 0
                        Else
                            pNewY = (pp.pHeight - pInputLineShiftY) * pVertScale / pHorzScale
                        End If
                        If pp.bHeight = -1.0E+09 Then
                            pBackY = 0
                        Else
                            pBackY = (pp.bHeight - pInputLineShiftY) * pVertScale / pHorzScale
                        End If
                        ' The bar width is the symbol size converted from points to page units, so
                        ' bars keep their printed width at any scale. A matching definition
                        ' replaces it with the definition size.
                        Dim pBarWidth As Double = pUnitConverter.ConvertUnits(CType(pSymbols.symbol.Size, Double), esriUnits.esriPoints, pLayoutLinUnits)
                        Dim pBarEnv As IEnvelope
                        pBarEnv = New Envelope
                        Dim pStLabelString As String = gcsOpenBr & pp.Description & gcsCloseBr
                        If pp.pCategory <> String.Empty Then
                            Select Case pp.pCategory
                                Case "Nodata"
                                    pStLabelString = gcsNoData
                                Case Else
                                    For Each pDef As graphDefinition In pProfile.definitionList
                                        If pDef.pField = pp.pCategory Then
                                            If pSymbols.symbol.labelFromName Then
                                                pStLabelString = gcsOpenBr & pp.Description & gcsCloseBr
                                            Else
                                                pStLabelString = gcsOpenBr & pDef.pLabel & gcsCloseBr
                                            End If
                                            ' The definition-based fill uses pColor for the fill
                                            ' and pColor2 for a 1-wide outline.
                                            pBarFill = fillSymToFillSymbol(pDef)
                                            pDefSize = pDef.pSize
                                            pBarWidth = pUnitConverter.ConvertUnits(CType(pDef.pSize, Double), esriUnits.esriPoints, pLayoutLinUnits)
                                            Exit For
                                        End If
                                    Next
                            End Select
                        End If
                        ' Bars are drawn only when a matching definition gave a positive size.
                        If pDefSize > 0 Then
                            ' The bar is centered on the station and starts at the back height.
                            ' Example: ground Y 8 and back Y 5 give a rectangle from Y 5 up to 8,
                            ' with the width split evenly either side of the station's X.
                            pBarEnv.XMin = pNewX - pBarWidth / 2
                            pBarEnv.YMin = pBackY
                            pBarEnv.Width = pBarWidth
                            pBarEnv.Height = Math.Abs(pNewY - pBackY)
                            Dim pBar As IPolygon
                            Dim pBarSeg As ISegmentCollection = New Polygon
                            pBarSeg.SetRectangle(pBarEnv)
                            pBar = CType(pBarSeg, IPolygon)
                            ETS_DrawPolygon1(pBar, False, pcsETS_GraphLayer, pBarFill, pGroupElement)
                            Dim pPointPoly As IPoint 'For label positioning
                            pPointPoly = New Point
                            ' This anchor is measured for text size only. The label's corner below
                            ' is computed from the bar's edges rather than from this point.
                            pPointPoly.PutCoords(pNewX + pBarWidth / 2, (pNewY + pBackY) / 2)
                            If pSymbols.symbol.labelVisible > 0 Then
                                Dim pLabelBox As IEnvelope
                                pLabelBox = ETS_GetTextSize(pPointPoly, pStLabelString, pTextSymbol)
                                If labelPos = 1 Or labelPos = 4 Or labelPos = 7 Then
                                    pTextSize = pNewX - pBarWidth / 2 - pLabelBox.Width
                                Else
                                    If labelPos = 2 Or labelPos = 5 Or labelPos = 8 Then
                                        pTextSize = pNewX - pLabelBox.Width / 2
                                    Else
                                        If labelPos = 3 Or labelPos = 6 Or labelPos = 9 Then
                                            pTextSize = pNewX + pBarWidth / 2
                                        End If
                                    End If
                                End If
                                ' The top row puts the text's bottom at the ground end, the middle
                                ' row centers it on the bar, and the bottom row puts its top at
                                ' the back end. Left and right columns clear the bar by half its
                                ' width.
                                If labelPos = 1 Or labelPos = 2 Or labelPos = 3 Then
                                    pLabelPos = pNewY
                                Else
                                    If labelPos = 4 Or labelPos = 5 Or labelPos = 6 Then
                                        pLabelPos = (pNewY + pBackY) / 2 - pLabelBox.Height / 2
                                    Else
                                        If labelPos = 7 Or labelPos = 8 Or labelPos = 9 Then
                                            pLabelPos = pBackY - pLabelBox.Height
                                        End If
                                    End If
                                End If
                                Dim pTextPointPos As IPoint
                                pTextPointPos = New Point
                                pTextPointPos.PutCoords(pTextSize, pLabelPos)
                                'Draw background
                                Dim pLabelBckgEnv As IEnvelope
                                pLabelBckgEnv = New Envelope
                                pLabelBckgEnv.XMin = pTextSize
                                pLabelBckgEnv.YMin = pLabelPos
                                pLabelBckgEnv.Width = pLabelBox.Width
                                pLabelBckgEnv.Height = pLabelBox.Height
                                If labelback = True Then
                                    Dim pClndEnv As ISegmentCollection = New Polygon
                                    pClndEnv.SetRectangle(pLabelBckgEnv)
                                    Dim pClrScr As IPolygon = CType(pClndEnv, IPolygon)
                                    ETS_DrawPolygon1(pClrScr, False, pcsETS_GraphLayer, pGroundFill, pGroupElement)
                                End If
                                ETS_DrawText1(pTextPointPos, pStLabelString, False, pcsETS_GraphLayer, pTextSymbol, pGroupElement)
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            Dim strError As String = gcsError1 & ex.Message _
                    & ET_GetVerString()
            ET_WriteLogEntry(strError, Me.Name & gcsMsg21, False)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Draws each visibility interval as a polyline. "Visible" and "Hidden" get their
    ''' configured colors and width, and "NoData" intervals draw nothing. With VisDrawBreaklines
    ''' set, each interval's vList is drawn as a second line of width 1.
    ''' </summary>
    Private Sub DrawViewshed(ByVal icollection As Microsoft.VisualBasic.Collection, ByVal pSymbol As profileSymbology)
        'Line symbols for visible, obstructed and no data intervals
        Dim testLineSym As ILineSymbol
        Dim testRGBColor As IRgbColor
        Dim obstLineSym As ILineSymbol
        Dim obstColor As IRgbColor
        Dim nullLineSym As ILineSymbol
        Dim nullColor As IRgbColor
        Try
            'Convert visibility list to polylines on the layout window
            testLineSym = lineSymToLineSymbol(pSymbol.line)

            ' The three line symbols share the profile line's width and dash style but take their
            ' colours from the application settings, copying only red, green and blue.
            testRGBColor = New RgbColor
            testRGBColor.Red = AppConfig.Settings.VisColorVisible.R
            testRGBColor.Green = AppConfig.Settings.VisColorVisible.G
            testRGBColor.Blue = AppConfig.Settings.VisColorVisible.B
            testLineSym.Color = testRGBColor

            obstLineSym = lineSymToLineSymbol(pSymbol.line)
            obstColor = New RgbColor
            obstColor.Red = AppConfig.Settings.VisColorInvisible.R
            obstColor.Green = AppConfig.Settings.VisColorInvisible.G
            obstColor.Blue = AppConfig.Settings.VisColorInvisible.B
            obstLineSym.Color = obstColor

            nullLineSym = lineSymToLineSymbol(pSymbol.line)
            nullColor = New RgbColor
            nullColor.Red = AppConfig.Settings.VisColorNoData.R
            nullColor.Green = AppConfig.Settings.VisColorNoData.G
            nullColor.Blue = AppConfig.Settings.VisColorNoData.B
            nullLineSym.Color = nullColor


            ' Each collection item is cast to sVisibility, so an item of any other type makes the
            ' cast throw. The catch then logs the error and stops drawing the remaining intervals.
            For Each s As Object In icollection
                Dim pVisIntervals As FenlaNia.ZalsaZo.sVisibility
                pVisIntervals = CType(s, FenlaNia.ZalsaZo.sVisibility)
                Dim pVlisttest As List(Of PointF)
                pVlisttest = pVisIntervals.pList

                Dim pIntersectPt As IPoint
                Dim ptXval As Double
                Dim ptYval As Double

                Dim pPointColl As IPointCollection
                pPointColl = New Polyline
                For Each ptp As PointF In pVlisttest
                    ' Interval points map like profile vertices, with missing heights on the
                    ' baseline.
                    ptXval = ptp.X / pHorzScale
                    If ptp.Y = -1.0E+09 Then
                        ptYval = 0
                    Else
                        ptYval = (ptp.Y - pInputLineShiftY) * pVertScale / pHorzScale
                    End If
                    pIntersectPt = New Point
                    pIntersectPt.PutCoords(ptXval, ptYval)
                    pPointColl.AddPoint(pIntersectPt)
                Next
                'Draw lines
                testLineSym.Width = AppConfig.Settings.VisLineWidth
                ' The widths are set again for every interval because drawing the break lines sets
                ' them to 1. Without this, each interval after the first one with break lines
                ' would be drawn thin.
                obstLineSym.Width = AppConfig.Settings.VisLineWidth

                ' The descriptions are matched exactly as "Visible" and "Hidden". Any other
                ' description, "NoData" included, draws no main line.
                Select Case pVisIntervals.Description
                    Case "Visible"
                        ETS_DrawPolyline1(pPointColl, False, pcsETS_GraphLayer, testLineSym, pGroupElement)
                    Case "Hidden"
                        ETS_DrawPolyline1(pPointColl, False, pcsETS_GraphLayer, obstLineSym, pGroupElement)
                    Case "NoData"

                End Select
                ' Break lines come from vList, are skipped when vList is Nothing, and are drawn
                ' only for the Visible and Hidden intervals.
                If AppConfig.Settings.VisDrawBreaklines Then
                    If Not pVisIntervals.vList Is Nothing Then
                        Dim pVlistline As List(Of PointF)
                        pVlistline = pVisIntervals.vList
                        Dim pPointCollPar As IPointCollection
                        pPointCollPar = New Polyline


                        Dim prXval As Double
                        Dim prYval As Double
                        For Each ptlr As PointF In pVlistline
                            prXval = ptlr.X / pHorzScale
                            ' Break-line heights get the height mapping directly, with no
                            ' missing-height test.
                            prYval = (ptlr.Y - pInputLineShiftY) * pVertScale / pHorzScale

                            pIntersectPt = New Point
                            pIntersectPt.PutCoords(prXval, prYval)
                            pPointCollPar.AddPoint(pIntersectPt)
                        Next
                        'Draw lines
                        testLineSym.Width = 1
                        obstLineSym.Width = 1

                        Select Case pVisIntervals.Description
                            Case "Visible"
                                ETS_DrawPolyline1(pPointCollPar, False, pcsETS_GraphLayer, testLineSym, pGroupElement)
                            Case "Hidden"
                                ETS_DrawPolyline1(pPointCollPar, False, pcsETS_GraphLayer, obstLineSym, pGroupElement)
                        End Select
                    End If

                End If


            Next
        Catch ex As Exception
            Dim strError As String = gcsError1 & ex.Message _
                   & ET_GetVerString()
            ET_WriteLogEntry(strError, Me.Name & gcsMsg22, False)
            Exit Sub
        End Try

    End Sub
    ''' <summary>
    ''' Runs whenever the form closes, by whatever route. Every result other than OK removes the
    ''' previewed group, so only an OK close keeps the graphics on the layout.
    ''' </summary>
    Private Sub Dlg_Closed_1(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' If no preview was made, the delete call simply finds nothing under the current name.
            If DialogResult <> System.Windows.Forms.DialogResult.OK Then
                ETS_DeleteProfile()
            End If
            Exit Sub
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Removes the profile graphics by the group name chosen in the constructor. Any exception is
    ''' swallowed, so a failed delete neither reports nor interrupts the caller.
    ''' </summary>
    Private Sub ETS_DeleteProfile()
        'Delete the group element which contains all profile graphics
        Try
            ' pcsETS_GraphLayer is the same name that cmdPreview_Click gives the group, which is
            ' how the delete finds it.
            ETS_DeleteGraphicElements(pcsETS_GraphLayer, False, False)
            Exit Sub
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Returns the focus map frame's scale. Through dCoef it also returns meters per page unit divided
    ''' by meters per map unit. It sets pLayoutLinUnits from the page units and makes the layout the
    ''' active view.
    ''' </summary>
    Public Function getDataframeScale(ByRef dCoef As Double) As Double
        'Find dataframe scale and return the coefficient between map units and layout units
        Dim pApp As IApplication
        Dim pAV As IActiveView
        pApp = ETHelperFunctions.m_App
        Dim pMxDoc As IMxDocument
        Dim pGraphicsCon As IGraphicsContainer
        Dim pMap As IMap
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        Dim pPageLayout As IPageLayout
        pPageLayout = pMxDoc.PageLayout
        pAV = pPageLayout
        pGraphicsCon = pPageLayout
        Try

            Dim dblMapNumber As Double
            Dim dblLayoutNumber As Double
            Dim dMapScale As Double
            Dim pLinearUnit As ILinearUnit
            ' The focus map's frame is looked up on the layout, and its MapScale is the scale
            ' reported back to the caller.
            Dim ipMapFrame As IMapFrame = CType(pGraphicsCon.FindFrame(pMap), IMapFrame)
            'Focus on the layout view
            pMxDoc.ActiveView = pAV
            Dim pSpRef As ISpatialReference
            Dim pPage As IPage = pPageLayout.Page
            pLayoutLinUnits = pPage.Units
            pSpRef = pMap.SpatialReference
            ' The map's spatial reference is cast to a projected system to read its linear unit. A
            ' map that is not projected makes this throw, so the catch returns 0 and dCoef keeps
            ' its earlier value.
            Dim pPrSysCord As IProjectedCoordinateSystem = pSpRef
            pLinearUnit = pPrSysCord.CoordinateUnit
            dblMapNumber = pLinearUnit.MetersPerUnit
            ' Meters per page unit, worked out by converting 1 page unit (the units read just
            ' above) into meters.
            dblLayoutNumber = pUnitConverter.ConvertUnits(1, pLayoutLinUnits, esriUnits.esriMeters)
            'getUnits
            dMapScale = ipMapFrame.MapScale
            ' Example: page in inches (0.0254 m) and map in feet (0.3048 m) give a coefficient of
            ' 0.0833. A typed scale of 12000 then gives pHorzScale 1000, so 1000 feet of profile
            ' become 1 inch on the page.
            dCoef = dblLayoutNumber / dblMapNumber

            Return dMapScale

        Catch ex As Exception
            Dim strError As String = gcsError1 & ex.Message _
                     & ET_GetVerString()
            ET_WriteLogEntry(strError, Me.Name & gcsMsg31, False)
            ' Returning Nothing from a Double function yields 0, so the scale boxes then show 0.
            Return Nothing
        Finally
            pMxDoc = Nothing
            pAV = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Converts a profile Fill into an ArcObjects fill symbol by its pType: 1 solid, the Hatch
    ''' value, 3 gradient and 0 transparent. Any other type returns Nothing, which DrawProfile
    ''' treats as no fill. Colours copy red, green and blue only.
    ''' </summary>
    Private Function fillSymToFillSymbol(ByVal pFillSymbol As Fill) As IFillSymbol
        'Convert ETS('.etp) fill into the visible fill symbol
        Try
            Dim qClTr1 As System.Drawing.Color
            Dim qClTr2 As System.Drawing.Color
            Dim pclgTr1 As System.Drawing.Drawing2D.LinearGradientMode
            ' The cases are matched on pType's value, with the hatch case written as an enum
            ' member and the others as plain numbers.
            Select Case pFillSymbol.pType
                Case 1  'Solid
                    Dim pFillSymbol2 As ISimpleFillSymbol
                    pFillSymbol2 = New SimpleFillSymbol
                    Dim pRGBColor As IRgbColor
                    pRGBColor = New RgbColor
                    qClTr1 = pFillSymbol.pColor
                    pRGBColor.Red = qClTr1.R
                    pRGBColor.Green = qClTr1.G
                    pRGBColor.Blue = qClTr1.B
                    pFillSymbol2.Color = pRGBColor
                    pFillSymbol2.Style = esriSimpleFillStyle.esriSFSSolid
                    fillSymToFillSymbol = pFillSymbol2
                    Exit Function
                Case fillType.Hatch
                    Dim pFillSymbol2 As ISimpleFillSymbol
                    pFillSymbol2 = New SimpleFillSymbol
                    Dim pHE As System.Drawing.Drawing2D.HatchStyle
                    Dim pRGBColor As IRgbColor
                    pRGBColor = New RgbColor
                    qClTr1 = pFillSymbol.pColor
                    pRGBColor.Red = qClTr1.R
                    pRGBColor.Green = qClTr1.G
                    pRGBColor.Blue = qClTr1.B
                    pFillSymbol2.Color = pRGBColor
                    ' Six .NET hatch styles map to the matching simple fill styles. Any other
                    ' hatch leaves the symbol's style as it was created.
                    pHE = pFillSymbol.pHatch
                    Select Case pHE
                        Case System.Drawing.Drawing2D.HatchStyle.Horizontal
                            pFillSymbol2.Style = esriSimpleFillStyle.esriSFSHorizontal
                        Case System.Drawing.Drawing2D.HatchStyle.Vertical
                            pFillSymbol2.Style = esriSimpleFillStyle.esriSFSVertical
                        Case System.Drawing.Drawing2D.HatchStyle.ForwardDiagonal
                            pFillSymbol2.Style = esriSimpleFillStyle.esriSFSForwardDiagonal
                        Case System.Drawing.Drawing2D.HatchStyle.BackwardDiagonal
                            pFillSymbol2.Style = esriSimpleFillStyle.esriSFSBackwardDiagonal
                        Case System.Drawing.Drawing2D.HatchStyle.Cross
                            pFillSymbol2.Style = esriSimpleFillStyle.esriSFSCross
                        Case System.Drawing.Drawing2D.HatchStyle.DiagonalCross
                            pFillSymbol2.Style = esriSimpleFillStyle.esriSFSDiagonalCross
                    End Select
                    fillSymToFillSymbol = pFillSymbol2
                    Exit Function
                ' Builds a linear gradient between the two fill colours using an HSV colour ramp.
                Case 3  'Gradient 
                    Dim pGradientFillSymbol As IGradientFillSymbol
                    pGradientFillSymbol = New GradientFillSymbol
                    Dim pFromColor As IRgbColor
                    pFromColor = New RgbColor
                    qClTr1 = pFillSymbol.pColor
                    pFromColor.Red = qClTr1.R
                    pFromColor.Green = qClTr1.G
                    pFromColor.Blue = qClTr1.B
                    Dim pToColor As IRgbColor
                    pToColor = New RgbColor
                    qClTr2 = pFillSymbol.pColor2
                    pToColor.Red = qClTr2.R
                    pToColor.Green = qClTr2.G
                    pToColor.Blue = qClTr2.B
                    pclgTr1 = pFillSymbol.pGradientMode
                    Dim pAlgoRamp As IAlgorithmicColorRamp
                    pAlgoRamp = New AlgorithmicColorRamp
                    ' The ramp runs from pColor2 to pColor, so the ramp's From and To are the
                    ' reverse of the Fill's two colour fields.
                    pAlgoRamp.FromColor = pToColor
                    pAlgoRamp.ToColor = pFromColor
                    pAlgoRamp.Algorithm = esriColorRampAlgorithm.esriHSVAlgorithm
                    pGradientFillSymbol.ColorRamp = pAlgoRamp
                    ' Gradient angles: Horizontal 0, Vertical 90, BackwardDiagonal 45 and
                    ' ForwardDiagonal -45 degrees.
                    If pclgTr1 = Drawing2D.LinearGradientMode.Horizontal Then
                        pGradientFillSymbol.GradientAngle = 0
                    Else
                        Select Case pclgTr1
                            Case Drawing2D.LinearGradientMode.Vertical
                                pGradientFillSymbol.GradientAngle = 90
                            Case Drawing2D.LinearGradientMode.BackwardDiagonal
                                pGradientFillSymbol.GradientAngle = 45
                            Case Drawing2D.LinearGradientMode.ForwardDiagonal
                                pGradientFillSymbol.GradientAngle = -45
                        End Select
                    End If
                    ' The gradient spreads over 75 percent of the shape and is drawn in 32 colour
                    ' steps.
                    pGradientFillSymbol.GradientPercentage = 0.75
                    pGradientFillSymbol.IntervalCount = 32
                    pGradientFillSymbol.Style = esriGradientFillStyle.esriGFSLinear
                    fillSymToFillSymbol = pGradientFillSymbol
                    Exit Function
                ' The "transparent" type still builds a solid fill from pColor. It differs from
                ' the solid case only in setting the colour's Transparency to 0.
                Case 0  'Transparent
                    Dim pTransFillSymbol As ISimpleFillSymbol
                    pTransFillSymbol = New SimpleFillSymbol
                    Dim pTransFillRGB As IRgbColor
                    pTransFillRGB = New RgbColor
                    Dim qClTr As System.Drawing.Color
                    qClTr = pFillSymbol.pColor
                    pTransFillRGB.Red = qClTr.R
                    pTransFillRGB.Green = qClTr.G
                    pTransFillRGB.Blue = qClTr.B
                    pTransFillRGB.Transparency = 0 'We need to set up this parameter to 0
                    pTransFillSymbol.Color = pTransFillRGB
                    pTransFillSymbol.Style = esriSimpleFillStyle.esriSFSSolid
                    fillSymToFillSymbol = pTransFillSymbol
                    Exit Function
                Case Else
            End Select
            ' Reached only when no case matched. Every matched case has already left the function
            ' with its symbol.
            fillSymToFillSymbol = Nothing
            Exit Function
        Catch ex As Exception

            Dim strError As String = gcsError1 & ex.Message _
                     & ET_GetVerString()
            ET_WriteLogEntry(strError, Me.Name & gcsMsg23, False)
            fillSymToFillSymbol = Nothing

        End Try
    End Function
    ''' <summary>
    ''' Overload for graph definitions, used for bars. It returns a solid fill in pColor with a
    ''' solid 1-wide outline in pColor2.
    ''' </summary>
    Private Function fillSymToFillSymbol(ByVal pFillSymbol As graphDefinition) As IFillSymbol
        'Convert graph definition into the visible fill symbol
        Try
            Dim qClTr1 As System.Drawing.Color
            Dim qClTr2 As System.Drawing.Color

            Dim pFillSymbol2 As ISimpleFillSymbol
            pFillSymbol2 = New SimpleFillSymbol
            'Add outline:
            Dim pOutLine As ISimpleLineSymbol
            pOutLine = New SimpleLineSymbol
            Dim pColorBck, pColorLine As IRgbColor
            pColorBck = New RgbColor
            pColorLine = New RgbColor
            qClTr1 = pFillSymbol.pColor
            'Fill
            pColorBck.Red = qClTr1.R
            pColorBck.Green = qClTr1.G
            pColorBck.Blue = qClTr1.B
            pFillSymbol2.Color = pColorBck
            qClTr2 = pFillSymbol.pColor2
            'outline
            pColorLine.Red = qClTr2.R
            pColorLine.Green = qClTr2.G
            pColorLine.Blue = qClTr2.B
            pOutLine.Color = pColorLine
            pOutLine.Style = esriSimpleLineStyle.esriSLSSolid
            pOutLine.Width = 1
            ' The outline is attached to the fill symbol, so each bar is drawn with its border in
            ' one call.
            pFillSymbol2.Outline = pOutLine
            pFillSymbol2.Style = esriSimpleFillStyle.esriSFSSolid
            Return pFillSymbol2
        Catch ex As Exception

            Dim strError As String = gcsError1 & ex.Message _
                    & ET_GetVerString()
            ET_WriteLogEntry(strError, Me.Name & gcsMsg24, False)
            Return Nothing


        End Try
    End Function
    ''' <summary>
    ''' Converts a BaseLine (colour, width, .NET dash style) into a simple line symbol. Dash styles
    ''' other than the five mapped ones leave the symbol's style as created.
    ''' </summary>
    Private Function lineSymToLineSymbol(ByVal p_lineSymbol As BaseLine) As ILineSymbol
        'Create ILinesymbol from base line symbolisation
        Try
            Dim lineSym As ISimpleLineSymbol
            Dim col As IRgbColor
            Dim pColor As Color
            Dim pwidth As Single
            Dim pStyle As Drawing2D.DashStyle
            lineSym = New SimpleLineSymbol
            col = New RgbColor
            'Set the color properties of the new color object
            pColor = p_lineSymbol.color
            col.Red = pColor.R
            col.Green = pColor.G
            col.Blue = pColor.B
            'set the symbol's color to our new color object
            lineSym.Color = col
            pwidth = p_lineSymbol.width
            lineSym.Width = pwidth
            pStyle = p_lineSymbol.style
            ' Each .NET dash style maps to the ArcObjects simple line style of the same pattern.
            Select Case pStyle
                Case Drawing2D.DashStyle.Solid
                    lineSym.Style = esriSimpleLineStyle.esriSLSSolid
                Case Drawing2D.DashStyle.Dash
                    lineSym.Style = esriSimpleLineStyle.esriSLSDash
                Case Drawing2D.DashStyle.Dot
                    lineSym.Style = esriSimpleLineStyle.esriSLSDot
                Case Drawing2D.DashStyle.DashDot
                    lineSym.Style = esriSimpleLineStyle.esriSLSDashDot
                Case Drawing2D.DashStyle.DashDotDot
                    lineSym.Style = esriSimpleLineStyle.esriSLSDashDotDot
            End Select
            'QI to ILineSymbol
            Return lineSym
        Catch ex As Exception

            Dim strError As String = gcsError1 & ex.Message _
                    & ET_GetVerString()
            ET_WriteLogEntry(strError, Me.Name & gcsMsg25, False)
            Return Nothing

        End Try

    End Function
    ''' <summary>
    ''' Overload for graph definitions. The width comes from pSize, and the dash style comes from
    ''' getDashStyle applied to lineType.
    ''' </summary>
    Private Function lineSymToLineSymbol(ByVal p_lineSymbol As graphDefinition) As ILineSymbol
        'Create ILinesymbol from graph definition
        Try
            Dim lineSym As ISimpleLineSymbol
            Dim col As IRgbColor
            Dim pColor As System.Drawing.Color
            Dim pwidth As Single
            Dim pStyle As System.Drawing.Drawing2D.DashStyle
            lineSym = New SimpleLineSymbol
            col = New RgbColor
            'Set the color properties of the new color object
            pColor = p_lineSymbol.pColor
            col.Red = pColor.R
            col.Green = pColor.G
            col.Blue = pColor.B
            'set the symbol's color to our new color object

            lineSym.Color = col
            'Set the style property of the IsimpleLineSymbol object

            pwidth = p_lineSymbol.pSize
            lineSym.Width = pwidth
            ' The result of getDashStyle goes through the same five-way mapping as the BaseLine
            ' overload.
            pStyle = getDashStyle(p_lineSymbol.lineType)
            Select Case pStyle
                Case Drawing2D.DashStyle.Solid
                    lineSym.Style = esriSimpleLineStyle.esriSLSSolid
                Case Drawing2D.DashStyle.Dash
                    lineSym.Style = esriSimpleLineStyle.esriSLSDash
                Case Drawing2D.DashStyle.Dot
                    lineSym.Style = esriSimpleLineStyle.esriSLSDot
                Case Drawing2D.DashStyle.DashDot
                    lineSym.Style = esriSimpleLineStyle.esriSLSDashDot
                Case Drawing2D.DashStyle.DashDotDot
                    lineSym.Style = esriSimpleLineStyle.esriSLSDashDotDot
            End Select
            'QI to ILineSymbol
            Return lineSym
        Catch ex As Exception

            Dim strError As String = gcsError1 & ex.Message _
                    & ET_GetVerString()
            ET_WriteLogEntry(strError, Me.Name & gcsMsg26, False)
            Return Nothing

        End Try

    End Function
    ''' <summary>
    ''' Builds a simple marker from a profile Symbol. Fill colour becomes the marker colour, the
    ''' border colour becomes a 1-point outline, and Size is copied unchanged. The Type picks the
    ''' shape, Pixel draws as a diamond, and unknown types fall back to a circle.
    ''' </summary>
    Private Function PointSymToPointSym(ByVal pPoint As FenlaNia.ZalsaZo.Symbol) As IMarkerSymbol
        'Convert profile symbol into the displayable marker symbol
        Try
            Dim pSimpleMarkerSymbol As ISimpleMarkerSymbol
            pSimpleMarkerSymbol = New SimpleMarkerSymbol
            Dim pColor As System.Drawing.Color
            Dim pMCol As IRgbColor
            pMCol = New RgbColor
            Dim pMbCol As IRgbColor
            pMbCol = New RgbColor
            ' Only red, green and blue are copied from the .NET colours, so their alpha has no
            ' effect on the marker.
            pColor = pPoint.Fill.pColor
            'Use symbolisation by fill and border color:
            pMCol.Red = pColor.R
            pMCol.Green = pColor.G
            pMCol.Blue = pColor.B
            pSimpleMarkerSymbol.Color = pMCol
            pColor = pPoint.Border.color
            pMbCol.Red = pColor.R
            pMbCol.Green = pColor.G
            pMbCol.Blue = pColor.B
            pSimpleMarkerSymbol.OutlineColor = pMbCol
            'Set outline to the value 1
            pSimpleMarkerSymbol.Outline = True
            pSimpleMarkerSymbol.OutlineSize = 1
            Dim PointSize As Single
            PointSize = pPoint.Size
            Dim pSdef As symbolType
            pSimpleMarkerSymbol.Size = PointSize
            pSdef = pPoint.Type
            ' The Case Else branch makes sure every symbol type yields a drawable shape.
            Select Case pSdef
                Case symbolType.Circle
                    pSimpleMarkerSymbol.Style = esriSimpleMarkerStyle.esriSMSCircle
                Case symbolType.Square
                    pSimpleMarkerSymbol.Style = esriSimpleMarkerStyle.esriSMSSquare
                Case symbolType.Pixel
                    pSimpleMarkerSymbol.Style = esriSimpleMarkerStyle.esriSMSDiamond
                Case symbolType.Plus
                    pSimpleMarkerSymbol.Style = esriSimpleMarkerStyle.esriSMSCross
                Case symbolType.XCross
                    pSimpleMarkerSymbol.Style = esriSimpleMarkerStyle.esriSMSX
                Case Else
                    pSimpleMarkerSymbol.Style = esriSimpleMarkerStyle.esriSMSCircle
            End Select
            Return pSimpleMarkerSymbol
        Catch ex As Exception

            Dim strError As String = gcsError1 & ex.Message _
                    & ET_GetVerString()
            ET_WriteLogEntry(strError, Me.Name & gcsMsg27, False)
            Return Nothing

        End Try
    End Function
    ''' <summary>
    ''' Graph definition overload. pColor fills the marker, pColor2 outlines it, pSize sizes it, and
    ''' the shape comes from getSymbolType applied to pSymbol, with the same fallback to a circle.
    ''' </summary>
    Private Function PointSymToPointSym(ByVal pgSymbol As graphDefinition) As IMarkerSymbol
        'Convert graph definition into the displayable marker symbol
        Try
            Dim pSimpleMarkerSymbol As ISimpleMarkerSymbol
            pSimpleMarkerSymbol = New SimpleMarkerSymbol
            Dim pColor As System.Drawing.Color
            Dim pMCol As IRgbColor
            pMCol = New RgbColor
            Dim pMbCol As IRgbColor
            pMbCol = New RgbColor
            pColor = pgSymbol.pColor
            'Use symbolisation by fill and border color:
            pMCol.Red = pColor.R
            pMCol.Green = pColor.G
            pMCol.Blue = pColor.B
            pSimpleMarkerSymbol.Color = pMCol
            pColor = pgSymbol.pColor2
            pMbCol.Red = pColor.R
            pMbCol.Green = pColor.G
            pMbCol.Blue = pColor.B
            pSimpleMarkerSymbol.OutlineColor = pMbCol
            'Set outline to the value 1
            pSimpleMarkerSymbol.Outline = True
            pSimpleMarkerSymbol.OutlineSize = 1
            Dim PointSize As Single
            PointSize = pgSymbol.pSize
            pSimpleMarkerSymbol.Size = PointSize
            ' The same shape table as the Symbol overload, applied to the type that getSymbolType
            ' returns.
            Select Case getSymbolType(pgSymbol.pSymbol)
                Case symbolType.Circle
                    pSimpleMarkerSymbol.Style = esriSimpleMarkerStyle.esriSMSCircle
                Case symbolType.Square
                    pSimpleMarkerSymbol.Style = esriSimpleMarkerStyle.esriSMSSquare
                Case symbolType.Pixel
                    pSimpleMarkerSymbol.Style = esriSimpleMarkerStyle.esriSMSDiamond
                Case symbolType.Plus
                    pSimpleMarkerSymbol.Style = esriSimpleMarkerStyle.esriSMSCross
                Case symbolType.XCross
                    pSimpleMarkerSymbol.Style = esriSimpleMarkerStyle.esriSMSX
                Case Else
                    pSimpleMarkerSymbol.Style = esriSimpleMarkerStyle.esriSMSCircle
            End Select
            Return pSimpleMarkerSymbol
        Catch ex As Exception

            Dim strError As String = gcsError1 & ex.Message _
                    & ET_GetVerString()
            ET_WriteLogEntry(strError, Me.Name & gcsMsg28, False)
            Return Nothing

        End Try
    End Function
    ''' <summary>
    ''' Builds the label background: a solid fill in labelBackground with a solid 1-wide outline in
    ''' labelBorder. All three profile drawing routines use it for their label boxes.
    ''' </summary>
    Private Function LabelFillSym(ByVal pPoint As FenlaNia.ZalsaZo.Symbol) As IFillSymbol
        'Define label background fill symbol
        Try
            Dim pFillSym As ISimpleFillSymbol
            Dim pLineSym As ISimpleLineSymbol
            pFillSym = New SimpleFillSymbol
            pLineSym = New SimpleLineSymbol
            Dim pLBckCol As IRgbColor
            pLBckCol = New RgbColor
            Dim pLChCol As IRgbColor
            Dim pColor As System.Drawing.Color
            pColor = pPoint.labelBackground
            pLBckCol.Red = pColor.R
            pLBckCol.Green = pColor.G
            pLBckCol.Blue = pColor.B
            pFillSym.Color = pLBckCol
            pColor = pPoint.labelBorder
            pLChCol = New RgbColor
            pLChCol.Red = pColor.R
            pLChCol.Green = pColor.G
            pLChCol.Blue = pColor.B
            pLineSym.Color = pLChCol
            pLineSym.Width = 1
            pLineSym.Style = esriSimpleLineStyle.esriSLSSolid
            pFillSym.Outline = pLineSym
            pFillSym.Style = esriSimpleFillStyle.esriSFSSolid
            Return pFillSym

        Catch ex As Exception
            Dim strError As String = gcsError1 & ex.Message _
                    & ET_GetVerString()
            ET_WriteLogEntry(strError, Me.Name & gcsMsg29, False)
            Return Nothing


        End Try


    End Function
    ''' <summary>
    ''' Builds the label text symbol from the profile symbol's font (name, bold, italic, underline
    ''' and size) and label colour.
    ''' </summary>
    Private Function TextSymToTextSym(ByVal pTextSymbol As FenlaNia.ZalsaZo.Symbol) As ITextSymbol
        'Create text symbol from the profile symbol label settings
        Try
            Dim ff As System.Drawing.Font
            Dim pTextSym As ITextSymbol
            pTextSym = New TextSymbol
            Dim pTextSybColor As System.Drawing.Color
            Dim pRGBTEXT As IRgbColor
            Dim pFont As stdole.IFontDisp
            pFont = New stdole.StdFont
            ff = pTextSymbol.labelFont
            pFont.Name = ff.Name
            pFont.Bold = ff.Bold
            pFont.Italic = ff.Italic
            pFont.Underline = ff.Underline
            pTextSym.Font = pFont
            pTextSym.Size = pTextSymbol.labelFont.Size
            pTextSybColor = pTextSymbol.labelColor
            pRGBTEXT = New RgbColor
            pRGBTEXT.Red = pTextSybColor.R
            pRGBTEXT.Green = pTextSybColor.G
            pRGBTEXT.Blue = pTextSybColor.B
            pTextSym.Color = pRGBTEXT
            ' Left/bottom alignment makes the text's anchor its lower-left corner, which is what
            ' the keypad placement in the drawing routines computes.
            pTextSym.HorizontalAlignment = esriTextHorizontalAlignment.esriTHALeft
            pTextSym.VerticalAlignment = esriTextVerticalAlignment.esriTVABottom
            Return pTextSym
        Catch ex As Exception
            Dim strError As String = gcsError1 & ex.Message _
                    & ET_GetVerString()
            ET_WriteLogEntry(strError, Me.Name & gcsMsg30, False)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Builds a text symbol from a font and colour, used for the axis labels. Both grid routines
    ''' replace the left/bottom alignment set here with their own right after the call.
    ''' </summary>
    Private Function TextSym(ByVal pTextFont As System.Drawing.Font, ByVal pColor As System.Drawing.Color) As ITextSymbol
        'Create text symbol from font and color
        Try
            Dim pTextSym As ITextSymbol
            pTextSym = New TextSymbol
            Dim pRGBTEXT As IRgbColor
            Dim pFont As stdole.IFontDisp
            pFont = New stdole.StdFont
            pFont.Name = pTextFont.Name
            pFont.Bold = pTextFont.Bold
            pFont.Italic = pTextFont.Italic
            pFont.Underline = pTextFont.Underline
            pTextSym.Font = pFont
            pTextSym.Size = pTextFont.Size
            pRGBTEXT = New RgbColor
            pRGBTEXT.Red = pColor.R
            pRGBTEXT.Green = pColor.G
            pRGBTEXT.Blue = pColor.B
            pTextSym.Color = pRGBTEXT
            pTextSym.HorizontalAlignment = esriTextHorizontalAlignment.esriTHALeft
            pTextSym.VerticalAlignment = esriTextVerticalAlignment.esriTVABottom
            Return pTextSym
        Catch ex As Exception
            Dim strError As String = gcsError1 & ex.Message _
                    & ET_GetVerString()
            ET_WriteLogEntry(strError, Me.Name & gcsMsg30, False)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Measures how large a text would be drawn with the given symbol and returns an envelope of
    ''' that size whose lower-left corner is pPoint. The size is converted to page units with
    ''' pLayoutLinUnits, so getDataframeScale must have run first. On failure it returns Nothing,
    ''' and the caller's own handler then catches the resulting error when it reads Width.
    ''' </summary>
    Public Function ETS_GetTextSize(ByVal pPoint As IPoint, ByVal sText As String, ByRef pTextSymbol As ITextSymbol) As IEnvelope
        'This function identifies label size for further position calculation
        Dim sngTextHeight As Double
        Dim sngTextWidth As Double
        Dim pNewPageEnv As IEnvelope
        Dim pAV As IActiveView
        Dim pApp As IApplication
        pApp = ETHelperFunctions.m_App
        Dim pMxDoc As IMxDocument
        pMxDoc = pApp.Document
        pAV = pMxDoc.PageLayout
        Dim pScreenDisplay As IScreenDisplay
        pScreenDisplay = pAV.ScreenDisplay
        Try
            Dim dblNewLineHeight As Double
            Dim dblNewLineWidth As Double
            Dim pPage As IPage
            Dim pPageLayout As IPageLayout = pMxDoc.PageLayout
            pPage = pPageLayout.Page
            ' GetTextSize measures against the layout's screen device context, so the call is
            ' bracketed by StartDrawing and FinishDrawing on the same display.
            pScreenDisplay.StartDrawing(pScreenDisplay.hDC, pScreenDisplay.ActiveCache)
            pTextSymbol.GetTextSize(pScreenDisplay.hDC, pScreenDisplay.DisplayTransformation, sText, sngTextWidth, sngTextHeight)
            pScreenDisplay.FinishDrawing()
            'Convert text size from points into layout units
            dblNewLineWidth = pUnitConverter.ConvertUnits(sngTextWidth, esriUnits.esriPoints, pLayoutLinUnits)
            dblNewLineHeight = pUnitConverter.ConvertUnits(sngTextHeight, esriUnits.esriPoints, pLayoutLinUnits)
            ' Only the size is meaningful to the callers. The XMin/YMin placement at pPoint is
            ' overridden by their own label placement.
            pNewPageEnv = New Envelope
            pNewPageEnv.XMin = pPoint.X
            pNewPageEnv.YMin = pPoint.Y
            pNewPageEnv.Width = dblNewLineWidth
            pNewPageEnv.Height = dblNewLineHeight
            Return pNewPageEnv
        Catch ex As Exception
            Dim strError As String = gcsError1 & ex.Message _
                    & ET_GetVerString()
            ET_WriteLogEntry(strError, Me.Name & gcsMsg31, False)
            Return Nothing
        Finally
            pMxDoc = Nothing
            pAV = Nothing
            pScreenDisplay = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Holds a label's text and its vertex during the DrawProfile pass, so the labels can be drawn
    ''' after the fill, the line and the verticals have been added.
    ''' </summary>
    Private Structure LabelEntry
        Public labeltext As String
        Public labelPoint As IPoint
    End Structure
End Class
