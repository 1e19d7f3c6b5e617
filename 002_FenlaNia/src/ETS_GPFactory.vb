' Publishes a family of terrain, TIN and raster tools to the ArcGIS geoprocessing framework by
' implementing IGPFunctionFactory as a COM-visible class. The COM registration hooks add the class
' to the geoprocessing function factory category, which is how ArcGIS finds it. The framework then
' calls GetFunctionNames to list the tools, GetFunctionName to fetch one tool's name object, and
' GetFunction to build the object that runs a tool. These three methods share one string key per
' tool and one index per tool into NameFactory.bd. Adding or renaming a tool means editing both
' Select blocks and the Add list together, or the tool will be listed but not creatable, or the
' reverse.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports App

''' <summary>
''' The fixed Guid is the COM class identity written to the registry. The CLSID property reads it
''' back through GetType().GUID, so changing this attribute changes both the registration and the
''' UID that the factory reports, with no second place to edit.
''' </summary>
<Guid("D3B58AB1-5BA1-42dd-A095-E96392E3C13B"), ComVisible(True)> _
Public Class ETS_GPFactory
    Implements IGPFunctionFactory


#Region "Component Category Registration"
    ''' <summary>
    ''' Runs during COM registration of the assembly. regKey is the registry key of this class.
    ''' GPFunctionFactories.Register puts the class in the geoprocessing function factory component
    ''' category; without that, ArcGIS would never ask this factory for its tools.
    ''' </summary>
    <ComRegisterFunction()> _
    Private Shared Sub Reg(ByVal regKey As String)
        ' Registration relies only on the class's own key, so no instance is created here.
        GPFunctionFactories.Register(regKey)
    End Sub

    ''' <summary>
    ''' The opposite of Reg, run during COM unregistration. It takes the class out of the component
    ''' category so ArcGIS stops listing these tools once the assembly is unregistered.
    ''' </summary>
    <ComUnregisterFunction()> _
    Private Shared Sub Unreg(ByVal regKey As String)
        ' Uses the same regKey format that Reg received, so the category entry it removes is the
        ' one Reg added.
        GPFunctionFactories.Unregister(regKey)
    End Sub
#End Region


    ''' <summary>
    ''' Alias and Name both return the same fixed string. Changing only one of them would give the
    ''' factory two different identifiers.
    ''' </summary>
    Private ReadOnly Property [Alias]() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunctionFactory.[Alias]
        Get
            [Alias] = "FenlaNia"
        End Get
    End Property

    ''' <summary>
    ''' A new UID object is built on every read, so callers never share or change a stored instance.
    ''' </summary>
    Private ReadOnly Property CLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunctionFactory.CLSID
        Get
            Dim uID As New UID
            ' The "B" format gives the GUID wrapped in braces with hyphens, for example
            ' {d3b58ab1-5ba1-42dd-a095-e96392e3c13b} for this class, which is the registry-style
            ' text that UID.Value accepts.
            uID.Value = Me.GetType().GUID.ToString("B")
            CLSID = uID
        End Get
    End Property

    ''' <summary>
    ''' Returns the same constant as Alias.
    ''' </summary>
    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunctionFactory.Name
        Get
            Name = "FenlaNia"
        End Get
    End Property

    ''' <summary>
    ''' Turns a tool name into a new tool object, so no state carries over from one run of a tool to
    ''' the next. Under Option Compare Binary, the Visual Basic default, the match is exact and
    ''' case-sensitive. For example, "idw" matches no Case, and the caller gets Nothing.
    ''' </summary>
    Private Function GetFunction(ByVal Name As String) As ESRI.ArcGIS.Geoprocessing.IGPFunction Implements ESRI.ArcGIS.Geoprocessing.IGPFunctionFactory.GetFunction
        ' Starts as Nothing, so any name that matches no Case returns Nothing even without the
        ' Case Else branch.
        Dim gpFunction As ESRI.ArcGIS.Geoprocessing.IGPFunction = Nothing
        Select Case Name
            ' These string keys must match the keys in GetFunctionName exactly. The framework
            ' pairs a listed name object with the instance created here by this string.
            Case "BuildTIN"
                gpFunction = New ETS_GPBuildTIN()
            Case "EsriTINToPolygonZ"
                gpFunction = New ETS_GPEsriTINToPolygonZ()
            Case "AnalyzeTIN"
                gpFunction = New ETS_GPAnalyzeTIN()
            Case "ContoursFromPolygonZTIN"
                gpFunction = New ETS_GPContoursFromPolygonZTIN()
            Case "ContoursFromEsriTIN"
                gpFunction = New ETS_GPContoursFromEsriTIN()
            Case "CleanBoundaries"
                gpFunction = New ETS_GPCleanBoundaries()
            Case "SmoothRaster"
                gpFunction = New ETS_GPSmoothRaster()
            Case "ChangeRasterType"
                gpFunction = New ETS_GPChangeRasterType()
            Case "ClipRasterWithPolygons"
                gpFunction = New ETS_GPClipRasterWithPolygons()
            Case "EraseRasterWithPolygons"
                gpFunction = New ETS_GPEraseRasterWithPolygons()
            Case "ConstantRaster"
                gpFunction = New ETS_GPConstantRaster()
            Case "RandomRaster"
                gpFunction = New ETS_GPRandomRaster()
            Case "ClipRasterWithEnvelope"
                gpFunction = New ETS_GPClipRasterWithEnvelope()
            Case "ContourToRaster"
                gpFunction = New ETS_GPContourToRaster()
            Case "IDW"
                gpFunction = New ETS_GPIDW()
            Case "EdgesEsriTIN"
                gpFunction = New ETS_GPEdgesEsriTIN()
            Case "PeaksAndSinksEsriTIN"
                gpFunction = New ETS_GPPeaksAndSinksEsriTIN()
            Case "NodesEsriTIN"
                gpFunction = New ETS_GPNodesEsriTIN()
            Case "EdgesPolygonZTIN"
                gpFunction = New ETS_GPEdgesPolygonZTIN()
            Case "PeaksAndSinksPolygonZTIN"
                gpFunction = New ETS_GPPeaksAndSinksPolygonZTIN()
            Case "NodesPolygonZTIN"
                gpFunction = New ETS_GPNodesPolygonZTIN()
            Case "EsriTINToRaster"
                gpFunction = New ETS_GPEsriTINToRaster()
            Case "MultipatchToPolygon"
                gpFunction = New ETS_GPMultipatchToPolygon()
            Case "Polygon3dCharsEsriTIN"
                gpFunction = New ETS_GPPolygon3dCharsEsriTIN()
            Case "Polygon3dCharsPolygonZTIN"
                gpFunction = New ETS_GPPolygon3dCharsPolygonZTIN()
            Case "PolygonToMultipatchEsriTIN"
                gpFunction = New ETS_GPPolygonToMultipatchEsriTIN()
            Case "PolygonToMultipatchPolygonZTIN"
                gpFunction = New ETS_GPPolygonToMultipatchPolygonZTIN()
            Case "FeaturesTo3DEsriTIN"
                gpFunction = New ETS_GPFeaturesTo3DEsriTIN()
            Case "FeaturesTo3DPolygonZTIN"
                gpFunction = New ETS_GPFeaturesTo3DPolygonZTIN()
            Case "FeaturesTo3DRaster"
                gpFunction = New ETS_GPFeaturesTo3DRaster()
            Case "FeaturesToRaster"
                gpFunction = New ETS_GPFeaturesToRaster()
            Case "PolylineZChars"
                gpFunction = New ETS_GPPolylineZChars()
            Case "CleanContourGaps"
                gpFunction = New ETS_GPCleanContourGaps()
            Case "SplitPolylineBySlope"
                gpFunction = New ETS_GPSplitPolylineBySlope()
            Case "CleanPolylineZSpikes"
                gpFunction = New ETS_GPCleanPolylineZSpikes()
            Case "OffsetZs"
                gpFunction = New ETS_GPOffsetZs()
            Case "MultiplyZs"
                gpFunction = New ETS_GPMultiplyZs()
            Case "AspectFromEsriTIN"
                gpFunction = New ETS_GPAspectFromEsriTIN()
            Case "AspectFromPolygonZTIN"
                gpFunction = New ETS_GPAspectFromPolygonZTIN()
            Case "SlopeFromEsriTIN"
                gpFunction = New ETS_GPSlopeFromEsriTIN()
            Case "SlopeFromPolygonZTIN"
                gpFunction = New ETS_GPSlopeFromPolygonZTIN()
            Case "VolumeOfEsriTIN"
                gpFunction = New ETS_GPVolumeOfEsriTIN()
            Case "VolumeOfPolygonZTIN"
                gpFunction = New ETS_GPVolumeOfPolygonZTIN()
            Case "VolumeOfPolygonsEsriTIN"
                gpFunction = New ETS_GPVolumeOfPolygonsEsriTIN()
            Case "VolumeOfPolygonsPolygonZTIN"
                gpFunction = New ETS_GPVolumeOfPolygonsPolygonZTIN()
            Case "CutFillEsriTIN"
                gpFunction = New ETS_GPCutFillEsriTIN()
            Case "CutFillPolygonZTIN"
                gpFunction = New ETS_GPCutFillPolygonZTIN()
            Case "VisibilityEsriTIN"
                gpFunction = New ETS_GPVisibilityEsriTIN()
            Case "VisibilityPolygonZTIN"
                gpFunction = New ETS_GPVisibilityPolygonZTIN()
            Case "RasterSlope"
                gpFunction = New ETS_GPRasterSlope()
            Case "RasterAspect"
                gpFunction = New ETS_GPRasterAspect()
            Case "RasterHillshade"
                gpFunction = New ETS_GPRasterHillshade()
            Case "RasterHillshade"
                gpFunction = New ETS_GPRasterHillshade()
            Case "ContoursFromRaster"
                gpFunction = New ETS_GPContoursFromRaster()
            Case "RasterVolume"
                gpFunction = New ETS_GPRasterVolume()
            Case "RasterCutFill"
                gpFunction = New ETS_GPRasterCutFill()
            Case "Viewshed"
                gpFunction = New ETS_GPViewshed()
            Case "EUCDistance"
                gpFunction = New ETS_GPEUCDistance()
            Case "EUCDirection"
                gpFunction = New ETS_GPEUCDirection()
            Case "Voronoi"
                gpFunction = New ETS_GPVoronoi()
            Case "CostDistanceSource"
                gpFunction = New ETS_GPCostDistanceSource()
            Case "CostAllocationSource"
                gpFunction = New ETS_GPCostAllocationSource()
            Case "WeightedVoronoi"
                gpFunction = New ETS_GPWeightedVoronoi()
            Case "CostAllocationRaster"
                gpFunction = New ETS_GPCostAllocationRaster()
            Case "CostDistanceRaster"
                gpFunction = New ETS_GPCostDistanceRaster()
            Case "ZonalStatistics"
                gpFunction = New ETS_GPZonalStatistics()
            Case "Density"
                gpFunction = New ETS_GPDensity()
            Case "RasterCalculator"
                gpFunction = New ETS_GPRasterCalculator()
            Case "ReplaceNoData"
                gpFunction = New ETS_GPReplaceNoData()
            ' The class name has a different prefix from the others, but it is used here as it
            ' stands, and its key and index (68) follow the same pattern as every other tool.
            Case "ReleaseLicense"
                gpFunction = New ET_GPReleaseLicense()
            ' Also returns Nothing for an unknown name, the same result the initial value already
            ' gives.
            Case Else
                gpFunction = Nothing
        End Select
        ' Assigning to the function name sets the return value. Every path through the Select
        ' reaches this line.
        GetFunction = gpFunction
    End Function

    ''' <summary>
    ''' The factory adds no tool-specific environment settings of its own, so the framework gets no
    ''' environment enumeration from it.
    ''' </summary>
    Private Function GetFunctionEnvironments() As ESRI.ArcGIS.Geoprocessing.IEnumGPEnvironment Implements ESRI.ArcGIS.Geoprocessing.IGPFunctionFactory.GetFunctionEnvironments
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps each tool key to a fixed index into NameFactory.bd and returns that entry as IGPName.
    ''' The indices match the order of the Add calls in GetFunctionNames. For example, "IDW" maps to
    ''' index 14, which is also the fifteenth item added there. CType throws InvalidCastException if
    ''' an entry does not implement IGPName.
    ''' </summary>
    Private Function GetFunctionName(ByVal Name As String) As ESRI.ArcGIS.Geodatabase.IGPName Implements ESRI.ArcGIS.Geoprocessing.IGPFunctionFactory.GetFunctionName
        Select Case Name
            ' The first key maps to index 0 and each later key to the next index, up to 68 for the
            ' last key. Inserting a tool in the middle shifts every index that follows, in both
            ' methods.
            Case "BuildTIN"
                Return CType(NameFactory.bd(0), IGPName)
            Case "EsriTINToPolygonZ"
                Return CType(NameFactory.bd(1), IGPName)
            Case "AnalyzeTIN"
                Return CType(NameFactory.bd(2), IGPName)
            Case "ContoursFromPolygonZTIN"
                Return CType(NameFactory.bd(3), IGPName)
            Case "ContoursFromEsriTIN"
                Return CType(NameFactory.bd(4), IGPName)
            Case "CleanBoundaries"
                Return CType(NameFactory.bd(5), IGPName)
            Case "SmoothRaster"
                Return CType(NameFactory.bd(6), IGPName)
            Case "ChangeRasterType"
                Return CType(NameFactory.bd(7), IGPName)
            Case "ClipRasterWithPolygons"
                Return CType(NameFactory.bd(8), IGPName)
            Case "EraseRasterWithPolygons"
                Return CType(NameFactory.bd(9), IGPName)
            Case "ConstantRaster"
                Return CType(NameFactory.bd(10), IGPName)
            Case "RandomRaster"
                Return CType(NameFactory.bd(11), IGPName)
            Case "ClipRasterWithEnvelope"
                Return CType(NameFactory.bd(12), IGPName)
            Case "ContourToRaster"
                Return CType(NameFactory.bd(13), IGPName)
            Case "IDW"
                Return CType(NameFactory.bd(14), IGPName)
            Case "EdgesEsriTIN"
                Return CType(NameFactory.bd(15), IGPName)
            Case "PeaksAndSinksEsriTIN"
                Return CType(NameFactory.bd(16), IGPName)
            Case "NodesEsriTIN"
                Return CType(NameFactory.bd(17), IGPName)
            Case "EdgesPolygonZTIN"
                Return CType(NameFactory.bd(18), IGPName)
            Case "PeaksAndSinksPolygonZTIN"
                Return CType(NameFactory.bd(19), IGPName)
            Case "NodesPolygonZTIN"
                Return CType(NameFactory.bd(20), IGPName)
            Case "EsriTINToRaster"
                Return CType(NameFactory.bd(21), IGPName)
            Case "MultipatchToPolygon"
                Return CType(NameFactory.bd(22), IGPName)
            Case "Polygon3dCharsEsriTIN"
                Return CType(NameFactory.bd(23), IGPName)
            Case "Polygon3dCharsPolygonZTIN"
                Return CType(NameFactory.bd(24), IGPName)
            Case "PolygonToMultipatchEsriTIN"
                Return CType(NameFactory.bd(25), IGPName)
            Case "PolygonToMultipatchPolygonZTIN"
                Return CType(NameFactory.bd(26), IGPName)
            Case "FeaturesTo3DEsriTIN"
                Return CType(NameFactory.bd(27), IGPName)
            Case "FeaturesTo3DPolygonZTIN"
                Return CType(NameFactory.bd(28), IGPName)
            Case "FeaturesTo3DRaster"
                Return CType(NameFactory.bd(29), IGPName)
            Case "FeaturesToRaster"
                Return CType(NameFactory.bd(30), IGPName)
            Case "PolylineZChars"
                Return CType(NameFactory.bd(31), IGPName)
            Case "CleanContourGaps"
                Return CType(NameFactory.bd(32), IGPName)
            Case "SplitPolylineBySlope"
                Return CType(NameFactory.bd(33), IGPName)
            Case "CleanPolylineZSpikes"
                Return CType(NameFactory.bd(34), IGPName)
            Case "OffsetZs"
                Return CType(NameFactory.bd(35), IGPName)
            Case "MultiplyZs"
                Return CType(NameFactory.bd(36), IGPName)
            Case "AspectFromEsriTIN"
                Return CType(NameFactory.bd(37), IGPName)
            Case "AspectFromPolygonZTIN"
                Return CType(NameFactory.bd(38), IGPName)
            Case "SlopeFromEsriTIN"
                Return CType(NameFactory.bd(39), IGPName)
            Case "SlopeFromPolygonZTIN"
                Return CType(NameFactory.bd(40), IGPName)
            Case "VolumeOfEsriTIN"
                Return CType(NameFactory.bd(41), IGPName)
            Case "VolumeOfPolygonZTIN"
                Return CType(NameFactory.bd(42), IGPName)
            Case "VolumeOfPolygonsEsriTIN"
                Return CType(NameFactory.bd(43), IGPName)
            Case "VolumeOfPolygonsPolygonZTIN"
                Return CType(NameFactory.bd(44), IGPName)
            Case "CutFillEsriTIN"
                Return CType(NameFactory.bd(45), IGPName)
            Case "CutFillPolygonZTIN"
                Return CType(NameFactory.bd(46), IGPName)
            Case "VisibilityEsriTIN"
                Return CType(NameFactory.bd(47), IGPName)
            Case "VisibilityPolygonZTIN"
                Return CType(NameFactory.bd(48), IGPName)
            Case "RasterSlope"
                Return CType(NameFactory.bd(49), IGPName)
            Case "RasterAspect"
                Return CType(NameFactory.bd(50), IGPName)
            Case "RasterHillshade"
                Return CType(NameFactory.bd(51), IGPName)
            Case "ContoursFromRaster"
                Return CType(NameFactory.bd(52), IGPName)
            Case "RasterVolume"
                Return CType(NameFactory.bd(53), IGPName)
            Case "RasterCutFill"
                Return CType(NameFactory.bd(54), IGPName)
            Case "Viewshed"
                Return CType(NameFactory.bd(55), IGPName)
            Case "EUCDistance"
                Return CType(NameFactory.bd(56), IGPName)
            Case "EUCDirection"
                Return CType(NameFactory.bd(57), IGPName)
            Case "Voronoi"
                Return CType(NameFactory.bd(58), IGPName)
            Case "CostDistanceSource"
                Return CType(NameFactory.bd(59), IGPName)
            Case "CostAllocationSource"
                Return CType(NameFactory.bd(60), IGPName)
            Case "WeightedVoronoi"
                Return CType(NameFactory.bd(61), IGPName)
            Case "CostAllocationRaster"
                Return CType(NameFactory.bd(62), IGPName)
            Case "CostDistanceRaster"
                Return CType(NameFactory.bd(63), IGPName)
            Case "ZonalStatistics"
                Return CType(NameFactory.bd(64), IGPName)
            Case "Density"
                Return CType(NameFactory.bd(65), IGPName)
            Case "RasterCalculator"
                Return CType(NameFactory.bd(66), IGPName)
            Case "ReplaceNoData"
                Return CType(NameFactory.bd(67), IGPName)
            ' Index 68 is the highest index used here and the last one added in GetFunctionNames.
            Case "ReleaseLicense"
                Return CType(NameFactory.bd(68), IGPName)
        End Select
        ' Reached only when no Case matched, so an unknown tool name gives Nothing instead of an
        ' exception.
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the full tool list the framework shows: the 69 entries from index 0 through 68, in
    ''' index order. That order is the same numbering GetFunctionName uses for each key.
    ''' </summary>
    Private Function GetFunctionNames() As ESRI.ArcGIS.Geodatabase.IEnumGPName Implements ESRI.ArcGIS.Geoprocessing.IGPFunctionFactory.GetFunctionNames
        ' One EnumGPName object is filled through its IArray interface and then returned through
        ' its IEnumGPName interface. Both views refer to the same object, so the items added here
        ' are exactly what the caller enumerates.
        Dim array As IArray = New EnumGPName()
        ' The Add order sets the order in which tools are listed. Each index must appear once so
        ' that no tool is missing or repeated.
        array.Add(NameFactory.bd(0))
        array.Add(NameFactory.bd(1))
        array.Add(NameFactory.bd(2))
        array.Add(NameFactory.bd(3))
        array.Add(NameFactory.bd(4))
        array.Add(NameFactory.bd(5))
        array.Add(NameFactory.bd(6))
        array.Add(NameFactory.bd(7))
        array.Add(NameFactory.bd(8))
        array.Add(NameFactory.bd(9))
        array.Add(NameFactory.bd(10))
        array.Add(NameFactory.bd(11))
        array.Add(NameFactory.bd(12))
        array.Add(NameFactory.bd(13))
        array.Add(NameFactory.bd(14))
        array.Add(NameFactory.bd(15))
        array.Add(NameFactory.bd(16))
        array.Add(NameFactory.bd(17))
        array.Add(NameFactory.bd(18))
        array.Add(NameFactory.bd(19))
        array.Add(NameFactory.bd(20))
        array.Add(NameFactory.bd(21))
        array.Add(NameFactory.bd(22))
        array.Add(NameFactory.bd(23))
        array.Add(NameFactory.bd(24))
        array.Add(NameFactory.bd(25))
        array.Add(NameFactory.bd(26))
        array.Add(NameFactory.bd(27))
        array.Add(NameFactory.bd(28))
        array.Add(NameFactory.bd(29))
        array.Add(NameFactory.bd(30))
        array.Add(NameFactory.bd(31))
        array.Add(NameFactory.bd(32))
        array.Add(NameFactory.bd(33))
        array.Add(NameFactory.bd(34))
        array.Add(NameFactory.bd(35))
        array.Add(NameFactory.bd(36))
        array.Add(NameFactory.bd(37))
        array.Add(NameFactory.bd(38))
        array.Add(NameFactory.bd(39))
        array.Add(NameFactory.bd(40))
        array.Add(NameFactory.bd(41))
        array.Add(NameFactory.bd(42))
        array.Add(NameFactory.bd(43))
        array.Add(NameFactory.bd(44))
        array.Add(NameFactory.bd(45))
        array.Add(NameFactory.bd(46))
        array.Add(NameFactory.bd(47))
        array.Add(NameFactory.bd(48))
        array.Add(NameFactory.bd(49))
        array.Add(NameFactory.bd(50))
        array.Add(NameFactory.bd(51))
        array.Add(NameFactory.bd(52))
        array.Add(NameFactory.bd(53))
        array.Add(NameFactory.bd(54))
        array.Add(NameFactory.bd(55))
        array.Add(NameFactory.bd(56))
        array.Add(NameFactory.bd(57))
        array.Add(NameFactory.bd(58))
        array.Add(NameFactory.bd(59))
        array.Add(NameFactory.bd(60))
        array.Add(NameFactory.bd(61))
        array.Add(NameFactory.bd(62))
        array.Add(NameFactory.bd(63))
        array.Add(NameFactory.bd(64))
        array.Add(NameFactory.bd(65))
        array.Add(NameFactory.bd(66))
        array.Add(NameFactory.bd(67))
        ' A new tool needs index 69 added after this line, plus matching cases in GetFunctionName
        ' and GetFunction.
        array.Add(NameFactory.bd(68))

        ' This cast works because the object created above is an EnumGPName, which implements
        ' IEnumGPName.
        Return CType(array, IEnumGPName)
    End Function

End Class
