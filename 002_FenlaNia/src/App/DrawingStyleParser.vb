' Turns style names read as text into System.Drawing enum values and ZalsaZo enum values, and also
' makes random colours. Each converter tests the input against a fixed list of names and returns
' the first match. Text that matches no name, including Nothing, leaves the function's result at
' its default, which is the enum's zero value. Any exception is caught and ignored, which also
' returns the default. The only shared state is the Rand generator, which GetRandomColor uses.
Option Strict On
Option Explicit On
Imports FenlaNia
Imports System.Drawing.Drawing2D


Namespace Global.App
Module DrawingStyleParser

    '' -- Dash style for line symbols
    Public Function getDashStyle(ByVal dashString As String) As DashStyle
        ' Unknown text returns DashStyle 0, which is Solid, so a misspelt name draws a solid line
        ' instead of raising an error.
        Try
            If dashString = "Solid" Then
                getDashStyle = DashStyle.Solid
                Exit Function
            End If

            ' Dash, dot and dash-dot-dot each accept two spellings, and both spellings map to the
            ' same DashStyle member.
            If dashString = "Dashed" Or dashString = "Dash" Then
                getDashStyle = DashStyle.Dash
                Exit Function
            End If

            If dashString = "Dotted" Or dashString = "Dot" Then
                getDashStyle = DashStyle.Dot
                Exit Function
            End If

            If dashString = "DashDot" Then
                getDashStyle = DashStyle.DashDot
                Exit Function
            End If

            If dashString = "DashDot2" Or dashString = "DashDotDot" Then
                getDashStyle = DashStyle.DashDotDot
                Exit Function
            End If

        Catch ex As Exception
        End Try
    End Function

    '*** Function to convert String to ETProfile Fill Type.
    ''' <summary>
    ''' Gets the fill style.
    ''' </summary>
    ''' <param name="fillString">The fill string.</param>
    ''' <returns>FenlaNia.ZalsaZo.fillType.</returns>
    Public Function getFillStyle(ByVal fillString As String) As ZalsaZo.fillType
        ' Each name maps to the ZalsaZo.fillType member of the same name. The checks do not
        ' overlap, so their order does not change the result.
        Try

            ' Text that matches nothing returns the zero value of ZalsaZo.fillType.
            If (fillString = "Solid") Then
                getFillStyle = ZalsaZo.fillType.Solid
                Exit Function
            End If

            If (fillString = "None") Then
                getFillStyle = ZalsaZo.fillType.None
                Exit Function
            End If

            If (fillString = "Hatch") Then
                getFillStyle = ZalsaZo.fillType.Hatch
                Exit Function
            End If

            If (fillString = "Gradient") Then
                getFillStyle = ZalsaZo.fillType.Gradient
                Exit Function
            End If

        Catch ex As Exception
        End Try
    End Function

    '*** Function to convert String to Windows Hatch Style
    Public Function getHatchStyle(ByVal hatchString As String) As HatchStyle

        ' Only these six HatchStyle members can be returned, even though the enum has many more.
        ' Unknown text gives HatchStyle 0, which is Horizontal.
        Try
            If hatchString = "Horizontal" Then
                getHatchStyle = HatchStyle.Horizontal
                Exit Function
            End If
            If hatchString = "Vertical" Then
                getHatchStyle = HatchStyle.Vertical
                Exit Function
            End If
            If hatchString = "ForwardDiagonal" Then
                getHatchStyle = HatchStyle.ForwardDiagonal
                Exit Function
            End If
            If hatchString = "BackwardDiagonal" Then
                getHatchStyle = HatchStyle.BackwardDiagonal
                Exit Function
            End If
            If hatchString = "Cross" Then
                getHatchStyle = HatchStyle.Cross
                Exit Function
            End If
            If hatchString = "DiagonalCross" Then
                getHatchStyle = HatchStyle.DiagonalCross
                Exit Function
            End If

        Catch ex As Exception
        End Try

    End Function

    '*** Function to convert String to Windows Gradient Style
    Public Function getGradientStyle(ByVal gradientString As String) As LinearGradientMode
        ' The four names cover every LinearGradientMode member. Unknown text falls back to 0,
        ' which is Horizontal, the same as the first case.
        Try
            If gradientString = "Horizontal" Then
                getGradientStyle = LinearGradientMode.Horizontal
                Exit Function
            End If
            If gradientString = "Vertical" Then
                getGradientStyle = LinearGradientMode.Vertical
                Exit Function
            End If
            If gradientString = "ForwardDiagonal" Then
                getGradientStyle = LinearGradientMode.ForwardDiagonal
                Exit Function
            End If
            If gradientString = "BackwardDiagonal" Then
                getGradientStyle = LinearGradientMode.BackwardDiagonal
                Exit Function
            End If

        Catch ex As Exception
        End Try

    End Function

    '** Function to convert symbol string to ETProfile Symbol Type.
    Public Function getSymbolType(ByVal symbolString As String) As ZalsaZo.symbolType
        ' Text that matches nothing returns the zero value of ZalsaZo.symbolType.
        Try
            ' Eight names are recognised, and each maps to the ZalsaZo.symbolType member it
            ' spells.
            If symbolString = "Circle" Then
                getSymbolType = ZalsaZo.symbolType.Circle
                Exit Function
            End If
            If symbolString = "Diamond" Then
                getSymbolType = ZalsaZo.symbolType.Diamond
                Exit Function
            End If
            If symbolString = "Plus" Then
                getSymbolType = ZalsaZo.symbolType.Plus
                Exit Function
            End If
            If symbolString = "Square" Then
                getSymbolType = ZalsaZo.symbolType.Square
                Exit Function
            End If
            If symbolString = "Star" Then
                getSymbolType = ZalsaZo.symbolType.Star
                Exit Function
            End If
            If symbolString = "Triangle" Then
                getSymbolType = ZalsaZo.symbolType.Triangle
                Exit Function
            End If
            If symbolString = "TriangleDown" Then
                getSymbolType = ZalsaZo.symbolType.TriangleDown
                Exit Function
            End If
            If symbolString = "XCross" Then
                getSymbolType = ZalsaZo.symbolType.XCross
                Exit Function
            End If
        Catch ex As Exception
        End Try
    End Function
    ' -- Returns the font style from the formatted string.
    Public Function getFontStyle(ByVal fontString As String) As FontStyle
        Dim vals() As String
        Dim fs As System.Drawing.FontStyle
        Dim v As String
        Try
            ' Splitting on commas and trimming each part lets a list such as "Bold, Italic" work
            ' with or without spaces. Parts that match no style name are skipped.
            vals = Split(fontString, ",")
            For Each v In vals
                If Trim(v) = "Regular" Then
                    ' Regular is 0, so XOR with it never changes fs. Because fs starts at 0, an
                    ' empty string or a string with no known names returns Regular.
                    fs = fs Xor System.Drawing.FontStyle.Regular
                ElseIf Trim(v) = "Bold" Then
                    ' XOR toggles a flag instead of setting it, so a repeated name cancels itself.
                    ' For example, "Bold, Italic" gives 1 Xor 2 = 3, but "Bold, Bold" gives 0
                    ' (Regular).
                    fs = fs Xor System.Drawing.FontStyle.Bold
                ElseIf Trim(v) = "Italic" Then
                    fs = fs Xor System.Drawing.FontStyle.Italic
                ElseIf Trim(v) = "Strikeout" Then
                    fs = fs Xor System.Drawing.FontStyle.Strikeout
                ElseIf Trim(v) = "Underline" Then
                    fs = fs Xor System.Drawing.FontStyle.Underline
                End If
            Next
            ' The result is assigned only after the whole list is processed. If the loop throws,
            ' the function returns the default, Regular.
            getFontStyle = fs
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Seven unit names are recognised. Unknown text returns GraphicsUnit 0, which is World.
    ''' </summary>
    Public Function getGraphicsUnit(ByVal unitString As String) As GraphicsUnit
        Try
            If unitString = "Display" Then
                getGraphicsUnit = GraphicsUnit.Display
                Exit Function
            End If
            If unitString = "Document" Then
                getGraphicsUnit = GraphicsUnit.Document
                Exit Function
            End If
            If unitString = "Inch" Then
                getGraphicsUnit = GraphicsUnit.Inch
                Exit Function
            End If
            If unitString = "Millimeter" Then
                getGraphicsUnit = GraphicsUnit.Millimeter
                Exit Function
            End If
            If unitString = "Pixel" Then
                getGraphicsUnit = GraphicsUnit.Pixel
                Exit Function
            End If
            If unitString = "Point" Then
                getGraphicsUnit = GraphicsUnit.Point
                Exit Function
            End If
            If unitString = "World" Then
                getGraphicsUnit = GraphicsUnit.World
                Exit Function
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' A single generator is created with the module and shared by every call, so successive
    ''' colours come from one random sequence.
    ''' </summary>
    Private Rand As New System.Random
    Public Function GetRandomColor() As Color
        Try
            ' rgb(2) declares three elements, indexes 0 to 2, one for each of red, green and blue.
            ' The three-argument FromArgb sets alpha to 255, so every colour is fully opaque.
            Dim rgb(2) As Byte
            Rand.NextBytes(rgb)
            GetRandomColor = Color.FromArgb(rgb(0), rgb(1), rgb(2))
        Catch ex As Exception
        End Try
    End Function

End Module
End Namespace
