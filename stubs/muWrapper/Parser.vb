' Stand-in for the outside expression parser muWrapper: a small evaluator of the expressions the
' raster calculator builds (its keypad and the typed text). Numbers with the decimal sign set by
' SetDecSep, variables bound by DefineVar to a ParserVariable (read at each Eval), parentheses,
' + - * / ^ (power), comparisons (= <> < > <= >= =>), and / or / xor, the
' constant pi and the functions sin cos tan asin acos atan ln log log10 exp abs int if min max sum
' average, arguments split by the sign set by SetArgSep; more functions of one argument come from
' the caller through DefineFun (the calculator adds ceiling, round, floor, not, sqr, sqrt, rad).
' Truth values are numbers: a comparison gives 1 or 0, and any value other than 0 counts as true.
' Function names and pi are matched whatever their case; variable names exactly as defined.

Imports System.Collections.Generic
Imports System.Globalization

Public Class Parser

    Private ReadOnly m_vars As New Dictionary(Of String, ParserVariable)(StringComparer.Ordinal)
    Private ReadOnly m_userFuns As New Dictionary(Of String, Func(Of Double, Double))(StringComparer.OrdinalIgnoreCase)
    Private m_decSep As String = "."
    Private m_argSep As String = ","
    Private m_expr As String = ""
    Private m_compiled As Func(Of Double)

    ' Parse state
    Private m_text As String
    Private m_pos As Integer

    ''' <summary>Binds name to var: each Eval reads var.Value where the name stands.</summary>
    Public Sub DefineVar(ByVal name As String, ByVal var As ParserVariable)
        If String.IsNullOrEmpty(name) Then Throw New ArgumentException("Empty variable name")
        If var Is Nothing Then Throw New ArgumentNullException("var")
        m_vars(name) = var
        m_compiled = Nothing
    End Sub

    ''' <summary>Adds (or replaces) a function of one argument under name.</summary>
    Public Sub DefineFun(ByVal name As String, ByVal fun As Func(Of Double, Double))
        If String.IsNullOrEmpty(name) Then Throw New ArgumentException("Empty function name")
        m_userFuns(name) = fun
        m_compiled = Nothing
    End Sub

    ''' <summary>The decimal sign of numbers in the expression ("." unless set).</summary>
    Public Sub SetDecSep(ByVal sep As String)
        m_decSep = sep
        m_compiled = Nothing
    End Sub

    ''' <summary>The sign between function arguments ("," unless set).</summary>
    Public Sub SetArgSep(ByVal sep As String)
        m_argSep = sep
        m_compiled = Nothing
    End Sub

    ''' <summary>Sets the expression; it is read at the next Eval.</summary>
    Public Sub SetExpr(ByVal expr As String)
        m_expr = If(expr, "")
        m_compiled = Nothing
    End Sub

    ''' <summary>Evaluates the expression with the variables' current values.</summary>
    Public Function Eval() As Double
        If m_compiled Is Nothing Then m_compiled = Compile(m_expr)
        Return m_compiled()
    End Function

#Region "Parsing"

    Private Function Compile(ByVal expr As String) As Func(Of Double)
        m_text = expr
        m_pos = 0
        SkipSpace()
        If m_pos >= m_text.Length Then Throw New FormatException("Empty expression")
        Dim f As Func(Of Double) = ParseOr()
        SkipSpace()
        If m_pos < m_text.Length Then Throw Unexpected()
        Return f
    End Function

    Private Function ParseOr() As Func(Of Double)
        Dim left As Func(Of Double) = ParseAnd()
        Do
            SkipSpace()
            If TakeWord("or") Then
                Dim l = left, r = ParseAnd()
                left = Function() If(l() <> 0 OrElse r() <> 0, 1.0, 0.0)
            ElseIf TakeWord("xor") Then
                Dim l = left, r = ParseAnd()
                left = Function() If((l() <> 0) Xor (r() <> 0), 1.0, 0.0)
            Else
                Return left
            End If
        Loop
    End Function

    Private Function ParseAnd() As Func(Of Double)
        Dim left As Func(Of Double) = ParseCompare()
        Do
            SkipSpace()
            If TakeWord("and") Then
                Dim l = left, r = ParseCompare()
                left = Function() If(l() <> 0 AndAlso r() <> 0, 1.0, 0.0)
            Else
                Return left
            End If
        Loop
    End Function

    Private Function ParseCompare() As Func(Of Double)
        Dim left As Func(Of Double) = ParseAdd()
        Do
            SkipSpace()
            Dim l = left
            If TakeSymbol("<=") Then
                Dim r = ParseAdd() : left = Function() If(l() <= r(), 1.0, 0.0)
            ElseIf TakeSymbol(">=") OrElse TakeSymbol("=>") Then
                Dim r = ParseAdd() : left = Function() If(l() >= r(), 1.0, 0.0)
            ElseIf TakeSymbol("<>") Then
                Dim r = ParseAdd() : left = Function() If(l() <> r(), 1.0, 0.0)
            ElseIf TakeSymbol("=") Then
                Dim r = ParseAdd() : left = Function() If(l() = r(), 1.0, 0.0)
            ElseIf TakeSymbol("<") Then
                Dim r = ParseAdd() : left = Function() If(l() < r(), 1.0, 0.0)
            ElseIf TakeSymbol(">") Then
                Dim r = ParseAdd() : left = Function() If(l() > r(), 1.0, 0.0)
            Else
                Return left
            End If
        Loop
    End Function

    Private Function ParseAdd() As Func(Of Double)
        Dim left As Func(Of Double) = ParseMul()
        Do
            SkipSpace()
            Dim l = left
            If TakeSymbol("+") Then
                Dim r = ParseMul() : left = Function() l() + r()
            ElseIf TakeSymbol("-") Then
                Dim r = ParseMul() : left = Function() l() - r()
            Else
                Return left
            End If
        Loop
    End Function

    Private Function ParseMul() As Func(Of Double)
        Dim left As Func(Of Double) = ParseUnary()
        Do
            SkipSpace()
            Dim l = left
            If TakeSymbol("*") Then
                Dim r = ParseUnary() : left = Function() l() * r()
            ElseIf TakeSymbol("/") Then
                Dim r = ParseUnary() : left = Function() l() / r()
            Else
                Return left
            End If
        Loop
    End Function

    ' A sign binds looser than the power: -2^2 is -4.
    Private Function ParseUnary() As Func(Of Double)
        SkipSpace()
        If TakeSymbol("-") Then
            Dim f = ParseUnary()
            Return Function() -f()
        End If
        If TakeSymbol("+") Then Return ParseUnary()
        Return ParsePower()
    End Function

    ' The power groups from the right: 2^3^2 is 2^9.
    Private Function ParsePower() As Func(Of Double)
        Dim b As Func(Of Double) = ParsePrimary()
        SkipSpace()
        If TakeSymbol("^") Then
            Dim e = ParseUnary()
            Return Function() Math.Pow(b(), e())
        End If
        Return b
    End Function

    Private Function ParsePrimary() As Func(Of Double)
        SkipSpace()
        If m_pos >= m_text.Length Then Throw New FormatException("Unexpected end of expression")

        If TakeSymbol("(") Then
            Dim f = ParseOr()
            Expect(")")
            Return f
        End If

        Dim c As Char = m_text(m_pos)
        If Char.IsDigit(c) OrElse IsAt(m_decSep) Then
            Dim v As Double = ParseNumber()
            Return Function() v
        End If

        ' A defined variable, whatever characters its name holds (longest name first).
        Dim pVar As ParserVariable = TakeVariable()
        If pVar IsNot Nothing Then Return Function() pVar.Value

        If Char.IsLetter(c) OrElse c = "_"c Then
            Dim start As Integer = m_pos
            Dim name As String = ReadName()
            SkipSpace()
            If TakeSymbol("(") Then Return ParseCall(name, start)
            If String.Equals(name, "pi", StringComparison.OrdinalIgnoreCase) Then Return Function() Math.PI
            Throw New FormatException("Unknown name '" & name & "' at position " & (start + 1).ToString())
        End If
        Throw Unexpected()
    End Function

    Private Function ParseCall(ByVal name As String, ByVal start As Integer) As Func(Of Double)
        Dim args As New List(Of Func(Of Double))
        SkipSpace()
        If Not TakeSymbol(")") Then
            Do
                args.Add(ParseOr())
                SkipSpace()
                If TakeSymbol(m_argSep) Then Continue Do
                Expect(")")
                Exit Do
            Loop
        End If
        Dim a() As Func(Of Double) = args.ToArray()
        Dim n As Integer = a.Length

        Dim userFun As Func(Of Double, Double) = Nothing
        If m_userFuns.TryGetValue(name, userFun) Then
            CheckArgs(name, start, n, 1, 1)
            Return Function() userFun(a(0)())
        End If

        Select Case name.ToLowerInvariant()
            Case "sin" : CheckArgs(name, start, n, 1, 1) : Return Function() Math.Sin(a(0)())
            Case "cos" : CheckArgs(name, start, n, 1, 1) : Return Function() Math.Cos(a(0)())
            Case "tan" : CheckArgs(name, start, n, 1, 1) : Return Function() Math.Tan(a(0)())
            Case "asin" : CheckArgs(name, start, n, 1, 1) : Return Function() Math.Asin(a(0)())
            Case "acos" : CheckArgs(name, start, n, 1, 1) : Return Function() Math.Acos(a(0)())
            Case "atan" : CheckArgs(name, start, n, 1, 1) : Return Function() Math.Atan(a(0)())
            Case "ln", "log" : CheckArgs(name, start, n, 1, 1) : Return Function() Math.Log(a(0)())
            Case "log10" : CheckArgs(name, start, n, 1, 1) : Return Function() Math.Log10(a(0)())
            Case "exp" : CheckArgs(name, start, n, 1, 1) : Return Function() Math.Exp(a(0)())
            Case "abs" : CheckArgs(name, start, n, 1, 1) : Return Function() Math.Abs(a(0)())
            Case "int" : CheckArgs(name, start, n, 1, 1) : Return Function() Math.Floor(a(0)())
            Case "if"
                CheckArgs(name, start, n, 3, 3)
                Return Function() If(a(0)() <> 0, a(1)(), a(2)())
            Case "min"
                CheckArgs(name, start, n, 1, Integer.MaxValue)
                Return Function()
                           Dim r As Double = a(0)()
                           For i As Integer = 1 To a.Length - 1
                               r = Math.Min(r, a(i)())
                           Next
                           Return r
                       End Function
            Case "max"
                CheckArgs(name, start, n, 1, Integer.MaxValue)
                Return Function()
                           Dim r As Double = a(0)()
                           For i As Integer = 1 To a.Length - 1
                               r = Math.Max(r, a(i)())
                           Next
                           Return r
                       End Function
            Case "sum", "average"
                CheckArgs(name, start, n, 1, Integer.MaxValue)
                Dim bAverage As Boolean = (name.ToLowerInvariant() = "average")
                Return Function()
                           Dim r As Double = 0
                           For i As Integer = 0 To a.Length - 1
                               r += a(i)()
                           Next
                           Return If(bAverage, r / a.Length, r)
                       End Function
        End Select
        Throw New FormatException("Unknown function '" & name & "' at position " & (start + 1).ToString())
    End Function

    Private Shared Sub CheckArgs(ByVal name As String, ByVal start As Integer, ByVal n As Integer, ByVal nMin As Integer, ByVal nMax As Integer)
        If n < nMin OrElse n > nMax Then
            Throw New FormatException("Wrong number of arguments (" & n.ToString() & ") for '" & name & "' at position " & (start + 1).ToString())
        End If
    End Sub

    Private Function ParseNumber() As Double
        Dim sb As New System.Text.StringBuilder()
        While m_pos < m_text.Length AndAlso Char.IsDigit(m_text(m_pos))
            sb.Append(m_text(m_pos)) : m_pos += 1
        End While
        If IsAt(m_decSep) Then
            sb.Append("."c) : m_pos += m_decSep.Length
            While m_pos < m_text.Length AndAlso Char.IsDigit(m_text(m_pos))
                sb.Append(m_text(m_pos)) : m_pos += 1
            End While
        End If
        ' Exponent: e or E, an optional sign, then digits.
        If m_pos < m_text.Length AndAlso (m_text(m_pos) = "e"c OrElse m_text(m_pos) = "E"c) Then
            Dim p As Integer = m_pos + 1
            If p < m_text.Length AndAlso (m_text(p) = "+"c OrElse m_text(p) = "-"c) Then p += 1
            If p < m_text.Length AndAlso Char.IsDigit(m_text(p)) Then
                sb.Append(m_text, m_pos, p - m_pos)
                m_pos = p
                While m_pos < m_text.Length AndAlso Char.IsDigit(m_text(m_pos))
                    sb.Append(m_text(m_pos)) : m_pos += 1
                End While
            End If
        End If
        Dim v As Double
        If Not Double.TryParse(sb.ToString(), NumberStyles.Float, CultureInfo.InvariantCulture, v) Then
            Throw New FormatException("Bad number at position " & (m_pos + 1).ToString())
        End If
        Return v
    End Function

    Private Function TakeVariable() As ParserVariable
        Dim best As String = Nothing
        For Each name As String In m_vars.Keys
            If Not IsAt(name) Then Continue For
            ' A name ending in a letter or digit must not run on into a longer word ("a" in "abs").
            Dim endPos As Integer = m_pos + name.Length
            If IsNameChar(name(name.Length - 1)) AndAlso endPos < m_text.Length AndAlso IsNameChar(m_text(endPos)) Then Continue For
            If best Is Nothing OrElse name.Length > best.Length Then best = name
        Next
        If best Is Nothing Then Return Nothing
        m_pos += best.Length
        Return m_vars(best)
    End Function

    Private Function ReadName() As String
        Dim start As Integer = m_pos
        While m_pos < m_text.Length AndAlso IsNameChar(m_text(m_pos))
            m_pos += 1
        End While
        Return m_text.Substring(start, m_pos - start)
    End Function

    Private Shared Function IsNameChar(ByVal c As Char) As Boolean
        Return Char.IsLetterOrDigit(c) OrElse c = "_"c
    End Function

    Private Sub SkipSpace()
        While m_pos < m_text.Length AndAlso Char.IsWhiteSpace(m_text(m_pos))
            m_pos += 1
        End While
    End Sub

    Private Function TakeSymbol(ByVal sym As String) As Boolean
        If Not IsAt(sym) Then Return False
        m_pos += sym.Length
        Return True
    End Function

    ' Whether sym stands at the current position (without moving past it).
    Private Function IsAt(ByVal sym As String) As Boolean
        If String.IsNullOrEmpty(sym) OrElse m_pos + sym.Length > m_text.Length Then Return False
        Return String.CompareOrdinal(m_text, m_pos, sym, 0, sym.Length) = 0
    End Function

    ' A word operator (and, or, xor) in any case, not followed by a letter or digit.
    Private Function TakeWord(ByVal word As String) As Boolean
        If m_pos + word.Length > m_text.Length Then Return False
        If String.Compare(m_text, m_pos, word, 0, word.Length, StringComparison.OrdinalIgnoreCase) <> 0 Then Return False
        If m_pos + word.Length < m_text.Length AndAlso IsNameChar(m_text(m_pos + word.Length)) Then Return False
        m_pos += word.Length
        Return True
    End Function

    Private Sub Expect(ByVal sym As String)
        SkipSpace()
        If Not TakeSymbol(sym) Then
            If m_pos >= m_text.Length Then Throw New FormatException("Missing '" & sym & "' at end of expression")
            Throw New FormatException("Expected '" & sym & "' at position " & (m_pos + 1).ToString())
        End If
    End Sub

    Private Function Unexpected() As Exception
        Return New FormatException("Unexpected '" & m_text(m_pos) & "' at position " & (m_pos + 1).ToString())
    End Function

#End Region

End Class
