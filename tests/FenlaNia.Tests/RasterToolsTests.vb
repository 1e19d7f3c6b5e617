Imports System.IO
Imports System.Reflection
Imports ESRI.ArcGIS.Geodatabase

''' <summary>The rules the App raster modules carry that the raster jobs rest on: the calculator
''' (cell by cell, NoData), ReplaceNoData, the data-type change. Small ASCII grids made in a temp
''' folder.</summary>
Public Class RasterToolsTests

    ''' <summary>
    ''' Temp path plus the class prefix and the first 8 hex digits of a new GUID (the "N" format has
    ''' no hyphens), so each instance writes its grids into a folder of its own.
    ''' </summary>
    Private ReadOnly m_dir As String = Path.Combine(Path.GetTempPath(), "RasterToolsTests_" & Guid.NewGuid().ToString("N").Substring(0, 8))

    Public Sub New()
        ' Made in the constructor so that Grid, which writes straight into m_dir, has its folder
        ' before any test body runs.
        Directory.CreateDirectory(m_dir)
    End Sub

    ''' <summary>The App modules are Friend: call them by name.</summary>
    Private Shared Function CallApp(ByVal moduleName As String, ByVal method As String, ByVal ParamArray args() As Object) As Object
        ' Looks the module up in the assembly that defines App.StringTable, under the "App."
        ' namespace; throwOnError True makes a wrong module name fail here rather than as a null
        ' reference on the next line.
        Dim t As Type = GetType(App.StringTable).Assembly.GetType("App." & moduleName, True)
        ' Static and NonPublic are both needed because module members compile to Shared members
        ' and these are Friend; the target is Nothing because no instance exists.
        Return t.GetMethod(method, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, args)
    End Function

    Private Function Grid(ByVal name As String, ByVal rows As String) As IRaster
        TestGrids.WriteAsciiGrid(m_dir, name, rows)
        Return TestGrids.OpenRaster(m_dir, name)
    End Function

    Private Function Cells(ByVal name As String) As Double(,)
        Return GridData.Read(Path.Combine(m_dir, name)).Cells
    End Function

    <Fact>
    Public Sub CalculatorEvaluatesTwoGridsCellByCellWithNoData()
        Dim a As IRaster = Grid("a.asc", "1 2" & vbLf & "3 -9999")
        Dim b As IRaster = Grid("b.asc", "10 20" & vbLf & "-9999 40")
        ' The calculator's variable names are hidden texts (the markers StringTable gives).
        Dim expr As String = App.StringTable.GetString(78301) & " + " & App.StringTable.GetString(78565) & " * 2"
        ' Traced per cell as A + B * 2: (0,0) 1 + 10*2 = 21, (0,1) 2 + 20*2 = 42; (1,0) has B
        ' NoData and (1,1) has A NoData, so both come out as -9999.
        Dim ds As Object = CallApp("RasterCalculator", "ETG_CalcRastersA", m_dir, "sum.asc", "", a, b, Nothing, Nothing, expr, True, False, True)
        Assert.NotNull(ds)
        ' Indexed (row, column), with row 0 the first text row of the grid.
        Dim c As Double(,) = Cells("sum.asc")
        Assert.Equal(21.0, c(0, 0))
        Assert.Equal(42.0, c(0, 1))
        Assert.Equal(-9999.0, c(1, 0))
        Assert.Equal(-9999.0, c(1, 1))
    End Sub

    <Fact>
    Public Sub CalculatorGivesNoDataWhereTheExpressionHasNoValue()
        Dim a As IRaster = Grid("z.asc", "0 4" & vbLf & "-1 2")
        ' sqrt(A) / A: at 4 this is 2 / 4 = 0.5; at 0 it is 0 / 0, and at -1 the root has no
        ' value.
        Dim expr As String = "sqrt(" & App.StringTable.GetString(78301) & ") / " & App.StringTable.GetString(78301)
        CallApp("RasterCalculator", "ETG_CalcRastersA", m_dir, "q.asc", "", a, Nothing, Nothing, Nothing, expr, True, False, True)
        Dim c As Double(,) = Cells("q.asc")
        Assert.Equal(-9999.0, c(0, 0))     ' 0 / 0
        Assert.Equal(0.5, c(0, 1))
        Assert.Equal(-9999.0, c(1, 0))     ' root of -1
        Assert.Equal(Math.Sqrt(2) / 2, c(1, 1), 10)
        ' With bInt and A alone, NoData is -32768 and values are whole numbers.
        CallApp("RasterCalculator", "ETG_CalcRastersA", m_dir, "qi.asc", "", a, Nothing, Nothing, Nothing, expr, True, True, True)
        c = Cells("qi.asc")
        ' Cast flattens row by row; the whole numbers show rounding rather than truncation, since
        ' 0.5 goes to 0 and sqrt(2) / 2 ≈ 0.707 goes to 1.
        Assert.Equal({-32768.0, 0.0, -32768.0, 1.0}, c.Cast(Of Double).ToArray())
    End Sub

    <Fact>
    Public Sub ReplaceNoDataFillsWithTheValueOrWithTheSecondGrid()
        Dim a As IRaster = Grid("n.asc", "1 -9999" & vbLf & "-9999 4")
        ' With no second grid, each -9999 cell of n.asc takes 7.0 and the other cells keep their
        ' values.
        CallApp("RasterCalculator", "ETG_ReplaceNoDataValues", m_dir, "r1.asc", "", a, Nothing, 7.0, True, True)
        Dim c As Double(,) = Cells("r1.asc")
        Assert.Equal({1.0, 7.0, 7.0, 4.0}, {c(0, 0), c(0, 1), c(1, 0), c(1, 1)})

        Dim b As IRaster = Grid("m.asc", "9 8" & vbLf & "-9999 6")
        CallApp("RasterCalculator", "ETG_ReplaceNoDataValues", m_dir, "r2.asc", "", a, b, 7.0, True, True)
        c = Cells("r2.asc")
        ' With m.asc given, the second grid fills the gaps instead of 7.0: (0,1) takes 8, while
        ' (1,0) is NoData in both grids and stays -9999.
        Assert.Equal({1.0, 8.0, -9999.0, 4.0}, {c(0, 0), c(0, 1), c(1, 0), c(1, 1)})
    End Sub

    <Fact>
    Public Sub ChangeTypeToByteTurnsOutOfRangeValuesIntoNoData()
        Dim a As IRaster = Grid("t.asc", "12 300" & vbLf & "-9999 7")
        Dim byteName As String = App.StringTable.GetString(35717)
        ' False for this grid, which holds 300, above the byte maximum of 255.
        Assert.False(CBool(CallApp("GridUtilities", "ETG_CanChangeType", a, CShort(0), byteName, 0.0, 0.0)))
        Dim ds As Object = CallApp("GridUtilities", "ETG_ChangeDataType", a, m_dir, "t8.asc", "", byteName, True, True, "", "")
        Assert.NotNull(ds)
        Dim c As Double(,) = Cells("t8.asc")
        ' Both 300 and the old -9999 cell come out as 255, so 255 serves as NoData in the byte
        ' output.
        Assert.Equal({12.0, 255.0, 255.0, 7.0}, {c(0, 0), c(0, 1), c(1, 0), c(1, 1)})
    End Sub

    <Fact>
    Public Sub GridOffsetsCountWholeCellsAndOneMorePastHalfACell()
        ' 126 is 12.6 cells: 13. 15 is exactly one and a half cells: not past half, so 1.
        Assert.Equal(13, CInt(CallApp("GridUtilities", "ETG_GetOffset", 126.0, 10.0)))
        Assert.Equal(1, CInt(CallApp("GridUtilities", "ETG_GetOffset", 15.0, 10.0)))
    End Sub

End Class
