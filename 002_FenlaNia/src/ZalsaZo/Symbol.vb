' Holds the look of one point marker on a profile chart (shape, size, fill, outline, label style
' and vertical-line settings) and draws it for lists of points. Each public draw method pushes
' points given as station and height through trMatrix into device coordinates. For each point it
' then translates the Graphics to that spot, fills and outlines the shape built by MakePath,
' restores the transform and, when labels are on, places a label using the units digit of
' labelPosition. Heights equal to -1000000000 are moved to chartBase before transforming. Category
' overlays in DrawPoints and DrawLabels overwrite the symbol's own type, size, fill and border, so
' those values carry into every later point and later call. hitTest reuses MakePath to test a
' mouse point against each transformed point, and GetMiddlePoint supplies the middle position for
' DrawLineLabels.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports FenlaNia.ZalsaZo
Imports System.Collections.Generic

Namespace ZalsaZo
    ''' <summary>
    ''' The fields below are the shared state of every draw call: MakePath reads mType and mSize,
    ''' the draw methods read mFill and mBorder, and the overlay code in DrawPoints and DrawLabels
    ''' writes all four, so one Symbol instance keeps whatever look the last matched category gave
    ''' it.
    ''' </summary>
    Public Class Symbol
#Region "variables"
        ''' <summary>
        ''' Outline stroked over every symbol path after the fill; an overlay replaces its color
        ''' with the category's pColor2 and sets its width to 1.
        ''' </summary>
        Private mBorder As BaseLine
        ''' <summary>
        ''' Interior of every symbol path; an overlay replaces its color with the category's pColor
        ''' and forces a solid fill type.
        ''' </summary>
        Private mFill As Fill
        ''' <summary>
        ''' Half of the symbol's extent: MakePath reaches mSize from the centre in every direction,
        ''' and label offsets step mSize away from the point. Zero or less skips the symbol in
        ''' DrawPoints, DrawSymbolAt and Draw, and also skips the label in DrawPoints and
        ''' DrawLabels.
        ''' </summary>
        Private mSize As Single
        ''' <summary>
        ''' Shape picked by the Select Case in MakePath; a value that has no case there yields an
        ''' empty path, so no symbol is drawn.
        ''' </summary>
        Private mType As symbolType
        ''' <summary>
        ''' Bit mask read only by DrawDataPoints: a point's symbol is drawn when every bit of its
        ''' Type is also set here. It starts at 0, so that method draws no symbols until
        ''' pointVisible is set.
        ''' </summary>
        Private mVisibility As Integer
        'Labels settings
        Private mLabelFont As Font
        ''' <summary>
        ''' Text color of labels, used through a new SolidBrush on every label.
        ''' </summary>
        Private mLabelColor As System.Drawing.Color
        ''' <summary>
        ''' Interior of the label box, drawn only when mLabelBackDisplay is True.
        ''' </summary>
        Private mLabelBackground As System.Drawing.Color
        ''' <summary>
        ''' Outline of the label box, drawn only when mLabelBackDisplay is True.
        ''' </summary>
        Private mLabelBorder As System.Drawing.Color
        ''' <summary>
        ''' Digit count for the fixed-point format "f" &amp; mPrecision. For example, 2 gives "f2",
        ''' so a height of 12.5 prints as 12.50; the default 0 prints whole numbers.
        ''' </summary>
        Private mPrecision As Integer
        ''' <summary>
        ''' When True, a filled and outlined rectangle exactly the measured text size is drawn under
        ''' each label.
        ''' </summary>
        Private mLabelBackDisplay As Boolean
        ''' <summary>
        ''' DrawPoints, DrawLabels and DrawLineLabels only ask whether it is non-zero, and
        ''' DrawInterPoint whether it is above zero. DrawDataPoints uses it as a bit mask against
        ''' the point's Type.
        ''' </summary>
        Private mLabelVis As Integer
        ''' <summary>
        ''' With an overlay in DrawPoints or DrawLabels, True keeps the point's own Description as
        ''' label and False uses the category's pLabel.
        ''' </summary>
        Private mlabelFieldName As Boolean
        ''' <summary>
        ''' The units digit (Mod 10) picks a 3×3 spot around the point like a keypad: 1–3 above, 4–6
        ''' level and 7–9 below, each row going left, centre and right. The tens digit (\ 10) picks
        ''' the first (0), middle (1) or last (2) point of each line in DrawLineLabels.
        ''' </summary>
        Private mLabelPos As Integer
        'Vertical lines settings
        Private mVertical As BaseLine
        ''' <summary>
        ''' Bit mask for verticals in DrawDataPoints, using the same all-bits test as mVisibility.
        ''' </summary>
        Private mVertVis As Integer
        ''' <summary>
        ''' Master switch for DrawDataPoints only; it starts False, so that method draws nothing
        ''' until visible is set.
        ''' </summary>
        Private mVIsible As Boolean
        'General settings
        Private mAntiAlias As Boolean
#End Region
        'Default values for symbology
        Public Structure sDefault
            ''' <summary>
            ''' Shared defaults read by the constructor. Since they are Shared, changing one affects
            ''' every Symbol built afterwards but not existing ones. A size of 7 gives a symbol 14
            ''' units across through MakePath.
            ''' </summary>
            Public Shared dSize As Single = 7
            Public Shared dPenWidth As Single = 1
            Public Shared dFillColor As Color = Color.Red
            Public Shared dFillBrush As Brush
            Public Shared dFillType As fillType = fillType.Solid
            Public Shared dType As symbolType = symbolType.Square
            Public Shared dIsAntiAlias As Boolean = True
            Public Shared dIsVisible As Boolean = True
            Public Shared dIsBorderVisible As Boolean = True
            Public Shared dBorderColor As Color = Color.Red
            Public dInit As Boolean
        End Structure

        ''' <summary>
        ''' Parameterless form builds a red circle; dType is not used here.
        ''' </summary>
        Public Sub New()
            Me.New(symbolType.Circle, Color.Red)
        End Sub 'New
        ''' <summary>
        ''' Outline and fill get the same color, so border and interior match until changed. Label
        ''' and vertical fields not set here keep their type defaults: 0, False, an empty Color, or
        ''' Nothing for the font and the vertical line.
        ''' </summary>
        Public Sub New(ByVal type As symbolType, ByVal color As System.Drawing.Color)
            ' Any exception ends construction early and is swallowed, leaving the fields that were
            ' not yet assigned at their type defaults.
            Try
                'symbol type (form docked top)
                mSize = sDefault.dSize
                ' Whatever type is passed is kept as is; MakePath decides what shape it draws.
                mType = type
                mAntiAlias = sDefault.dIsAntiAlias
                'outline (form at left)
                mBorder = New BaseLine(color, sDefault.dPenWidth, sDefault.dIsBorderVisible)
                'fill (form at right)
                mFill = New Fill(color, sDefault.dFillBrush, sDefault.dFillType)

                '---------------GRAPH SETTINGS ----------------------

                'Labels properties
                mlabelFieldName = True
                ' 3 puts labels above and to the right of the point, and its tens digit 0 makes
                ' DrawLineLabels use the first point of each line.
                mLabelPos = 3
                'Vertical lines     
                mVertVis = 1
            Catch ex As Exception

            End Try
        End Sub 'New

#Region "properties"
        ''' <summary>
        ''' The object set here is the one every draw call strokes, and the one an overlay recolors
        ''' in place.
        ''' </summary>
        Public Property Border() As BaseLine
            Get
                Return mBorder
            End Get
            Set(ByVal Value As BaseLine)
                mBorder = Value
            End Set
        End Property
        ''' <summary>
        ''' The object set here is the one every draw call fills with, and the one an overlay
        ''' recolors and switches to solid in place.
        ''' </summary>
        Public Property Fill() As Fill
            Get
                Return mFill
            End Get
            Set(ByVal Value As Fill)
                mFill = Value
            End Set
        End Property
        ''' <summary>
        ''' Same half-extent that MakePath and the label offsets use; overlays also overwrite it
        ''' with the category's pSize.
        ''' </summary>
        Public Property Size() As Single
            Get
                Return mSize
            End Get
            Set(ByVal Value As Single)
                mSize = Value
            End Set
        End Property
        ''' <summary>
        ''' Overlays overwrite this through getSymbolType, so a value set here can change during
        ''' DrawPoints or DrawLabels.
        ''' </summary>
        Public Property Type() As symbolType
            Get
                Return mType
            End Get
            Set(ByVal Value As symbolType)
                mType = Value
            End Set
        End Property

        '---------------------------------- GRAPH SETTINGS ---------------------------------------
        Public Property pointVisible() As Integer
            Get
                Return mVisibility
            End Get
            Set(ByVal value As Integer)
                mVisibility = value
            End Set
        End Property

#Region "Labels"
        ''' <summary>
        ''' Every label is measured and drawn with this font, and it starts as Nothing.
        ''' </summary>
        Public Property labelFont() As Font
            Get
                Return mLabelFont
            End Get
            Set(ByVal value As Font)
                mLabelFont = value
            End Set
        End Property
        Public Property labelColor() As System.Drawing.Color
            Get
                Return mLabelColor
            End Get
            Set(ByVal value As System.Drawing.Color)
                mLabelColor = value
            End Set
        End Property
        Public Property labelBackground() As System.Drawing.Color
            Get
                Return mLabelBackground
            End Get
            Set(ByVal value As System.Drawing.Color)
                mLabelBackground = value
            End Set
        End Property
        Public Property labelBorder() As System.Drawing.Color
            Get
                Return mLabelBorder
            End Get
            Set(ByVal value As System.Drawing.Color)
                mLabelBorder = value
            End Set
        End Property
        ''' <summary>
        ''' Decimal places used by DrawLabelPoints and DrawDataPoints when they turn numbers into
        ''' label text.
        ''' </summary>
        Public Property labelPrecision() As Integer
            Get
                Return mPrecision
            End Get
            Set(ByVal value As Integer)
                mPrecision = value
            End Set
        End Property
        Public Property labelBackDisplay() As Boolean
            Get
                Return mLabelBackDisplay
            End Get
            Set(ByVal value As Boolean)
                mLabelBackDisplay = value
            End Set
        End Property
        ''' <summary>
        ''' Zero hides the labels of the list-based methods. Non-zero values also act as a Type mask
        ''' in DrawDataPoints.
        ''' </summary>
        Public Property labelVisible() As Integer
            Get
                Return mLabelVis
            End Get
            Set(ByVal value As Integer)
                mLabelVis = value
            End Set
        End Property
        ''' <summary>
        ''' Only consulted when a category overlay matches a point.
        ''' </summary>
        Public Property labelFromName() As Boolean
            Get
                Return mlabelFieldName
            End Get
            Set(ByVal value As Boolean)
                mlabelFieldName = value
            End Set
        End Property
        ''' <summary>
        ''' Example: 13 places labels up and to the right, and DrawLineLabels puts them at each
        ''' line's middle point.
        ''' </summary>
        Public Property labelPosition() As Integer
            Get
                Return mLabelPos
            End Get
            Set(ByVal value As Integer)
                mLabelPos = value
            End Set
        End Property
#End Region
#Region " Vertical lines "
        ''' <summary>
        ''' Line drawn from a point down to chartBase by DrawLabelPoints and DrawDataPoints; left as
        ''' Nothing, no vertical is drawn.
        ''' </summary>
        Public Property Vertical() As BaseLine
            Get
                Return mVertical
            End Get
            Set(ByVal value As BaseLine)
                mVertical = value
            End Set
        End Property
        ''' <summary>
        ''' Starts at 1, so DrawDataPoints draws verticals only for points whose Type is exactly 1.
        ''' </summary>
        Public Property verticalVisible() As Integer
            Get
                Return mVertVis
            End Get
            Set(ByVal value As Integer)
                mVertVis = value
            End Set
        End Property
#End Region
#Region "General settings"
        ''' <summary>
        ''' Read only by DrawDataPoints, which exits at once while this is False.
        ''' </summary>
        Public Property visible() As Boolean
            Get
                Return mVIsible
            End Get
            Set(ByVal value As Boolean)
                mVIsible = value
            End Set
        End Property
        'Anti alias drawing
        Public Property IsAntiAlias() As Boolean
            Get
                Return mAntiAlias
            End Get
            Set(ByVal Value As Boolean)
                mAntiAlias = Value
            End Set
        End Property
#End Region
#End Region
        ''' <summary>
        ''' Draws the symbol for a list of points, and categories if supplied
        ''' </summary>
        ''' <param name="g">Graphic to draw on</param>
        ''' <param name="symPoints">List of profile points</param>
        ''' <param name="symCategories">List of categories</param>
        ''' <param name="trMatrix">Transformation matrix</param>
        ''' <param name="chartBase">The lowest chart height, used for drawing verticals</param>
        ''' <remarks></remarks>
        Public Sub DrawPoints(ByVal g As Graphics, ByRef symPoints As List(Of sPoint), ByRef symCategories As List(Of graphDefinition), ByRef trMatrix As Drawing2D.Matrix, ByRef chartBase As Single)
            ' Exceptions are caught and dropped, so a failure partway through ends the call with
            ' only the earlier points drawn.
            Try
                If Not symPoints Is Nothing And symPoints.Count > 0 Then
                    'Smoothing settings
                    Dim oldSmoothMode As Drawing2D.SmoothingMode = g.SmoothingMode
                    ' The mode saved on the line above is put back after the loop, so the caller's
                    ' Graphics keeps its own smoothing setting.
                    If Me.mAntiAlias = True Then g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                    'Draw symbols
                    Dim symPath As New Drawing2D.GraphicsPath
                    'generate path for symbol point + vertical line
                    Dim lPoints As New List(Of PointF)
                    ' Station becomes X and height becomes Y in chart units. The path exists only
                    ' to push every point through trMatrix in one call.
                    For Each symPoint As sPoint In symPoints
                        'vertical line
                        If symPoint.pHeight = -1000000000.0 Then
                            ' A height of -1000000000 marks a point with no value, which is drawn
                            ' on chartBase instead.
                            lPoints.Add(New PointF(symPoint.Station, chartBase))
                        Else
                            lPoints.Add(New PointF(symPoint.Station, symPoint.pHeight))
                        End If
                    Next
                    symPath.AddLines(lPoints.ToArray)
                    ' After this the points are in device coordinates; the path is disposed as
                    ' soon as its points are copied out.
                    symPath.Transform(trMatrix)
                    'Draw the symbol for each point 
                    Dim pathPts() As PointF = symPath.PathPoints
                    symPath.Dispose()
                    Dim i As Integer
                    ' pathPts(i) and symPoints(i) are paired by position, one path point per input
                    ' point.
                    For i = 0 To pathPts.Length - 1
                        Dim pointX As Single = pathPts(i).X
                        Dim pointY As Single = pathPts(i).Y
                        ' The default label is the point's Description; an overlay below may
                        ' replace it.
                        Dim labelText As String = symPoints(i).Description
                        'Check for symbol overlay. If exists, get the symbol corresponding to the category label
                        If symPoints(i).pCategory <> String.Empty Then
                            ' Overlay lookup: the first category whose pField equals the point's
                            ' pCategory is used, and the loop stops there.
                            Dim sCategory As String = symPoints(i).pCategory
                            ' A category equal to string-table entry 42507 only swaps the label to
                            ' that same entry, and the symbol keeps its current look.
                            If sCategory = App.StringTable.sw(42507) Then
                                labelText = App.StringTable.sw(42507)
                            Else
                                For Each cat In symCategories
                                    If cat.pField = sCategory Then
                                        ' These lines write the symbol's own fields, so the
                                        ' overlay look also applies to following points without a
                                        ' category and to later calls, until another overlay or a
                                        ' setter changes it.
                                        mType = App.DrawingStyleParser.getSymbolType(cat.pSymbol)
                                        mSize = cat.pSize
                                        ' Fill color comes from pColor and border color from
                                        ' pColor2; a border width of 1 is forced whatever the
                                        ' Border had before.
                                        mFill.pColor = cat.pColor
                                        mFill.pType = fillType.Solid
                                        mBorder.color = cat.pColor2
                                        mBorder.width = 1
                                        If Me.labelFromName = True Then
                                            labelText = symPoints(i).Description
                                        Else
                                            labelText = cat.pLabel
                                        End If
                                        Exit For
                                    End If
                                Next
                            End If
                        End If

                        ' g.Transform returns a copy, so this saved matrix can restore the
                        ' original transform after the per-point translation. It is disposed at
                        ' the end of every iteration, including those that draw nothing.
                        Dim curTransform As Drawing2D.Matrix = g.Transform
                        'Draw symbol only if radius is bigger than 0
                        If mSize > 0 Then
                            ' MakePath builds the shape around (0,0); translating the Graphics
                            ' centres it on the device point.
                            g.TranslateTransform(pointX, pointY)
                            Dim singlePath As Drawing2D.GraphicsPath = Me.MakePath(g)
                            Using singlePath
                                Dim bounds As RectangleF = singlePath.GetBounds
                                Using hatchBrush As Brush = Me.Fill.MakeBrush(bounds)
                                    mFill.Draw(g, singlePath)
                                    mBorder.Draw(g, singlePath)
                                    ' The transform is put back before the label, so labels are
                                    ' placed in the same device coordinates as pointX and pointY.
                                    g.Transform = curTransform
                                End Using
                            End Using

                            'Draw labels if set
                            If mLabelVis <> 0 Then 'Labels
                                ' Both start at 0 and stay there for a units digit of 0, which
                                ' puts such a label's top-left corner at the device origin.
                                Dim labelX As Single
                                Dim labelY As Single
                                ' Example: mLabelPos 3, point (100,50), mSize 7 and text 30×12
                                ' give labelX 107 and labelY 50 − 7 − 12 = 31, so the text sits up
                                ' and to the right, just clear of the symbol.
                                Dim pos As Integer = mLabelPos Mod 10
                                Dim strSize As SizeF = g.MeasureString(labelText, Me.labelFont)
                                'X
                                If pos = 1 Or pos = 4 Or pos = 7 Then 'left from the symbol
                                    ' Left column: the text's right edge sits mSize left of the
                                    ' centre.
                                    labelX = pointX - mSize - strSize.Width
                                ElseIf pos = 2 Or pos = 5 Or pos = 8 Then 'above/below the symbol
                                    ' Centre column: the text is centred horizontally on the
                                    ' point.
                                    labelX = pointX - (strSize.Width / 2)
                                ElseIf pos = 3 Or pos = 6 Or pos = 9 Then 'right from the symbol,or at symbol's top point
                                    ' Right column: the text starts mSize right of the centre.
                                    labelX = pointX + mSize
                                End If
                                'Y
                                If pos = 1 Or pos = 2 Or pos = 3 Then
                                    ' Top row: the text's bottom edge sits mSize above the centre.
                                    labelY = pointY - mSize - strSize.Height
                                ElseIf pos = 4 Or pos = 5 Or pos = 6 Then
                                    ' Middle row: the text is centred vertically on the point.
                                    labelY = pointY - (strSize.Height / 2)
                                ElseIf pos = 7 Or pos = 8 Or pos = 9 Then
                                    ' Bottom row: the text starts mSize below the centre.
                                    labelY = pointY + mSize
                                End If
                                ' The box uses the measured text size and is drawn before the
                                ' text, so the text paints on top of it.
                                If mLabelBackDisplay = True Then
                                    Using labelBackBrush As Brush = New SolidBrush(mLabelBackground)
                                        Using labelBackPen As System.Drawing.Pen = New System.Drawing.Pen(mLabelBorder)
                                            g.FillRectangle(labelBackBrush, labelX, labelY, strSize.Width, strSize.Height)
                                            g.DrawRectangle(labelBackPen, labelX, labelY, strSize.Width, strSize.Height)
                                        End Using
                                    End Using
                                End If
                                Using labelForeBrush As Brush = New SolidBrush(mLabelColor)
                                    g.DrawString(labelText, Me.labelFont, labelForeBrush, labelX, labelY)
                                End Using
                            End If
                        End If
                        curTransform.Dispose()
                    Next
                    ' Reached only when the loop completes; an exception inside it skips this
                    ' restore.
                    g.SmoothingMode = oldSmoothMode
                End If
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Draws and replaces the first symbol point with the legend's
        ''' </summary>
        ''' <param name="g">Graphic to draw on</param>
        ''' <param name="symPoint">The intersection between two layers</param>
        ''' <param name="trMatrix">The transformation needed in the graph</param>
        ''' <param name="chartBase">The chart's bottom height</param>
        ''' <param name="layerSymbol">Whether the symbol is filled with the intersection's color</param>
        ''' <remarks></remarks>
        Public Sub DrawInterPoint(ByVal g As Graphics, ByRef symPoint As sInter, ByRef trMatrix As Drawing2D.Matrix, ByRef chartBase As Single, ByVal layerSymbol As Boolean)
            ' Intersection points come from symPoint.grPath, so a symbol is drawn at every vertex
            ' of that path rather than once per intersection.
            Try
                'Smoothing settings
                Dim oldSmoothMode As Drawing2D.SmoothingMode = g.SmoothingMode
                If Me.mAntiAlias = True Then g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                'Draw symbol for intersection point
                Dim symPath As New Drawing2D.GraphicsPath
                'generate path for symbol point + vertical line
                Dim lPoints As New List(Of PointF)
                Dim pt As PointF
                ' pt is a PointF value, so moving its Y to chartBase changes only the copy added
                ' to lPoints, not grPath.
                For Each pt In symPoint.grPath.PathPoints
                    If pt.Y = -1000000000.0 Then pt.Y = chartBase
                    lPoints.Add(pt)
                Next
                symPath.AddLines(lPoints.ToArray)
                symPath.Transform(trMatrix)
                'Draw the symbol for each point 
                Dim pathPts() As PointF = symPath.PathPoints
                symPath.Dispose()
                ' One shape built before the loop serves every vertex, so size and type are read
                ' once per call. This method applies no overlays and has no size check.
                Dim temp As Drawing2D.GraphicsPath = Me.MakePath(g)
                Using temp
                    Dim bounds As RectangleF = temp.GetBounds
                    Using hatchBrush As Brush = Me.Fill.MakeBrush(bounds)
                        Dim i As Integer
                        For i = 0 To pathPts.Length - 1
                            Dim pointX As Single = pathPts(i).X
                            Dim pointY As Single = pathPts(i).Y
                            Dim curTransform As Drawing2D.Matrix = g.Transform
                            g.TranslateTransform(pointX, pointY)
                            ' layerSymbol True fills with the intersection's own ARGB color from
                            ' symPoint.Color; the outline uses mBorder in both branches.
                            If layerSymbol = True Then
                                Dim cInter As Color = Color.FromArgb(symPoint.Color)
                                mFill.Draw(g, temp, cInter)
                                mBorder.Draw(g, temp)
                            Else
                                mFill.Draw(g, temp)
                                mBorder.Draw(g, temp)
                            End If
                            ' As in DrawPoints, the transform is restored before the label so
                            ' label coordinates stay in device units.
                            g.Transform = curTransform
                            curTransform.Dispose()
                            'Draw labels
                            If mLabelVis > 0 Then
                                ' Every vertex gets the same Description, so a path of n points
                                ' shows it n times. The above-zero test here differs from the
                                ' non-zero test elsewhere, so a negative mLabelVis shows labels in
                                ' DrawPoints but not here.
                                Dim labelText As String = symPoint.Description
                                Dim labelX As Single
                                Dim labelY As Single
                                ' Same keypad placement and mSize offsets as DrawPoints.
                                Dim pos As Integer = mLabelPos Mod 10
                                Dim strSize As SizeF = g.MeasureString(labelText, Me.labelFont)
                                'X
                                If pos = 1 Or pos = 4 Or pos = 7 Then
                                    labelX = pointX - mSize - strSize.Width
                                ElseIf pos = 2 Or pos = 5 Or pos = 8 Then
                                    labelX = pointX - (strSize.Width / 2)
                                ElseIf pos = 3 Or pos = 6 Or pos = 9 Then
                                    labelX = pointX + mSize
                                End If
                                'Y
                                If pos = 1 Or pos = 2 Or pos = 3 Then
                                    labelY = pointY - mSize - strSize.Height
                                ElseIf pos = 4 Or pos = 5 Or pos = 6 Then
                                    labelY = pointY - (strSize.Height / 2)
                                ElseIf pos = 7 Or pos = 8 Or pos = 9 Then
                                    labelY = pointY + mSize
                                End If
                                If mLabelBackDisplay = True Then
                                    Using labelBackBrush As Brush = New SolidBrush(mLabelBackground)
                                        Using labelBackPen As System.Drawing.Pen = New System.Drawing.Pen(mLabelBorder)
                                            g.FillRectangle(labelBackBrush, labelX, labelY, strSize.Width, strSize.Height)
                                            g.DrawRectangle(labelBackPen, labelX, labelY, strSize.Width, strSize.Height)
                                        End Using
                                    End Using
                                End If
                                Using labelForeBrush As Brush = New SolidBrush(mLabelColor)
                                    g.DrawString(labelText, Me.labelFont, labelForeBrush, labelX, labelY)
                                End Using
                            End If
                        Next
                    End Using
                End Using
                g.SmoothingMode = oldSmoothMode
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Draws the label for the passed points
        ''' </summary>
        ''' <param name="g">Graphics to draw on</param>
        ''' <param name="symPoints">List of points to draw labels for</param>
        ''' <param name="trMatrix">transformation matrix</param>
        ''' <param name="chartBase">The lowest chart height, used for drawing verticals</param>
        ''' <remarks></remarks>
        Public Sub DrawLabels(ByVal g As Graphics, ByRef symPoints As List(Of sPoint), ByRef symCategories As List(Of graphDefinition), ByRef trMatrix As Drawing2D.Matrix, ByRef chartBase As Single)
            ' Draws labels only, no symbols, and places each one between a point's top height
            ' (pHeight) and bottom height (bHeight) when the middle or bottom rows are chosen.
            Try
                ' Nested checks mean a Nothing list never reaches Count, and a zero mLabelVis ends
                ' the call before any work.
                If mLabelVis <> 0 Then
                    If Not symPoints Is Nothing Then
                        If symPoints.Count > 0 Then
                            'Smoothing settings
                            Dim oldSmoothMode As Drawing2D.SmoothingMode = g.SmoothingMode
                            If Me.mAntiAlias = True Then g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                            'Draw labels
                            Dim symPathTop As New Drawing2D.GraphicsPath
                            ' The second path is built in step with the first, so index i refers
                            ' to the same point in symPoints, pathPtsTop and pathPtsBot.
                            Dim symPathBot As New Drawing2D.GraphicsPath
                            'generate path for symbol point + vertical line
                            Dim lPointsTop As New List(Of PointF)
                            Dim lPointsBot As New List(Of PointF)
                            For Each symPoint As sPoint In symPoints
                                'surface path
                                If symPoint.pHeight = -1000000000.0 Then
                                    ' A top with no value is drawn on chartBase.
                                    lPointsTop.Add(New PointF(symPoint.Station, chartBase))
                                Else
                                    lPointsTop.Add(New PointF(symPoint.Station, symPoint.pHeight))
                                End If
                                'bottom surface path
                                If symPoint.bHeight = -1000000000.0 Then
                                    ' A bottom with no value is also moved to chartBase, so a
                                    ' point with both missing has zero distance.
                                    lPointsBot.Add(New PointF(symPoint.Station, chartBase))
                                Else
                                    lPointsBot.Add(New PointF(symPoint.Station, symPoint.bHeight))
                                End If
                            Next
                            symPathTop.AddLines(lPointsTop.ToArray)
                            symPathBot.AddLines(lPointsBot.ToArray)
                            symPathTop.Transform(trMatrix)
                            symPathBot.Transform(trMatrix)

                            Dim pathPtsTop() As PointF = symPathTop.PathPoints
                            Dim pathPtsBot() As PointF = symPathBot.PathPoints
                            symPathTop.Dispose()
                            symPathBot.Dispose()
                            Dim temp As Drawing2D.GraphicsPath = Me.MakePath(g)
                            Using temp
                                Dim bounds As RectangleF = temp.GetBounds
                                Using hatchBrush As Brush = Me.Fill.MakeBrush(bounds)
                                    Dim i As Integer
                                    For i = 0 To pathPtsTop.Length - 1
                                        Dim pointX As Single = pathPtsTop(i).X
                                        Dim pointTopY As Single = pathPtsTop(i).Y
                                        Dim pointBotY As Single = pathPtsBot(i).Y
                                        ' The distance is vertical in device units, since top and
                                        ' bottom share the same station and so the same X.
                                        Dim pointMiddleDist As Single = Math.Abs(pointBotY - pointTopY)
                                        ' On the next line, points whose top and bottom land on
                                        ' the same device Y are skipped unless the top has no
                                        ' value; for example, top and bottom both at y 80 give
                                        ' distance 0 and no label.
                                        Dim labelText As String = symPoints(i).Description
                                        'No value label
                                        If pointMiddleDist = 0 And symPoints(i).pHeight <> -1000000000.0 Then Continue For
                                        'Check for symbol overlay
                                        If symPoints(i).pCategory <> String.Empty Then
                                            ' A category equal to string-table entry 42507 only
                                            ' swaps the label; any other category runs the same
                                            ' overlay lookup as DrawPoints.
                                            Select Case symPoints(i).pCategory
                                                Case App.StringTable.sw(42507)
                                                    labelText = App.StringTable.sw(42507)
                                                Case Else
                                                    For Each cat In symCategories
                                                        If cat.pField = symPoints(i).pCategory Then
                                                            ' As in DrawPoints, these writes persist on the
                                                            ' symbol. Here the new mSize also decides the size
                                                            ' check and the horizontal offset of the label.
                                                            mType = App.DrawingStyleParser.getSymbolType(cat.pSymbol)
                                                            mSize = cat.pSize
                                                            mFill.pColor = cat.pColor
                                                            mFill.pType = fillType.Solid
                                                            mBorder.color = cat.pColor2
                                                            mBorder.width = 1
                                                            If Me.labelFromName = True Then
                                                                labelText = symPoints(i).Description
                                                            Else
                                                                labelText = cat.pLabel
                                                            End If
                                                            Exit For
                                                        End If
                                                    Next
                                            End Select
                                        End If
                                        ' Only the possibly overlay-changed size gates the label
                                        ' here.
                                        If mSize > 0 Then
                                            'draw labels for symbols or verticals are greater than zero
                                            Dim labelSize As SizeF = g.MeasureString(labelText, Me.labelFont)
                                            Dim labelX As Single
                                            Dim labelY As Single
                                            'label position
                                            Dim pos As Integer = mLabelPos Mod 10
                                            ' Columns still use mSize: left ends mSize before the
                                            ' point, centre is centred on it, and right starts
                                            ' mSize after it.
                                            If pos = 1 Or pos = 4 Or pos = 7 Then
                                                labelX = pointX - mSize - labelSize.Width
                                            ElseIf pos = 2 Or pos = 5 Or pos = 8 Then
                                                labelX = pointX - (labelSize.Width / 2)
                                            ElseIf pos = 3 Or pos = 6 Or pos = 9 Then
                                                labelX = pointX + mSize
                                            End If
                                            ' Rows follow the top and bottom points rather than
                                            ' mSize: 1–3 end at the top point, 4–6 centre halfway
                                            ' between top and bottom, and 7–9 start at the bottom
                                            ' point. For example, top y 40, bottom y 100, text 12
                                            ' high and pos 5 give 40 + 30 − 6 = 64.
                                            If pos = 1 Or pos = 2 Or pos = 3 Then
                                                labelY = pointTopY - labelSize.Height
                                            ElseIf pos = 4 Or pos = 5 Or pos = 6 Then
                                                labelY = pointTopY + pointMiddleDist / 2 - labelSize.Height / 2
                                            ElseIf pos = 7 Or pos = 8 Or pos = 9 Then
                                                labelY = pointBotY
                                            End If
                                            'draw interior and boundary back
                                            If mLabelBackDisplay = True Then
                                                Using labelBackBrush As System.Drawing.Brush = New SolidBrush(mLabelBackground)
                                                    Using labelBackPen As System.Drawing.Pen = New System.Drawing.Pen(mLabelBorder)
                                                        g.FillRectangle(labelBackBrush, labelX, labelY, labelSize.Width, labelSize.Height)
                                                        g.DrawRectangle(labelBackPen, labelX, labelY, labelSize.Width, labelSize.Height)
                                                    End Using
                                                End Using
                                            End If
                                            Using labelForeBrush As System.Drawing.Brush = New SolidBrush(mLabelColor)
                                                g.DrawString(labelText, Me.labelFont, labelForeBrush, labelX, labelY)
                                            End Using
                                        End If
                                    Next
                                End Using
                            End Using
                            ' Put back only on a normal finish; an exception skips this restore.
                            g.SmoothingMode = oldSmoothMode
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Places one label per intersection line at the point picked by the tens digit of
        ''' labelPosition, and draws no symbols or verticals.
        ''' </summary>
        Public Sub DrawLineLabels(ByVal g As Graphics, ByRef symPoints As List(Of sInter), ByRef trMatrix As Drawing2D.Matrix, ByRef chartBase As Single)
            Try
                If mLabelVis <> 0 Then
                    If Not symPoints Is Nothing Then
                        If symPoints.Count > 0 Then
                            'Smoothing settings
                            Dim oldSmoothMode As Drawing2D.SmoothingMode = g.SmoothingMode
                            If Me.mAntiAlias = True Then g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                            'Draw labels
                            Dim labelPath As New Drawing2D.GraphicsPath
                            Dim lPoints As New List(Of PointF)
                            'Take only first, last or middle point for every line
                            Dim nValue As Integer = mLabelPos \ 10
                            ' Declared outside the loop, so a tens digit other than 0, 1 or 2
                            ' reuses the previous line's point, or (0,0) for the first line.
                            Dim symPoint As PointF
                            For Each pt As sInter In symPoints
                                If nValue = 0 Then
                                    ' PathPoints(0) needs at least one point in grPath.
                                    symPoint = pt.grPath.PathPoints(0)
                                ElseIf nValue = 1 Then
                                    ' The middle is found by X, halfway between the line's first
                                    ' and last points, with Y interpolated along the line.
                                    symPoint = GetMiddlePoint(pt.grPath)
                                ElseIf nValue = 2 Then
                                    symPoint = pt.grPath.GetLastPoint
                                End If
                                ' A chosen point with no value is dropped to chartBase.
                                If symPoint.Y = -1000000000.0 Then symPoint.Y = chartBase
                                lPoints.Add(symPoint)
                            Next
                            ' The path holds one point per line, so index i below matches
                            ' symPoints(i).
                            labelPath.AddLines(lPoints.ToArray)
                            labelPath.Transform(trMatrix)
                            Dim pathPts() As PointF = labelPath.PathPoints
                            labelPath.Dispose()
                            ' The shape is built only for its bounds; labels still use mSize for
                            ' their offsets.
                            Dim temp As Drawing2D.GraphicsPath = Me.MakePath(g)
                            Using temp
                                Dim bounds As RectangleF = temp.GetBounds
                                Using hatchBrush As Brush = Me.Fill.MakeBrush(bounds)
                                    Dim i As Integer
                                    For i = 0 To pathPts.Length - 1
                                        Dim pointX As Single = pathPts(i).X
                                        Dim pointY As Single = pathPts(i).Y
                                        Dim labelText As String = symPoints(i).Description
                                        'Draw labels
                                        Dim labelSize As SizeF = g.MeasureString(labelText, Me.labelFont)
                                        ' Starting at the point means a units digit outside 1–9
                                        ' leaves the label's top-left corner on the point itself.
                                        Dim labelX As Single = pathPts(i).X
                                        Dim labelY As Single = pathPts(i).Y
                                        Dim pos As Integer = mLabelPos Mod 10
                                        If pos = 1 Or pos = 4 Or pos = 7 Then
                                            labelX = pointX - mSize - labelSize.Width
                                        ElseIf pos = 2 Or pos = 5 Or pos = 8 Then
                                            labelX = pointX - (labelSize.Width / 2)
                                        ElseIf pos = 3 Or pos = 6 Or pos = 9 Then
                                            labelX = pointX + mSize
                                        End If

                                        If pos = 1 Or pos = 2 Or pos = 3 Then
                                            ' Top row: the text ends exactly at the point, with no
                                            ' mSize gap as in DrawPoints.
                                            labelY = pointY - labelSize.Height
                                        ElseIf pos = 4 Or pos = 5 Or pos = 6 Then
                                            ' Middle row is shifted down by half of mSize: with
                                            ' mSize 7 and text 12 high, labelY = pointY + 3.5 − 6.
                                            labelY = pointY + (mSize / 2) - (labelSize.Height / 2)
                                        ElseIf pos = 7 Or pos = 8 Or pos = 9 Then
                                            ' Bottom row: the text starts at the point's own Y.
                                            labelY = pointY
                                        End If
                                        If mLabelBackDisplay = True Then
                                            Using labelBackBrush As Brush = New SolidBrush(mLabelBackground)
                                                Using labelBackPen As System.Drawing.Pen = New System.Drawing.Pen(mLabelBorder)
                                                    g.FillRectangle(labelBackBrush, labelX, labelY, labelSize.Width, labelSize.Height)
                                                    g.DrawRectangle(labelBackPen, labelX, labelY, labelSize.Width, labelSize.Height)
                                                End Using
                                            End Using
                                        End If
                                        Using labelForeBrush As Brush = New SolidBrush(mLabelColor)
                                            g.DrawString(labelText, Me.labelFont, labelForeBrush, labelX, labelY)
                                        End Using
                                    Next
                                End Using
                            End Using
                            ' Restored only after every line has been labelled without error.
                            g.SmoothingMode = oldSmoothMode
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Draws label points (measure and identify marks): a vertical down to chartBase, the symbol
        ''' and a label at every point. The label is the given text, or with none the point's
        ''' station and height at labelPrecision. Heights of -1000000000 sit on chartBase.
        ''' </summary>
        Public Sub DrawLabelPoints(ByVal g As Graphics, ByRef symPoints As List(Of profPoint), ByRef trMatrix As Drawing2D.Matrix, ByRef chartBase As Single, ByVal label As String)
            Try
                ' OrElse short-circuits, so Count is never read on a Nothing list.
                If symPoints Is Nothing OrElse symPoints.Count = 0 Then Exit Sub
                If Me.mAntiAlias = True Then g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                ' With mPrecision 3 this is "f3", which prints three decimals.
                Dim fmt As String = "f" & mPrecision.ToString
                For Each pt As profPoint In symPoints
                    Dim h As Single = If(pt.Height = -1000000000.0, chartBase, pt.Height)
                    ' These are the two ends of the vertical: the point and its foot on chartBase.
                    ' A point with no value gets a zero-length vertical, because both ends sit on
                    ' chartBase.
                    Dim ends() As PointF = {New PointF(pt.Station, h), New PointF(pt.Station, chartBase)}
                    ' TransformPoints rewrites the array in place, so ends now holds device
                    ' coordinates.
                    trMatrix.TransformPoints(ends)
                    ' The vertical is drawn first, so the symbol and label paint over it.
                    If mVertical IsNot Nothing Then mVertical.Draw(g, ends)
                    DrawSymbolAt(g, ends(0))
                    Dim text As String = label
                    If String.IsNullOrEmpty(text) Then
                        ' Example with precision 2, station 150 and height 12.5: "X: 150.00", a
                        ' line break, then "Z: 12.50". A point with no value shows N/A for Z.
                        Dim z As String = If(pt.Height = -1000000000.0, "N/A", pt.Height.ToString(fmt))
                        text = "X: " & pt.Station.ToString(fmt) & vbCrLf & "Z: " & z
                    End If
                    ' Placed by DrawLabelAt around the point's device position, with the same
                    ' offsets as DrawPoints.
                    DrawLabelAt(g, text, ends(0))
                Next
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Draws the marked vertices of a profile. Type is a bit set: a vertical, the symbol and the
        ''' label are each drawn only when every bit of the point's Type is on in verticalVisible,
        ''' pointVisible and labelVisible. Nothing is drawn while the symbol is not visible.
        ''' </summary>
        Public Sub DrawDataPoints(ByVal g As Graphics, ByRef symPoints As List(Of profPoint), ByRef trMatrix As Drawing2D.Matrix, ByRef chartBase As Single)
            Try
                ' A Nothing list ends the call; an empty one loops zero times.
                If Not mVIsible OrElse symPoints Is Nothing Then Exit Sub
                If Me.mAntiAlias = True Then g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                Dim fmt As String = "f" & mPrecision.ToString
                For Each pt As profPoint In symPoints
                    ' Type 0 is skipped because the all-bits tests below would let 0 pass every
                    ' mask.
                    If pt.Type = 0 Then Continue For
                    Dim h As Single = If(pt.Height = -1000000000.0, chartBase, pt.Height)
                    Dim ends() As PointF = {New PointF(pt.Station, h), New PointF(pt.Station, chartBase)}
                    trMatrix.TransformPoints(ends)
                    ' Example: Type 6 with verticalVisible 2 gives 6 And 2 = 2, which is not 6, so
                    ' no vertical is drawn; with labelVisible 7, 6 And 7 = 6, so the label is
                    ' drawn.
                    If (pt.Type And mVertVis) = pt.Type AndAlso mVertical IsNot Nothing Then mVertical.Draw(g, ends)
                    ' The symbol gets the same all-bits test against pointVisible, so one point
                    ' can show a label without a symbol.
                    If (pt.Type And mVisibility) = pt.Type Then DrawSymbolAt(g, ends(0))
                    If (pt.Type And mLabelVis) = pt.Type Then
                        Dim text As String
                        ' Bit 2 is checked before bit 4, so a Type carrying both gets the Sta.
                        ' prefix. The number shown is the height in every branch.
                        If pt.Height = -1000000000.0 Then
                            text = "N/A"
                        ElseIf (pt.Type And 2) = 2 Then
                            text = "Sta." & pt.Height.ToString(fmt)
                        ElseIf (pt.Type And 4) = 4 Then
                            text = "Off." & pt.Height.ToString(fmt)
                        Else
                            text = pt.Height.ToString(fmt)
                        End If
                        DrawLabelAt(g, text, ends(0))
                    End If
                Next
            Catch ex As Exception
            End Try
        End Sub

        'the symbol centred on a device point
        Private Sub DrawSymbolAt(ByVal g As Graphics, ByVal p As PointF)
            ' A non-positive size draws nothing and builds no path.
            If mSize <= 0 Then Exit Sub
            Using symPath As Drawing2D.GraphicsPath = Me.MakePath(g)
                ' g.Transform returns a copy, so restoring it afterwards undoes only this
                ' translation.
                Dim curTransform As Drawing2D.Matrix = g.Transform
                g.TranslateTransform(p.X, p.Y)
                mFill.Draw(g, symPath)
                mBorder.Draw(g, symPath)
                g.Transform = curTransform
                curTransform.Dispose()
            End Using
        End Sub

        'a label beside a device point, placed by the units digit of labelPosition
        Private Sub DrawLabelAt(ByVal g As Graphics, ByVal text As String, ByVal p As PointF)
            ' Same keypad placement as DrawPoints, with mSize offsets from the centre; a units
            ' digit outside 1–9 leaves the text's top-left corner on the point.
            Dim strSize As SizeF = g.MeasureString(text, Me.labelFont)
            Dim pos As Integer = mLabelPos Mod 10
            Dim labelX As Single = p.X
            Dim labelY As Single = p.Y
            If pos = 1 Or pos = 4 Or pos = 7 Then
                labelX = p.X - mSize - strSize.Width
            ElseIf pos = 2 Or pos = 5 Or pos = 8 Then
                labelX = p.X - (strSize.Width / 2)
            ElseIf pos = 3 Or pos = 6 Or pos = 9 Then
                labelX = p.X + mSize
            End If
            If pos = 1 Or pos = 2 Or pos = 3 Then
                labelY = p.Y - mSize - strSize.Height
            ElseIf pos = 4 Or pos = 5 Or pos = 6 Then
                labelY = p.Y - (strSize.Height / 2)
            ElseIf pos = 7 Or pos = 8 Or pos = 9 Then
                labelY = p.Y + mSize
            End If
            If mLabelBackDisplay = True Then
                ' One Using block disposes both the background brush and the border pen.
                Using labelBackBrush As New SolidBrush(mLabelBackground), labelBackPen As New Pen(mLabelBorder)
                    g.FillRectangle(labelBackBrush, labelX, labelY, strSize.Width, strSize.Height)
                    g.DrawRectangle(labelBackPen, labelX, labelY, strSize.Width, strSize.Height)
                End Using
            End If
            Using labelForeBrush As New SolidBrush(mLabelColor)
                g.DrawString(text, Me.labelFont, labelForeBrush, labelX, labelY)
            End Using
        End Sub
        ''' <summary>
        ''' Draws a single symbol centred on an integer point taken as given, without trMatrix,
        ''' labels, verticals or a size check.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByRef sPoint As Drawing.Point)
            Try
                Dim symPath As Drawing2D.GraphicsPath = Me.MakePath(g)
                Using symPath
                    Dim bounds As RectangleF = symPath.GetBounds
                    Using hatchBrush As Brush = Me.Fill.MakeBrush(bounds)
                        Dim curTransform As Drawing2D.Matrix = g.Transform
                        ' The shape is built around (0,0), so this translation centres it on
                        ' sPoint.
                        g.TranslateTransform(sPoint.X, sPoint.Y)
                        mFill.Draw(g, symPath)
                        mBorder.Draw(g, symPath)
                        g.Transform = curTransform
                        curTransform.Dispose()
                    End Using
                End Using
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Builds the symbol centred on (0,0) with half-extent mSize; callers translate the
        ''' Graphics to place it and own the returned path, disposing it in a Using.
        ''' </summary>
        Public Function MakePath(ByVal g As Graphics) As GraphicsPath
            Try
                ' delta is the full width, so deltaDiv2 equals mSize. For example, mSize 7 gives a
                ' square from (−7,−7) to (7,7).
                Dim delta As Single = mSize * 2
                Dim deltaDiv2 As Single = delta / 2
                ' The open strokes of XCross, Plus and Star run one unit past mSize at their
                ' positive end, for example to 8 when the size is 7.
                Dim deltaDiv2Plus1 As Single = deltaDiv2 + 1
                Dim symPath As New Drawing2D.GraphicsPath
                Select Case mType
                    ' Four joined edges going clockwise from the top-left corner.
                    Case symbolType.Square
                        symPath.AddLine(-deltaDiv2, -deltaDiv2, deltaDiv2, -deltaDiv2)
                        symPath.AddLine(deltaDiv2, -deltaDiv2, deltaDiv2, deltaDiv2)
                        symPath.AddLine(deltaDiv2, deltaDiv2, -deltaDiv2, deltaDiv2)
                        symPath.AddLine(-deltaDiv2, deltaDiv2, -deltaDiv2, -deltaDiv2)
                        Return symPath
                    Case symbolType.Diamond
                        ' Corners at top, right, bottom and left, each mSize from the centre.
                        symPath.AddLine(0, -deltaDiv2, deltaDiv2, 0)
                        symPath.AddLine(deltaDiv2, 0, 0, deltaDiv2)
                        symPath.AddLine(0, deltaDiv2, -deltaDiv2, 0)
                        symPath.AddLine(-deltaDiv2, 0, 0, -deltaDiv2)
                        Return symPath
                    Case symbolType.Triangle
                        ' The apex is at negative Y, which is up in device coordinates, with the
                        ' base mSize below the centre.
                        symPath.AddLine(0, -deltaDiv2, deltaDiv2, deltaDiv2)
                        symPath.AddLine(deltaDiv2, deltaDiv2, -deltaDiv2, deltaDiv2)
                        symPath.AddLine(-deltaDiv2, deltaDiv2, 0, -deltaDiv2)
                        Return symPath
                    Case symbolType.Circle
                        ' Bounding box from −mSize to +mSize on both axes, so the circle's radius
                        ' is mSize.
                        symPath.AddEllipse(-deltaDiv2, -deltaDiv2, delta, delta)
                        Return symPath
                    Case symbolType.XCross
                        symPath.AddLine(-deltaDiv2, -deltaDiv2, deltaDiv2Plus1, deltaDiv2Plus1)
                        ' StartFigure keeps the two diagonals from being joined into one stroke.
                        symPath.StartFigure()
                        symPath.AddLine(deltaDiv2, -deltaDiv2, -deltaDiv2Plus1, deltaDiv2Plus1)
                        Return symPath
                    ' A vertical and a horizontal stroke through the centre, drawn as separate
                    ' figures.
                    Case symbolType.Plus
                        symPath.AddLine(0, -deltaDiv2, 0, deltaDiv2Plus1)
                        symPath.StartFigure()
                        symPath.AddLine(-deltaDiv2, 0, deltaDiv2Plus1, 0)
                        Return symPath
                    ' The Plus strokes and the XCross diagonals combined into four separate
                    ' figures.
                    Case symbolType.Star
                        symPath.AddLine(0, -deltaDiv2, 0, deltaDiv2Plus1)
                        symPath.StartFigure()
                        symPath.AddLine(-deltaDiv2, 0, deltaDiv2Plus1, 0)
                        symPath.StartFigure()
                        symPath.AddLine(-deltaDiv2, -deltaDiv2, deltaDiv2Plus1, deltaDiv2Plus1)
                        symPath.StartFigure()
                        symPath.AddLine(deltaDiv2, -deltaDiv2, -deltaDiv2Plus1, deltaDiv2Plus1)
                        Return symPath
                    ' Mirror of Triangle: the apex is below the centre and the base mSize above
                    ' it.
                    Case symbolType.TriangleDown
                        symPath.AddLine(0, deltaDiv2, deltaDiv2, -deltaDiv2)
                        symPath.AddLine(deltaDiv2, -deltaDiv2, -deltaDiv2, -deltaDiv2)
                        symPath.AddLine(-deltaDiv2, -deltaDiv2, 0, deltaDiv2)
                        Return symPath
                    ' No case matched, so an empty path is returned and nothing appears when it is
                    ' filled or stroked.
                    Case Else
                        Return symPath
                End Select
            Catch ex As Exception
                ' On failure Nothing comes back instead of a path.
                Return Nothing
            End Try
        End Function
        ''' <summary>
        ''' Used for hightlighting surface points
        ''' </summary>
        ''' <param name="hPoint">The value returned by the mouse event, used to hightlight symbol</param>
        ''' <param name="g">Graphics to draw the symbol on</param>
        ''' <param name="symPoints">The list of points to be tested</param>
        ''' <param name="trMatrix">Transformation matrix</param>
        ''' <param name="labelInfo">Label information used to hightlight the label</param>
        ''' <returns>Boolean value whether a symbol is hightlighted or not</returns>
        ''' <remarks></remarks>
        Public Function hitTest(ByRef hPoint As System.Drawing.Point, ByVal g As Graphics, ByRef symPoints As List(Of profPoint), ByRef trMatrix As Drawing2D.Matrix, ByRef labelInfo As labelDetails) As Boolean
            Try
                ' A Nothing list skips the test and the function returns False.
                If Not symPoints Is Nothing Then
                    'Translate profile point list to physical points
                    Dim symPath As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath
                    Dim lPoints As New List(Of PointF)
                    Dim pt As profPoint
                    For Each pt In symPoints
                        ' Heights are used as stored, with no chartBase substitution for points
                        ' with no value.
                        lPoints.Add(New PointF(pt.Station, pt.Height))
                    Next
                    symPath.AddLines(lPoints.ToArray)
                    symPath.Transform(trMatrix)
                    'Test the symbol of each point
                    Dim pathPts() As PointF = symPath.PathPoints
                    ' One shape built around (0,0) is tested against every point.
                    Dim temp As Drawing2D.GraphicsPath = Me.MakePath(g)
                    Dim isSelected As Boolean = False
                    Using temp
                        Dim i As Integer
                        For i = 0 To pathPts.Length - 1
                            ' Subtracting the symbol's centre moves the mouse point into
                            ' MakePath's local frame. For example, mouse (105,52) against a point
                            ' at (100,50) tests (5,2), which is inside a size-7 square.
                            If temp.IsVisible(hPoint.X - pathPts(i).X, hPoint.Y - pathPts(i).Y) Then
                                ' The loop does not stop at a hit, so when symbols overlap the
                                ' last matching index is what labelInfo keeps.
                                isSelected = True
                                labelInfo.labelIndex = i
                                labelInfo.labelX = pathPts(i).X
                                labelInfo.labelY = pathPts(i).Y
                            End If
                        Next
                    End Using
                    ' labelInfo is written only on a hit, so on False it keeps whatever the caller
                    ' passed in.
                    Return isSelected
                End If
            Catch ex As Exception
                ' Any failure, including a bad path or shape, reports no hit.
                hitTest = False
            End Try
        End Function

        'Get the average of the 2 points to get the middle
        Private Function GetMiddlePoint(ByVal e As Drawing2D.GraphicsPath) As PointF
            ' Finds the point on the line at the X halfway between its first and last points. It
            ' walks the points in order and expects X to grow along the path.
            Try
                Dim firstPt As PointF = e.PathPoints(0)
                Dim lastPt As PointF = e.GetLastPoint
                Dim firstX As Single = firstPt.X
                Dim lastX As Single = lastPt.X
                ' Example: first point (0,10) and last point (10,30) give middleX 5.
                Dim middleX As Single = (firstX + lastX) / 2
                Dim middleY As Single = 0
                Dim prevPoint As PointF
                Dim ci As PointF
                For Each pt As PointF In e.PathPoints
                    ' Points left of the middle are remembered, so prevPoint ends as the last one
                    ' before the middle.
                    If middleX > pt.X Then 'point before the middle
                        prevPoint = pt
                        Continue For
                    End If
                    ' A point exactly at the middle X supplies the Y directly.
                    If middleX = pt.X Then 'middle point = l
                        middleY = pt.Y
                        Exit For
                    Else
                        ci = pt
                        With ci
                            'slope and midpoint
                            Dim slope As Double = (.Y - prevPoint.Y) / (.X - prevPoint.X)
                            middleY = slope * (middleX - prevPoint.X) + prevPoint.Y
                        End With
                        Exit For
                    End If
                Next
                ' Y stays 0 when the loop ends without reaching the middle X.
                Dim ptHalf As New PointF(middleX, middleY)
                Return ptHalf
            Catch ex As Exception
            End Try
        End Function

    End Class
End Namespace
