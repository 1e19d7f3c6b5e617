Imports System.Drawing
Imports System.Drawing.Drawing2D

Namespace ZalsaZo

    ''' <summary>
    ''' Kind of a profile vertex, a bit set. 0 is a plain data point that gets no symbol, vertical
    ''' or label; higher bits mark vertices, stations and offsets that the symbol masks
    ''' (pointVisible, labelVisible, verticalVisible) select.
    ''' </summary>
    Public Enum PointType
        DataPoint = 0
        Vertex = 1
        Station = 2
        Offset = 4
        Node = 8
    End Enum

    Public Enum fillType
        None
        Solid
        Hatch
        Gradient
    End Enum

    Public Enum symbolType
        Square
        Diamond
        Triangle
        Circle
        XCross
        Plus
        Star
        TriangleDown
        Pixel
    End Enum

    ''' <summary>One vertex of a surface profile: distance along the line and height.</summary>
    Public Structure profPoint
        Public Station As Single
        ''' <summary>-1000000000 marks a station without surface data.</summary>
        Public Height As Single
        Public Type As Integer
    End Structure

    ''' <summary>A point feature projected on the profile: top and bottom height at a station.</summary>
    Public Structure sPoint
        Public Station As Single
        Public pHeight As Single
        Public bHeight As Single
        Public Description As String
        Public pCategory As String
    End Structure

    ''' <summary>A polyline or polygon feature crossing the profile, as a path in chart units.</summary>
    Public Structure sInter
        Public grPath As GraphicsPath
        ''' <summary>32-bit ARGB colour of the feature.</summary>
        Public Color As Integer
        Public Description As String
    End Structure

    ''' <summary>
    ''' One run of the line of sight with a single state ("Visible", "Hidden" or "NoData"):
    ''' the target line in pList and the sight line to the horizon in vList.
    ''' </summary>
    Public Structure sVisibility
        Public pList As List(Of PointF)
        Public vList As List(Of PointF)
        Public Description As String
    End Structure

    ''' <summary>The label found under the mouse: its index, pixel position and profile.</summary>
    Public Structure labelDetails
        Public labelIndex As Integer
        Public labelX As Single
        Public labelY As Single
        Public labelProfile As String
    End Structure

    ''' <summary>A surface profile: the heights sampled along the line.</summary>
    Public Class Profile
        Public Property Name As String
        Public Property Type As String
        ''' <summary>The surface the heights were read from.</summary>
        Public Property Source As String
        Public Property pointList As New List(Of profPoint)
        Public Property MinStationing As Double
        Public Property MaxStationing As Double
        Public Property MinHeight As Double
        Public Property MaxHeight As Double

        Public Sub New()
        End Sub

        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

    ''' <summary>A point layer shown on the profile as points, lines or bars.</summary>
    Public Class pPoint
        Public Property Name As String
        Public Property NameField As String
        Public Property Type As String
        Public Property Source As String
        Public Property Surface As String
        Public Property Buffer As Single
        Public Property elevationType As String
        Public Property bStacked As Boolean
        Public Property definitionList As New List(Of graphDefinition)
        Public Property pointList As New List(Of sPoint)
        ''' <summary>-1000000000 means no height.</summary>
        Public Property MinHeight As Double = -1000000000.0
        Public Property MaxHeight As Double = -1000000000.0

        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

    ''' <summary>A polyline or polygon layer whose crossings are drawn on a surface profile.</summary>
    Public Class pInter
        Public Property Name As String
        Public Property NameField As String
        Public Property Type As String
        Public Property Source As String
        ''' <summary>Name of the Profile the crossings are laid on.</summary>
        Public Property Surface As String
        Public Property pointList As New List(Of sInter)

        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

    ''' <summary>One row of the profile list: name, kind and legend image.</summary>
    Public Class layerDef
        Public Property pName As String
        Public Property pType As String
        Public Property pImage As Bitmap

        Public Sub New(ByVal name As String, ByVal type As String, ByVal image As Bitmap)
            pName = name
            pType = type
            pImage = image
        End Sub
    End Class

    ''' <summary>One layer read from a profile project, with the state of its import.</summary>
    Public Class importDef
        Public Property pName As String
        Public Property pType As String
        Public Property pStatus As String
    End Class

    ''' <summary>
    ''' Symbology of one category (field value) of a point layer: symbol, size, colours, line type
    ''' and label, with a preview image drawn for the layer's display type.
    ''' </summary>
    Public Class graphDefinition
        Public Property pField As String
        ''' <summary>Display type of the layer: points, lines or bars (string ids 41281, 41292, 41301).</summary>
        Public Property pType As String
        Public Property pLabel As String
        Public Property pColor As Color
        Public Property pColor2 As Color
        Public Property pSize As Single
        Public Property pSymbol As String
        Public Property lineType As String
        Public Property pImage As Bitmap

        Public Sub New(ByVal field As String, ByVal type As String, ByVal label As String)
            pField = field
            pType = type
            pLabel = label
            pColor = App.DrawingStyleParser.GetRandomColor()
            pColor2 = Color.Black
            pSize = 4.0F
            pSymbol = "Circle"
            lineType = "Solid"
            pImage = GetImage()
        End Sub

        Public Function Clone() As graphDefinition
            Dim c As graphDefinition = CType(Me.MemberwiseClone(), graphDefinition)
            c.pImage = GetImage()
            Return c
        End Function

        ''' <summary>
        ''' A 16 by 16 preview: a vertical line for lines, a bar for bars, else the symbol.
        ''' </summary>
        Public Function GetImage() As Bitmap
            Dim bmp As New Bitmap(16, 16)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.Transparent)
                g.SmoothingMode = SmoothingMode.AntiAlias
                Select Case pType
                    Case App.StringTable.sw(41292)
                        Using pen As New Pen(pColor, Math.Max(1.0F, Math.Min(pSize, 8.0F)))
                            pen.DashStyle = App.DrawingStyleParser.getDashStyle(lineType)
                            g.DrawLine(pen, 8, 1, 8, 15)
                        End Using
                    Case App.StringTable.sw(41301)
                        Using b As New SolidBrush(pColor), pen As New Pen(pColor2)
                            g.FillRectangle(b, 4, 1, 8, 14)
                            g.DrawRectangle(pen, 4, 1, 8, 14)
                        End Using
                    Case Else
                        Dim s As New Symbol(App.DrawingStyleParser.getSymbolType(pSymbol), pColor)
                        s.Size = Math.Min(pSize, 7.0F)
                        s.Fill.pType = fillType.Solid
                        s.Border.color = pColor2
                        s.Draw(g, New Point(8, 8))
                End Select
            End Using
            Return bmp
        End Function
    End Class

    ''' <summary>Shows only definitions that name a field.</summary>
    Public Class pointFilter
        Implements BrightIdeasSoftware.IModelFilter

        Public Function Filter(ByVal modelObject As Object) As Boolean Implements BrightIdeasSoftware.IModelFilter.Filter
            Dim def As graphDefinition = TryCast(modelObject, graphDefinition)
            Return def IsNot Nothing AndAlso Not String.IsNullOrEmpty(def.pField)
        End Function
    End Class

    ''' <summary>
    ''' Interior of an area: none, solid colour, hatch (pHatch, pColor on pColor2) or gradient
    ''' (pColor to pColor2 along pGradientMode).
    ''' </summary>
    Public Class Fill
        Public Property pColor As Color
        Public Property pColor2 As Color = Color.White
        Public Property pType As fillType = fillType.Solid
        Public Property pHatch As HatchStyle
        Public Property pGradientMode As LinearGradientMode
        Private ReadOnly _brush As Brush

        Public Sub New(ByVal color As Color)
            pColor = color
        End Sub

        Public Sub New(ByVal color As Color, ByVal brush As Brush, ByVal type As fillType)
            pColor = color
            _brush = brush
            pType = type
        End Sub

        ''' <summary>A gradient from color1 to color2; angle 0 runs left to right.</summary>
        Public Sub New(ByVal color1 As Color, ByVal color2 As Color, ByVal angle As Single)
            pColor = color1
            pColor2 = color2
            pType = fillType.Gradient
            Select Case CInt(angle) Mod 180
                Case 90
                    pGradientMode = LinearGradientMode.Vertical
                Case 45
                    pGradientMode = LinearGradientMode.ForwardDiagonal
                Case 135
                    pGradientMode = LinearGradientMode.BackwardDiagonal
                Case Else
                    pGradientMode = LinearGradientMode.Horizontal
            End Select
        End Sub

        ''' <summary>A new brush for the area bounds; Nothing for no fill. The caller disposes it.</summary>
        Public Function MakeBrush(ByVal bounds As RectangleF) As Brush
            Select Case pType
                Case fillType.None
                    Return Nothing
                Case fillType.Hatch
                    Return New HatchBrush(pHatch, pColor, pColor2)
                Case fillType.Gradient
                    Dim r As New RectangleF(bounds.X, bounds.Y, Math.Max(bounds.Width, 1.0F), Math.Max(bounds.Height, 1.0F))
                    Return New LinearGradientBrush(r, pColor, pColor2, pGradientMode)
                Case Else
                    If _brush IsNot Nothing Then Return CType(_brush.Clone(), Brush)
                    Return New SolidBrush(pColor)
            End Select
        End Function

        Public Sub Draw(ByVal g As Graphics, ByVal path As GraphicsPath)
            Using b As Brush = MakeBrush(path.GetBounds())
                If b IsNot Nothing Then g.FillPath(b, path)
            End Using
        End Sub

        ''' <summary>Fills the path in the given colour instead of the fill's own.</summary>
        Public Sub Draw(ByVal g As Graphics, ByVal path As GraphicsPath, ByVal color As Color)
            If pType = fillType.None Then Exit Sub
            Using b As New SolidBrush(color)
                g.FillPath(b, path)
            End Using
        End Sub

        Public Sub Draw(ByVal g As Graphics, ByVal rect As RectangleF)
            Using b As Brush = MakeBrush(rect)
                If b IsNot Nothing Then g.FillRectangle(b, rect)
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' Geometry of the chart area: world extent, pixel frame and the scales and offsets that map
    ''' stations and heights to pixels.
    ''' </summary>
    Public Class chartDetails
        Public xMin As Single
        Public xMax As Single
        Public yMin As Single
        Public yMax As Single
        ''' <summary>Floor height: missing data and bars are drawn down to it.</summary>
        Public chartBase As Single
        Public scaleX As Double
        Public scaleY As Double
        Public offsetX As Single
        Public offsetY As Single
        Public pxLeft As Integer
        Public pxTop As Integer
        Public pxRight As Integer
        Public pxBottom As Integer
        Public paneWidth As Integer
        Public paneHeight As Integer
        Public midX As Double
        Public midY As Double
        Public zScaleAuto As Boolean
        Public userZScale As Double
    End Class

    ''' <summary>The control's whole area: background fill, border and margins around the chart.</summary>
    Public Class BasePane
        Public Property Rect As RectangleF
        Public Margin As System.Windows.Forms.Padding
        Public Property Border As New BaseLine()
        Public Property Fill As New Fill(SystemColors.Control)

        ''' <summary>The title itself is drawn by the chart's Title control, not by the pane.</summary>
        Public Sub New(ByVal title As String, ByVal rect As RectangleF)
            Me.Rect = rect
        End Sub

        Public Sub Draw(ByVal g As Graphics)
            Fill.Draw(g, Rect)
            Border.Draw(g, New RectangleF(Rect.X, Rect.Y, Rect.Width - 1, Rect.Height - 1))
        End Sub
    End Class

End Namespace
