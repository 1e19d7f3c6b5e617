' Plain stand-in for ArcGIS Desktop (ArcObjects): additions for FenlaNia's profile dialogs.
' Only the members FenlaNia calls.

Namespace ESRI.ArcGIS.Framework
    ''' <summary>The running application, as a type to cast the application reference to.</summary>
    Public Interface AppRef
        Inherits IApplication
    End Interface
End Namespace

Namespace ESRI.ArcGIS.ArcMapUI
    Partial Public Class MxApplication
        Implements ESRI.ArcGIS.Framework.AppRef
    End Class
End Namespace

' ---- The profile on the page layout: units, gradient fills, the page and its map frame (only the
' members frmETS_ProfileOnLayout calls; its symbols, group elements and rings are in More.GraphicElements.vb).

Namespace ESRI.ArcGIS.esriSystem
    Public Enum esriUnits
        esriUnknownUnits = 0
        esriInches = 1
        esriPoints = 2
        esriFeet = 3
        esriYards = 4
        esriMiles = 5
        esriNauticalMiles = 6
        esriMillimeters = 7
        esriCentimeters = 8
        esriMeters = 9
        esriKilometers = 10
        esriDecimalDegrees = 11
        esriDecimeters = 12
    End Enum

    Partial Public Interface IUnitConverter
        Function ConvertUnits(ByVal dValue As Double, ByVal inUnits As esriUnits, ByVal outUnits As esriUnits) As Double
    End Interface

    ''' <summary>Converts between linear units through their length in metres; degrees and unknown
    ''' units have no fixed length: NaN.</summary>
    Public Class UnitConverter
        Implements IUnitConverter
        Private Shared Function Metres(ByVal u As esriUnits) As Double
            Select Case u
                Case esriUnits.esriInches : Return 0.0254
                Case esriUnits.esriPoints : Return 0.0254 / 72
                Case esriUnits.esriFeet : Return 0.3048
                Case esriUnits.esriYards : Return 0.9144
                Case esriUnits.esriMiles : Return 1609.344
                Case esriUnits.esriNauticalMiles : Return 1852
                Case esriUnits.esriMillimeters : Return 0.001
                Case esriUnits.esriCentimeters : Return 0.01
                Case esriUnits.esriMeters : Return 1
                Case esriUnits.esriKilometers : Return 1000
                Case esriUnits.esriDecimeters : Return 0.1
                Case Else : Return Double.NaN
            End Select
        End Function
        Public Function ConvertUnits(dValue As Double, inUnits As esriUnits, outUnits As esriUnits) As Double Implements IUnitConverter.ConvertUnits
            If inUnits = outUnits Then Return dValue
            Return dValue * Metres(inUnits) / Metres(outUnits)
        End Function
    End Class
End Namespace

Namespace ESRI.ArcGIS.Display
    Public Enum esriGradientFillStyle
        esriGFSLinear = 0
        esriGFSRectangular = 1
        esriGFSCircular = 2
        esriGFSBuffered = 3
    End Enum
    Public Enum esriColorRampAlgorithm
        esriHSVAlgorithm = 0
        esriCIELabAlgorithm = 1
        esriLabLChAlgorithm = 2
    End Enum
    Partial Public Interface IRgbColor
        Property Transparency() As Byte
    End Interface
    Partial Public Class RgbColor
        Public Property Transparency As Byte = 255 Implements IRgbColor.Transparency
    End Class

    Partial Public Interface IAlgorithmicColorRamp
        Property Algorithm() As esriColorRampAlgorithm
    End Interface
    Partial Public Class AlgorithmicColorRamp
        Public Property Algorithm As esriColorRampAlgorithm Implements IAlgorithmicColorRamp.Algorithm
    End Class

    Public Interface IGradientFillSymbol
        Inherits IFillSymbol
        Property ColorRamp() As IAlgorithmicColorRamp
        Property GradientAngle() As Double
        Property GradientPercentage() As Double
        Property IntervalCount() As Integer
        Property Style() As esriGradientFillStyle
    End Interface
    Public Class GradientFillSymbol
        Implements IGradientFillSymbol
        Public Property Color As IColor Implements IFillSymbol.Color
        Public Property Outline As ILineSymbol Implements IFillSymbol.Outline
        Public Property ColorRamp As IAlgorithmicColorRamp Implements IGradientFillSymbol.ColorRamp
        Public Property GradientAngle As Double Implements IGradientFillSymbol.GradientAngle
        Public Property GradientPercentage As Double Implements IGradientFillSymbol.GradientPercentage
        Public Property IntervalCount As Integer Implements IGradientFillSymbol.IntervalCount
        Public Property Style As esriGradientFillStyle Implements IGradientFillSymbol.Style
    End Class

    ''' <summary>The display's transformation, as the text size asks it.</summary>
    Public Interface ITransformation
    End Interface
    Partial Public Interface IDisplayTransformation
        Inherits ITransformation
    End Interface
End Namespace

Namespace ESRI.ArcGIS.Carto
    ''' <summary>The sheet of a page layout: its size in its units (a letter page in inches at
    ''' first).</summary>
    Public Interface IPage
        Property Units() As ESRI.ArcGIS.esriSystem.esriUnits
        ReadOnly Property Width() As Double
    End Interface
    Public Class Page
        Implements IPage
        Public Property Units As ESRI.ArcGIS.esriSystem.esriUnits = ESRI.ArcGIS.esriSystem.esriUnits.esriInches Implements IPage.Units
        Public ReadOnly Property Width As Double = 8.5 Implements IPage.Width
    End Class

    Partial Public Interface IPageLayout
        ReadOnly Property Page() As IPage
    End Interface
    Partial Public Class PageLayout
        Private ReadOnly m_page As New Page
        Public ReadOnly Property Page As IPage Implements IPageLayout.Page
            Get
                Return m_page
            End Get
        End Property
    End Class

    ''' <summary>The frame a map is shown in on the page.</summary>
    Public Interface IMapFrame
        ReadOnly Property Map() As IMap
        ReadOnly Property MapScale() As Double
    End Interface
    ''' <summary>A frame as large as the page: its scale is the width of the map's extent over the
    ''' page's width, both in metres (map units of a geographic or unknown system count as metres).</summary>
    Public Class MapFrame
        Implements IMapFrame
        Private ReadOnly m_page As IPage
        Public Sub New(ByVal map As IMap, ByVal page As IPage)
            Me.Map = map
            m_page = page
        End Sub
        Public ReadOnly Property Map As IMap Implements IMapFrame.Map
        Public ReadOnly Property MapScale As Double Implements IMapFrame.MapScale
            Get
                Dim ext As ESRI.ArcGIS.Geometry.IEnvelope = CType(Map, IActiveView).Extent
                If ext Is Nothing Then Return 0
                Dim mpu As Double = 1
                Dim pcs As ESRI.ArcGIS.Geometry.IProjectedCoordinateSystem = TryCast(Map.SpatialReference, ESRI.ArcGIS.Geometry.IProjectedCoordinateSystem)
                If pcs IsNot Nothing Then mpu = pcs.CoordinateUnit.MetersPerUnit
                Dim pageMetres As Double = New ESRI.ArcGIS.esriSystem.UnitConverter().ConvertUnits(m_page.Width, m_page.Units, ESRI.ArcGIS.esriSystem.esriUnits.esriMeters)
                Return ext.Width * mpu / pageMetres
            End Get
        End Property
    End Class

    Partial Public Interface IGraphicsContainer
        Function FindFrame(ByVal frameObject As Object) As Object
    End Interface
    Partial Public Class GraphicsList
        ''' <summary>The frame showing the given map: on a page layout, the frame of the map it shows;
        ''' none elsewhere.</summary>
        Public Function FindFrame(ByVal frameObject As Object) As Object Implements IGraphicsContainer.FindFrame
            Dim layout As PageLayout = TryCast(Me, PageLayout)
            If layout Is Nothing OrElse frameObject Is Nothing OrElse Not frameObject Is layout.ShownMap Then Return Nothing
            Return New MapFrame(layout.ShownMap, layout.Page)
        End Function
    End Class
End Namespace

Namespace ESRI.ArcGIS.Geometry
    ''' <summary>The segments of a polygon: set to a rectangle.</summary>
    Public Interface ISegmentCollection
        Sub SetRectangle(ByVal inEnvelope As IEnvelope)
    End Interface
    Partial Public Class Polygon
        Implements ISegmentCollection
        ''' <summary>One closed ring round the envelope, clockwise from its lower left corner.</summary>
        Public Sub SetRectangle(inEnvelope As IEnvelope) Implements ISegmentCollection.SetRectangle
            Parts.Clear()
            Dim ring As New List(Of IPoint)
            For Each xy In {(inEnvelope.XMin, inEnvelope.YMin), (inEnvelope.XMin, inEnvelope.YMax), (inEnvelope.XMax, inEnvelope.YMax), (inEnvelope.XMax, inEnvelope.YMin), (inEnvelope.XMin, inEnvelope.YMin)}
                Dim p As New Point
                p.PutCoords(xy.Item1, xy.Item2)
                ring.Add(p)
            Next
            Parts.Add(ring)
        End Sub
    End Class
End Namespace
