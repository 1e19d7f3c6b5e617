Imports ESRI.ArcGIS.Geodatabase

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


        ''' <summary>The raster calculator dialog's check of its expression (frmETG_RasterCalc calls it; no
        ''' file held it): FenlaNia.ds.sEmpty for a blank expression, ds.sCancel when the parser rejects it (the
        ''' reason in sWarning and sErrorMessage), a warning text when a raster B to D does not lie on
        ''' A's cells (the calculator reads all inputs with one block origin); else the number of
        ''' rasters the expression names, as text. dNoData is the result's NoData value.</summary>
        Public Function ETUW_CheckRasterFunctionExpression(ByVal pParser As muWrapper.Parser, ByVal pRA As IRaster, ByVal pRB As IRaster,
                                                           ByVal pRC As IRaster, ByVal pRD As IRaster, ByVal dNoData As Double,
                                                           ByVal sIn As String, ByRef sExpression As String, ByRef sWarning As String,
                                                           ByRef sErrorMessage As String, ByRef sInfo As String) As String
            sExpression = Trim(sIn)
            If sExpression = String.Empty Then sWarning = "Empty expression" : Return FenlaNia.ds.sEmpty
            Dim rasters() As IRaster = {pRA, pRB, pRC, pRD}
            Dim sOut As String = String.Empty
            Dim sRes As String = ETG_CalcValStringCalculate(pParser, pRA IsNot Nothing, pRB IsNot Nothing, pRC IsNot Nothing, pRD IsNot Nothing,
                                                            sExpression, sExpression, sOut, sErrorMessage, sInfo)
            If Not IsNumeric(sRes) Then sWarning = sRes : Return FenlaNia.ds.sCancel
            Dim ids() As Integer = {78301, 78565, 78568, 78571}
            Dim pA As ESRI.ArcGIS.DataSourcesRaster.IRasterProps = TryCast(pRA, ESRI.ArcGIS.DataSourcesRaster.IRasterProps)
            Dim iCount As Integer = 0
            For i As Integer = 0 To 3
                If rasters(i) Is Nothing OrElse InStr(sExpression, StringTable.GetString(ids(i))) = 0 Then Continue For
                iCount += 1
                Dim p As ESRI.ArcGIS.DataSourcesRaster.IRasterProps = TryCast(rasters(i), ESRI.ArcGIS.DataSourcesRaster.IRasterProps)
                If pA IsNot Nothing AndAlso p IsNot Nothing AndAlso
                   (p.Width <> pA.Width OrElse p.Height <> pA.Height OrElse p.Extent.XMin <> pA.Extent.XMin OrElse p.Extent.YMin <> pA.Extent.YMin) Then
                    sWarning = "Raster " & StringTable.GetString(ids(i)) & " does not lie on the cells of raster " & StringTable.GetString(ids(0))
                    Return sWarning
                End If
            Next
            Return iCount.ToString()
        End Function

    End Module

End Namespace
