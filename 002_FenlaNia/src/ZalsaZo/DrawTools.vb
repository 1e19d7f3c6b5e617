Imports System.Drawing
Namespace ZalsaZo
    ''' <summary>
    ''' These settings are shared by both axes. majorScale is the user-unit step between labels,
    ''' minorScale is the number of minor steps per major step, and baseValue is the first value the
    ''' drawing loop tries.
    ''' </summary>
    Public Class Axis
        Public Property minValue As Single
        Public Property maxValue As Single
        Public Property baseValue As Single
        Public Property axizFont As Font
        Public Property tColor As Color
        Public Property decimals As Integer
        Public Property numLabels As Integer
        Public Property majorScale As Single
        Public Property minorScale As Integer
        Public Property majorTick As BaseLine
        Public Property majorTickLength As Integer
        Public Property minorTick As BaseLine
        Public Property minorTickLength As Integer
        Public Property majorGrid As BaseLine
        Public Property minorGrid As BaseLine

    End Class


    'Eje X
    Public Class AxisX
        Inherits Axis
        ''' <summary>
        ''' Calcular el escalado del eje
        ''' </summary>
        Public Sub CalculateScale(ByVal g As Graphics, ByVal maxValue As Single, paneWidth As Single)
            ' The interval below uses the visible range already stored in Me.maxValue and minValue
            ' by Draw. The maxValue parameter only sizes the widest label, measured with the
            ' decimals left from the previous call.
            Try
                ' El numero maximo de decimles depende del valor maximo que se va a representar
                Dim sFormat As String = "F" + Me.decimals.ToString

                ' Medir el tamaño del valor maximo de la escala en pixels
                Dim s As String = maxValue.ToString(sFormat)
                ' Example: a 600-pixel pane and a 30-pixel label give 20 labels, halved to 10. If
                ' fewer than two labels fit, numLabels becomes 0 and the interval is infinite.
                ' majorScale then becomes NaN, the CInt below throws into the empty Catch, and
                ' baseValue keeps its previous value.
                Dim size As SizeF = g.MeasureString(s, axizFont)

                ' Calcular el numero de etiquetas que caben en la ventana
                numLabels = paneWidth \ size.Width

                ' Simplificar mediante proximacion de clases
                numLabels = numLabels \ 2

                'Calcular el intervalo que hay entre las etiquetas
                Dim interval As Double = (Me.maxValue - minValue) / numLabels

                'Acomodar la escala a 10, 20, 50, 100 ..., para ello se calcula la exponencial en base 10
                Dim e As Double = Math.Floor(Math.Log10(Math.Abs(interval)))
                Dim base As Double = Math.Pow(10, e)
                Dim f As Double = interval / base
                Dim nicefrac As Double

                ' For a positive interval, f lies in [1, 10), so it snaps up to 2, 5 or 10.
                ' Example: an interval of 0.37 gives e = -1, base 0.1, f = 3.7, nicefrac 5 and
                ' majorScale 0.5, shown with one decimal. If maxValue is below minValue, f is
                ' negative and the else branch keeps it.
                If f > 5 Then
                    nicefrac = 10
                ElseIf f > 2 Then
                    nicefrac = 5
                ElseIf f > 1 Then
                    nicefrac = 2
                Else
                    ' For a positive interval this is reached only when f is 1, an exact power of
                    ' ten.
                    nicefrac = f
                End If
                ' Escala mayor (en unidades de usuario)
                majorScale = nicefrac * base

                ' numero de decimales a mostrar en la escala
                e = Math.Floor(Math.Log10(majorScale))
                If e < 0 Then ' Solo se pondran decimales si la potencia de 10 < 0 , caso contrario el redondeo seria cero
                    decimals = Math.Abs(CInt(e)) ' Numero de decimales a mostrar es la potencia de 10
                Else
                    decimals = 0
                End If

                ' CInt rounds to nearest, so one step is subtracted to start at or below minValue.
                ' Example: minValue 3.7 and majorScale 1 give CInt 4, k 3 and baseValue 3. The
                ' drawing loop then skips values below minValue.
                Dim k As Integer = CInt(minValue / majorScale) - 1 ' Minimo Valor a Mostrar en la escala menos 1

                ' Valor base en la escala
                baseValue = majorScale * k
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' pane is only read here. A scaleX of 0 gives infinite or NaN range values rather than an
        ''' exception, because Single division does not throw.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByRef pane As chartDetails)
            Try
                'Usar el tamaño actual de la ventana
                minValue = -pane.offsetX / pane.scaleX
                ' This is the visible range in user units, the inverse of xc at the pane's left
                ' and right edges. Example: paneWidth 400, offsetX -100 and scaleX 2 give 50 to
                ' 250.
                maxValue = (pane.paneWidth - pane.offsetX) / pane.scaleX

                ' calcular la escala
                CalculateScale(g, pane.xMax, pane.paneWidth)

                ' Formato de datos
                Dim sFormat As String = "F" & decimals.ToString

                'mostrar los numero de la escala
                Dim val As Single = baseValue
                Dim mScale As Single = 0
                Dim m As Integer = 0

                ' The loop advances by majorScale / minorScale, so it ends only when that step is
                ' positive or NaN. A minorScale of 0 makes the step infinite, so only the first
                ' value is tried.
                While val <= maxValue
                    If (val >= minValue And val <= maxValue) Then ' Si el valor actual mayor igual minimo y menor y que el maximo a mostrar
                        Dim xc As Single = pane.pxLeft + pane.offsetX + val * pane.scaleX
                        Select Case m
                            ' major tick
                            Case 0
                                Dim Brush2 As Brush = New SolidBrush(tColor)
                                Dim size As SizeF = g.MeasureString(val.ToString(sFormat), axizFont)
                                If majorTick.visible Then
                                    ' Ticks hang below pxBottom, and the label placed at the tick
                                    ' end is centred on xc.
                                    Using pen As Pen = majorTick.GetPen()
                                        g.DrawLine(pen, xc, pane.pxBottom, xc, pane.pxBottom + majorTickLength)
                                    End Using
                                End If
                                If majorGrid.visible Then
                                    ' The strict bounds keep grid lines off the pane's edges,
                                    ' while ticks and labels are still drawn there.
                                    If (val > minValue And val < maxValue) Then
                                        Using pen As Pen = majorGrid.GetPen()
                                            g.DrawLine(pen, xc, pane.pxBottom, xc, pane.pxBottom - pane.paneHeight)
                                        End Using
                                    End If
                                End If
                                g.DrawString(val.ToString(sFormat), axizFont, Brush2, xc - (size.Width / 2), pane.pxBottom + majorTickLength)
                                Brush2.Dispose()
                            Case Else
                                ' minor tick
                                If minorTick.visible Then
                                    Using pen As Pen = minorTick.GetPen()
                                        g.DrawLine(pen, xc, pane.pxBottom, xc, pane.pxBottom + minorTickLength)
                                    End Using
                                End If
                                If minorGrid.visible Then
                                    If (val > minValue And val < maxValue) Then
                                        Using pen As Pen = minorGrid.GetPen()
                                            g.DrawLine(pen, xc, pane.pxBottom, xc, pane.pxBottom - pane.paneHeight)
                                        End Using
                                    End If
                                End If
                        End Select
                    End If

                    m += 1
                    ' m wraps every minorScale steps, so only every minorScale-th value gets a
                    ' label and a major tick. Because baseValue is a multiple of majorScale, the
                    ' major ticks fall on multiples of majorScale. Example: majorScale 5 and
                    ' minorScale 5 step by 1, with labels at 0, 5 and 10.
                    If (m = minorScale) Then
                        m = 0
                    End If
                    mScale = majorScale / minorScale
                    val += mScale
                End While
            Catch ex As Exception
            End Try
        End Sub
    End Class



    ' Eje Y
    Public Class AxisY
        Inherits Axis

        ''' <summary>
        ''' Calcular el escalado del eje
        ''' </summary>
        Public Sub CalculateScale(ByVal g As Graphics, ByVal maxValue As Single)
            ' Neither parameter is read here. numLabels is not computed in this method and must
            ' already be set. A zero count makes the interval infinite, and the CInt below then
            ' throws into the empty Catch.
            Try
                'Calcular el intervalo que hay entre las etiquetas
                Dim interval As Double = (Me.maxValue - minValue) / numLabels
                'Acomodar la escala a 10, 20, 50, 100 ..., para ello se calcula la exponencial en base 10
                Dim e As Double = Math.Floor(Math.Log10(Math.Abs(interval)))
                Dim base As Double = Math.Pow(10, e)
                Dim f As Double = interval / base
                Dim nicefrac As Double

                If f > 5 Then
                    nicefrac = 10
                Else
                    If f > 2 Then
                        nicefrac = 5
                    Else
                        If f > 1 Then
                            nicefrac = 2
                        Else
                            nicefrac = f
                        End If
                    End If
                End If

                ' Escala mayor (en unidades de usuario)
                majorScale = nicefrac * base

                ' numero de decimales a mostrar en la escala
                e = Math.Floor(Math.Log10(majorScale))
                If e < 0 Then
                    decimals = Math.Abs(CInt(e)) ' Numero de decimales a mostrar es igual a la potencia de 10
                Else
                    decimals = 0 ' Solo se pondran decimales si la potencia de 10 < 0 , en caso contrario el valor seria cero
                End If

                Dim k As Integer = CInt(minValue / majorScale) - 1 ' Minimo Valor a Mostrar en la escala menos 1
                ' Valor base en la escala
                baseValue = majorScale * k
            Catch ex As Exception
            End Try
        End Sub

        Public Sub Draw(ByVal g As Graphics, ByRef pane As chartDetails)
            Try
                'Usar el tamaño actual de la ventana
                minValue = pane.offsetY / pane.scaleY
                ' Values grow upward on screen, so pxBottom shows offsetY / scaleY and the top
                ' edge shows (offsetY + paneHeight) / scaleY. Example: offsetY 40, scaleY 4 and
                ' paneHeight 300 give 10 to 85.
                maxValue = (pane.offsetY + pane.paneHeight) / pane.scaleY

                ' calcular la escala
                CalculateScale(g, pane.yMax)

                ' Formato de datos
                Dim sFormat As String = "F" & decimals.ToString

                'mostrar los numero de la escala
                Dim val As Single = baseValue
                Dim mScale As Single = 0
                Dim m As Integer = 0

                While val <= maxValue
                    If (val >= minValue And val <= maxValue) Then
                        ' Screen y grows downward, hence the subtraction. minValue maps to
                        ' pxBottom and maxValue to pxBottom - paneHeight.
                        Dim yc As Single = pane.pxBottom + pane.offsetY - val * pane.scaleY
                        Select Case m
                            ' major tick
                            Case 0
                                Dim Brush3 As Brush = New SolidBrush(tColor)
                                Dim size As SizeF = g.MeasureString(val.ToString(sFormat), axizFont)
                                If majorTick.visible Then
                                    ' Ticks extend left of pxLeft, and the label is right-aligned
                                    ' to the tick end and centred on yc.
                                    Using pen As Pen = majorTick.GetPen()
                                        g.DrawLine(pen, pane.pxLeft, yc, pane.pxLeft - majorTickLength, yc)
                                    End Using
                                End If
                                If majorGrid.visible Then
                                    If (val > minValue And val < maxValue) Then
                                        Using pen As Pen = majorGrid.GetPen()
                                            g.DrawLine(pen, pane.pxLeft, yc, pane.pxLeft + pane.paneWidth, yc)
                                        End Using
                                    End If
                                End If
                                g.DrawString(val.ToString(sFormat), axizFont, Brush3, (pane.pxLeft - majorTickLength) - size.Width, yc - (size.Height / 2))
                                Brush3.Dispose()
                            Case Else
                                ' minor tick
                                If minorTick.visible Then
                                    Using pen As Pen = minorTick.GetPen()
                                        g.DrawLine(pen, pane.pxLeft, yc, pane.pxLeft - minorTickLength, yc)
                                    End Using
                                End If
                                If minorGrid.visible Then
                                    If (val > minValue And val < maxValue) Then
                                        Using pen As Pen = minorGrid.GetPen()
                                            g.DrawLine(pen, pane.pxLeft, yc, pane.pxLeft + pane.paneWidth, yc)
                                        End Using
                                    End If
                                End If
                        End Select
                    End If

                    m += 1
                    If (m = minorScale) Then
                        m = 0
                    End If
                    mScale = majorScale / minorScale
                    val += mScale
                End While
            Catch ex As Exception
            End Try
        End Sub
    End Class


    ''' <summary>
    ''' Base class for curves, tick marks, grid lines, and frame borders.
    ''' </summary>
    Public Class BaseLine

#Region " Protected Instance Fields "

        ''' <summary>
        ''' Field that stores the line width of this <see cref="BaseLine" />. Use the
        ''' public property <see cref="BaseLine.width" /> to access this value.
        ''' </summary>
        Protected _width As Single
        ''' <summary>
        ''' Field that stores the line color of this <see cref="BaseLine" />. Use the
        ''' public property <see cref="BaseLine.color" /> to access this value.
        ''' </summary>
        Protected _color As System.Drawing.Color
        ''' <summary>
        ''' Field that stores the line style of this <see cref="BaseLine" />. Use the
        ''' public property <see cref="BaseLine.style" /> to access this value.
        ''' </summary>
        Protected _style As System.Drawing.Drawing2D.DashStyle
        ''' <summary>
        ''' Field that stores the antialias mode of this <see cref="BaseLine" />. Use the
        ''' public property <see cref="BaseLine.antialias" /> to access this value.
        ''' </summary>
        Protected _antialias As Boolean
        ''' <summary>
        ''' Field that stores the visibility of this <see cref="BaseLine" />. Use the
        ''' public property <see cref="BaseLine.visible" /> to access this value.
        ''' </summary>
        Protected _visible As Boolean

#End Region

#Region " Constructors "

        ''' <summary>
        ''' Create a <see cref="BaseLine" /> instance with default settings.
        ''' </summary>
        Public Sub New()
            ' sDefault is read only at construction, so changing it later does not alter existing
            ' lines.
            _color = sDefault.dColor
            _width = sDefault.dWidth
            _visible = sDefault.dVisible
            _style = sDefault.dStyle
            _antialias = sDefault.dAntiAlias
        End Sub

        ''' <summary>
        ''' Create a <see cref="BaseLine" /> instance specifying only the color
        ''' </summary>
        ''' <param name="color">The color of this line</param>
        Public Sub New(ByVal color As Color)
            Me._width = sDefault.dWidth
            Me._visible = sDefault.dVisible
            ' Color.Empty, the value of an unset Color, falls back to the default colour. An
            ' explicit Color.Black is kept as given.
            If color.IsEmpty Then
                _color = sDefault.dColor
            Else
                _color = color
            End If
            _style = sDefault.dStyle
            _antialias = sDefault.dAntiAlias
        End Sub

        ''' <summary>
        ''' Create a <see cref="BaseLine" /> instance specifying the color,
        ''' width and visibility
        ''' </summary>
        ''' <param name="color">The color of this line</param>
        ''' <param name="width">The width of this line</param>
        ''' <param name="visible">The visibility of this line</param>
        Public Sub New(ByVal color As Color, ByVal width As Single, ByVal visible As Boolean)
            ' _style and _antialias are not assigned here, so they keep their zero values,
            ' DashStyle.Solid and False, instead of the sDefault values.
            Me._width = width
            Me._visible = visible
            If color.IsEmpty Then
                _color = sDefault.dColor
            Else
                _color = color
            End If
        End Sub


#End Region

#Region " Properties "

        ''' <summary>
        ''' Property for the line color, represented as System.Drawing.Color.
        ''' </summary>
        ''' <value>A valid System.Drawing.Color</value>
        ''' <returns>System.Drawing.Color value</returns>
        ''' <seealso cref="BaseLine.width" />
        Public Property color() As Color
            Get
                Return _color
            End Get
            Set(ByVal Value As Color)
                _color = Value
            End Set
        End Property

        ''' <summary>Property for the line width</summary>
        ''' <value>float value, in units of points</value>
        ''' <returns>float value, in units of points</returns>
        ''' <seealso cref="BaseLine.color" />
        ''' <seealso cref="BaseLine.style" />
        Public Property width() As Single
            Get
                Return _width
            End Get
            Set(ByVal Value As Single)
                _width = Value
            End Set
        End Property

        ''' <summary>
        ''' Property for the line visibility.
        ''' </summary>
        ''' <value>boolean value</value>
        ''' <returns>boolean value</returns>
        Public Property visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal Value As Boolean)
                _visible = Value
            End Set
        End Property

        ''' <summary>Property for the <see cref="System.Drawing.Drawing2D.DashStyle" /></summary>
        ''' <value>a <see cref="System.Drawing.Drawing2D.DashStyle" /> value</value>
        ''' <returns>a <see cref="System.Drawing.Drawing2D.DashStyle" /> element</returns>
        ''' <seealso cref="BaseLine.color" />
        ''' <seealso cref="BaseLine.width" />
        Public Property style() As Drawing.Drawing2D.DashStyle
            Get
                Return _style
            End Get
            Set(ByVal Value As Drawing.Drawing2D.DashStyle)
                _style = Value
            End Set
        End Property


        ''' <summary>
        ''' Property for the anti-alias mode for curves and other rounded objects.
        ''' </summary>
        Public Property antialias() As Boolean
            Get
                Return _antialias
            End Get
            Set(ByVal Value As Boolean)
                _antialias = Value
            End Set
        End Property


#End Region

#Region " Public Methods "

        ''' <summary>
        ''' Retrieve a <see cref="Drawing.Pen" /> instance that can be used to
        ''' draw this object.
        ''' </summary>
        ''' <returns>
        ''' a <see cref="Drawing.Pen" /> instance
        ''' </returns>
        Public Function GetPen() As Drawing.Pen
            ' Each call makes a new Pen that the caller must dispose, and antialias is not applied
            ' to it. Returns Nothing if construction throws.
            Try
                Dim c As Color = _color
                Dim pen As New Drawing.Pen(c, _width)
                pen.DashStyle = _style
                Return pen
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Draw a rectangle with the specified settings.
        ''' </summary>
        ''' <param name="g">
        ''' A graphic device on which to draw.
        ''' </param>
        ''' <param name="rect">
        ''' The rectangle to be drawn.
        ''' </param>
        Public Sub Draw(ByVal g As Graphics, ByVal rect As RectangleF)
            Try
                If _visible Then
                    ' If GetPen returned Nothing, the draw call throws and the empty Catch
                    ' swallows it, as it does any drawing error.
                    Using pen As Pen = GetPen()
                        g.DrawRectangle(pen, rect.X, rect.Y, rect.Width, rect.Height)
                    End Using
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Draw a line with the specified settings.
        ''' </summary>
        ''' <param name="g">
        ''' A graphic device on which to draw.
        ''' </param>
        ''' <param name="pntArray">
        ''' An array of System.Drawing.PointF structures
        ''' that represent the lines to draw. The lines are drawn from the start
        ''' structure to the second coordinate by the first, then from the second
        ''' coordinate to the third, and so on.
        ''' </param>
        Public Sub Draw(ByVal g As Graphics, ByVal pntArray() As PointF)
            Try
                If _visible Then
                    Using pen As Pen = GetPen()
                        ' GDI+ needs at least two points here. Fewer points make DrawLines throw
                        ' into the empty Catch.
                        g.DrawLines(pen, pntArray)
                    End Using
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' This draws only the outline of the path. The pen is disposed in Finally, as with Using
        ''' above.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal fillPath As Drawing2D.GraphicsPath)
            Try
                If _visible Then
                    Dim pen As Pen = GetPen()
                    Try
                        g.DrawPath(pen, fillPath)
                    Finally
                        If Not pen Is Nothing Then
                            DirectCast(pen, IDisposable).Dispose()
                        End If
                    End Try
                End If
            Catch ex As Exception
            End Try
        End Sub

#End Region

#Region "Defaults"

        ''' <summary>
        ''' Defines default property values for <see cref="BaseLine" /> objects.
        ''' The defaults are public static variables that can
        ''' be set to establish new global "default" values for <see cref="BaseLine" />
        ''' properties.
        ''' </summary>
        Public Structure sDefault

            ''' <summary>
            ''' These fields are shared by every BaseLine in the process. Setting them changes the
            ''' defaults only of instances built afterwards.
            ''' </summary>
            Public Shared dColor As Color = Color.Black
            Public Shared dWidth As Single = 1.0F
            Public Shared dVisible As Boolean = True
            Public Shared dStyle As Drawing.Drawing2D.DashStyle = Drawing2D.DashStyle.Solid
            Public Shared dAntiAlias As Boolean = True
            Public dInit As Boolean

        End Structure

#End Region

    End Class

End Namespace
