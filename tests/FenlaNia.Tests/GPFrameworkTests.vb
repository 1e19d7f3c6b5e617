Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing

''' <summary>The GP framework the tools share: the licence check, validation and the release tool.</summary>
Public Class GPFrameworkTests

    Private Shared Function ToolClasses() As IEnumerable(Of Type)
        Return GetType(FenlaNia.ETS_GPEUCDistance).Assembly.GetTypes().Where(
            Function(t) GetType(IGPFunction).IsAssignableFrom(t) AndAlso Not t.IsAbstract)
    End Function

    <Fact>
    Public Sub EveryToolIsRefusedByTheLicenceServer()
        Dim tools As List(Of Type) = ToolClasses().ToList()
        Assert.True(tools.Count >= 50)
        For Each t As Type In tools
            Dim tool As IGPFunction = CType(Activator.CreateInstance(t), IGPFunction)
            Assert.False(tool.IsLicensed(), t.Name)
        Next
    End Sub

    <Fact>
    Public Sub ValidateReportsAnEmptyOutputAndANonNumericCellSize()
        Dim tool As IGPFunction = New FenlaNia.ETS_GPEUCDistance
        Dim parameters As IArray = tool.ParameterInfo
        Dim texts() As String = {IO.Path.Combine(IO.Path.GetTempPath(), "no_such_points.shp"), "", "abc"}
        For i As Integer = 0 To texts.Length - 1
            Dim p As IGPParameterEdit = CType(parameters.Element(i), IGPParameterEdit)
            p.Value = CType(p, IGPParameter).DataType.CreateValue(texts(i))
        Next
        Dim messages As IGPMessages = tool.Validate(parameters, False, New GPEnvironmentManager)
        Assert.True(messages.GetMessage(1).IsError(), "empty output name")
        Assert.True(messages.GetMessage(2).IsError(), "non-numeric cell size")

        CType(parameters.Element(2), IGPParameterEdit).Value = New GPDoubleType().CreateValue("25")
        messages = tool.Validate(parameters, False, New GPEnvironmentManager)
        Assert.False(messages.GetMessage(2).IsError(), "a number is a valid cell size")
    End Sub

    <Fact>
    Public Sub ReleaseLicenseReportsThatNothingWasReleased()
        Dim tool As IGPFunction = New FenlaNia.ET_GPReleaseLicense
        Dim messages As IGPMessages = New GPMessages
        tool.Execute(tool.ParameterInfo, New TrackCancel, New GPEnvironmentManager, messages)
        Assert.Equal(1, messages.Count)
        Assert.True(messages.GetMessage(0).IsError())
    End Sub

End Class
