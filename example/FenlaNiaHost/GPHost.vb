' The host example's GP part: opening a layer from a path, and running the GP factory as ArcGIS
' does: list the tools, or run one by name with its parameter values as text, asking IsLicensed
' first.

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing

Module GPHost

    ''' <summary>A shapefile gives a feature layer, an ASCII grid a raster layer, a TIN folder a TIN layer.</summary>
    Function OpenLayer(ByVal path As String) As ESRI.ArcGIS.Carto.ILayer
        Return StandInData.OpenLayer(path)
    End Function

    ''' <summary>No argument lists the tools; a tool name then its parameter values runs it.</summary>
    Function RunFactory(ByVal args() As String) As Integer
        Dim factoryType As Type = Program.FindClass("FenlaNia.ETS_GPFactory")
        If factoryType Is Nothing Then
            Console.WriteLine("the GP factory is not in the build yet")
            Return 1
        End If
        Dim factory As IGPFunctionFactory = CType(Activator.CreateInstance(factoryType), IGPFunctionFactory)
        If args.Length = 0 Then
            Dim names As IEnumGPName = factory.GetFunctionNames()
            Dim gpName As IGPName = names.Next()
            While gpName IsNot Nothing
                Console.WriteLine(gpName.Name & vbTab & gpName.DisplayName)
                gpName = names.Next()
            End While
            Return 0
        End If

        Dim tool As IGPFunction = factory.GetFunction(args(0))
        If tool Is Nothing Then
            Console.WriteLine("no tool " & args(0))
            Return 1
        End If
        If Not tool.IsLicensed() Then
            Console.WriteLine(args(0) & ": not licensed")
            Return 1
        End If

        Dim parameters As IArray = tool.ParameterInfo
        For i As Integer = 1 To Math.Min(args.Length - 1, parameters.Count)
            Dim parameter As IGPParameterEdit = CType(parameters.Element(i - 1), IGPParameterEdit)
            parameter.Value = CType(parameter, IGPParameter).DataType.CreateValue(args(i))
        Next
        Dim environment As New GPEnvironmentManager
        Dim messages As IGPMessages = tool.Validate(parameters, False, environment)
        Dim failed As Boolean = PrintMessages(messages)
        If failed Then Return 1
        messages = New GPMessages
        tool.Execute(parameters, New TrackCancel, environment, messages)
        Return If(PrintMessages(messages), 1, 0)
    End Function

    ''' <summary>Prints the messages; True when one is an error.</summary>
    Private Function PrintMessages(ByVal messages As IGPMessages) As Boolean
        Dim failed As Boolean = False
        For i As Integer = 0 To messages.Count - 1
            Dim m As IGPMessage = messages.GetMessage(i)
            If m.Description <> "" Then Console.WriteLine(If(m.IsError(), "ERROR ", "") & m.Description)
            failed = failed OrElse m.IsError()
        Next
        Return failed
    End Function

End Module
