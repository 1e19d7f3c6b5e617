Namespace Global.App

    ' The parser set-up and the per-cell evaluation that the raster calculator, its dialog and the
    ' GP tools call (no file held them): the muWrapper parser with the user's decimal sign, the
    ' argument separator that goes with it, and this module's own functions.
    Partial Friend Module ExpressionEvaluator

        ''' <summary>A parser for expressions typed with sDecimalSign as the decimal sign. Arguments are
        ''' separated by "," or, where the decimal sign is ",", by ";" (as the calculator's keypad
        ''' offers). Ceiling, Round, Floor, Not, Sqr, Sqrt and Rad are this module's functions.</summary>
        Public Function ETG_InitParser(ByVal sDecimalSign As String) As muWrapper.Parser
            Dim pParser As New muWrapper.Parser()
            pParser.SetDecSep(sDecimalSign)
            pParser.SetArgSep(If(sDecimalSign = ",", ";", ","))
            pParser.DefineFun("ceiling", AddressOf ceiling1)
            pParser.DefineFun("round", AddressOf round1)
            pParser.DefineFun("floor", AddressOf floor1)
            pParser.DefineFun("not", AddressOf LogicalNot)
            pParser.DefineFun("sqr", AddressOf Square)
            pParser.DefineFun("sqrt", AddressOf SquareRoot)
            pParser.DefineFun("rad", AddressOf ToRadians)
            Return pParser
        End Function

        ''' <summary>The value of the parser's expression with its variables' current values. A result
        ''' that is not a number (0/0, the root of a negative value) or infinite (x/0) gives dNoData;
        ''' an expression the parser rejects gives dNoData, with the parser's reason in sError and
        ''' the expression's place in sDetail.</summary>
        Public Function ETG_GetResultOfExpression(ByVal pParser As muWrapper.Parser, ByVal dNoData As Double,
                                                  ByRef sMessage As String, ByRef sTitle As String,
                                                  ByRef sError As String, ByRef sDetail As String) As Double
            Try
                Dim dRes As Double = pParser.Eval()
                If Double.IsNaN(dRes) OrElse Double.IsInfinity(dRes) Then Return dNoData
                Return dRes
            Catch ex As Exception
                sMessage = ex.Message
                sTitle = "ETG_GetResultOfExpression"
                sError = ex.Message
                sDetail = ex.GetType().Name
                Return dNoData
            End Try
        End Function

    End Module

End Namespace
