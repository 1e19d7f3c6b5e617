' Holds the styling for one chart series (a line, a fill, a point symbol, and visibility and
' labeling flags) and draws that series onto a GDI+ Graphics as a filled profile, vertical bars,
' vertical lines, intersection paths and labels, or visibility segments. The draw methods take
' geometry in data coordinates, with station on X and height on Y, and map it to the device
' through the caller's matrix; chartBase is the data-space baseline. A height of -1000000000.0
' marks a missing value and is replaced by chartBase. Bar and line drawing temporarily overwrite
' the shared line and fill settings from matching categories and restore them afterwards, while
' visibility drawing changes the line settings and leaves them changed. Every draw method does
' nothing when visible is False and discards any exception.
Imports System.ComponentModel
Imports App

Namespace ZalsaZo
''' <summary>
''' series symbology definition
''' </summary>
''' <remarks></remarks>
Public Class profileSymbology
    Protected _name As String
    ''' <summary>
    ''' series type: mean, max, grid value, etc...
    ''' </summary>
    ''' <remarks></remarks>
    Protected _type As String
    ''' <summary>
    ''' Line, fill and symbol are used by the draw methods, so they must be assigned before drawing;
    ''' the one-argument constructor leaves all three Nothing.
    ''' </summary>
    Protected _line As BaseLine
    Protected _fill As Fill
    Protected _symbol As Symbol
    ''' <summary>
    ''' Both constructors set this to True; every draw method checks it first.
    ''' </summary>
    Protected _visible As Boolean
    Protected _labelPoints As Boolean
    ''' <summary>
    ''' Only read when drawing an intersection point, where it is passed on to the symbol.
    ''' </summary>
    Protected _layerSymbol As Boolean

    ''' <summary>
    ''' Sets only the name and visibility; type, line, fill and symbol stay unset.
    ''' </summary>
    Public Sub New(ByVal name As String)
        _name = name
        _visible = True
    End Sub

    Public Sub New(ByVal name As String, ByVal line As BaseLine, ByVal fill As Fill)
        _name = name
        _line = line
        _fill = fill
        _visible = True
    End Sub

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property
    Public Property Type() As String
        Get
            Return _type
        End Get
        Set(ByVal value As String)
            _type = value
        End Set
    End Property
    Public Property line() As BaseLine
        Get
            Return _line
        End Get
        Set(ByVal value As BaseLine)
            _line = value
        End Set
    End Property
    Public Property fill() As Fill
        Get
            Return _fill
        End Get
        Set(ByVal value As Fill)
            _fill = value
        End Set
    End Property
    Public Property symbol() As Symbol
        Get
            Return _symbol
        End Get
        Set(ByVal value As Symbol)
            _symbol = value
        End Set
    End Property
    Public Property visible() As Boolean
        Get
            Return _visible
        End Get
        Set(ByVal value As Boolean)
            _visible = value
        End Set
    End Property
    Public Property labelPoints() As Boolean
        Get
            Return _labelPoints
        End Get
        Set(ByVal value As Boolean)
            _labelPoints = value
        End Set
    End Property
    Public Property layerSymbol() As Boolean
        Get
            Return _layerSymbol
        End Get
        Set(ByVal value As Boolean)
            _layerSymbol = value
        End Set
    End Property

    ''' <summary>
    ''' Builds one outline from the profile points and both fills and strokes it. Stretches of
    ''' missing heights are dropped to chartBase, the outline is closed along the baseline, and
    ''' vertex/operator points are passed to the symbol for labeling.
    ''' </summary>
    Public Sub DrawProfile(ByVal g As System.Drawing.Graphics, ByRef pointList As List(Of profPoint), ByRef trMatrix As System.Drawing.Drawing2D.Matrix, ByRef chartBase As Single, ByVal prType As String)
        Try
            If visible Then
                Dim dPointCount As Integer = pointList.Count
                Dim lRecord As profPoint
                Dim ptArray() As PointF
                Dim ptList As New List(Of PointF)
                Dim labelPList As New List(Of profPoint)
                Dim blankPnt As Boolean = False
                Dim lastpChainage As Single
                Dim lastPIdx As Integer = 0

                ' Example with stations 0, 10, 20 and heights 5, missing, 7: the vertices become
                ' (0,5), (0,base), (10,base), (20,base), (20,7), and then the closing (20,base)
                ' and (0,base).
                For Each lRecord In pointList
                    Select Case lRecord.Height
                        Case -1000000000.0
                            ' When the very first record is missing there is no previous station
                            ' to drop from, so only its own baseline point is added.
                            If lastPIdx <> 0 Then
                                ' Only the first missing point of a run adds the drop from the
                                ' previous station; later missing points just continue along the
                                ' baseline.
                                If Not blankPnt Then
                                    ptList.Add(New PointF(lastpChainage, chartBase))
                                End If
                            End If
                            ptList.Add(New PointF(lRecord.Station, chartBase))
                            blankPnt = True
                        Case Else
                            ' Coming out of a missing run, the outline rises from the baseline at
                            ' this station before reaching its height.
                            If blankPnt Then
                                ptList.Add(New PointF(lRecord.Station, chartBase))
                            End If
                            ptList.Add(New PointF(lRecord.Station, lRecord.Height))
                            blankPnt = False
                    End Select

                    'When point type is Vertex or Operator, store it for later use to draw the labels
                    If lRecord.Type > PointType.DataPoint Then labelPList.Add(lRecord)
                    ' Remembered so that a following missing run, and the final closing segment,
                    ' can start from the last station seen.
                    lastpChainage = lRecord.Station
                    lastPIdx += 1
                Next

                ' Closes the outline down to the baseline and back to station 0, whatever station
                ' the first record had.
                ptList.Add(New PointF(lastpChainage, chartBase))
                ptList.Add(New PointF(0, chartBase))

                ptArray = ptList.ToArray

                'Fill profile and contour
                Dim fillPath As New System.Drawing.Drawing2D.GraphicsPath
                ' Both paths hold the same vertices in data units; the transform maps them to
                ' device space before drawing.
                fillPath.AddLines(ptArray)
                fillPath.Transform(trMatrix)
                _fill.Draw(g, fillPath)
                fillPath.Dispose()

                ' The stroke follows the same vertices as the fill, so the baseline segments and
                ' drops are outlined too.
                Dim drawPath As New System.Drawing.Drawing2D.GraphicsPath
                drawPath.AddLines(ptArray)
                drawPath.Transform(trMatrix)
                _line.Draw(g, drawPath)
                drawPath.Dispose()

                'Draw labels
                _symbol.DrawDataPoints(g, labelPList, trMatrix, chartBase)
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Delegates entirely to the symbol; this class adds only the visibility check.
    ''' </summary>
    Public Sub DrawPoints(ByVal g As System.Drawing.Graphics, ByRef pointList As List(Of sPoint), ByRef symCategories As List(Of graphDefinition), ByRef trMatrix As System.Drawing.Drawing2D.Matrix, ByRef chartBase As Single)
        Try
            If visible Then
                _symbol.DrawPoints(g, pointList, symCategories, trMatrix, chartBase)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Draws one vertical bar per record, from its top height down to its bottom height, using a
    ''' default 10-unit width in device space. Labels for all records are drawn after every bar.
    ''' </summary>
    Public Sub DrawBars(ByVal g As System.Drawing.Graphics, ByRef pointList As List(Of sPoint), ByRef symCategories As List(Of graphDefinition), ByRef trMatrix As System.Drawing.Drawing2D.Matrix, ByRef chartBase As Single)
        Try
            If visible Then
                Dim barRec As sPoint
                Dim barRect As RectangleF
                Dim barH As Single
                Dim barW As Single = 10

                ' Runs from the last record to the first, so earlier records are painted on top of
                ' later ones.
                For i = pointList.Count - 1 To 0 Step -1
                    barRec = pointList(i)
                    ' Reset for each record, because a category from the previous record may have
                    ' changed it.
                    barW = 10
                    'save original values
                    Dim pColor As Color = _fill.pColor
                    Dim pType As fillType = _fill.pType
                    Dim lColor As Color = _line.color
                    Dim lWidth As Single = _line.width

                    'When symbol is categorized get the width and style
                    If barRec.pCategory <> String.Empty Then
                        Dim cField As String = barRec.pCategory
                        ' The loop does not stop at the first match, so the last category with a
                        ' matching field decides the style. Width is twice pSize; for example, a
                        ' pSize of 4 gives an 8-unit bar.
                        For Each item In symCategories
                            If item.pField = cField Then
                                barW = item.pSize * 2
                                _fill.pColor = item.pColor
                                _fill.pType = fillType.Solid
                                _line.color = item.pColor2
                                _line.width = 1
                            End If
                        Next
                    End If

                    ' A category with a size of zero or less makes the width zero or negative, and
                    ' the bar is skipped.
                    If barW > 0 Then
                        Dim fillPath As New System.Drawing.Drawing2D.GraphicsPath
                        Dim sBase As Single
                        'If start height is -1000000000 
                        Dim isExtractChart As Boolean
                        ' The bar runs from pHeight to bHeight, and either end falls back to the
                        ' baseline when it is missing.
                        If barRec.pHeight <> -1000000000.0 Then
                            sBase = barRec.pHeight
                        Else
                            sBase = chartBase
                        End If

                        If barRec.bHeight <> -1000000000.0 Then
                            fillPath.AddLine(barRec.Station, sBase, barRec.Station, barRec.bHeight)
                        Else
                            fillPath.AddLine(barRec.Station, sBase, barRec.Station, chartBase)
                        End If

                        fillPath.Transform(trMatrix)
                        ' Measured after the transform, so the rectangle is built in device units
                        ' and anchored at the transformed start point, centred on the station.
                        barH = fillPath.PathPoints(1).Y - fillPath.PathPoints(0).Y
                        isExtractChart = True
                        If barH <> 0 Then
                            barRect = New RectangleF(fillPath.PathPoints(0).X - (barW / 2), fillPath.PathPoints(0).Y, barW, barH)
                        ElseIf barRec.pHeight = -1000000000.0 And barRec.bHeight = -1000000000.0 Then
                            barRect = New RectangleF(fillPath.PathPoints(0).X - (barW / 2), fillPath.PathPoints(0).Y - barW / 2, barW, barW)
                        Else
                            isExtractChart = False
                        End If

                        If isExtractChart Then
                            _fill.Draw(g, barRect)
                            _line.Draw(g, barRect)
                        End If
                        fillPath.Dispose()
                    End If

                    'restore original values
                    _fill.pColor = pColor
                    _fill.pType = pType
                    _line.color = lColor
                    _line.width = lWidth
                Next
                'Draw labels
                _symbol.DrawLabels(g, pointList, symCategories, trMatrix, chartBase)
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Draws one vertical line per record between its top and bottom heights. Category settings
    ''' replace the line's colour, width (pSize, not doubled as for bars) and dash style for that
    ''' record only.
    ''' </summary>
    Public Sub DrawLines(ByVal g As System.Drawing.Graphics, ByRef pointList As List(Of sPoint), ByRef symCategories As List(Of graphDefinition), ByRef trMatrix As System.Drawing.Drawing2D.Matrix, ByRef chartBase As Single)
        Try
            If visible Then
                Dim cRecord As sPoint
                'save original values
                Dim lColor As Color = _line.color
                Dim lWidth As Single = _line.width
                Dim lStyle As Drawing2D.DashStyle = _line.style

                ' Runs in reverse, like DrawBars. Settings are restored at the start of each pass
                ' so one record's category cannot leak into the next.
                For i = pointList.Count - 1 To 0 Step -1
                    cRecord = pointList(i)
                    'restore original values
                    _line.color = lColor
                    _line.width = lWidth
                    _line.style = lStyle
                    'When symbol is categorized get the width and style
                    If cRecord.pCategory <> String.Empty Then
                        Dim cField As String = cRecord.pCategory
                        ' The last matching category wins.
                        For Each item In symCategories
                            If item.pField = cField Then
                                _line.color = item.pColor
                                _line.width = item.pSize
                                _line.style = DrawingStyleParser.getDashStyle(item.lineType)
                            End If
                        Next
                    End If

                    ' A width of zero or less, from the base line or from a category, skips the
                    ' record.
                    If _line.width > 0 Then
                        Dim drawPath As New System.Drawing.Drawing2D.GraphicsPath
                        Dim [sTop] As Single
                        Dim sBottom As Single
                        If cRecord.pHeight <> -1000000000.0 Then
                            [sTop] = cRecord.pHeight
                        Else
                            [sTop] = chartBase
                        End If
                        If cRecord.bHeight <> -1000000000.0 Then
                            sBottom = cRecord.bHeight
                        Else
                            sBottom = chartBase
                        End If

                        drawPath.AddLine(cRecord.Station, [sTop], cRecord.Station, sBottom)
                        drawPath.Transform(trMatrix)

                        'When the top and bottom points are equal 
                        Dim lineH As Single = [sTop] - sBottom
                        Dim vertLine As New System.Drawing.Drawing2D.GraphicsPath
                        Dim extractChart As Boolean = True

                        If lineH <> 0 Then
                            vertLine.AddPath(drawPath, False)
                        ElseIf cRecord.pHeight = -1000000000.0 And cRecord.bHeight = -1000000000.0 Then
                            vertLine.AddLine(drawPath.PathPoints(0).X, drawPath.PathPoints(0).Y - line.width / 2, drawPath.PathPoints(1).X, drawPath.PathPoints(1).Y + line.width / 2)
                        Else
                            extractChart = False
                        End If

                        If extractChart Then
                            _line.Draw(g, vertLine)
                        End If
                        vertLine.Dispose()
                        drawPath.Dispose()
                    End If
                Next

                'restore original values
                _line.color = lColor
                _line.width = lWidth
                _line.style = lStyle
                'Draw labels
                _symbol.DrawLabels(g, pointList, symCategories, trMatrix, chartBase)
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Strokes the given path as it is; trMatrix is not applied here, so the path must already be
    ''' in device coordinates.
    ''' </summary>
    Public Sub DrawPathInter(ByVal g As System.Drawing.Graphics, ByRef grPath As System.Drawing.Drawing2D.GraphicsPath, ByRef trMatrix As System.Drawing.Drawing2D.Matrix)
        Try
            If visible Then
                line.Draw(g, grPath)
            End If

        Catch ex As Exception

        End Try
    End Sub

    Public Sub DrawLabelInter(ByVal g As System.Drawing.Graphics, ByRef pointList As List(Of sInter), ByRef trMatrix As System.Drawing.Drawing2D.Matrix, ByRef chartBase As Single)
        Try
            If visible Then symbol.DrawLineLabels(g, pointList, trMatrix, chartBase)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Passes layerSymbol so the symbol can choose how to draw the intersection point.
    ''' </summary>
    Public Sub DrawPointInter(ByVal g As System.Drawing.Graphics, ByRef lRecord As sInter, ByRef trMatrix As System.Drawing.Drawing2D.Matrix, ByRef chartBase As Single)
        Try
            If visible Then symbol.DrawInterPoint(g, lRecord, trMatrix, chartBase, layerSymbol)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Draw the visibility line
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="vSegment"></param>
    ''' <param name="trMatrix"></param>
    ''' <remarks></remarks>
    Public Sub DrawVisibility(ByVal g As System.Drawing.Graphics, ByRef vSegment As sVisibility, ByRef trMatrix As System.Drawing.Drawing2D.Matrix)
        Try
            If visible Then
                Dim hLine As New Drawing2D.GraphicsPath
                hLine.AddLines(vSegment.pList.ToArray)
                hLine.Transform(trMatrix)
                'get settings from custom settings class
                line.width = AppConfig.Settings.VisLineWidth
                line.style = DrawingStyleParser.getDashStyle(AppConfig.Settings.VisLineStyle)
                ' Only "Visible" and "Hidden" segments are drawn. "NoData" sets the colour without
                ' drawing, and any other description leaves the previous colour in place.
                Select Case vSegment.Description
                    Case "Visible"
                        line.color = AppConfig.Settings.VisColorVisible
                        line.Draw(g, hLine)
                    Case "Hidden"
                        line.color = AppConfig.Settings.VisColorInvisible
                        line.Draw(g, hLine)
                    Case "NoData"
                        line.color = AppConfig.Settings.VisColorNoData
                End Select
                hLine.Dispose()
                ' Break lines are drawn with width 1 in whatever colour the segment case left. A
                ' list with fewer than two points ends the method here.
                If AppConfig.Settings.VisDrawBreaklines Then
                    If Not vSegment.vList Is Nothing Then
                        If vSegment.vList.Count <= 1 Then Exit Sub
                        Dim brLine As New Drawing2D.GraphicsPath
                        brLine.AddLines(vSegment.vList.ToArray)
                        brLine.Transform(trMatrix)
                        line.width = 1
                        line.Draw(g, brLine)
                        brLine.Dispose()
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
End Namespace
