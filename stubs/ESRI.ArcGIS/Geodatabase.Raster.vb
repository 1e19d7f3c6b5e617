' Plain stand-in for ArcGIS Desktop (ArcObjects): rasters kept as ESRI ASCII grid text at the path
' the code names (header ncols, nrows, xllcorner, yllcorner, cellsize, NODATA_value, then the rows
' from the top). The pixel type is kept as read: a grid whose values are all whole numbers is
' PT_LONG, else PT_FLOAT; one band. Pyramids and statistics files are not written.
' Namespaces ESRI.ArcGIS.Geodatabase and ESRI.ArcGIS.DataSourcesRaster; only the members FenlaNia calls.

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesRaster

Namespace ESRI.ArcGIS.Geodatabase

    ''' <summary>
    ''' Mimics ArcObjects raster access on ESRI ASCII grid files. GridData parses and writes the
    ''' text and holds the cells. AsciiGridDataset acts as the dataset, the raster, its one band and
    ''' its statistics over a single GridData. The two workspace types open or create grids in a
    ''' folder. Read copies cells into the typed array of a pixel block, and Write puts the block's
    ''' values back into the cells and rewrites the whole file at once.
    ''' </summary>
    Public Enum rstPixelType
        PT_U1 = 0
        PT_U2 = 1
        PT_U4 = 2
        PT_UCHAR = 3
        PT_CHAR = 4
        PT_USHORT = 5
        PT_SHORT = 6
        PT_ULONG = 7
        PT_LONG = 8
        PT_FLOAT = 9
        PT_DOUBLE = 10
        PT_COMPLEX = 11
        PT_DCOMPLEX = 12
        PT_CSHORT = 13
        PT_CLONG = 14
        PT_UNKNOWN = -1
    End Enum

    Public Interface IPnt
        Property X() As Double
        Property Y() As Double
        Sub SetCoords(ByVal dX As Double, ByVal dY As Double)
    End Interface

    Public Class Pnt
        Implements IPnt
        Public Property X As Double Implements IPnt.X
        Public Property Y As Double Implements IPnt.Y
        Public Sub SetCoords(dX As Double, dY As Double) Implements IPnt.SetCoords
            X = dX : Y = dY
        End Sub
    End Class

    Public Interface IPixelBlock
        ReadOnly Property Width() As Integer
        ReadOnly Property Height() As Integer
        Function GetVal(ByVal plane As Integer, ByVal X As Integer, ByVal Y As Integer) As Object
    End Interface

    Public Interface IRaster
        Function CreatePixelBlock(ByVal size As IPnt) As IPixelBlock
        Sub Read(ByVal tlc As IPnt, ByVal block As IPixelBlock)
    End Interface

    Public Interface IRasterDataset
        Function CreateDefaultRaster() As IRaster
    End Interface

    Public Interface IRasterDataset2
        Inherits IRasterDataset
        Function CreateFullRaster() As IRaster
    End Interface

    ''' <summary>The cells of one grid, held in memory; row 0 is the top row.</summary>
    Public Class GridData
        Public NCols As Integer
        Public NRows As Integer
        Public XLL As Double
        Public YLL As Double
        Public CellSize As Double = 1
        Public NoData As Double = -9999
        Public Cells(,) As Double
        Public PixelType As rstPixelType = rstPixelType.PT_FLOAT
        Public SpatialReference As ISpatialReference

        Public Shared Function Read(ByVal path As String) As GridData
            Dim g As New GridData
            Dim ic As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
            Dim tokens As New Queue(Of String)
            Dim lines() As String = System.IO.File.ReadAllLines(path)
            Dim li As Integer = 0
            While li < lines.Length
                Dim parts() As String = lines(li).Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                If parts.Length = 2 AndAlso Char.IsLetter(parts(0)(0)) Then
                    Dim v As Double = Double.Parse(parts(1), ic)
                    Select Case parts(0).ToLowerInvariant()
                        Case "ncols" : g.NCols = CInt(v)
                        Case "nrows" : g.NRows = CInt(v)
                        Case "xllcorner", "xllcenter" : g.XLL = v
                        Case "yllcorner", "yllcenter" : g.YLL = v
                        Case "cellsize" : g.CellSize = v
                        Case "nodata_value" : g.NoData = v
                    End Select
                    li += 1
                Else
                    Exit While
                End If
            End While
            Dim allWhole As Boolean = True
            ReDim g.Cells(g.NRows - 1, g.NCols - 1)
            Dim k As Integer = 0
            For i As Integer = li To lines.Length - 1
                For Each t As String In lines(i).Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                    If k >= g.NRows * g.NCols Then Exit For
                    If t.Contains(".") OrElse t.ToLowerInvariant().Contains("e") Then allWhole = False
                    g.Cells(k \ g.NCols, k Mod g.NCols) = Double.Parse(t, ic)
                    k += 1
                Next
            Next
            g.PixelType = If(allWhole, rstPixelType.PT_LONG, rstPixelType.PT_FLOAT)
            Dim prj As String = System.IO.Path.ChangeExtension(path, ".prj")
            If System.IO.File.Exists(prj) AndAlso Not String.Equals(prj, path, StringComparison.OrdinalIgnoreCase) Then g.SpatialReference = SpatialReferences.FromText(System.IO.File.ReadAllText(prj))
            Return g
        End Function

        Public Sub Write(ByVal path As String)
            Dim ic As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
            Dim sb As New System.Text.StringBuilder
            sb.AppendLine("ncols " & NCols)
            sb.AppendLine("nrows " & NRows)
            sb.AppendLine("xllcorner " & XLL.ToString("R", ic))
            sb.AppendLine("yllcorner " & YLL.ToString("R", ic))
            sb.AppendLine("cellsize " & CellSize.ToString("R", ic))
            sb.AppendLine("NODATA_value " & NoData.ToString("R", ic))
            Dim whole As Boolean = PixelType <= rstPixelType.PT_ULONG OrElse PixelType = rstPixelType.PT_LONG
            For r As Integer = 0 To NRows - 1
                Dim row(NCols - 1) As String
                For c As Integer = 0 To NCols - 1
                    Dim v As Double = Cells(r, c)
                    row(c) = If(whole, Math.Round(v).ToString(ic), If(v = Math.Floor(v) AndAlso Math.Abs(v) < 1.0E+15, v.ToString("0.0", ic), v.ToString("R", ic)))
                Next
                sb.AppendLine(String.Join(" ", row))
            Next
            Dim dir As String = System.IO.Path.GetDirectoryName(path)
            If dir <> "" Then System.IO.Directory.CreateDirectory(dir)
            System.IO.File.WriteAllText(path, sb.ToString())
            If SpatialReference IsNot Nothing Then System.IO.File.WriteAllText(System.IO.Path.ChangeExtension(path, ".prj"), SpatialReferences.ToText(SpatialReference))
        End Sub

        Public Function Extent() As IEnvelope
            Dim e As New Envelope
            e.PutCoords(XLL, YLL, XLL + NCols * CellSize, YLL + NRows * CellSize)
            e.SpatialReference = SpatialReference
            Return e
        End Function
    End Class

    ''' <summary>A pixel block: values indexed (plane, column, row).</summary>
    Public Class PixelBlock
        Implements IPixelBlock3
        Friend ReadOnly Planes As New List(Of Object)
        Private ReadOnly m_w, m_h As Integer
        Friend ReadOnly PixelType As rstPixelType
        Friend Sub New(ByVal w As Integer, ByVal h As Integer, ByVal planeCount As Integer, ByVal pixelType As rstPixelType)
            m_w = w : m_h = h : Me.PixelType = pixelType
            For i As Integer = 1 To planeCount
                Planes.Add(NewArray())
            Next
        End Sub
        Private Function NewArray() As System.Array
            Select Case PixelType
                Case rstPixelType.PT_U1, rstPixelType.PT_U2, rstPixelType.PT_U4, rstPixelType.PT_UCHAR
                    Return New Byte(m_w - 1, m_h - 1) {}
                Case rstPixelType.PT_CHAR, rstPixelType.PT_SHORT
                    Return New Short(m_w - 1, m_h - 1) {}
                Case rstPixelType.PT_USHORT, rstPixelType.PT_ULONG, rstPixelType.PT_LONG
                    Return New Integer(m_w - 1, m_h - 1) {}
                Case rstPixelType.PT_DOUBLE
                    Return New Double(m_w - 1, m_h - 1) {}
                Case Else
                    Return New Single(m_w - 1, m_h - 1) {}
            End Select
        End Function
        Public ReadOnly Property Width As Integer Implements IPixelBlock.Width
            Get
                Return m_w
            End Get
        End Property
        Public ReadOnly Property Height As Integer Implements IPixelBlock.Height
            Get
                Return m_h
            End Get
        End Property
        Public Function GetVal(plane As Integer, X As Integer, Y As Integer) As Object Implements IPixelBlock.GetVal
            Return CType(Planes(plane), System.Array).GetValue(X, Y)
        End Function
        Public Property PixelData(plane As Integer) As Object Implements IPixelBlock3.PixelData
            Get
                Return Planes(plane)
            End Get
            Set(value As Object)
                Planes(plane) = value
            End Set
        End Property
        Public Property PixelDataByRef(plane As Integer) As Object Implements IPixelBlock3.PixelDataByRef
            Get
                Return Planes(plane)
            End Get
            Set(value As Object)
                Planes(plane) = value
            End Set
        End Property
    End Class

    ''' <summary>A raster dataset on an ASCII grid file. It is also its own full raster, band and
    ''' raw pixels: reads come from the cells in memory, writes go to the cells and the file.</summary>
    Public Class AsciiGridDataset
        Inherits FileDataset
        Implements IRasterDataset2, IRaster, IRasterProps, IRasterBandCollection, IRasterBand, IRawPixels,
            IRasterEdit, IGeoDataset, IRasterPyramid2, IRasterStatistics
        Friend Grid As GridData
        Private m_pyramids As Boolean

        Friend Sub New(ByVal path As String, ByVal grid As GridData)
            MyBase.New(path) : Me.Grid = grid
        End Sub

        Public Shared Function Open(ByVal path As String) As AsciiGridDataset
            If Not System.IO.File.Exists(path) Then Return Nothing
            Return New AsciiGridDataset(path, GridData.Read(path))
        End Function

        Public Function CreateDefaultRaster() As IRaster Implements IRasterDataset.CreateDefaultRaster
            Return Me
        End Function
        Public Function CreateFullRaster() As IRaster Implements IRasterDataset2.CreateFullRaster
            Return Me
        End Function

        Public Function CreatePixelBlock(size As IPnt) As IPixelBlock Implements IRaster.CreatePixelBlock
            Return New PixelBlock(CInt(size.X), CInt(size.Y), 1, Grid.PixelType)
        End Function

        ''' <summary>Copies cells from column tlc.X, row tlc.Y on; cells outside the grid get NoData.</summary>
        Public Sub Read(tlc As IPnt, block As IPixelBlock) Implements IRaster.Read, IRawPixels.Read
            Dim pb As PixelBlock = CType(block, PixelBlock)
            Dim arr As System.Array = CType(pb.Planes(0), System.Array)
            Dim t As Type = arr.GetType().GetElementType()
            For x As Integer = 0 To pb.Width - 1
                For y As Integer = 0 To pb.Height - 1
                    Dim c As Integer = CInt(tlc.X) + x, r As Integer = CInt(tlc.Y) + y
                    Dim v As Double = If(c >= 0 AndAlso r >= 0 AndAlso c < Grid.NCols AndAlso r < Grid.NRows, Grid.Cells(r, c), Grid.NoData)
                    arr.SetValue(Convert.ChangeType(If(t Is GetType(Double) OrElse t Is GetType(Single), v, Math.Round(v)), t), x, y)
                Next
            Next
        End Sub

        Public Sub Write(tlc As IPnt, block As IPixelBlock) Implements IRawPixels.Write, IRasterEdit.Write
            Dim pb As PixelBlock = CType(block, PixelBlock)
            Dim arr As System.Array = CType(pb.Planes(0), System.Array)
            For x As Integer = 0 To pb.Width - 1
                For y As Integer = 0 To pb.Height - 1
                    Dim c As Integer = CInt(tlc.X) + x, r As Integer = CInt(tlc.Y) + y
                    If c >= 0 AndAlso r >= 0 AndAlso c < Grid.NCols AndAlso r < Grid.NRows Then Grid.Cells(r, c) = Convert.ToDouble(arr.GetValue(x, y))
                Next
            Next
            Grid.Write(Path)
        End Sub

        ''' <summary>
        ''' Setting Width or Height is ignored here, whereas in ArcObjects these setters change the
        ''' raster's dimensions and so resample what reads return.
        ''' </summary>
        Public Property Width As Integer Implements IRasterProps.Width
            Get
                Return Grid.NCols
            End Get
            Set(value As Integer)
            End Set
        End Property
        Public Property Height As Integer Implements IRasterProps.Height
            Get
                Return Grid.NRows
            End Get
            Set(value As Integer)
            End Set
        End Property
        ''' <summary>Read: one value a band, as an array (callers index it by band).</summary>
        Public Property NoDataValue As Object Implements IRasterProps.NoDataValue
            Get
                Return New Double() {Grid.NoData}
            End Get
            Set(value As Object)
                Grid.NoData = Convert.ToDouble(If(TypeOf value Is System.Array, CType(value, System.Array).GetValue(0), value))
            End Set
        End Property
        Public Property PixelType As rstPixelType Implements IRasterProps.PixelType
            Get
                Return Grid.PixelType
            End Get
            Set(value As rstPixelType)
                Grid.PixelType = value
            End Set
        End Property
        Public ReadOnly Property MeanCellSize As IPnt Implements IRasterProps.MeanCellSize
            Get
                Dim p As New Pnt
                p.SetCoords(Grid.CellSize, Grid.CellSize)
                Return p
            End Get
        End Property
        ''' <summary>
        ''' The setter is ignored here, whereas in ArcObjects setting a raster's extent changes the
        ''' area that reads cover.
        ''' </summary>
        Public Property Extent As IEnvelope Implements IRasterProps.Extent, IGeoDataset.Extent
            Get
                Return Grid.Extent()
            End Get
            Set(value As IEnvelope)
            End Set
        End Property
        Public Property SpatialReference As ISpatialReference Implements IRasterProps.SpatialReference, IGeoDataset.SpatialReference
            Get
                Return If(Grid.SpatialReference, New UnknownCoordinateSystem)
            End Get
            Set(value As ISpatialReference)
                Grid.SpatialReference = value
            End Set
        End Property

        Public ReadOnly Property Count As Integer Implements IRasterBandCollection.Count
            Get
                Return 1
            End Get
        End Property
        ''' <summary>
        ''' Every index returns this same single band; ArcObjects gives the band at that index and
        ''' fails for an index past Count.
        ''' </summary>
        Public Function Item(index As Integer) As IRasterBand Implements IRasterBandCollection.Item
            Return Me
        End Function

        Public ReadOnly Property Statistics As IRasterStatistics Implements IRasterBand.Statistics
            Get
                Return Me
            End Get
        End Property
        ''' <summary>
        ''' Empty here, unlike ArcObjects, which computes and stores the band's statistics and
        ''' histogram. Minimum and Maximum below are instead worked out from the cells each time
        ''' they are read. They skip cells equal to NoData and give 0 when no cell is valid.
        ''' </summary>
        Public Sub ComputeStatsAndHist() Implements IRasterBand.ComputeStatsAndHist
        End Sub

        Private Iterator Function Valid() As IEnumerable(Of Double)
            For r As Integer = 0 To Grid.NRows - 1
                For c As Integer = 0 To Grid.NCols - 1
                    If Grid.Cells(r, c) <> Grid.NoData Then Yield Grid.Cells(r, c)
                Next
            Next
        End Function
        Public ReadOnly Property Minimum As Double Implements IRasterStatistics.Minimum
            Get
                Return If(Valid().Any(), Valid().Min(), 0)
            End Get
        End Property
        Public ReadOnly Property Maximum As Double Implements IRasterStatistics.Maximum
            Get
                Return If(Valid().Any(), Valid().Max(), 0)
            End Get
        End Property
        ''' <summary>
        ''' Also empty, as no statistics are stored that could need refreshing.
        ''' </summary>
        Public Sub Recalculate() Implements IRasterStatistics.Recalculate
        End Sub

        Public Overrides ReadOnly Property Workspace As IWorkspace
            Get
                Return New RasterFolderWorkspace(System.IO.Path.GetDirectoryName(Path))
            End Get
        End Property

        Public ReadOnly Property Present As Boolean Implements IRasterPyramid.Present
            Get
                Return m_pyramids
            End Get
        End Property
        ''' <summary>Pyramids are a display aid; here they are only marked as built.</summary>
        Public Sub Create() Implements IRasterPyramid.Create
            m_pyramids = True
        End Sub
    End Class

    ''' <summary>A folder of ASCII grids.</summary>
    Public Class RasterFolderWorkspace
        Inherits FolderWorkspace
        Implements IRasterWorkspace2
        Public Sub New(ByVal path As String)
            MyBase.New(path)
        End Sub
        Public Function OpenRasterDataset(name As String) As IRasterDataset Implements IRasterWorkspace.OpenRasterDataset
            Dim ds As AsciiGridDataset = AsciiGridDataset.Open(System.IO.Path.Combine(PathName, name))
            If ds Is Nothing Then Throw New System.Runtime.InteropServices.COMException("Raster " & name & " not found in " & PathName)
            Return ds
        End Function
        ''' <summary>Writes a new grid of NoData cells (one band) and opens it.</summary>
        Public Function CreateRasterDataset(name As String, format As String, origin As IPoint, columnCount As Integer, RowCount As Integer, cellSizeX As Double, cellSizeY As Double, numBands As Integer, pixelType As rstPixelType, spatialReference As ISpatialReference, permanent As Boolean) As IRasterDataset Implements IRasterWorkspace2.CreateRasterDataset
            ' format, cellSizeY, numBands and permanent are not used: unlike ArcObjects, the
            ' result is always a one-band ASCII grid with square cells of cellSizeX, whatever
            ' format or band count is asked for.
            Dim g As New GridData With {.NCols = columnCount, .NRows = RowCount, .XLL = origin.X, .YLL = origin.Y, .CellSize = cellSizeX, .PixelType = pixelType, .SpatialReference = spatialReference}
            ReDim g.Cells(RowCount - 1, columnCount - 1)
            For r As Integer = 0 To RowCount - 1
                For c As Integer = 0 To columnCount - 1
                    g.Cells(r, c) = g.NoData
                Next
            Next
            Dim p As String = System.IO.Path.Combine(PathName, name)
            g.Write(p)
            Return New AsciiGridDataset(p, g)
        End Function
    End Class

End Namespace

Namespace ESRI.ArcGIS.DataSourcesRaster

    Public Interface IPixelBlock3
        Inherits Geodatabase.IPixelBlock
        Property PixelData(ByVal plane As Integer) As Object
        Property PixelDataByRef(ByVal plane As Integer) As Object
    End Interface

    Public Interface IRasterProps
        Property Width() As Integer
        Property Height() As Integer
        Property NoDataValue() As Object
        Property PixelType() As Geodatabase.rstPixelType
        ReadOnly Property MeanCellSize() As Geodatabase.IPnt
        Property Extent() As IEnvelope
        Property SpatialReference() As ISpatialReference
    End Interface

    Public Interface IRasterStatistics
        ReadOnly Property Minimum() As Double
        ReadOnly Property Maximum() As Double
        Sub Recalculate()
    End Interface

    Public Interface IRasterBand
        ReadOnly Property Statistics() As IRasterStatistics
        Sub ComputeStatsAndHist()
    End Interface

    Public Interface IRasterBandCollection
        ReadOnly Property Count() As Integer
        Function Item(ByVal index As Integer) As IRasterBand
    End Interface

    Public Interface IRawPixels
        Sub Read(ByVal tlc As Geodatabase.IPnt, ByVal block As Geodatabase.IPixelBlock)
        Sub Write(ByVal tlc As Geodatabase.IPnt, ByVal block As Geodatabase.IPixelBlock)
    End Interface

    Public Interface IRasterEdit
        Sub Write(ByVal tlc As Geodatabase.IPnt, ByVal block As Geodatabase.IPixelBlock)
    End Interface

    Public Interface IRasterPyramid
        ReadOnly Property Present() As Boolean
        Sub Create()
    End Interface

    Public Interface IRasterPyramid2
        Inherits IRasterPyramid
    End Interface

    Public Interface IRasterWorkspace
        Function OpenRasterDataset(ByVal name As String) As Geodatabase.IRasterDataset
    End Interface

    Public Interface IRasterWorkspace2
        Inherits IRasterWorkspace
        Function CreateRasterDataset(ByVal name As String, ByVal format As String, ByVal origin As IPoint, ByVal columnCount As Integer, ByVal RowCount As Integer, ByVal cellSizeX As Double, ByVal cellSizeY As Double, ByVal numBands As Integer, ByVal pixelType As Geodatabase.rstPixelType, ByVal spatialReference As ISpatialReference, ByVal permanent As Boolean) As Geodatabase.IRasterDataset
    End Interface

    Public Class RasterWorkspaceFactory
        Implements Geodatabase.IWorkspaceFactory2
        Public Function OpenFromFile(fileName As String, hWnd As Integer) As Geodatabase.IWorkspace Implements Geodatabase.IWorkspaceFactory.OpenFromFile
            If Not System.IO.Directory.Exists(fileName) Then Throw New System.Runtime.InteropServices.COMException("No folder " & fileName)
            Return New Geodatabase.RasterFolderWorkspace(fileName)
        End Function
        ''' <summary>Opens the folder named by the connection's DATABASE property.</summary>
        Public Function Open(ConnectionProperties As esriSystem.IPropertySet, hWnd As Integer) As Geodatabase.IWorkspace Implements Geodatabase.IWorkspaceFactory.Open
            Return OpenFromFile(CStr(ConnectionProperties.GetProperty("DATABASE")), hWnd)
        End Function
    End Class

End Namespace
