' Plain stand-in for ArcGIS Desktop (ArcObjects): additions for FenlaNia's raster helpers, raster
' calculator and layer finder: colours, colour ramps and fill symbols, the raster
' class-breaks renderer, progress dialogs and step progressors (nothing is shown: they hold their
' settings), the cancel tracker. Only the members those files call.

Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Display

    Public Interface IColor
        Property RGB() As Integer
    End Interface

    Public Interface IRgbColor
        Inherits IColor
        Property Red() As Integer
        Property Green() As Integer
        Property Blue() As Integer
    End Interface

    ''' <summary>A colour held as the OLE value red + green * 256 + blue * 65536.</summary>
    Public Class RgbColor
        Implements IRgbColor
        Public Property RGB As Integer Implements IColor.RGB
        Public Property Red As Integer Implements IRgbColor.Red
            Get
                Return RGB And &HFF
            End Get
            Set(value As Integer)
                RGB = (RGB And Not &HFF) Or (value And &HFF)
            End Set
        End Property
        Public Property Green As Integer Implements IRgbColor.Green
            Get
                Return (RGB >> 8) And &HFF
            End Get
            Set(value As Integer)
                RGB = (RGB And Not &HFF00) Or ((value And &HFF) << 8)
            End Set
        End Property
        Public Property Blue As Integer Implements IRgbColor.Blue
            Get
                Return (RGB >> 16) And &HFF
            End Get
            Set(value As Integer)
                RGB = (RGB And Not &HFF0000) Or ((value And &HFF) << 16)
            End Set
        End Property
    End Class

    Public Class RgbColorClass
        Inherits RgbColor
    End Class

    Public Interface IAlgorithmicColorRamp
        Property Size() As Integer
        Property FromColor() As IColor
        Property ToColor() As IColor
        Sub CreateRamp(ByRef ok As Boolean)
        ReadOnly Property Color(ByVal index As Integer) As IColor
    End Interface

    ''' <summary>Size colours from FromColor to ToColor, each channel stepped linearly.</summary>
    Public Class AlgorithmicColorRamp
        Implements IAlgorithmicColorRamp
        Private ReadOnly m_colors As New List(Of IColor)
        Public Property Size As Integer Implements IAlgorithmicColorRamp.Size
        Public Property FromColor As IColor Implements IAlgorithmicColorRamp.FromColor
        Public Property ToColor As IColor Implements IAlgorithmicColorRamp.ToColor
        ''' <summary>
        ''' Colours are stepped linearly in each RGB channel, and this stub has no Algorithm
        ''' setting, while the ArcObjects ramp interpolates by its chosen algorithm (HSV, CIE Lab or
        ''' Lab LCh), so the middle colours can differ; for example, red (255,0,0) to blue (0,0,255)
        ''' with Size 3 gives a middle of (128,0,128), because CInt rounds 127.5 to even.
        ''' </summary>
        Public Sub CreateRamp(ByRef ok As Boolean) Implements IAlgorithmicColorRamp.CreateRamp
            m_colors.Clear()
            ok = Size > 0 AndAlso FromColor IsNot Nothing AndAlso ToColor IsNot Nothing
            If Not ok Then Return
            Dim a As Integer = FromColor.RGB, b As Integer = ToColor.RGB
            For i As Integer = 0 To Size - 1
                Dim t As Double = If(Size = 1, 0, i / (Size - 1))
                Dim c As New RgbColor
                c.Red = CInt((a And &HFF) + t * ((b And &HFF) - (a And &HFF)))
                c.Green = CInt(((a >> 8) And &HFF) + t * (((b >> 8) And &HFF) - ((a >> 8) And &HFF)))
                c.Blue = CInt(((a >> 16) And &HFF) + t * (((b >> 16) And &HFF) - ((a >> 16) And &HFF)))
                m_colors.Add(c)
            Next
        End Sub
        Public ReadOnly Property Color(index As Integer) As IColor Implements IAlgorithmicColorRamp.Color
            Get
                Return m_colors(index)
            End Get
        End Property
    End Class

    Public Interface ISymbol
    End Interface

    Public Interface IFillSymbol
        Inherits ISymbol
        Property Color() As IColor
    End Interface

    Public Interface ISimpleFillSymbol
        Inherits IFillSymbol
    End Interface

    Public Class SimpleFillSymbol
        Implements ISimpleFillSymbol
        Public Property Color As IColor Implements IFillSymbol.Color
    End Class

    ''' <summary>A cancel tracker: Continue is True until Cancel is called.</summary>
    Public Class CancelTracker
        Inherits TrackCancel
    End Class

End Namespace

Namespace ESRI.ArcGIS.esriSystem

    Public Interface IStepProgressor
        Property MinRange() As Integer
        Property MaxRange() As Integer
        Property StepValue() As Integer
        Property Position() As Integer
        Property Message() As String
        Sub [Step]()
    End Interface

    Partial Public Interface ITrackCancel
        Property CheckTime() As Integer
    End Interface

    Partial Public Class TrackCancel
        Public Property CheckTime As Integer Implements ITrackCancel.CheckTime
    End Class

End Namespace

Namespace ESRI.ArcGIS.Framework

    Public Enum esriProgressAnimationTypes
        esriProgressSpiral = 0
        esriProgressGlobe = 1
        esriDownloadFile = 2
    End Enum

    Public Interface IProgressDialog2
        Inherits IStepProgressor
        Property CancelEnabled() As Boolean
        Property Description() As String
        Property Title() As String
        Property Animation() As esriProgressAnimationTypes
        Sub HideDialog()
    End Interface

    Public Interface IProgressDialogFactory
        Function Create(ByVal trackCancel As ITrackCancel, ByVal hWnd As Integer) As IStepProgressor
    End Interface

    ''' <summary>A progress dialog that shows nothing; it counts its steps and keeps its texts.</summary>
    Public Class StandInProgressDialog
        Implements IProgressDialog2
        Public Property MinRange As Integer Implements IStepProgressor.MinRange
        Public Property MaxRange As Integer Implements IStepProgressor.MaxRange
        Public Property StepValue As Integer = 1 Implements IStepProgressor.StepValue
        Public Property Position As Integer Implements IStepProgressor.Position
        Public Property Message As String Implements IStepProgressor.Message
        Public Property CancelEnabled As Boolean Implements IProgressDialog2.CancelEnabled
        Public Property Description As String Implements IProgressDialog2.Description
        Public Property Title As String Implements IProgressDialog2.Title
        Public Property Animation As esriProgressAnimationTypes Implements IProgressDialog2.Animation
        Public Sub [Step]() Implements IStepProgressor.Step
            Position = Math.Min(MaxRange, Position + StepValue)
        End Sub
        ''' <summary>
        ''' Does nothing because no dialog is ever shown, whereas the ArcMap dialog disappears from
        ''' the screen on this call.
        ''' </summary>
        Public Sub HideDialog() Implements IProgressDialog2.HideDialog
        End Sub
    End Class

    Public Class ProgressDialogFactory
        Implements IProgressDialogFactory
        ''' <summary>
        ''' Ignores both arguments and shows nothing on screen, whereas the ArcMap factory opens a
        ''' progress dialog owned by the hWnd window and ties its Cancel button to the given
        ''' tracker.
        ''' </summary>
        Public Function Create(trackCancel As ITrackCancel, hWnd As Integer) As IStepProgressor Implements IProgressDialogFactory.Create
            Return New StandInProgressDialog
        End Function
    End Class

End Namespace

Namespace stdole
    ''' <summary>The COM base interface; here it marks the cache object AcquireCache hands out.</summary>
    Public Interface IUnknown
    End Interface
End Namespace

Namespace ESRI.ArcGIS.Geometry

    Partial Public Interface IEnvelope
        ReadOnly Property LowerLeft() As IPoint
        Sub Intersect(ByVal inEnvelope As IEnvelope)
    End Interface

    Partial Public Class Envelope
        Public ReadOnly Property LowerLeft As IPoint Implements IEnvelope.LowerLeft
            Get
                Dim p As New Point
                p.PutCoords(XMin, YMin)
                Return p
            End Get
        End Property
        ''' <summary>Shrinks this envelope to the part it shares with inEnvelope (empty if none).</summary>
        Public Sub Intersect(inEnvelope As IEnvelope) Implements IEnvelope.Intersect
            If inEnvelope Is Nothing OrElse inEnvelope.IsEmpty OrElse IsEmpty Then
                SetEmpty()
                Return
            End If
            Dim x0 As Double = Math.Max(XMin, inEnvelope.XMin), y0 As Double = Math.Max(YMin, inEnvelope.YMin)
            Dim x1 As Double = Math.Min(XMax, inEnvelope.XMax), y1 As Double = Math.Min(YMax, inEnvelope.YMax)
            If x0 > x1 OrElse y0 > y1 Then
                SetEmpty()
            Else
                PutCoords(x0, y0, x1, y1)
            End If
        End Sub
    End Class

End Namespace

Namespace ESRI.ArcGIS.DataSourcesRaster

    Partial Public Interface IRawPixels
        Function CreatePixelBlock(ByVal size As Geodatabase.IPnt) As Geodatabase.IPixelBlock
        Function AcquireCache() As Object
        Sub ReturnCache(ByVal cache As Object)
    End Interface

    ''' <summary>The cache of a band's pixels; the cells stay in the dataset, so it holds nothing.</summary>
    Public Class StandInPixelCache
        Implements stdole.IUnknown
    End Class

End Namespace

Namespace ESRI.ArcGIS.Geodatabase

    Partial Public Class AsciiGridDataset
        Public Function CreatePixelBlockRaw(size As IPnt) As IPixelBlock Implements DataSourcesRaster.IRawPixels.CreatePixelBlock
            Return CreatePixelBlock(size)
        End Function
        Public Function AcquireCache() As Object Implements DataSourcesRaster.IRawPixels.AcquireCache
            Return New DataSourcesRaster.StandInPixelCache
        End Function
        ''' <summary>
        ''' Does nothing, and AcquireCache returns a new empty object on each call, whereas in
        ''' ArcObjects the cache holds the band's pixel data and handing it back restores it to the
        ''' raw pixels.
        ''' </summary>
        Public Sub ReturnCache(cache As Object) Implements DataSourcesRaster.IRawPixels.ReturnCache
        End Sub
    End Class

End Namespace

Namespace ESRI.ArcGIS.Catalog

    Partial Public Interface IGxObject
        ReadOnly Property ClassID() As esriSystem.UID
    End Interface

    Partial Public Class GxPath
        ''' <summary>The kind of catalog object: a folder's or a file's class id.</summary>
        Public ReadOnly Property ClassID As esriSystem.UID Implements IGxObject.ClassID
            Get
                ' Any existing directory is reported as GxFolder and everything else as GxFile,
                ' using ProgID text, whereas ArcCatalog gives each kind of dataset its own class
                ' and reports it by GUID.
                Dim u As New esriSystem.UID
                u.Value = If(System.IO.Directory.Exists(FullName), "esriCatalog.GxFolder", "esriCatalog.GxFile")
                Return u
            End Get
        End Property
    End Class

    ''' <summary>A dialog filter that shows raster datasets.</summary>
    Public Class GxFilterRasterDatasetsClass
        Implements IGxObjectFilter
    End Class

End Namespace

Namespace ESRI.ArcGIS.Carto

    Public Interface IRasterRenderer
        Property Raster() As Geodatabase.IRaster
        Sub Update()
    End Interface

    Public Interface IRasterClassifyColorRampRenderer
        Property ClassCount() As Integer
        Property Symbol(ByVal index As Integer) As Display.ISymbol
        Property Break(ByVal index As Integer) As Double
        Property Label(ByVal index As Integer) As String
    End Interface

    ''' <summary>Raster classes by break value, each with a symbol and a label; drawing does nothing.</summary>
    Public Class RasterClassifyColorRampRenderer
        Implements IRasterRenderer, IRasterClassifyColorRampRenderer
        Private m_symbols As New List(Of Display.ISymbol)
        Private m_breaks As New List(Of Double)
        Private m_labels As New List(Of String)
        Public Property Raster As Geodatabase.IRaster Implements IRasterRenderer.Raster
        ''' <summary>
        ''' Empty here, so the stub only keeps the breaks, symbols and labels set through the
        ''' properties; ArcObjects' Update applies the renderer's settings to its raster.
        ''' </summary>
        Public Sub Update() Implements IRasterRenderer.Update
        End Sub
        Public Property ClassCount As Integer Implements IRasterClassifyColorRampRenderer.ClassCount
            Get
                Return m_breaks.Count
            End Get
            Set(value As Integer)
                While m_breaks.Count < value
                    m_breaks.Add(0) : m_symbols.Add(Nothing) : m_labels.Add("")
                End While
                While m_breaks.Count > value
                    m_breaks.RemoveAt(m_breaks.Count - 1) : m_symbols.RemoveAt(m_symbols.Count - 1) : m_labels.RemoveAt(m_labels.Count - 1)
                End While
            End Set
        End Property
        Public Property Symbol(index As Integer) As Display.ISymbol Implements IRasterClassifyColorRampRenderer.Symbol
            Get
                Return m_symbols(index)
            End Get
            Set(value As Display.ISymbol)
                m_symbols(index) = value
            End Set
        End Property
        Public Property Break(index As Integer) As Double Implements IRasterClassifyColorRampRenderer.Break
            Get
                Return m_breaks(index)
            End Get
            Set(value As Double)
                m_breaks(index) = value
            End Set
        End Property
        Public Property Label(index As Integer) As String Implements IRasterClassifyColorRampRenderer.Label
            Get
                Return m_labels(index)
            End Get
            Set(value As String)
                m_labels(index) = value
            End Set
        End Property
    End Class

    Partial Public Interface IRasterLayer
        Property Renderer() As IRasterRenderer
    End Interface

    Partial Public Class RasterLayer
        Public Property Renderer As IRasterRenderer Implements IRasterLayer.Renderer
    End Class

    Partial Public Interface IFeatureLayer
        ReadOnly Property DataSourceType() As String
    End Interface

    Partial Public Class FeatureLayer
        ''' <summary>The kind of data shown: every feature class here is a shapefile.</summary>
        Public ReadOnly Property DataSourceType As String Implements IFeatureLayer.DataSourceType
            Get
                ' A fixed text regardless of the data, whereas ArcObjects reports the actual
                ' source type, such as a file geodatabase feature class.
                Return "Shapefile Feature Class"
            End Get
        End Property
    End Class

End Namespace

Namespace ESRI.ArcGIS.GeoAnalyst

    Public Enum esriGeoAnalysisResampleEnum
        esriGeoAnalysisResampleNearest = 0
        esriGeoAnalysisResampleBilinear = 1
        esriGeoAnalysisResampleCubic = 2
    End Enum

    Public Interface ITransformationOp
        Function Resample(ByVal inRaster As Geodatabase.IGeoDataset, ByVal cellSize As Double, ByVal resampleType As esriGeoAnalysisResampleEnum) As Geodatabase.IGeoDataset
    End Interface

    ''' <summary>Resamples an ASCII grid to a new cell size over the same extent; the result is a new
    ''' grid file in the temp folder.</summary>
    Public Class RasterTransformationOp
        Implements ITransformationOp
        ''' <summary>
        ''' Accepts only the stub's ASCII grid datasets, since the cast fails for anything else. The
        ''' result is a new ASCII grid in a temp subfolder. Any type other than nearest, cubic
        ''' included, uses bilinear weighting here, whereas ArcObjects uses cubic convolution for
        ''' the cubic type.
        ''' </summary>
        Public Function Resample(inRaster As Geodatabase.IGeoDataset, cellSize As Double, resampleType As esriGeoAnalysisResampleEnum) As Geodatabase.IGeoDataset Implements ITransformationOp.Resample
            Dim src As Geodatabase.AsciiGridDataset = CType(inRaster, Geodatabase.AsciiGridDataset)
            Dim g As Geodatabase.GridData = src.Grid
            Dim w As Integer = Math.Max(1, CInt(Math.Round(g.NCols * g.CellSize / cellSize)))
            Dim h As Integer = Math.Max(1, CInt(Math.Round(g.NRows * g.CellSize / cellSize)))
            Dim o As New Geodatabase.GridData With {.NCols = w, .NRows = h, .XLL = g.XLL, .YLL = g.YLL, .CellSize = cellSize,
                .NoData = g.NoData, .PixelType = g.PixelType, .SpatialReference = g.SpatialReference}
            ReDim o.Cells(h - 1, w - 1)
            Dim yTop As Double = g.YLL + g.NRows * g.CellSize
            For r As Integer = 0 To h - 1
                For c As Integer = 0 To w - 1
                    ' Cell centre in source cell units (column, row from the top), centres at .5.
                    Dim fx As Double = (c + 0.5) * cellSize / g.CellSize - 0.5
                    Dim fy As Double = (r + 0.5) * cellSize / g.CellSize - 0.5
                    o.Cells(r, c) = If(resampleType = esriGeoAnalysisResampleEnum.esriGeoAnalysisResampleNearest,
                        CellAt(g, CInt(Math.Round(fx)), CInt(Math.Round(fy))), Bilinear(g, fx, fy))
                Next
            Next
            Dim path As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "FenlaNia", "resample_" & Guid.NewGuid().ToString("N").Substring(0, 8) & ".asc")
            o.Write(path)
            Return New Geodatabase.AsciiGridDataset(path, o)
        End Function

        Private Shared Function CellAt(g As Geodatabase.GridData, c As Integer, r As Integer) As Double
            c = Math.Max(0, Math.Min(g.NCols - 1, c)) : r = Math.Max(0, Math.Min(g.NRows - 1, r))
            Return g.Cells(r, c)
        End Function

        ''' <summary>Weights the four nearest cells; a NoData neighbour gives NoData.</summary>
        Private Shared Function Bilinear(g As Geodatabase.GridData, fx As Double, fy As Double) As Double
            Dim c0 As Integer = CInt(Math.Floor(fx)), r0 As Integer = CInt(Math.Floor(fy))
            Dim tx As Double = fx - c0, ty As Double = fy - r0
            Dim v00 As Double = CellAt(g, c0, r0), v10 As Double = CellAt(g, c0 + 1, r0)
            Dim v01 As Double = CellAt(g, c0, r0 + 1), v11 As Double = CellAt(g, c0 + 1, r0 + 1)
            If v00 = g.NoData OrElse v10 = g.NoData OrElse v01 = g.NoData OrElse v11 = g.NoData Then Return g.NoData
            Return (v00 * (1 - tx) + v10 * tx) * (1 - ty) + (v01 * (1 - tx) + v11 * tx) * ty
        End Function
    End Class

End Namespace
