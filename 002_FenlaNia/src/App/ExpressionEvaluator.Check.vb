Namespace Global.App

    ' The raster calculator tool's check of a typed expression (ETS_GPRasterCalculator.Validate
    ' calls it; no file held it): the expression is evaluated once on the tool's parser, with the
    ' rasters the tool was given bound as variables (value 1 each).
    Partial Friend Module ExpressionEvaluator

        ''' <summary>The value of sExpression as text when the parser accepts it with the variables of
        ''' the given rasters (A to D where bInA to bInD); else the parser's reason, which is not a
        ''' number, also in sOutBand and sErr. sInfo names the variables bound; sStr is the expression
        ''' as checked.</summary>
        Public Function ETG_CalcValStringCalculate(ByVal pParser As muWrapper.Parser, ByVal bInA As Boolean, ByVal bInB As Boolean,
                                                   ByVal bInC As Boolean, ByVal bInD As Boolean, ByVal sExpression As String,
                                                   ByRef sStr As String, ByRef sOutBand As String, ByRef sErr As String,
                                                   ByRef sInfo As String) As String
            Dim ids() As Integer = {78301, 78565, 78568, 78571}
            Dim used() As Boolean = {bInA, bInB, bInC, bInD}
            sInfo = String.Empty
            For i As Integer = 0 To 3
                If used(i) Then
                    pParser.DefineVar(StringTable.GetString(ids(i)), New muWrapper.ParserVariable With {.Value = 1.0})
                    sInfo &= StringTable.GetString(ids(i)) & " "
                End If
            Next
            sStr = sExpression
            Try
                pParser.SetExpr(sExpression)
                Return pParser.Eval().ToString()
            Catch ex As Exception
                sErr = ex.Message
                sOutBand = ex.Message
                Return ex.Message
            End Try
        End Function

    End Module

End Namespace
