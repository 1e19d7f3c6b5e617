' Plain stand-in for ArcGIS Desktop (ArcObjects): Esri TINs kept as a folder holding "nodes.txt", a
' node list (x y z, one node a line); opening it triangulates the nodes with NetTopologySuite's
' Delaunay builder. Node and triangle access as FenlaNia calls it.

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports NetTopologySuite.Triangulate

Namespace ESRI.ArcGIS.Geodatabase

    ''' <summary>
    ''' Builds a TIN from a folder's nodes.txt, reading one node a line as x, y and z split by
    ''' spaces, tabs or commas in invariant culture and skipping lines with fewer than three values.
    ''' An optional tin.prj there gives the spatial reference. With three or more nodes, it
    ''' triangulates them with NetTopologySuite's Delaunay builder. A node sharing its x and y with
    ''' an earlier node is left out of the triangulation. Triangle corners are matched back to nodes
    ''' by their round-trip x and y text, and Write produces the same file layout.
    ''' </summary>
    Public Interface ITinNode
        ReadOnly Property X() As Double
        ReadOnly Property Y() As Double
        ReadOnly Property Z() As Double
    End Interface

    Public Interface ITinTriangle
        ReadOnly Property Node(ByVal i As Integer) As ITinNode
    End Interface

    Public Interface ITin
        ReadOnly Property Extent() As IEnvelope
        ReadOnly Property IsEmpty() As Boolean
    End Interface

    Public Interface ITinAdvanced
        ReadOnly Property TriangleCount() As Integer
        Function GetTriangle(ByVal index As Integer) As ITinTriangle
    End Interface

    Public Class TinNodeItem
        Implements ITinNode
        Friend m_x, m_y, m_z As Double
        Public ReadOnly Property X As Double Implements ITinNode.X
            Get
                Return m_x
            End Get
        End Property
        Public ReadOnly Property Y As Double Implements ITinNode.Y
            Get
                Return m_y
            End Get
        End Property
        Public ReadOnly Property Z As Double Implements ITinNode.Z
            Get
                Return m_z
            End Get
        End Property
    End Class

    Public Class TinTriangleItem
        Implements ITinTriangle
        Friend m_nodes(2) As ITinNode
        Public ReadOnly Property Node(i As Integer) As ITinNode Implements ITinTriangle.Node
            Get
                Return m_nodes(i)
            End Get
        End Property
    End Class

    ''' <summary>An Esri TIN in a folder: the nodes read from nodes.txt, triangulated on opening.</summary>
    Public Class TinFolder
        Inherits FileDataset
        Implements ITin, ITinAdvanced, IGeoDataset
        Public Const NodeFileName As String = "nodes.txt"
        Private ReadOnly m_nodes As New List(Of TinNodeItem)
        Private ReadOnly m_triangles As New List(Of TinTriangleItem)
        Private m_sr As ISpatialReference

        Public Shared Function IsTinFolder(ByVal path As String) As Boolean
            Return System.IO.File.Exists(System.IO.Path.Combine(path, NodeFileName))
        End Function

        Public Sub New(ByVal path As String)
            MyBase.New(path)
            Dim ic As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
            For Each line As String In System.IO.File.ReadAllLines(System.IO.Path.Combine(path, NodeFileName))
                Dim p() As String = line.Split(New Char() {" "c, ControlChars.Tab, ","c}, StringSplitOptions.RemoveEmptyEntries)
                If p.Length < 3 Then Continue For
                m_nodes.Add(New TinNodeItem With {.m_x = Double.Parse(p(0), ic), .m_y = Double.Parse(p(1), ic), .m_z = Double.Parse(p(2), ic)})
            Next
            Dim prj As String = System.IO.Path.Combine(path, "tin.prj")
            If System.IO.File.Exists(prj) Then m_sr = SpatialReferences.FromText(System.IO.File.ReadAllText(prj))
            If m_nodes.Count < 3 Then Return
            Dim b As New DelaunayTriangulationBuilder
            Dim gf As New NetTopologySuite.Geometries.GeometryFactory
            Dim lookup As New Dictionary(Of String, TinNodeItem)
            Dim coords As New List(Of NetTopologySuite.Geometries.Coordinate)
            For Each n In m_nodes
                Dim key As String = n.X.ToString("R", ic) & " " & n.Y.ToString("R", ic)
                If Not lookup.ContainsKey(key) Then lookup(key) = n : coords.Add(New NetTopologySuite.Geometries.Coordinate(n.X, n.Y))
            Next
            b.SetSites(coords)
            Dim tris = b.GetTriangles(gf)
            For i As Integer = 0 To tris.NumGeometries - 1
                Dim cs = tris.GetGeometryN(i).Coordinates
                Dim t As New TinTriangleItem
                For k As Integer = 0 To 2
                    t.m_nodes(k) = lookup(cs(k).X.ToString("R", ic) & " " & cs(k).Y.ToString("R", ic))
                Next
                m_triangles.Add(t)
            Next
        End Sub

        ''' <summary>Writes a node list as a TIN folder.</summary>
        Public Shared Sub Write(ByVal path As String, ByVal nodes As IEnumerable(Of Double()))
            Dim ic As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
            System.IO.Directory.CreateDirectory(path)
            System.IO.File.WriteAllLines(System.IO.Path.Combine(path, NodeFileName), nodes.Select(Function(n) String.Join(" ", n(0).ToString("R", ic), n(1).ToString("R", ic), n(2).ToString("R", ic))))
        End Sub

        Public ReadOnly Property Extent As IEnvelope Implements ITin.Extent, IGeoDataset.Extent
            Get
                Dim e As New Envelope
                If m_nodes.Count = 0 Then Return e
                e.PutCoords(m_nodes.Min(Function(n) n.X), m_nodes.Min(Function(n) n.Y), m_nodes.Max(Function(n) n.X), m_nodes.Max(Function(n) n.Y))
                e.ZMin = m_nodes.Min(Function(n) n.Z) : e.ZMax = m_nodes.Max(Function(n) n.Z)
                e.SpatialReference = SpatialReference
                Return e
            End Get
        End Property
        Public ReadOnly Property IsEmpty As Boolean Implements ITin.IsEmpty
            Get
                Return m_triangles.Count = 0
            End Get
        End Property
        Public ReadOnly Property SpatialReference As ISpatialReference Implements IGeoDataset.SpatialReference
            Get
                Return If(m_sr, New UnknownCoordinateSystem)
            End Get
        End Property
        Public ReadOnly Property TriangleCount As Integer Implements ITinAdvanced.TriangleCount
            Get
                Return m_triangles.Count
            End Get
        End Property
        Public Function GetTriangle(index As Integer) As ITinTriangle Implements ITinAdvanced.GetTriangle
            Return m_triangles(index)
        End Function
    End Class

End Namespace
