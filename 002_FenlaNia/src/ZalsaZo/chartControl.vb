' Draws an elevation-profile chart in a Windows Forms control and holds the scaling state that
' maps profile coordinates (station along X, height along Y) to pixels. Callers supply the
' profile, symbology, label-point and layer-name collections through properties. They call
' initChart once to build the pane, axes and styles, then configChart or addProfile, which run
' calculateExtent and configExtent to set the data range, scales and offsets in chartPane. OnPaint
' reads those values to size margins, rescale on resize, build one transform matrix and draw every
' layer, the visibility result and the border. The zoom, identify, label-point and visibility
' methods read or change the same chartPane scales and offsets, and most of them end with a
' Refresh so OnPaint redraws.
Imports System.Drawing.Drawing2D
Imports App

Namespace ZalsaZo
Partial Public Class chartControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Outer pane covering the whole client area. Its Margin values decide where the chart area
    ''' starts, and both OnPaint and configChart rewrite Margin.Left and Margin.Bottom from measured
    ''' label sizes.
    ''' </summary>
    Private m_controlPane As BasePane
    ''' <summary>
    ''' Shared scale state: pixel bounds, data ranges, scaleX and scaleY, offsetX and offsetY, and
    ''' chartBase. Painting, zooming, identify and hit-testing all build their data-to-pixel
    ''' transform from these fields, so a change to one usually needs the others to follow.
    ''' </summary>
    Private m_chartPane As chartDetails
    Private m_xAxis As AxisX
    Private m_yAxis As AxisY

    ''' <summary>
    ''' Keyed by layer name. Items are Profile, pPoint or pInter, and OnPaint, calculateExtent and
    ''' the label methods branch on each item's runtime type.
    ''' </summary>
    Private m_ColProfiles As Collection 'store profiles to be drawn
    ''' <summary>
    ''' Keyed by the same names as ColProfiles. OnPaint casts each entry to profileSymbology, so a
    ''' name listed in colNames without an entry here makes Item throw inside OnPaint's Try and
    ''' stops the rest of that paint.
    ''' </summary>
    Private m_ColSymbology As Collection 'store symbology for profiles
    ''' <summary>
    ''' Maps a Profile's name to a List(Of profPoint). UpdateLabelPoints appends to it,
    ''' RemoveLabelPoint and ClearLabelPoints shrink it, and OnPaint and HitTestLabel read it.
    ''' </summary>
    Private m_ColLabelPoints As Collection 'store labeled points
    ''' <summary>
    ''' Drawing order. OnPaint walks it from the last entry to the first, so index 0 is painted last
    ''' and lies on top; addProfile inserts at index 0, and configChart appends at the end.
    ''' </summary>
    Private m_colNames As List(Of layerDef) 'store the name and type of the profiles

    ''' <summary>
    ''' Segments from the last BuildVisibilities run, each an sVisibility. OnPaint draws them over
    ''' all layers when this is not Nothing.
    ''' </summary>
    Private m_visCollection As Collection    'Visibility analysis
    ''' <summary>
    ''' Created once by BuildVisibilities and reused for every later visibility result.
    ''' </summary>
    Private m_visSymbology As profileSymbology
    Private m_ChartTitle As Title
    ''' <summary>
    ''' Data height range. calculateExtent sets it, and addProfile, configAnimationExtent and
    ''' BuildVisibilities widen it; configExtent pads and rounds it into chartPane.yMin and yMax.
    ''' </summary>
    Private m_minHeight As Single
    Private m_maxHeight As Single
    Private m_Tool As String
    Private m_chartLine As BaseLine
    Private m_chartFill As Fill
    ''' <summary>
    ''' Factor per wheel notch in zoommouseScroll: a forward notch multiplies the scales by it, a
    ''' backward notch by its reciprocal.
    ''' </summary>
    Private m_zoomScaleStep As Single
    ''' <summary>
    ''' Zoom limits on scaleX, set by configExtent to 1000 times and one thousandth of the fitted
    ''' scaleX. ApplyZoom refuses any step whose new scaleX falls outside this band.
    ''' </summary>
    Private m_zoomMaxValue As Double
    Private m_zoomMinValue As Double
    Private m_zoomStartPoint As Point
    Private m_SelectPoint As Point
    Private m_stateControl As String
    ''' <summary>
    ''' Linear unit factor of the profile under visibility analysis. BuildVisibilities sets it and
    ''' GetCurvatureCorrection scales the earth diameter by it.
    ''' </summary>
    Private m_Scale As Double
    Private toolTip As ToolTip
    ''' <summary>
    ''' Ratio scaleY / scaleX, refreshed by OnPaint and OnResize. ApplyZoom uses it to hold the
    ''' vertical exaggeration when zScaleAuto is off.
    ''' </summary>
    Public zScale As Double
    ''' <summary>
    ''' Name of the Profile that mouseclickIdentify reads. configChart sets it to the first
    ''' profile's name, and removeProfile clears it when that layer is removed.
    ''' </summary>
    Public activeProfile As String

#Region "Properties"
    ''' <summary>
    ''' Exposes the shared pane object; assigning a new one replaces what initChart built, and
    ''' OnPaint will then draw and size from the new object.
    ''' </summary>
    Public Property controlPane() As BasePane
        Get
            Return m_controlPane
        End Get
        Set(ByVal Value As BasePane)
            m_controlPane = Value
        End Set
    End Property

    Public Property chartPane() As chartDetails
        Get
            Return m_chartPane
        End Get
        Set(ByVal Value As chartDetails)
            m_chartPane = Value
        End Set
    End Property

    Public Property xAxis() As AxisX
        Get
            Return Me.m_xAxis
        End Get
        Set(ByVal Value As AxisX)
            Me.m_xAxis = Value
        End Set
    End Property

    Public Property yAxis() As AxisY
        Get
            Return Me.m_yAxis
        End Get
        Set(ByVal Value As AxisY)
            Me.m_yAxis = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the caller's collection as is, and every later paint, extent computation
    ''' and addProfile call works on that same object.
    ''' </summary>
    Public Property ColProfiles() As Collection
        Get
            Return Me.m_ColProfiles
        End Get
        Set(ByVal Value As Collection)
            Me.m_ColProfiles = Value
        End Set
    End Property

    Public Property ColSymbology() As Collection
        Get
            Return Me.m_ColSymbology
        End Get
        Set(ByVal Value As Collection)
            Me.m_ColSymbology = Value
        End Set
    End Property

    Public Property ColLabelPoints() As Collection
        Get
            Return Me.m_ColLabelPoints
        End Get
        Set(ByVal Value As Collection)
            Me.m_ColLabelPoints = Value
        End Set
    End Property

    Public Property colNames() As List(Of layerDef)
        Get
            Return Me.m_colNames
        End Get
        Set(ByVal Value As List(Of layerDef))
            Me.m_colNames = Value
        End Set
    End Property

    Public Property visCollection() As Collection
        Get
            Return Me.m_visCollection
        End Get
        Set(ByVal Value As Collection)
            Me.m_visCollection = Value
        End Set
    End Property

    Public Property visSymbology() As profileSymbology
        Get
            Return Me.m_visSymbology
        End Get
        Set(ByVal Value As profileSymbology)
            Me.m_visSymbology = Value
        End Set
    End Property

    Public Property ChartTitle() As Title
        Get
            Return Me.m_ChartTitle
        End Get
        Set(ByVal Value As Title)
            Me.m_ChartTitle = Value
        End Set
    End Property

    ''' <summary>
    ''' Read-only from outside; only this class's methods move the height range, each followed by
    ''' its own extent or scale recalculation.
    ''' </summary>
    Public ReadOnly Property minHeight() As Single
        Get
            Return Me.m_minHeight
        End Get
    End Property

    Public ReadOnly Property maxHeight() As Single
        Get
            Return Me.m_maxHeight
        End Get
    End Property

    Public Property Tool() As String
        Get
            Return Me.m_Tool
        End Get
        Set(ByVal Value As String)
            Me.m_Tool = Value
        End Set
    End Property

    Public Property chartLine() As BaseLine
        Get
            Return Me.m_chartLine
        End Get
        Set(ByVal Value As BaseLine)
            Me.m_chartLine = Value
        End Set
    End Property

    Public Property chartFill() As Fill
        Get
            Return Me.m_chartFill
        End Get
        Set(ByVal Value As Fill)
            Me.m_chartFill = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Paints in layers: outer pane, chart area fill, axes, then the data layers and visibility
    ''' inside a clip, then the chart border. Before drawing it recomputes the left and bottom
    ''' margins from label sizes, rescales through ApplyZoom when the chart area changed size, and
    ''' stores the new pixel bounds in chartPane. Any exception ends the paint at that point, and
    ''' the empty Catch logs nothing.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Base call first, so Paint event handlers run before the chart is drawn over the same
        ' surface.
        MyBase.OnPaint(e)

        Try
            Dim interRect As RectangleF
            Dim chartRect As RectangleF
            Dim chartClip As RectangleF
            Dim matrix As Drawing2D.Matrix
            Dim paneFormat As String
            Dim pBox As Integer
            Dim newWidth As Integer
            Dim newHeight As Integer
            Dim ps As SizeF
            Dim pTest As String
            Dim pS1 As SizeF
            Dim pTest1 As String
            Dim modScaleX As Double
            Dim modScaleY As Double
            Dim maxPixels As Integer
            Dim i As Integer
            Dim nProfile As String
            Dim prof As Profile
            Dim lp As pPoint
            Dim ls As profileSymbology
            Dim inter As pInter
            Dim psInter As profileSymbology
            Dim pInterPt As sInter
            Dim plProf As profileSymbology
            Dim pInterG As Drawing2D.GraphicsPath
            Dim iniColor As Color
            Dim antvIS As Boolean
            Dim pInterGTH As Drawing2D.GraphicsPath
            Dim pListTH As List(Of PointF)
            Dim slP As sInter
            Dim anteriorX As Single
            Dim Cpoint As PointF
            Dim valor As sVisibility
            Dim visIS As sVisibility

            'fill all background with the pane's color, may be different from rect
            interRect = New RectangleF(0.0F, 0.0F, CSng(Me.ClientSize.Width), CSng(Me.ClientSize.Height))
            ' The outer pane is refitted to the client size on every paint, so margins and chart
            ' size below always follow the control's current size.
            controlPane.Rect = interRect

            'no external margin. Dibujar el borde si lo tiene
            controlPane.Draw(e.Graphics)

            'define formats for axis labels
            paneFormat = "f" & yAxis.decimals.ToString
            ' Text of the top Y label. From the transform, pixel row pxTop maps to height (offsetY
            ' + paneHeight) / scaleY, and the bottom row pxTop + paneHeight maps to offsetY /
            ' scaleY, which the next pair of lines measures.
            pTest = ((m_chartPane.offsetY + m_chartPane.paneHeight) / m_chartPane.scaleY).ToString(paneFormat)
            ps = e.Graphics.MeasureString(pTest, Me.m_yAxis.axizFont)

            pTest1 = (m_chartPane.offsetY / m_chartPane.scaleY).ToString(paneFormat)
            pS1 = e.Graphics.MeasureString(pTest1, m_yAxis.axizFont)
            ' Only the top and bottom labels are measured; the wider one sets the room kept for Y
            ' labels.
            pBox = CInt(Math.Max(ps.Width, pS1.Width))
            maxPixels = Math.Max(m_yAxis.majorTickLength, m_yAxis.minorTickLength)
            ' Rounds up to the next multiple of ten above label width plus tick length plus 5
            ' pixels: a 37 px label and an 8 px tick give (37 + 8 + 5) \ 10 = 5, plus 1, times 10
            ' = 60.
            controlPane.Margin.Left = CInt((pBox + maxPixels + 5) \ 10 + 1) * 10

            pTest = m_chartPane.xMax.ToString("f0")
            ps = e.Graphics.MeasureString(pTest, m_xAxis.axizFont)
            maxPixels = Math.Max(m_xAxis.majorTickLength, m_xAxis.minorTickLength)
            ' Same rounding for the bottom margin from label height plus tick plus 10: a 14 px
            ' label and an 8 px tick give (14 + 8 + 10) \ 10 = 3, plus 1, times 10 = 40.
            controlPane.Margin.Bottom = CInt((CInt(ps.Height) + maxPixels + 10) \ 10 + 1) * 10

            'calculate pixel dir of the chart space
            m_chartPane.pxLeft = CInt(controlPane.Rect.Left + controlPane.Margin.Left)
            ' Chart-area origin in pixels, from the pane rectangle plus the fixed top margin and
            ' the left margin just computed.
            m_chartPane.pxTop = CInt(controlPane.Rect.Top + controlPane.Margin.Top)
            ' New chart-area size from the current margins. It is compared below with the size
            ' stored by the previous paint, so paneWidth and paneHeight must not be overwritten
            ' before that check.
            newWidth = CInt(controlPane.Rect.Width - controlPane.Margin.Left - controlPane.Margin.Right)
            newHeight = CInt(controlPane.Rect.Height - controlPane.Margin.Top - controlPane.Margin.Bottom)

            'rescale the chart when the size of the chart space changes
            If newWidth <> m_chartPane.paneWidth Or newHeight <> chartPane.paneHeight Then
                ' A new size, from a resize or a margin change, rescales both axes by the size
                ' ratio with the anchor at the chart's bottom-left corner, so the same data range
                ' stays in view: a width going from 400 to 600 multiplies scaleX and offsetX by
                ' 1.5. With zScaleAuto off, Y follows the width ratio instead through zScale.
                ' ApplyZoom shows a message and changes nothing if the step would cross the zoom
                ' limits.
                modScaleX = newWidth / m_chartPane.paneWidth
                modScaleY = newHeight / m_chartPane.paneHeight
                ApplyZoom(0.0, 0.0, modScaleX, modScaleY)
            End If
            ' Recomputed after the possible rescale, so zScale matches the scales that are about
            ' to be drawn.
            Me.zScale = chartPane.scaleY / chartPane.scaleX

            ' paneWidth and paneHeight are written only after the comparison above, because
            ' ApplyZoom's ratios needed the previous size.
            m_chartPane.paneWidth = CInt(controlPane.Rect.Width - controlPane.Margin.Left - controlPane.Margin.Right)
            m_chartPane.paneHeight = CInt(controlPane.Rect.Height - controlPane.Margin.Top - controlPane.Margin.Bottom)
            ' Right and bottom pixel edges derived from origin plus size; identify, clipping and
            ' zoom read these.
            m_chartPane.pxRight = m_chartPane.pxLeft + m_chartPane.paneWidth
            m_chartPane.pxBottom = m_chartPane.pxTop + m_chartPane.paneHeight
            m_chartPane.midX = Math.Round((m_chartPane.pxLeft + m_chartPane.paneWidth) / 2)
            m_chartPane.midY = Math.Round((m_chartPane.pxTop + m_chartPane.paneHeight) / 2)

            'draw chart space
            chartRect = New RectangleF(CSng(m_chartPane.pxLeft), CSng(m_chartPane.pxTop), CSng(m_chartPane.paneWidth), CSng(m_chartPane.paneHeight))
            ' Chart-area background is drawn before the axes so grid lines and ticks appear over
            ' it.
            chartFill.Draw(e.Graphics, chartRect)

            'matrix to transform from the VS2005 coord system to my system
            matrix = New Matrix(CSng(m_chartPane.scaleX), 0, 0, CSng(-m_chartPane.scaleY), CSng(m_chartPane.pxLeft + m_chartPane.offsetX), CSng(m_chartPane.pxTop + m_chartPane.paneHeight) + m_chartPane.offsetY)

            'draw y axis only after having updated everything
            m_xAxis.Draw(e.Graphics, chartPane)
            ' The matrix above maps data to pixels as x' = scaleX·x + pxLeft + offsetX and y' =
            ' −scaleY·y + pxTop + paneHeight + offsetY, flipping Y upward. Example: scaleX 2,
            ' scaleY 4, pxLeft 60, pxTop 50, paneHeight 300, offsetX 0, offsetY 400 send point
            ' (10, 100) to (80, 350), the bottom edge, since offsetY equals 100·scaleY. The axes
            ' are drawn from chartPane itself, after its bounds were updated above.
            m_yAxis.Draw(e.Graphics, chartPane)

            'Establecer el "clip" para dibujar y cambiarlo posteriormente y que no se salga de la cuadricula
            chartClip = New RectangleF(CSng(m_chartPane.pxLeft + 1), CSng(m_chartPane.pxTop), CSng(m_chartPane.paneWidth - 1), CSng(m_chartPane.paneHeight))
            ' Clip keeps layer drawing inside the chart area, starting one pixel in from its left
            ' edge, so lines below chartBase or beyond the pane are cut off.
            e.Graphics.SetClip(chartClip)

            'Ahora pintar las Capas
            Dim Index As Integer
            ' Walks from the last name to the first, so earlier entries are painted over later
            ' ones. Every name must exist in ColProfiles and ColSymbology; a missing key throws
            ' and ends the paint.
            For Index = Me.m_colNames.Count - 1 To 0 Step -1
                nProfile = m_colNames(Index).pName
                'if the profile is a Profile type (vertex/nodes)
                If TypeOf ColProfiles.Item(nProfile) Is Profile Then
                    ' Profile layers: the cross section is drawn with chartBase passed as the base
                    ' value, then any stored label points.
                    prof = CType(ColProfiles.Item(nProfile), Profile)
                    ls = CType(ColSymbology.Item(nProfile), profileSymbology)
                    'draw the cross section
                    ls.DrawProfile(e.Graphics, prof.pointList, matrix, chartPane.chartBase, prof.Type)

                    ' Label lists are keyed by the profile name; an empty list or a hidden layer
                    ' draws no labels.
                    If Me.m_ColLabelPoints.Contains(prof.Name) Then
                        Dim listPoints As List(Of profPoint)
                        listPoints = CType(Me.ColLabelPoints(prof.Name), List(Of profPoint))
                        If listPoints.Count > 0 Then
                            If ls.visible = True Then
                                ls.symbol.DrawLabelPoints(e.Graphics, listPoints, matrix, chartPane.chartBase, String.Empty)
                            End If
                        End If
                    End If

                ElseIf TypeOf ColProfiles.Item(nProfile) Is pPoint Then
                    'draw the point
                    lp = CType(ColProfiles.Item(nProfile), pPoint)
                    ls = CType(ColSymbology.Item(nProfile), profileSymbology)
                    ' pPoint layers choose the drawing routine by their Type; a Type matching none
                    ' of the three keys draws nothing.
                    Select Case lp.Type
                        Case StringTable.sw(41281)
                            ls.DrawPoints(e.Graphics, lp.pointList, lp.definitionList, matrix, chartPane.chartBase)
                        Case StringTable.sw(41292)
                            ls.DrawLines(e.Graphics, lp.pointList, lp.definitionList, matrix, chartPane.chartBase)
                        Case StringTable.sw(41301)
                            ls.DrawBars(e.Graphics, lp.pointList, lp.definitionList, matrix, chartPane.chartBase)
                    End Select

                ElseIf TypeOf ColProfiles.Item(nProfile) Is pInter Then
                    'draw just the graph
                    inter = CType(ColProfiles.Item(nProfile), pInter)

                    ' pInter layers: the StringTable.sw(41281) type draws each interpolated point
                    ' on its own, the StringTable.sw(41308) type builds one path per segment
                    ' below, and other types draw nothing.
                    Select Case inter.Type
                        Case StringTable.sw(41281)
                            psInter = CType(ColSymbology.Item(nProfile), profileSymbology)
                            For Each pInterPt In inter.pointList
                                psInter.DrawPointInter(e.Graphics, pInterPt, matrix, chartPane.chartBase)
                            Next
                        Case StringTable.sw(41308)
                            'pintar el path
                            pInterG = New Drawing2D.GraphicsPath
                            plProf = CType(ColSymbology.Item(nProfile), profileSymbology)
                            ' The layer color is saved so the per-segment colors set inside the
                            ' loop can be undone once all segments are drawn.
                            iniColor = plProf.line.color

                            ' Each segment of the layer becomes its own path, built fresh from the
                            ' segment's grPath points.
                            For Each slP In inter.pointList
                                pInterGTH = New Drawing2D.GraphicsPath
                                pListTH = New List(Of PointF)
                                antvIS = False
                                ' A height of -1000000000.0 marks an obstructed point. Obstructed
                                ' stretches are dropped to chartBase with vertical steps at each
                                ' change: (0,5), (1,obs), (2,obs), (3,6) becomes (0,5), (0,base),
                                ' (1,base), (2,base), (3,base), (3,6).
                                For i = 0 To slP.grPath.PathPoints.Length - 1
                                    ' Cpoint is a PointF copy taken from the PathPoints array, so
                                    ' changing its Y below leaves slP.grPath untouched.
                                    Cpoint = slP.grPath.PathPoints(i)
                                    If Cpoint.Y = -1000000000.0 Then
                                        'is obstruction
                                        'check if the previous point is obstruction or not 
                                        Select Case i
                                            Case 0
                                                'first point of the inter
                                                Cpoint.Y = chartPane.chartBase
                                                ' An obstruction at the first point has no previous
                                                ' point to step down from, so only its base point is
                                                ' added.
                                                pListTH.Add(Cpoint)
                                            Case Else
                                                If antvIS = True Then
                                                    Cpoint.Y = chartPane.chartBase
                                                    pListTH.Add(Cpoint)
                                                Else
                                                    ' Leaving a visible stretch: a base point at the
                                                    ' previous X first makes the drop vertical, then the
                                                    ' obstructed point follows on the base.
                                                    pListTH.Add(New PointF(anteriorX, chartPane.chartBase))
                                                    Cpoint.Y = chartPane.chartBase
                                                    pListTH.Add(Cpoint)
                                                End If
                                        End Select
                                        ' Marks this point obstructed for the next iteration's
                                        ' choice of step.
                                        antvIS = True
                                    Else
                                        'is visible
                                        'check if the previous point is obstruction or not 
                                        Select Case antvIS
                                            Case True
                                                ' Returning to visible: a base point at this X makes
                                                ' the rise vertical before the real height.
                                                pListTH.Add(New PointF(Cpoint.X, chartPane.chartBase))
                                                pListTH.Add(Cpoint)
                                            Case False
                                                pListTH.Add(Cpoint)
                                        End Select
                                        antvIS = False
                                    End If
                                    ' Remembered so the next obstructed point can step down
                                    ' directly below this one.
                                    anteriorX = Cpoint.X
                                Next
                                ' The collected points become one open polyline, then are moved
                                ' into pixel space before drawing.
                                pInterGTH.AddLines(pListTH.ToArray)
                                pInterGTH.Transform(matrix)

                                ' With layerSymbol on, each segment is drawn in its own stored
                                ' ARGB color instead of the layer color.
                                Select Case plProf.layerSymbol
                                    Case True
                                        plProf.line.color = Color.FromArgb(slP.Color)
                                End Select
                                plProf.DrawPathInter(e.Graphics, pInterGTH, matrix)
                            Next
                            ' Restores the layer color so the labels and the next paint start from
                            ' the configured color.
                            plProf.line.color = iniColor
                            ' Labels for the whole layer are drawn once, after every segment path.
                            plProf.DrawLabelInter(e.Graphics, inter.pointList, matrix, chartPane.chartBase)
                    End Select
                End If
            Next

            'Pintar la visibilidad
            If Not Me.m_visCollection Is Nothing Then
                ' Visibility segments are drawn after all layers so they sit on top, still inside
                ' the clip.
                For Each valor In m_visCollection
                    visIS = valor
                    Me.m_visSymbology.DrawVisibility(e.Graphics, visIS, matrix)
                Next
            End If

            ' Clip removed before the border, so the frame on chartRect's edge is not cut.
            e.Graphics.ResetClip()

            'Dibuja el borde si lo tuviese
            Me.m_chartLine.Draw(e.Graphics, chartRect)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes zScale from the current scales and forces an immediate repaint; OnPaint then
    ''' detects the new chart-area size and rescales. Before chartPane is assigned the reference
    ''' fails and the empty Catch ignores it.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)

        Try
            zScale = chartPane.scaleY / chartPane.scaleX
            Me.Refresh()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Multiplies the X scale by scalex while keeping the data under pixel offsetPx (measured from
    ''' pxLeft) in place; Y follows scaley when zScaleAuto is on, otherwise the ratio stored in
    ''' zScale. If the new scaleX leaves the band set by configExtent a message box is shown and
    ''' nothing changes. The caller must Refresh afterwards.
    ''' </summary>
    Friend Sub ApplyZoom(ByVal offsetPx As Double, ByVal offsetPy As Double, ByVal scalex As Double, ByVal scaley As Double)
        Dim modOff As Single
        Dim modScaleX As Double
        Dim modOffY As Single

        ' Offset correction that pins the anchor: new offsetX = scalex·offsetX + offsetPx·(1 −
        ' scalex). With offsetX 0, scaleX 2, anchor 100 and scalex 1.25, offsetX becomes −25 and
        ' scaleX 2.5, so data x 50 stays at pixel 100 (2·50 before, 2.5·50 − 25 after).
        modOff = CType(offsetPx * (1 - scalex), Single)
        modScaleX = chartPane.scaleX * scalex

        ' The limits are checked before any field is written, so a refused zoom leaves chartPane
        ' exactly as it was.
        If modScaleX > m_zoomMaxValue Then
            Dim result As MsgBoxResult = MsgBox("Maximum Zoom Scale Value Exceeded", MsgBoxStyle.OkOnly)
            Exit Sub
        ElseIf modScaleX < m_zoomMinValue Then
            Dim result As MsgBoxResult = MsgBox("Minimum zoom Scale Value Exceeded", MsgBoxStyle.OkOnly)
            Exit Sub
        End If

        m_chartPane.offsetX = CType(chartPane.offsetX * scalex, Single) + modOff
        m_chartPane.scaleX = chartPane.scaleX * scalex

        If m_chartPane.zScaleAuto = True Then
            ' The Y correction uses (scaley − 1), the opposite sign from X, because offsetPy is
            ' measured up from pxBottom while the matrix maps y with −scaleY. Example: offsetY
            ' 400, offsetPy 100, scaley 2 give offsetY 900, keeping the height at 100 px above the
            ' bottom in place.
            modOffY = CSng(offsetPy * (scaley - 1))
            m_chartPane.offsetY = CType(chartPane.offsetY * scaley, Single) + modOffY
            m_chartPane.scaleY = chartPane.scaleY * scaley
        Else
            ' zScale·scaleX/scaleY is the Y factor that brings scaleY/scaleX back to zScale; while
            ' zScale is current it equals scalex. These lines read scaleY before it is written, so
            ' scaleY must stay the last assignment.
            modOffY = CSng(offsetPy * (zScale * m_chartPane.scaleX / m_chartPane.scaleY - 1))
            m_chartPane.offsetY = CType(chartPane.offsetY * (zScale * m_chartPane.scaleX / m_chartPane.scaleY), Single) + modOffY
            m_chartPane.scaleY = chartPane.scaleY * (zScale * m_chartPane.scaleX / m_chartPane.scaleY)
        End If
    End Sub

    ''' <summary>
    ''' Builds the title, chart border, chart fill, outer pane and both axes from AppConfig
    ''' settings. It must run before the first paint or configChart, since both dereference these
    ''' objects. It creates none of the profile, symbology, label or name collections; callers
    ''' supply those through the properties. A failure is logged, and members after the failing step
    ''' stay unset.
    ''' </summary>
    Public Sub initChart()
        Try
            ' Initial pane rectangle from the client size at call time; OnPaint replaces it with
            ' the current size on every paint.
            Dim interRect As RectangleF = New RectangleF(0.0F, 0.0F, Me.ClientSize.Width, Me.ClientSize.Height)

            m_ChartTitle = New Title
            m_ChartTitle.titleText = AppConfig.Settings.TitleText
            m_ChartTitle.titleFont = AppConfig.Settings.TitleFont
            m_ChartTitle.titleColor = AppConfig.Settings.TitleColor
            m_ChartTitle.Fill = New Fill(AppConfig.Settings.TitleBackColor)
            m_ChartTitle.Fill.pType = DrawingStyleParser.getFillStyle(AppConfig.Settings.TitleBackFillType)
            ' Title border is fixed at width 2; only its color comes from settings.
            m_ChartTitle.Border = New BaseLine(AppConfig.Settings.TitleBackLineColor, 2, True)
            m_ChartTitle.displayBack = AppConfig.Settings.TitleBackDisplay
            m_ChartTitle.Visible = AppConfig.Settings.TitleVisible
            m_ChartTitle.Left = AppConfig.Settings.TitleLeft
            m_ChartTitle.Top = AppConfig.Settings.TitleTop

            ' Chart border line, drawn by OnPaint after the clip is removed.
            m_chartLine = New BaseLine(AppConfig.Settings.ChartLineColor)
            m_chartLine.style = DrawingStyleParser.getDashStyle(AppConfig.Settings.ChartLineStyle)
            m_chartLine.width = AppConfig.Settings.ChartLineWidth
            m_chartLine.visible = True

            ' Chart-area fill with two colors plus fill, hatch and gradient styles parsed from
            ' their setting strings.
            m_chartFill = New Fill(AppConfig.Settings.ChartFillColor)
            m_chartFill.pColor2 = AppConfig.Settings.ChartFillColor2
            m_chartFill.pType = DrawingStyleParser.getFillStyle(AppConfig.Settings.ChartFillType)
            m_chartFill.pHatch = DrawingStyleParser.getHatchStyle(AppConfig.Settings.ChartFillHatchStyle)
            m_chartFill.pGradientMode = DrawingStyleParser.getGradientStyle(AppConfig.Settings.ChartFillGradientStyle)


            Me.m_controlPane = New BasePane(AppConfig.Settings.TitleText, interRect)
            ' Fixed top and right margins; left and bottom are computed from label sizes in
            ' configChart and OnPaint.
            controlPane.Margin.Top = 50

            controlPane.Margin.Right = 20
            controlPane.Border.width = 2
            controlPane.Border.color = Color.Blue
            controlPane.Fill.pColor = AppConfig.Settings.ControlFillColor
            controlPane.Fill.pColor2 = AppConfig.Settings.ControlFillColor2
            controlPane.Fill.pType = DrawingStyleParser.getFillStyle(AppConfig.Settings.ControlFillType)
            controlPane.Fill.pGradientMode = DrawingStyleParser.getGradientStyle(AppConfig.Settings.ControlFillGradientStyle)
            controlPane.Fill.pHatch = DrawingStyleParser.getHatchStyle(AppConfig.Settings.ControlFillHatchStyle)

            ' Axes are built last because configChart and OnPaint read their fonts and tick
            ' lengths to size the margins.
            configXAxis()
            configYAxis()

        Catch ex As Exception
            LogFile.ET_WriteLogEntry("Error: " & ex.Message & SpatialFunctions.ET_GetVerString, Me.Name & ".initChart ", False)
        End Try
    End Sub

    ''' <summary>
    ''' Fits the chart to the loaded profiles: computes the extent, sizes margins and the chart area
    ''' from label text, reads the Z-scale mode, lets configExtent set scales and offsets, then
    ''' gives each item default symbology, a legend image and a layer entry when it lacks them, and
    ''' repaints. Errors are logged and stop the remaining steps.
    ''' </summary>
    Public Sub configChart()
        Dim mSFactor As Double
        Dim exponent As String
        Dim exp As Double
        Dim ps As SizeF
        Dim pTest As String
        Dim pS1 As SizeF
        Dim pTest1 As String
        Dim pBox As Integer
        Dim maxPixels As Integer

        Dim ls As profileSymbology
        Dim prof As Profile
        Dim cl As BaseLine
        Dim cf As Fill
        Dim cs As Symbol
        Dim lprofile As layerDef
        Dim ldef As layerDef
        Dim profileImage As Bitmap
        Dim alreadyExists As Boolean

        Try
            ' Extent first, because the margin text below formats m_maxHeight, m_minHeight and
            ' chartPane.xMax.
            Call calculateExtent()

            Dim grap As Graphics
            ' A temporary Graphics measures text outside a paint; it is disposed as soon as
            ' measuring ends.
            grap = Me.CreateGraphics

            'dV el espsaciado entre las graduaciones del eje
            mSFactor = (m_maxHeight - m_minHeight) / m_yAxis.numLabels

            'Finalmente, obtiene un valor del exponente, en donde null equivale a 0
            exp = Math.Floor(Math.Log10(Math.Abs(mSFactor)))
            ' Decimals for the Y label text come from the label step (range / numLabels): a step
            ' of 0.05 gives floor(log10 0.05) = −2 and format f2, while any step of 1 or more
            ' gives f0.
            If exp < 0 Then
                exponent = "f" & Math.Abs(CInt(exp)).ToString
            Else
                exponent = "f0"
            End If

            'formatear el valor del máximo y el mínimo de los datos
            pTest = m_maxHeight.ToString(exponent)
            ps = grap.MeasureString(pTest, m_yAxis.axizFont)
            pTest1 = m_minHeight.ToString(exponent)
            pS1 = grap.MeasureString(pTest1, m_yAxis.axizFont)
            pBox = CInt(Math.Max(ps.Width, pS1.Width))
            maxPixels = Math.Max(m_yAxis.majorTickLength, m_yAxis.minorTickLength)
            ' Same margin rounding as OnPaint, here from the data's max and min heights instead of
            ' the visible range.
            controlPane.Margin.Left = CInt((pBox + maxPixels + 5) \ 10 + 1) * 10

            pTest = chartPane.xMax.ToString("f0")
            ps = grap.MeasureString(pTest, m_xAxis.axizFont)
            grap.Dispose()
            maxPixels = Math.Max(m_xAxis.majorTickLength, m_xAxis.minorTickLength)
            controlPane.Margin.Bottom = CInt((CInt(ps.Height) + maxPixels + 10) \ 10 + 1) * 10

            'calcular las dimensiones del área física donde se va a pintar la gráfica
            m_chartPane.pxLeft = CInt(controlPane.Rect.Left + controlPane.Margin.Left)
            m_chartPane.pxTop = CInt(controlPane.Rect.Top + controlPane.Margin.Top)
            ' Chart-area pixel size; configExtent divides by paneWidth and paneHeight, so they
            ' must be set before it runs.
            m_chartPane.paneWidth = CInt(controlPane.Rect.Width - controlPane.Margin.Left - controlPane.Margin.Right)
            m_chartPane.paneHeight = CInt(controlPane.Rect.Height - controlPane.Margin.Top - controlPane.Margin.Bottom)
            m_chartPane.pxRight = m_chartPane.pxLeft + m_chartPane.paneWidth
            m_chartPane.pxBottom = m_chartPane.pxTop + m_chartPane.paneHeight

            ' Z-scale mode is read before configExtent, which chooses between the fitted scaleY
            ' and userZScale times scaleX.
            m_chartPane.zScaleAuto = AppConfig.Settings.ZScaleAuto
            m_chartPane.userZScale = AppConfig.Settings.UserZScale

            configExtent()

            'Añadir símbolos a los perfiles que lo necesiten
            activeProfile = String.Empty
            ' activeProfile was just cleared, so it ends up holding the first item's name.
            For Each prof In m_ColProfiles
                Dim lname As String = prof.Name
                If activeProfile = String.Empty Then
                    activeProfile = lname
                End If

                'get the default colors for the symbol
                If ColSymbology.Contains(lname) = False Then
                    ' Entries already in ColSymbology are left untouched; only names without one
                    ' get random default colors and a circle symbol.
                    cl = New BaseLine(DrawingStyleParser.GetRandomColor(), 1.0F, True)
                    cf = New Fill(DrawingStyleParser.GetRandomColor())
                    cs = New Symbol(symbolType.Circle, DrawingStyleParser.GetRandomColor())
                    cs.Size = CSng(4.0F)
                    cs.Border = New BaseLine(Color.Black, 1.0F, True)
                    cs.Fill = New Fill(DrawingStyleParser.GetRandomColor(), DrawingStyleParser.GetRandomColor(), CSng(0.0F))
                    cs.pointVisible = 7
                    cs.labelFont = New Font("Arial", 8.0F)
                    cs.labelColor = Color.Red
                    cs.labelBackground = Color.Azure
                    cs.labelBorder = Color.Blue
                    cs.labelPrecision = 1
                    cs.labelBackDisplay = True
                    cs.labelVisible = 7
                    cs.Vertical = New BaseLine(Color.Blue, 1.0F, True)
                    cs.verticalVisible = 7
                    cs.visible = False
                    Select Case prof.Type
                        Case "Nodes"
                            ' Node-type profiles get point visibility 8 and hidden labels and
                            ' verticals, where other profiles use 7 for all three.
                            cs.pointVisible = 8
                            cs.labelVisible = 0
                            cs.verticalVisible = 0
                    End Select
                    ls = New profileSymbology(lname, cl, cf)
                    ls.Type = "Free"
                    ls.symbol = cs
                    ls.visible = True
                    ls.labelPoints = True
                    ls.layerSymbol = True
                    ' Stored under the profile's name, the key OnPaint and the other methods look
                    ' up.
                    ColSymbology.Add(ls, lname)
                End If


                'get a default symbols
                profileImage = createProfileImage(lname)

                'If the image already exists don't add a new one
                lprofile = New layerDef(lname, StringTable.sw(41447), profileImage)
                ' The layer list is checked by pName, so a listed name keeps its entry and
                ' position; new names are appended at the end, which OnPaint paints first, under
                ' the others.
                alreadyExists = False
                For Each ldef In m_colNames
                    If ldef.pName = lprofile.pName Then
                        alreadyExists = True
                        Exit For
                    End If
                Next
                If alreadyExists = False Then
                    m_colNames.Add(lprofile)
                End If
            Next

            ' Repaint so the new extent, scales and layers appear at once.
            Me.Refresh()

        Catch ex As Exception

            LogFile.ET_WriteLogEntry("Error: " & ex.Message & SpatialFunctions.ET_GetVerString, Me.Name & ".configChart ", False)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the X axis with fixed scale values (major 200, minor 5, no decimals, 8 labels) and
    ''' takes its font, colors, tick and grid styles from AppConfig. Tick line styles are always
    ''' Solid; grid line styles come from settings.
    ''' </summary>
    Private Sub configXAxis()
        Try
            m_xAxis = New AxisX
            m_xAxis.axizFont = AppConfig.Settings.AxisXFont
            m_xAxis.tColor = AppConfig.Settings.AxisXFontColor

            'determine the number of labels to show in terms of axiXFont and pane's width
            m_xAxis.majorScale = 200
            m_xAxis.minorScale = CInt(5)
            m_xAxis.decimals = CInt(0)
            m_xAxis.numLabels = 8
            m_xAxis.majorTick = New BaseLine(AppConfig.Settings.XmajorTickColor)
            m_xAxis.majorTick.style = Drawing2D.DashStyle.Solid
            m_xAxis.majorTickLength = AppConfig.Settings.XmajorTickLength
            m_xAxis.majorTick.visible = AppConfig.Settings.XmajorTickVisible

            m_xAxis.minorTick = New BaseLine(AppConfig.Settings.XminorTickColor)
            m_xAxis.minorTick.style = Drawing2D.DashStyle.Solid
            m_xAxis.minorTickLength = AppConfig.Settings.XminorTickLength
            m_xAxis.minorTick.visible = AppConfig.Settings.XminorTickVisible

            m_xAxis.majorGrid = New BaseLine(AppConfig.Settings.XmajorGridColor)
            m_xAxis.majorGrid.style = DrawingStyleParser.getDashStyle(AppConfig.Settings.XmajorGridStyle)
            m_xAxis.majorGrid.width = AppConfig.Settings.XmajorGridWidth
            m_xAxis.majorGrid.visible = AppConfig.Settings.XmajorGridVisible

            m_xAxis.minorGrid = New BaseLine(AppConfig.Settings.XminorGridColor)
            m_xAxis.minorGrid.style = DrawingStyleParser.getDashStyle(AppConfig.Settings.XminorGridStyle)
            m_xAxis.minorGrid.width = AppConfig.Settings.XminorGridWidth
            m_xAxis.minorGrid.visible = AppConfig.Settings.XminorGridVisible
        Catch ex As Exception
            LogFile.ET_WriteLogEntry("Error: " & ex.Message & SpatialFunctions.ET_GetVerString, Me.Name & ".configXAxis ", False)
        End Try
    End Sub

    ''' <summary>
    ''' Same construction for the Y axis from the Y settings; decimals 0 here sets the label format
    ''' OnPaint builds as "f0".
    ''' </summary>
    Private Sub configYAxis()
        Try

            m_yAxis = New AxisY
            m_yAxis.axizFont = AppConfig.Settings.AxisYFont
            m_yAxis.tColor = AppConfig.Settings.AxisYFontColor

            m_yAxis.majorScale = 200
            m_yAxis.minorScale = CInt(5)
            m_yAxis.decimals = CInt(0)

            'determine the number of labels to show in terms of axiYFont and pane's height
            m_yAxis.numLabels = 8
            m_yAxis.majorTick = New BaseLine(AppConfig.Settings.YmajorTickColor)
            m_yAxis.majorTick.style = Drawing2D.DashStyle.Solid
            m_yAxis.majorTick.visible = AppConfig.Settings.YmajorTickVisible
            m_yAxis.majorTickLength = AppConfig.Settings.YmajorTickLength

            m_yAxis.minorTick = New BaseLine(AppConfig.Settings.YminorTickColor)
            m_yAxis.minorTick.style = Drawing2D.DashStyle.Solid
            m_yAxis.minorTickLength = AppConfig.Settings.YminorTickLength
            m_yAxis.minorTick.visible = AppConfig.Settings.YminorTickVisible

            m_yAxis.majorGrid = New BaseLine(AppConfig.Settings.YmajorGridColor)
            m_yAxis.majorGrid.style = DrawingStyleParser.getDashStyle(AppConfig.Settings.YmajorGridStyle)
            m_yAxis.majorGrid.width = AppConfig.Settings.YmajorGridWidth
            m_yAxis.majorGrid.visible = AppConfig.Settings.YmajorGridVisible

            m_yAxis.minorGrid = New BaseLine(AppConfig.Settings.YminorGridColor)
            m_yAxis.minorGrid.style = DrawingStyleParser.getDashStyle(AppConfig.Settings.YminorGridStyle)
            m_yAxis.minorGrid.width = AppConfig.Settings.YminorGridWidth
            m_yAxis.minorGrid.visible = AppConfig.Settings.YminorGridVisible
        Catch ex As Exception
            LogFile.ET_WriteLogEntry("Error: " & ex.Message & SpatialFunctions.ET_GetVerString, Me.Name & ".configYAxis ", False)
        End Try
    End Sub

    ''' <summary>
    ''' Sets chartPane.xMin and xMax and the height range from the Profile items, the first seeding
    ''' the bounds and each later one widening them; pPoint items can then only widen the height
    ''' range, and pInter items are ignored. Example: profiles over 0–500 with heights 100–180 and
    ''' 0–650 with heights 90–150 give x 0–650 and heights 90–180. Without any Profile the x bounds
    ''' keep their previous values.
    ''' </summary>
    Public Sub calculateExtent()
        Dim item As Object
        Dim prof As Profile
        Dim lp As pPoint
        Dim contK As Integer
        Try
            contK = 0
            For Each item In m_ColProfiles
                If TypeOf item Is Profile Then
                    prof = CType(item, Profile)
                    ' contK counts only Profile items, so the first Profile seeds the bounds even
                    ' when items of other types come before it.
                    Select Case contK
                        Case 0  'the first profile
                            m_chartPane.xMin = CType(prof.MinStationing, Single)
                            m_chartPane.xMax = CType(prof.MaxStationing, Single)
                            m_minHeight = CType(prof.MinHeight, Single)
                            m_maxHeight = CType(prof.MaxHeight, Single)
                        Case Else
                            If prof.MinStationing < m_chartPane.xMin Then
                                m_chartPane.xMin = CType(prof.MinStationing, Single)
                            End If
                            If prof.MaxStationing > m_chartPane.xMax Then
                                m_chartPane.xMax = CType(prof.MaxStationing, Single)
                            End If
                            If prof.MinHeight < m_minHeight Then
                                m_minHeight = CType(prof.MinHeight, Single)
                            End If
                            If prof.MaxHeight > m_maxHeight Then
                                m_maxHeight = CType(prof.MaxHeight, Single)
                            End If
                    End Select
                    contK = contK + 1
                End If
            Next

            'in case no profiles are added to the colProfiles collected...
            If m_minHeight = 1.0E+9 Then m_minHeight = CType(0.0, Single)
            If m_maxHeight = -1.0E+9 Then
                m_maxHeight = m_minHeight + CType(1.0, Single)
            End If

            For Each item In m_ColProfiles
                If TypeOf item Is pPoint Then
                    lp = CType(item, pPoint)
                    ' A pPoint bound equal to -1.0E+9 is skipped, so it never moves the height
                    ' range.
                    If lp.MinHeight <> -1.0E+9 Then
                        If lp.MinHeight < m_minHeight Then
                            m_minHeight = CType(lp.MinHeight, Single)
                        End If
                    End If
                    If lp.MaxHeight <> -1.0E+9 Then
                        If lp.MaxHeight > m_maxHeight Then
                            m_maxHeight = CType(lp.MaxHeight, Single)
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            LogFile.ET_WriteLogEntry("Error: " & ex.Message & SpatialFunctions.ET_GetVerString, Me.Name & ".calculateExtent ", False)
        End Try
    End Sub
    ''' <summary>
    ''' Turns the height range into the displayed Y range and fits both scales. It pads the range by
    ''' 10 percent, rounds it out to multiples of a power of ten, sets chartBase, computes scaleX,
    ''' scaleY and the zoom limits, and sets offsets that put station 0 at the left edge and the
    ''' lowest value at the bottom edge. Callers set paneWidth, paneHeight and zScaleAuto before
    ''' calling.
    ''' </summary>
    Public Sub configExtent()
        Try
            Dim exp, factor As Double
            Dim yMax, yMin As Single
            Dim num1, num2 As Double
            Dim margin As Single
            Dim modYMin, modYMax As Single

            'ep.3.2.1 agranda el rango de Y de manera que los datos representados no están pegados ni al eje X ni al frontal.
            margin = (m_maxHeight - m_minHeight) * 0.1F
            modYMin = m_minHeight - margin
            modYMax = m_maxHeight + margin

            'ep.3.2.2 calcula el factor de escala en la direcon Y para el tipo de unidades trabajadas
            '                se calcula como log base 10
            exp = Math.Floor(Math.Log10(margin))
            ' Example: heights 100 to 400 give margin 30, padded range 70 to 430, exp =
            ' floor(log10 30) = 1 and factor 10. yMin becomes 70 and yMax 440: the max is floored
            ' to 43 and one step added, so yMax is strictly above the padded max even when that is
            ' already a multiple.
            factor = Math.Pow(10, exp)

            'ep.3.2.3 a partir de los limites Y existentes y del valor redondeado del factor de escala, 
            '                se calculan los valores para el redondeo del rango Y para estar en multiplos locales
            'Si el valor actual del mínimo Y no es múltiplo de la escala entonces
            '                lo redondea hasta el múltiplo menor consecutivo.
            num1 = Math.Floor(modYMin / factor)
            yMin = CType(num1 * factor, Single)

            'Si el valor actual del máximo Y no es múltiplo de la escala entonces
            '                lo redondea hasta el múltiplo mayor consecutivo
            num2 = Math.Floor(modYMax / factor)
            yMax = CType((num2 + 1) * factor, Single)

            m_chartPane.yMin = CType(yMin, Single)
            m_chartPane.yMax = CType(yMax, Single)

            'ep 3.2.4 calculo del chardBase
            'Define el chartBase en rectangulares o el ObserverOffset en observer projections
            If AppConfig.Settings.ChartBaseAuto = True Then
                ' Automatic chartBase is the rounded yMin, so filled profiles reach the bottom of
                ' the Y range; otherwise the fixed setting is used, and the range below is widened
                ' to include it.
                m_chartPane.chartBase = m_chartPane.yMin
            Else
                m_chartPane.chartBase = AppConfig.Settings.ChartBase
            End If

            ' scaleX uses xMax rather than xMax − xMin, so station 0 sits at the left edge with
            ' offsetX 0: 600 px over xMax 650 gives about 0.923 px per unit.
            m_chartPane.scaleX = m_chartPane.paneWidth / m_chartPane.xMax

            Dim max, min As Double
            '                y limites minimo y maximo
            max = Math.Max(m_chartPane.yMax, m_chartPane.chartBase)
            '                calcular el rango adicionando el valor del chartBase si fuera necesario
            min = Math.Min(m_chartPane.yMin, m_chartPane.chartBase)

            ' Auto mode fits max − min, which includes chartBase, into paneHeight: 300 px over 70
            ' to 440 gives about 0.81 px per unit. Otherwise scaleY is userZScale times scaleX, a
            ' fixed vertical exaggeration that may not fit the pane.
            If m_chartPane.zScaleAuto = True Then
                m_chartPane.scaleY = m_chartPane.paneHeight / (max - min)
            Else
                m_chartPane.scaleY = m_chartPane.userZScale * m_chartPane.scaleX
            End If
            ' The zoom band is tied to this fitted scale, so ApplyZoom allows up to 1000 times in
            ' or out from the full view.
            m_zoomMaxValue = m_chartPane.scaleX * 1000
            m_zoomMinValue = m_chartPane.scaleX / 1000

            m_chartPane.offsetX = 0.0
            ' offsetY = min·scaleY makes height min land on pxTop + paneHeight, the bottom edge,
            ' in the paint matrix.
            m_chartPane.offsetY = CType(min * m_chartPane.scaleY, Single)

            'to refresh the chart
            Me.Refresh()
        Catch ex As Exception
            LogFile.ET_WriteLogEntry("Error: " & ex.Message & SpatialFunctions.ET_GetVerString, Me.Name & ".configExtent ", False)
        End Try
    End Sub
    ''' <summary>
    ''' Widens the stored height range to include the given bounds, then repeats configExtent's Y
    ''' padding, rounding, chartBase and scaleY steps and repaints. scaleX, offsetX and the zoom
    ''' limits keep their values, so the horizontal view stays where it is. The range only grows:
    ''' bounds inside the current range change nothing in it.
    ''' </summary>
    Public Sub configAnimationExtent(ByVal minHeight As Single, ByVal maxHeight As Single)
        Try
            If minHeight < Me.m_minHeight Then
                Me.m_minHeight = minHeight
            End If
            If maxHeight > Me.m_maxHeight Then
                Me.m_maxHeight = maxHeight
            End If

            Dim exp, factor As Double
            Dim yMax, yMin As Single
            Dim num1, num2 As Double
            Dim margin As Single
            Dim modYMin, modYMax As Single

            'ep.3.2.1 agranda el rango de Y de manera que los datos representados no están pegados ni al eje X ni al frontal.
            margin = (m_maxHeight - m_minHeight) * 0.1F
            modYMin = m_minHeight - margin
            modYMax = m_maxHeight + margin

            'ep.3.2.2 calcula el factor de escala en la direcon Y para el tipo de unidades trabajadas
            '                se calcula como log base 10
            exp = Math.Floor(Math.Log10(margin))
            factor = Math.Pow(10, exp)

            'ep.3.2.3 a partir de los limites Y existentes y del valor redondeado del factor de escala, 
            '                se calculan los valores para el redondeo del rango Y para estar en multiplos locales
            'Si el valor actual del mínimo Y no es múltiplo de la escala entonces
            '                lo redondea hasta el múltiplo menor consecutivo.
            num1 = Math.Floor(modYMin / factor)
            yMin = CType(num1 * factor, Single)

            'Si el valor actual del máximo Y no es múltiplo de la escala entonces
            '                lo redondea hasta el múltiplo mayor consecutivo
            num2 = Math.Floor(modYMax / factor)
            yMax = CType((num2 + 1) * factor, Single)

            m_chartPane.yMin = CType(yMin, Single)
            m_chartPane.yMax = CType(yMax, Single)

            'ep 3.2.4 calculo del chardBase
            'Define el chartBase en rectangulares o el ObserverOffset en observer projections
            If AppConfig.Settings.ChartBaseAuto = True Then
                m_chartPane.chartBase = m_chartPane.yMin
            Else
                m_chartPane.chartBase = AppConfig.Settings.ChartBase
            End If

            Dim max2, min2 As Double
            '                y limites minimo y maximo
            max2 = Math.Max(m_chartPane.yMax, m_chartPane.chartBase)
            '                calcular el rango adicionando el valor del chartBase si fuera necesario
            min2 = Math.Min(m_chartPane.yMin, m_chartPane.chartBase)

            If m_chartPane.zScaleAuto = True Then
                m_chartPane.scaleY = m_chartPane.paneHeight / (max2 - min2)
            Else
                m_chartPane.scaleY = m_chartPane.userZScale * m_chartPane.scaleX
            End If

            ' Bottom edge again shows the lower of the rounded yMin and chartBase, as in
            ' configExtent.
            m_chartPane.offsetY = CType(min2 * m_chartPane.scaleY, Single)

            'to refresh the chart
            Me.Refresh()
        Catch ex As Exception
            LogFile.ET_WriteLogEntry("Error: " & ex.Message & SpatialFunctions.ET_GetVerString, Me.Name & ".configExtent ", False)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a layer by runtime type, each under its Name. Profile and pPoint items get default
    ''' symbology when none exists, a legend image and a layer entry at index 0, and then the extent
    ''' is rebuilt. pInter items are first passed with their surface Profile to
    ''' SurfaceLayerHelpers.InterpolateProfile, and the extent is left as is. A name already in
    ''' ColProfiles is not added again, though for Profile and pPoint the extent is still
    ''' recomputed.
    ''' </summary>
    Public Sub addProfile(ByRef newProfile As Object)
        Try
            Dim prof As Profile
            Dim lp As pPoint
            Dim inter As pInter
            Dim ldef As layerDef
            Dim profileImage As Bitmap
            Dim cl As BaseLine
            Dim cf As Fill
            Dim cs As Symbol
            Dim ls As profileSymbology


            If TypeOf newProfile Is Profile Then
                prof = CType(newProfile, Profile)
                If m_ColProfiles.Contains(prof.Name) = False Then
                    m_ColProfiles.Add(prof, prof.Name)
                    'Update max and min values with the new profile
                    If prof.MinHeight < m_minHeight Then
                        m_minHeight = CType(prof.MinHeight, Single)
                    End If
                    If prof.MaxHeight > m_maxHeight Then
                        m_maxHeight = CType(prof.MaxHeight, Single)
                    End If
                    ' Symbology is created only when the name has none; removeProfile leaves
                    ' symbology in place, so a re-added name gets its earlier style back.
                    If ColSymbology.Contains(prof.Name) = False Then
                        cl = New BaseLine(DrawingStyleParser.GetRandomColor(), 1.0F, True)
                        cf = New Fill(DrawingStyleParser.GetRandomColor())
                        cs = New Symbol(symbolType.Circle, DrawingStyleParser.GetRandomColor())
                        cs.Size = CSng(4.0F)
                        cs.Border = New BaseLine(Color.Black, 1.0F, True)
                        cs.Fill = New Fill(DrawingStyleParser.GetRandomColor(), DrawingStyleParser.GetRandomColor(), CSng(0.0F))
                        cs.pointVisible = 7
                        cs.labelFont = New Font("Arial", 8.0F)
                        cs.labelColor = Color.Red
                        cs.labelBackground = Color.Azure
                        cs.labelBorder = Color.Blue
                        cs.labelPrecision = 1
                        cs.labelBackDisplay = True
                        cs.labelVisible = 7
                        cs.Vertical = New BaseLine(Color.Blue, 1.0F, True)
                        cs.verticalVisible = 7
                        cs.visible = False
                        ' Label position 3 is set here and for the other types in this method, but
                        ' not in configChart's defaults.
                        cs.labelPosition = 3
                        ls = New profileSymbology(prof.Name, cl, cf)
                        ls.Type = "Free"
                        ls.symbol = cs
                        ls.visible = True
                        ls.labelPoints = True
                        ls.layerSymbol = True
                        ColSymbology.Add(ls, prof.Name)
                    End If
                    profileImage = createProfileImage(prof.Name)

                    'If the image already exists don't add a new one
                    ldef = New layerDef(prof.Name, StringTable.sw(41447), profileImage)
                    ' Contains relies on layerDef's own equality, unlike configChart's loop over
                    ' pName. Index 0 makes the new layer paint last, on top.
                    If m_colNames.Contains(ldef) = False Then
                        'insert in first position
                        m_colNames.Insert(0, ldef)
                    End If
                End If
                ' Runs even when the name was already present, so the view is refitted to all
                ' Profile and pPoint items on every call.
                calculateExtent()
                configExtent()
            ElseIf TypeOf newProfile Is pPoint Then
                lp = CType(newProfile, pPoint)
                If m_ColProfiles.Contains(lp.Name) = False Then
                    m_ColProfiles.Add(lp, lp.Name)

                    If ColSymbology.Contains(lp.Name) = False Then
                        Dim ps As profileSymbology = Nothing
                        ' Symbology by pPoint Type, the same three keys OnPaint dispatches on. For
                        ' any other Type ps stays Nothing and Nothing is stored, so the layer
                        ' draws nothing and its legend image is blank.
                        Select Case lp.Type
                            Case StringTable.sw(41281)
                                Dim definePoint As Symbol
                                Dim interLine As BaseLine
                                Dim interFill As Fill
                                definePoint = New Symbol(symbolType.Circle, DrawingStyleParser.GetRandomColor())
                                interLine = New BaseLine(DrawingStyleParser.GetRandomColor(), 1.0F, True)
                                interFill = New Fill(DrawingStyleParser.GetRandomColor())

                                definePoint.Size = CSng(4.0F)
                                definePoint.Border = New BaseLine(Color.Black, 1.0F, True)
                                definePoint.Fill = New Fill(DrawingStyleParser.GetRandomColor(), DrawingStyleParser.GetRandomColor(), CSng(0.0F))
                                ' For this Type point and label visibility are 1 and the vertical
                                ' line is off; the other two types use 7 for all three.
                                definePoint.pointVisible = 1
                                definePoint.labelFont = New Font("Arial", 8.0F)
                                definePoint.labelColor = Color.Red
                                definePoint.labelBackground = Color.Azure
                                definePoint.labelBorder = Color.Blue
                                definePoint.labelPrecision = 1
                                definePoint.labelBackDisplay = True
                                definePoint.labelVisible = 1
                                definePoint.Vertical = New BaseLine(Color.Blue, 1.0F, True)
                                definePoint.verticalVisible = 0
                                definePoint.labelPosition = 3

                                ps = New profileSymbology(lp.Name, interLine, interFill)
                                ps.Type = "Points"
                                ps.symbol = definePoint
                                ps.visible = True
                                ps.labelPoints = False

                            Case StringTable.sw(41292)
                                Dim definePoint As Symbol
                                Dim interLine As BaseLine
                                Dim interFill As Fill
                                interLine = New BaseLine(DrawingStyleParser.GetRandomColor(), 1.0F, True)
                                interFill = New Fill(DrawingStyleParser.GetRandomColor())
                                definePoint = New Symbol(symbolType.Circle, DrawingStyleParser.GetRandomColor())

                                definePoint.Size = CSng(4.0F)
                                definePoint.Border = New BaseLine(Color.Black, 1.0F, True)
                                definePoint.Fill = New Fill(DrawingStyleParser.GetRandomColor(), DrawingStyleParser.GetRandomColor(), CSng(0.0F))
                                definePoint.pointVisible = 7
                                definePoint.labelFont = New Font("Arial", 8.0F)
                                definePoint.labelColor = Color.Red
                                definePoint.labelBackground = Color.Azure
                                definePoint.labelBorder = Color.Blue
                                definePoint.labelPrecision = 1
                                definePoint.labelBackDisplay = True
                                definePoint.labelVisible = 7
                                definePoint.Vertical = New BaseLine(Color.Blue, 1.0F, True)
                                definePoint.verticalVisible = 7
                                definePoint.labelPosition = 3

                                ps = New profileSymbology(lp.Name, interLine, interFill)
                                ps.Type = "Lines"
                                ps.symbol = definePoint
                                ps.visible = True
                                ps.labelPoints = False

                            Case StringTable.sw(41301)
                                Dim interLine As BaseLine
                                Dim interFill As Fill
                                interLine = New BaseLine(DrawingStyleParser.GetRandomColor(), 1.0F, True)
                                interFill = New Fill(DrawingStyleParser.GetRandomColor())

                                Dim definePoint As Symbol
                                definePoint = New Symbol(symbolType.Circle, DrawingStyleParser.GetRandomColor())
                                definePoint.Size = CSng(4.0F)
                                definePoint.Border = New BaseLine(Color.Black, 1.0F, True)
                                definePoint.Fill = New Fill(DrawingStyleParser.GetRandomColor(), DrawingStyleParser.GetRandomColor(), CSng(0.0F))
                                definePoint.pointVisible = 7
                                definePoint.labelFont = New Font("Arial", 8.0F)
                                definePoint.labelColor = Color.Red
                                definePoint.labelBackground = Color.Azure
                                definePoint.labelBorder = Color.Blue
                                definePoint.labelPrecision = 1
                                definePoint.labelBackDisplay = True
                                definePoint.labelVisible = 7
                                definePoint.Vertical = New BaseLine(Color.Blue, 1.0F, True)
                                definePoint.verticalVisible = 7
                                definePoint.labelPosition = 3

                                ps = New profileSymbology(lp.Name, interLine, interFill)
                                ps.Type = "Bars"
                                ps.symbol = definePoint
                                ps.visible = True
                                ps.labelPoints = False
                        End Select
                        ColSymbology.Add(ps, lp.Name)
                    End If
                    profileImage = createProfileImage(lp.Name)

                    'If the image already exists don't add a new one
                    ldef = New layerDef(lp.Name, StringTable.sw(41281), profileImage)
                    If m_colNames.Contains(ldef) = False Then
                        'insert in first position
                        m_colNames.Insert(0, ldef)
                    End If
                End If
                calculateExtent()
                configExtent()
            ElseIf TypeOf newProfile Is pInter Then
                inter = CType(newProfile, pInter)

                Dim pInterImage As Bitmap
                Dim pInterLayer As layerDef
                If m_ColProfiles.Contains(inter.Name) = False Then
                    Dim sprofile As Profile
                    ' The surface Profile must already be in ColProfiles under inter.Surface; a
                    ' missing key or a non-Profile item throws here, and nothing is added.
                    sprofile = CType(Me.m_ColProfiles.Item(inter.Surface), Profile)
                    Call SurfaceLayerHelpers.InterpolateProfile(inter, sprofile)
                    m_ColProfiles.Add(inter, inter.Name)
                    If ColSymbology.Contains(inter.Name) = False Then
                        Dim definePoint As Symbol
                        Dim interLine As BaseLine
                        Dim interFill As Fill
                        ' Line width 3 for interpolated layers, against 1 for the other defaults.
                        interLine = New BaseLine(DrawingStyleParser.GetRandomColor(), 3.0F, True)
                        interFill = New Fill(DrawingStyleParser.GetRandomColor())
                        definePoint = New Symbol(symbolType.Circle, DrawingStyleParser.GetRandomColor())

                        definePoint.Size = CSng(4.0F)
                        definePoint.Border = New BaseLine(Color.Black, 1.0F, True)
                        definePoint.Fill = New Fill(DrawingStyleParser.GetRandomColor(), DrawingStyleParser.GetRandomColor(), CSng(0.0F))
                        definePoint.pointVisible = 7
                        definePoint.labelFont = New Font("Arial", 8.0F)
                        definePoint.labelColor = Color.Red
                        definePoint.labelBackground = Color.Azure
                        definePoint.labelBorder = Color.Blue
                        definePoint.labelPrecision = 1
                        definePoint.labelBackDisplay = True
                        definePoint.labelVisible = 7
                        definePoint.Vertical = New BaseLine(Color.Blue, 1.0F, True)
                        definePoint.verticalVisible = 7
                        definePoint.labelPosition = 3

                        Dim ps As profileSymbology = New profileSymbology(inter.Name, interLine, interFill)
                        ' Symbology Type copies inter.Type, where the other branches use fixed
                        ' type words.
                        ps.Type = inter.Type
                        ps.symbol = definePoint
                        ps.visible = True
                        ps.labelPoints = False
                        ps.layerSymbol = True
                        ColSymbology.Add(ps, inter.Name)
                    End If

                    pInterImage = createProfileImage(inter.Name)

                    'If the image already exists don't add a new one
                    pInterLayer = New layerDef(inter.Name, StringTable.sw(41589), pInterImage)
                    If m_colNames.Contains(pInterLayer) = False Then
                        'insert in first position
                        m_colNames.Insert(0, pInterLayer)
                    End If
                End If
            End If
        Catch ex As Exception
            LogFile.ET_WriteLogEntry("Error: " & ex.Message & SpatialFunctions.ET_GetVerString, Me.Name & ".addProfile ", False)
        End Try
    End Sub

    ''' <summary>
    ''' Removes a layer's data and its legend entry and clears activeProfile when it pointed there;
    ''' the symbology and label-point list for the name stay. The extent is rebuilt and the chart
    ''' repainted even when the name was not present.
    ''' </summary>
    Public Sub removeProfile(ByVal prName As String)
        Dim lp As layerDef
        Dim ldef As layerDef

        Try
            If Me.m_ColProfiles.Contains(prName) = True Then
                m_ColProfiles.Remove(prName)

                ' lp stays Nothing when no legend entry has the name; List.Remove then finds
                ' nothing and the list is unchanged.
                lp = Nothing
                For Each ldef In m_colNames
                    If ldef.pName = prName Then
                        lp = ldef
                        Exit For
                    End If
                Next
                m_colNames.Remove(lp)
                If activeProfile = prName Then
                    activeProfile = String.Empty
                End If
            End If
            ' Extent is rebuilt from the remaining items, so the view can shrink back after a
            ' large layer goes.
            calculateExtent()
            configExtent()
            Me.Refresh()
        Catch ex As Exception
            LogFile.ET_WriteLogEntry("Error: " & ex.Message & SpatialFunctions.ET_GetVerString, Me.Name & ".removeProfile ", False)
        End Try
    End Sub

    ''' <summary>
    ''' The 16 by 16 legend image of a layer, drawn with its symbology: a filled ground outline for
    ''' a Profile, the symbol, a vertical line or a bar for a pPoint by its type, a line (or the
    ''' symbol for points) for a pInter. A name without symbology gives a blank image.
    ''' </summary>
    Public Function createProfileImage(ByVal prName As String) As Bitmap
        Dim bmp As New Bitmap(16, 16)
        Try
            Using g As Graphics = Graphics.FromImage(bmp)
                ' Cleared to transparent, so only the drawn shape shows in the legend icon.
                g.Clear(Color.Transparent)
                ' Checked before any cast, so an unknown name yields the blank bitmap instead of
                ' an exception.
                If m_ColSymbology Is Nothing OrElse Not m_ColSymbology.Contains(prName) Then Return bmp
                Dim ls As profileSymbology = CType(m_ColSymbology.Item(prName), profileSymbology)
                If ls Is Nothing Then Return bmp
                Dim item As Object = Nothing
                If m_ColProfiles IsNot Nothing AndAlso m_ColProfiles.Contains(prName) Then item = m_ColProfiles.Item(prName)
                Dim kind As String = ls.Type
                ' A pPoint's or pInter's own Type overrides the symbology Type when picking the
                ' shape.
                If TypeOf item Is pPoint Then kind = CType(item, pPoint).Type
                If TypeOf item Is pInter Then kind = CType(item, pInter).Type

                ' An item missing from ColProfiles falls to the ground outline as well.
                If TypeOf item Is Profile OrElse item Is Nothing Then
                    Dim ground() As PointF = {New PointF(0, 15), New PointF(0, 10), New PointF(4, 6), New PointF(8, 9),
                                              New PointF(12, 3), New PointF(15, 5), New PointF(15, 15)}
                    Using path As New Drawing2D.GraphicsPath
                        path.AddPolygon(ground)
                        If ls.fill IsNot Nothing Then ls.fill.Draw(g, path)
                        If ls.line IsNot Nothing Then ls.line.Draw(g, path)
                    End Using
                ElseIf kind = StringTable.sw(41281) AndAlso ls.symbol IsNot Nothing Then
                    Dim size As Single = ls.symbol.Size
                    ' Symbol size is capped at 6 to fit the 16-pixel icon, then restored so the
                    ' chart keeps the configured size.
                    ls.symbol.Size = Math.Min(size, 6.0F)
                    ls.symbol.Draw(g, New Point(8, 8))
                    ls.symbol.Size = size
                ElseIf kind = StringTable.sw(41301) Then
                    ' Bar icon: an 8 by 14 rectangle centered horizontally.
                    Dim r As New RectangleF(4, 1, 8, 14)
                    If ls.fill IsNot Nothing Then ls.fill.Draw(g, r)
                    If ls.line IsNot Nothing Then ls.line.Draw(g, r)
                ElseIf ls.line IsNot Nothing Then
                    Dim pts() As PointF
                    ' pPoint lines are shown vertical, pInter lines horizontal.
                    If TypeOf item Is pPoint Then
                        pts = {New PointF(8, 1), New PointF(8, 15)}
                    Else
                        pts = {New PointF(1, 8), New PointF(15, 8)}
                    End If
                    Dim w As Single = ls.line.width
                    ' Line width is capped at 4 for the icon and restored after drawing.
                    ls.line.width = Math.Min(w, 4.0F)
                    ls.line.Draw(g, pts)
                    ls.line.width = w
                End If
            End Using
        Catch ex As Exception
            LogFile.ET_WriteLogEntry("Error: " & ex.Message & SpatialFunctions.ET_GetVerString, Me.Name & ".createProfileImage ", False)
        End Try
        ' The bitmap is returned even after a logged error, blank or partly drawn.
        Return bmp
    End Function
#Region "zoom + and zoom - + pan"
    ''' <summary>
    ''' Wheel zoom anchored at the pointer: posX and posY are the pointer's distance from the
    ''' chart's left and bottom edges, which ApplyZoom keeps fixed. A forward notch (Delta &gt; 0)
    ''' scales by m_zoomScaleStep, any other by its reciprocal: with a step of 1.25, in by 1.25 and
    ''' out by 0.8.
    ''' </summary>
    Private Sub zoommouseScroll(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        'fixed zoom to every xy
        Dim posX, posY As Single
        Dim steps As Double

        Try
            posX = e.X - chartPane.pxLeft
            posY = chartPane.pxBottom - e.Y

            If e.Delta > 0 Then steps = CDbl(m_zoomScaleStep)
            If e.Delta <= 0 Then steps = CDbl(1 / m_zoomScaleStep)
            ' The same factor is passed for both axes; with zScaleAuto off ApplyZoom ignores the Y
            ' factor and keeps zScale.
            ApplyZoom(posX, posY, steps, steps)
            Me.Refresh()
        Catch ex As Exception
            LogFile.ET_WriteLogEntry("Error: " & ex.Message & SpatialFunctions.ET_GetVerString, Me.Name & ".zoommouseScroll ", False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns to the full view from the current yMin, yMax and chartBase with configExtent's scale
    ''' and offset formulas, without redoing the Y rounding or the zoom limits.
    ''' </summary>
    Public Sub zoomAll()
        Dim max, min As Double
        Try
            m_chartPane.scaleX = m_chartPane.paneWidth / m_chartPane.xMax
            '                y limites minimo y maximo
            max = Math.Max(m_chartPane.yMax, m_chartPane.chartBase)
            '                calcular el rango adicionando el valor del chartBase si fuera necesario
            min = Math.Min(m_chartPane.yMin, m_chartPane.chartBase)
            If m_chartPane.zScaleAuto = True Then
                m_chartPane.scaleY = m_chartPane.paneHeight / (max - min)
            Else
                m_chartPane.scaleY = m_chartPane.userZScale * m_chartPane.scaleX
            End If

            m_chartPane.offsetX = 0.0
            ' Puts the lower of yMin and chartBase on the bottom edge, as configExtent does.
            m_chartPane.offsetY = CType(min * m_chartPane.scaleY, Single)
            Me.Refresh()
        Catch ex As Exception
            LogFile.ET_WriteLogEntry("Error: " & ex.Message & SpatialFunctions.ET_GetVerString, Me.Name & ".chartzoomAll ", False)
        End Try
    End Sub
#End Region

#Region "Identify"
    ''' <summary>
    ''' Identify at a clicked pixel: converts X to a station, finds the active profile's height and
    ''' percent gradient there, and draws a labeled point straight onto the control. It then calls
    ''' GraphicElementHelpers.ShowStationOnMap with the station. The drawing is made outside
    ''' OnPaint, so the next Refresh removes it.
    ''' </summary>
    Private Sub mouseclickIdentify(ByRef point As Point)
        Dim zyX As Double
        Dim labPh As profPoint
        Dim labName As String
        Dim labPhiGradient As String
        Dim AP As Profile
        Dim ls As profileSymbology
        Dim xpoint, zpoint As Double
        Dim pxFactor As Double
        Dim pA, pC As profPoint
        Dim grap As Graphics
        Dim labelPs As List(Of profPoint)
        Dim label As String
        Dim pl As profPoint
        Dim matrix As Drawing2D.Matrix

        Try
            'get the distance from the profiles to the individual point in pixels
            '                transform the coordinate of the individual point to the chart system
            zyX = (CType(point.X, Single) - chartPane.pxLeft - chartPane.offsetX) / chartPane.scaleX

            '                The profile is identified if and only if the X transform coordinate is between the X starting
            '                and X ending profile coordinates
            If zyX < chartPane.xMin OrElse zyX > chartPane.xMax Then
                ' zyX inverts the matrix's X mapping: a click at 152 px with pxLeft 60, offsetX 0
                ' and scaleX 2 gives station 46. Clicks outside xMin to xMax return here without
                ' drawing.
                Exit Sub
            End If

            'if there is an active profile
            If ColProfiles.Contains(Me.activeProfile) = True Then
                ' The active profile is read as a Profile and its symbology by the same name.
                AP = CType(ColProfiles(Me.activeProfile), Profile)
                ls = CType(ColSymbology.Item(Me.activeProfile), profileSymbology)

                If ls.visible = True Then
                    labPhiGradient = String.Empty
                    labName = String.Empty
                    ' labPh tracks the last vertex before the station; the first vertex beyond it
                    ' ends the walk with linear interpolation. Example: vertices (40, 100) and
                    ' (50, 105) at station 46 give slope 0.5, Z 103.0 and gradient 50.0, the slope
                    ' in percent.
                    For Each pA In AP.pointList
                        If zyX > pA.Station Then
                            labPh = pA
                        ElseIf zyX = pA.Station Then
                            'si el punto está en el vértice de la línea
                            xpoint = pA.Height
                            ' On an exact vertex hit the vertex height is used and both label
                            ' texts stay empty.
                            Exit For
                        Else
                            '                        --  zij = Zip + xpj *(Ziq -Zip)/(xiq - xip)
                            pC = pA
                            ' If either neighbor has the -1000000000.0 height, the point is placed
                            ' on chartBase and both texts read N/A.
                            If pC.Height <> -1000000000.0 And labPh.Height <> -1000000000.0 Then
                                pxFactor = (pC.Height - labPh.Height) / (pC.Station - labPh.Station)
                                xpoint = pxFactor * (zyX - labPh.Station) + labPh.Height
                                zpoint = pxFactor * 100
                                labPhiGradient = xpoint.ToString("f1")
                                labName = zpoint.ToString("f1")
                            Else
                                xpoint = chartPane.chartBase
                                zpoint = 0
                                labPhiGradient = "N/A"
                                labName = "N/A"
                            End If
                            Exit For
                        End If
                    Next

                    '                Pinta el punto fijo
                    grap = Me.CreateGraphics
                    labelPs = New List(Of profPoint)
                    ' labPhiGradient carries the Z text and labName the gradient text, as these
                    ' label lines show.
                    label = "X: " & zyX.ToString("f1") & vbCrLf
                    label = label & "Z: " & labPhiGradient & vbCrLf
                    label = label & "Gradient: " & labName
                    pl = New profPoint
                    ' Same data-to-pixel matrix as OnPaint, rebuilt here because this drawing
                    ' happens outside a paint.
                    matrix = New Matrix(CSng(m_chartPane.scaleX), 0, 0, CSng(-m_chartPane.scaleY), CSng(m_chartPane.pxLeft + m_chartPane.offsetX), CSng(m_chartPane.pxTop + m_chartPane.paneHeight) + m_chartPane.offsetY)
                    pl.Station = CType(zyX, Single)
                    pl.Height = CType(xpoint, Single)
                    pl.Type = 0
                    labelPs.Add(pl)

                    ' Same clip as OnPaint, so the marker cannot spill over the axes or margins.
                    grap.SetClip(New RectangleF(CType(m_chartPane.pxLeft + 1, Single), CType(m_chartPane.pxTop, Single), CType(m_chartPane.paneWidth - 1, Single), CType(m_chartPane.paneHeight, Single)))
                    ls.symbol.DrawLabelPoints(grap, labelPs, matrix, chartPane.chartBase, label)
                    grap.ResetClip()
                    ' Graphics and matrix are disposed right after drawing; nothing of this marker
                    ' is kept in the chart's state.
                    grap.Dispose()
                    matrix.Dispose()

                    Call GraphicElementHelpers.ShowStationOnMap(WindowInterop.ProfileForm.pPolyline, zyX, "Identify")
                Else
                    MsgBox("The active profile is not visible.", MsgBoxStyle.OkOnly)
                End If
            Else
                Dim result As MsgBoxResult
                result = MsgBox("Need to define at least one profile" & vbCrLf & "that implements the Identify tool.", MsgBoxStyle.OkOnly)
            End If
        Catch ex As Exception
            LogFile.ET_WriteLogEntry("Error: " & ex.Message & SpatialFunctions.ET_GetVerString, Me.Name & ".chartmouseclick ", False)
        End Try
    End Sub
#End Region

#Region "Measure"
    ''' <summary>
    ''' Adds a label point at station zyX to each visible Profile whose symbology has labelPoints
    ''' set, with the height taken from the vertices around zyX, then repaints. Each call appends,
    ''' so repeated calls at the same station add repeated points. A profile gets no point when zyX
    ''' lies beyond its last vertex.
    ''' </summary>
    Friend Sub UpdateLabelPoints(ByRef zyX As Double)
        Dim item As Object
        Dim prof As Profile
        Dim ls As profileSymbology
        Dim pA, pB, pC As profPoint
        Dim labPh As profPoint
        Dim pyGradient As Double
        Dim pxGradient As Double
        Dim pzGradient As Double
        Dim newPoint As profPoint
        Dim listPoints As List(Of profPoint)
        Dim newList As List(Of profPoint)

        Try
            '                zij = zip + (xpj - xip) * (ziq - zip) / (xiq - xip)
            For Each item In Me.m_ColProfiles
                If TypeOf item Is Profile Then
                    prof = CType(item, Profile)
                    ls = CType(ColSymbology(prof.Name), profileSymbology)
                    ' Hidden layers and layers without labelPoints are skipped, so they never gain
                    ' label points from a measure.
                    If ls.visible And ls.labelPoints Then
                        Dim found As Boolean = False
                        For Each pA In prof.pointList
                            If zyX > pA.Station Then
                                labPh = pA
                            ElseIf zyX = pA.Station Then
                                pB = pA
                                ' On an exact vertex hit the vertex's own height is used, with the
                                ' gradient taken from the previous vertex; a no-data neighbor lets
                                ' the walk move on to the next vertex.
                                If pB.Height <> -1000000000.0 And labPh.Height <> -1000000000.0 Then
                                    pxGradient = (pB.Height - labPh.Height) / (pB.Station - labPh.Station)
                                    pyGradient = pA.Height
                                    pzGradient = pxGradient * 100
                                    found = True
                                    Exit For
                                End If
                            Else
                                pC = pA
                                If pC.Height <> -1000000000.0 And labPh.Height <> -1000000000.0 Then
                                    pxGradient = (pC.Height - labPh.Height) / (pC.Station - labPh.Station)
                                    ' Interpolated height labPh.Height + slope·(zyX −
                                    ' labPh.Station): vertices (40, 100) and (50, 105) at zyX 46
                                    ' give 103.
                                    pyGradient = pxGradient * (zyX - labPh.Station) + labPh.Height
                                    pzGradient = pxGradient * 100
                                    found = True
                                    Exit For
                                End If
                            End If
                        Next

                        If found Then
                            newPoint.Station = CType(zyX, Single)
                            newPoint.Height = CType(pyGradient, Single)
                            newPoint.Type = 0
                            ' Lists are created on first use under the profile name, so
                            ' ColLabelPoints gains keys only for profiles that received a point.
                            If m_ColLabelPoints.Contains(prof.Name) Then
                                listPoints = CType(m_ColLabelPoints(prof.Name), List(Of profPoint))
                                listPoints.Add(newPoint)
                            Else
                                newList = New List(Of profPoint)
                                newList.Add(newPoint)
                                m_ColLabelPoints.Add(newList, prof.Name)
                            End If
                        End If
                    End If
                End If
            Next
            Me.Refresh()

        Catch ex As Exception
            LogFile.ET_WriteLogEntry("Error: " & ex.Message & SpatialFunctions.ET_GetVerString, Me.Name & ".UpdateLabelPoints ", False)
        End Try
    End Sub

    ''' <summary>
    ''' Removes one label point by its position in the profile's list, then repaints. An index
    ''' outside the list throws and is logged; an unknown profile name does nothing.
    ''' </summary>
    Private Sub RemoveLabelPoint(ByVal profileName As String, ByVal index As Integer)
        Try
            If m_ColLabelPoints.Contains(profileName) Then
                Dim listPoints As List(Of profPoint)
                listPoints = CType(m_ColLabelPoints(profileName), List(Of profPoint))
                listPoints.RemoveAt(index)
                Me.Refresh()
            End If
        Catch ex As Exception
            LogFile.ET_WriteLogEntry("Error: " & ex.Message & SpatialFunctions.ET_GetVerString, Me.Name & ".RemoveLabelPoint ", False)
        End Try
    End Sub

    ''' <summary>
    ''' Empties every profile's label list but keeps the keys, so later points go into the same
    ''' lists.
    ''' </summary>
    Friend Sub ClearLabelPoints()
        Dim listPoints As List(Of profPoint)
        Try
            For Each listPoints In m_ColLabelPoints
                listPoints.Clear()
            Next
            Me.Refresh()
        Catch ex As Exception
            LogFile.ET_WriteLogEntry("Error: " & ex.Message & SpatialFunctions.ET_GetVerString, Me.Name & ".ClearLabelPoints ", False)
        End Try
    End Sub

    ''' <summary>
    ''' Reports whether the point hits a label of any visible Profile, asking each symbol's hitTest
    ''' with the paint matrix. hitTest fills details, and labelProfile is set to the profile hit;
    ''' when several hit, the last one in ColProfiles order wins, and found stays True once set. Any
    ''' error is logged and returns False.
    ''' </summary>
    Private Function HitTestLabel(ByRef point As Point, ByRef details As labelDetails) As Boolean
        Dim found As Boolean
        Dim item As Object
        Dim prof As Profile
        Dim ls As profileSymbology
        Dim listPoints As List(Of profPoint)
        Try
            Dim matrix As Drawing2D.Matrix
            Dim grap As Graphics = Me.CreateGraphics
            ' Same matrix as OnPaint, so hit areas line up with where the labels were painted.
            matrix = New Matrix(CSng(m_chartPane.scaleX), 0, 0, CSng(-m_chartPane.scaleY), CSng(m_chartPane.pxLeft + m_chartPane.offsetX), CSng(m_chartPane.pxTop + m_chartPane.paneHeight) + m_chartPane.offsetY)
            For Each item In m_ColProfiles
                If TypeOf item Is Profile Then
                    prof = CType(item, Profile)
                    ls = CType(ColSymbology(prof.Name), profileSymbology)
                    If m_ColLabelPoints.Contains(prof.Name) Then
                        listPoints = CType(ColLabelPoints(prof.Name), List(Of profPoint))
                        If listPoints.Count > 0 Then
                            If ls.visible Then
                                If ls.symbol.hitTest(point, grap, listPoints, matrix, details) Then
                                    found = True
                                    details.labelProfile = prof.Name
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            grap.Dispose()
            matrix.Dispose()
            Return found
        Catch ex As Exception
            LogFile.ET_WriteLogEntry("Error: " & ex.Message & SpatialFunctions.ET_GetVerString, Me.Name & ".HitTestLabel ", False)
            Return False
        End Try
    End Function
#End Region

#Region "Visibility"
    ''' <summary>
    ''' Line-of-sight analysis along a profile, with the observer at its first vertex raised by the
    ''' observer offset and slopes measured from station 0. Each later vertex gets a target at
    ''' ground plus target offset, Visible when its slope from the observer beats the steepest
    ''' ground slope seen before it. Runs of equal state become sVisibility segments with points,
    ''' state and a sight line; the result replaces m_visCollection and the chart repaints. A first
    ''' vertex without data ends it with nothing stored.
    ''' </summary>
    Friend Sub BuildVisibilities(ByRef prof As Profile)
        Dim interPoint As PointF
        Dim groundHeight As Double
        Dim prevStation As Double
        Dim prevHeight As Double
        Dim maxGroundHeight As Double
        Dim groundSlope As Double
        Dim maxStation As Double
        Dim earthCurv As Boolean
        Dim curvature As Double
        Dim lastVis As sVisibility
        Dim index As Integer
        Dim maxSlope As Double
        Dim pList As List(Of PointF)
        Dim targetSlope As Double
        Dim state As String
        Dim targetHeight As Double
        Dim prevState As String
        Dim observerOffset As Double
        Dim firstPoint As profPoint
        Dim observerHeight As Double
        Dim targetOffset As Double
        Dim visibilities As Collection
        Dim pt As profPoint
        Dim vList As List(Of PointF)
        Dim segment As sVisibility
        Dim lastVList As List(Of PointF)
        Dim cf As Fill
        Dim cl As BaseLine
        Dim cs As Symbol
        Dim ls As profileSymbology

        Try
            visibilities = New Collection
            pList = New List(Of PointF)
            ' Curvature correction is optional; when off, every vertex keeps its height.
            earthCurv = AppConfig.Settings.VisEarthCurv
            curvature = 0.0
            observerOffset = AppConfig.Settings.VisObserverOffset
            targetOffset = AppConfig.Settings.VisTargetOffset
            firstPoint = prof.pointList(0)
            observerHeight = firstPoint.Height + observerOffset
            index = 0
            ' -999999 lies below any real slope, so the first measured ground slope becomes the
            ' horizon.
            maxSlope = -999999.0
            state = String.Empty
            ' Starting prevState as Visible matches the observer vertex, so the first run opens
            ' without a boundary.
            prevState = "Visible"
            ' Read before the loop because GetCurvatureCorrection uses it for every vertex.
            m_Scale = SurfaceLayerHelpers.GetLinearUnitFactor(prof.Name)

            For Each pt In prof.pointList
                If earthCurv Then
                    curvature = GetCurvatureCorrection(pt.Station)
                Else
                    curvature = 0.0
                End If

                If index = 0 Then
                    'the observer point
                    If pt.Height = -1000000000.0 Then
                        Exit Sub
                    End If
                    ' The observer vertex is charted at eye height, and its ground slope stays at
                    ' the floor value so it never becomes the horizon.
                    targetHeight = observerHeight
                    state = "Visible"
                    groundSlope = -999999.0
                Else
                    If pt.Height = -1000000000.0 Then
                        ' No-data vertices are charted on chartBase and keep the previous ground
                        ' slope, so they do not move the horizon.
                        targetHeight = chartPane.chartBase
                        state = "NoData"
                    Else
                        ' Ground drops by the curvature correction, and slopes divide by
                        ' pt.Station, the distance from the observer at station 0. Example:
                        ' observer at 102 and a vertex at station 100 with height 110 give ground
                        ' slope 0.08; with zero target offset that is also the target slope and
                        ' beats the earlier best, so the vertex is Visible.
                        groundHeight = pt.Height - curvature
                        groundSlope = (groundHeight - observerHeight) / pt.Station
                        targetHeight = groundHeight + targetOffset
                        targetSlope = (targetHeight - observerHeight) / pt.Station
                        ' Compared with maxSlope before this vertex's own ground slope joins it
                        ' below, so a vertex never hides itself. A later vertex at station 200 and
                        ' height 105 has slope 0.015, below 0.08, and is Hidden.
                        If targetSlope > maxSlope Then
                            state = "Visible"
                        Else
                            state = "Hidden"
                        End If
                    End If
                End If

                ' m_maxHeight is raised to cover target heights; configExtent and
                ' configAnimationExtent read it, while calculateExtent reseeds it from the
                ' profiles.
                If targetHeight > m_maxHeight Then
                    m_maxHeight = CSng(targetHeight)
                End If

                ' Equal state extends the current run; a change closes it and starts the next.
                If state = prevState Then
                    pList.Add(New PointF(CSng(pt.Station), CSng(targetHeight)))
                Else
                    'close the current segment and start a new one
                    If state <> "NoData" And prevState <> "NoData" Then
                        ' Between Visible and Hidden, the run boundary is where the sight line
                        ' from the observer through the horizon point (maxStation,
                        ' maxGroundHeight) crosses the segment from the previous vertex to this
                        ' one. That point ends the old run and begins the new one.
                        interPoint = GetIntersection(0.0, observerHeight, maxStation, maxGroundHeight, prevStation, prevHeight, pt.Station, targetHeight)
                        pList.Add(interPoint)
                    ElseIf prevState <> "NoData" Then
                        ' Entering no data: the boundary is dropped to chartBase at the previous
                        ' station and only begins the new run.
                        interPoint = New PointF(CSng(prevStation), chartPane.chartBase)
                    ElseIf state <> "NoData" Then
                        ' Leaving no data: a base point at this station closes the NoData run, and
                        ' interPoint is reset to the empty PointF so it does not begin the next
                        ' run as well.
                        interPoint = New PointF(pt.Station, chartPane.chartBase)
                        pList.Add(interPoint)
                        interPoint = Nothing
                    End If

                    segment.pList = pList
                    vList = New List(Of PointF)
                    ' A sight line is stored only for Visible/Hidden changes: observer to horizon
                    ' point after a Visible run, horizon point to the crossing after a Hidden run.
                    If state <> "NoData" And prevState <> "NoData" Then
                        If prevState = "Visible" Then
                            vList.Add(New PointF(0.0F, CSng(observerHeight)))
                            vList.Add(New PointF(CSng(maxStation), CSng(maxGroundHeight)))
                        ElseIf prevState = "Hidden" Then
                            vList.Add(New PointF(CSng(maxStation), CSng(maxGroundHeight)))
                            vList.Add(interPoint)
                        End If
                    End If
                    segment.vList = vList
                    ' The closed run is labeled with the state it had, not the state now starting.
                    segment.Description = prevState
                    visibilities.Add(segment)

                    pList = New List(Of PointF)
                    ' The boundary point, when one exists, also starts the new run so both runs
                    ' join without a gap.
                    If Not interPoint = Nothing Then
                        pList.Add(interPoint)
                    End If
                    pList.Add(New PointF(CSng(pt.Station), CSng(targetHeight)))
                End If

                prevState = state
                prevStation = pt.Station
                prevHeight = targetHeight
                ' Horizon update after classification: the steepest ground slope so far, with its
                ' station and height, defines the sight line for later changes.
                If groundSlope > maxSlope Then
                    maxSlope = groundSlope
                    maxStation = pt.Station
                    maxGroundHeight = groundHeight
                End If
                index = index + 1
            Next

            lastVis = New sVisibility
            lastVis.pList = pList
            If state = "Hidden" Then
                ' The last run gets a sight line only when it is Hidden and the last computed
                ' boundary is not zero in either coordinate.
                If interPoint.X <> 0.0F And interPoint.Y <> 0.0F Then
                    lastVList = New List(Of PointF)
                    lastVList.Add(New PointF(CSng(maxStation), CSng(maxGroundHeight)))
                    lastVList.Add(interPoint)
                    lastVis.vList = lastVList
                End If
            End If
            lastVis.Description = state
            visibilities.Add(lastVis)
            ' Replaces earlier results rather than adding to them.
            m_visCollection = visibilities

            ' Symbology is built only on the first run; later runs keep its colors.
            If m_visSymbology Is Nothing Then
                cl = New BaseLine(DrawingStyleParser.GetRandomColor(), 1.0F, True)
                cf = New Fill(DrawingStyleParser.GetRandomColor())
                cs = New Symbol(symbolType.Circle, DrawingStyleParser.GetRandomColor())
                cs.Size = CSng(4.0F)
                cs.Border = New BaseLine(Color.Black, 1.0F, True)
                cs.Fill = New Fill(DrawingStyleParser.GetRandomColor(), DrawingStyleParser.GetRandomColor(), CSng(0.0F))
                cs.pointVisible = 7
                cs.labelFont = New Font("Arial", 8.0F)
                cs.labelColor = Color.Red
                cs.labelBackground = Color.Azure
                cs.labelBorder = Color.Blue
                cs.labelPrecision = 1
                cs.labelBackDisplay = True
                cs.labelVisible = 7
                cs.Vertical = New BaseLine(Color.Blue, 1.0F, True)
                cs.verticalVisible = 7
                ls = New profileSymbology("Visibility", cl, cf)
                ls.Type = "Visibility"
                ls.symbol = cs
                ls.visible = True
                ls.labelPoints = False
                m_visSymbology = ls
            End If

            Me.Refresh()

        Catch ex As Exception
            LogFile.ET_WriteLogEntry("Error: " & ex.Message & SpatialFunctions.ET_GetVerString, Me.Name & ".BuildVisibilities ", False)
        End Try
    End Sub

    'earth curvature and refraction correction for a distance
    Private Function GetCurvatureCorrection(ByVal distance As Double) As Double
        Try
            Dim useRefraction As Boolean = AppConfig.Settings.VisRefraction
            Dim earthDiameter, refraction, radioValue As Double
            Dim refractionValue As Double = AppConfig.Settings.VisRefractionValue
            Dim useRadio As Boolean = AppConfig.Settings.VisRadio
            radioValue = AppConfig.Settings.VisRadioValue

            ' With a zero unit factor no correction is applied, which also keeps the division
            ' below from dividing by zero.
            If m_Scale = 0 Then
                Return 0.0
            End If

            ' The diameter value is multiplied by the profile's linear unit factor before use.
            earthDiameter = 12740000.0 * m_Scale
            If useRefraction Then
                refraction = refractionValue
            Else
                refraction = 0.0
            End If
            If useRadio Then
                earthDiameter = earthDiameter * radioValue
            End If
            ' Drop = (1 − k)·d²/D: with d 10000, unit factor 1 and no refraction, 1e8 / 12,740,000
            ' ≈ 7.85; with k 0.13 about 6.83. The radius setting multiplies D by its value before
            ' this step.
            Return (1 - refraction) * distance * distance / earthDiameter
        Catch ex As Exception
            LogFile.ET_WriteLogEntry("Error: " & ex.Message & SpatialFunctions.ET_GetVerString, Me.Name & ".BuildVisibilities ", False)
            Return 0.0
        End Try
    End Function

    'intersection of the line (x1,y1)-(x2,y2) with the line (x3,y3)-(x4,y4)
    Private Function GetIntersection(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, _
                                     ByVal x3 As Double, ByVal y3 As Double, ByVal x4 As Double, ByVal y4 As Double) As PointF
        ' Left at (0, 0) and returned when the lines are parallel or the computation fails;
        ' BuildVisibilities treats a zero coordinate as no crossing for the last run.
        Dim emptyPoint As PointF
        Try
            Dim a1 As Double = y2 - y1
            Dim a2 As Double
            Dim b1 As Double = x1 - x2
            Dim b2 As Double
            ' Each line is written as a·x + b·y = c so Cramer's rule applies; the lines are
            ' infinite, so the crossing may lie outside both segments.
            Dim c1 As Double = a1 * x1 + b1 * y1
            a2 = y4 - y3
            b2 = x3 - x4
            Dim c2 As Double = a2 * x3 + b2 * y3
            Dim det As Double = a1 * b2 - a2 * b1
            If det = 0 Then
                Return emptyPoint
            End If

            Dim result As PointF
            ' Example: (0,0)-(2,2) and (0,2)-(2,0) give det −8, px = −8/−8 = 1 and py = 1, the
            ' point (1, 1).
            Dim px As Double = (b2 * c1 - b1 * c2) / det
            Dim py As Double = (a1 * c2 - a2 * c1) / det
            result = New PointF(CSng(px), CSng(py))
            Return result
        Catch ex As Exception
            LogFile.ET_WriteLogEntry("Error: " & ex.Message & SpatialFunctions.ET_GetVerString, Me.Name & ".BuildVisibilities ", False)
            Return emptyPoint
        End Try
    End Function
#End Region

End Class
End Namespace
