Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing

''' <summary>The GP framework the tools share: the licence check, validation and the release tool.</summary>
Public Class GPFrameworkTests

    <Fact>
    Public Sub TheFactoryCreatesEveryToolItListsAndTheLicenceServerRefusesEach()
        ' Walks the factory's name enumeration until Next returns Nothing. Each name must give
        ' back a tool through GetFunction, and that tool must report itself unlicensed. The name
        ' is passed as the failure message so the failing tool is identified.
        Dim factory As IGPFunctionFactory = New FenlaNia.ETS_GPFactory
        Dim names As IEnumGPName = factory.GetFunctionNames()
        Dim count As Integer = 0
        Dim gpName As IGPName = names.Next()
        While gpName IsNot Nothing
            Dim tool As IGPFunction = factory.GetFunction(gpName.Name)
            Assert.True(tool IsNot Nothing, gpName.Name)
            Assert.False(tool.IsLicensed(), gpName.Name)
            count += 1
            gpName = names.Next()
        End While
        ' 69 is the number of names the factory lists, so adding or removing a tool changes it. An
        ' unknown name gives Nothing rather than an exception.
        Assert.Equal(69, count)
        Assert.Null(factory.GetFunction("NoSuchTool"))
    End Sub

    <Fact>
    Public Sub ValidateReportsAnEmptyOutputAndANonNumericCellSize()
        Dim tool As IGPFunction = New FenlaNia.ETS_GPEUCDistance
        Dim parameters As IArray = tool.ParameterInfo
        ' The three texts fill parameters 0 to 2 in order: an input path that need not exist, an
        ' empty output name, and a cell size that is not a number. Each value is made through its
        ' parameter's own DataType, so it has the type Validate expects.
        Dim texts() As String = {IO.Path.Combine(IO.Path.GetTempPath(), "no_such_points.shp"), "", "abc"}
        For i As Integer = 0 To texts.Length - 1
            Dim p As IGPParameterEdit = CType(parameters.Element(i), IGPParameterEdit)
            p.Value = CType(p, IGPParameter).DataType.CreateValue(texts(i))
        Next
        Dim messages As IGPMessages = tool.Validate(parameters, False, New GPEnvironmentManager)
        ' The returned messages are indexed like the parameters, so message 1 belongs to the
        ' output and message 2 to the cell size.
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
        ' With no licence held, Execute adds exactly one message, and that message is an error.
        tool.Execute(tool.ParameterInfo, New TrackCancel, New GPEnvironmentManager, messages)
        Assert.Equal(1, messages.Count)
        Assert.True(messages.GetMessage(0).IsError())
    End Sub

End Class
