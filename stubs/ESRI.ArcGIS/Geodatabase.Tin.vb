' Plain stand-in for ArcGIS Desktop (ArcObjects): Esri TINs kept as a folder holding "nodes.txt", a
' node list (x y z, one node a line); opening it triangulates the nodes with NetTopologySuite's
' Delaunay builder. Node, edge and triangle access as FenlaNia calls it.

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports NetTopologySuite.Triangulate

Namespace ESRI.ArcGIS.Geodatabase

    Public Interface ITinNode
        ReadOnly Property X() As Double
        ReadOnly Property Y() As Double
        ReadOnly Property Z() As Double
        ReadOnly Property Index() As Integer
    End Interface

    Public Interface ITinEdge
        ReadOnly Property FromNode() As ITinNode
        ReadOnly Property ToNode() As ITinNode
        ReadOnly Property Index() As Integer
    End Interface

    Public Interface ITinTriangle
        ReadOnly Property Node(ByVal i As Integer) As ITinNode
        ReadOnly Property Index() As Integer
    End Interface

    Public Interface ITin
        ReadOnly Property Extent() As IEnvelope
        ReadOnly Property IsEmpty() As Boolean
    End Interface

    Public Interface ITinAdvanced
        ReadOnly Property NodeCount() As Integer
        ReadOnly Property EdgeCount() As Integer
        ReadOnly Property TriangleCount() As Integer
        Function GetNode(ByVal index As Integer) As ITinNode
        Function GetEdge(ByVal index As Integer) As ITinEdge
        Function GetTriangle(ByVal index As Integer) As ITinTriangle
    End Interface

    Public Class TinNodeItem
        Implements ITinNode
        Friend m_x, m_y, m_z As Double
        Friend m_index As Integer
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
        Public ReadOnly Property Index As Integer Implements ITinNode.Index
            Get
                Return m_index
            End Get
        End Property
    End Class

    Public Class TinEdgeItem
        Implements ITinEdge
        Friend m_from, m_to As ITinNode
        Friend m_index As Integer
        Public ReadOnly Property FromNode As ITinNode Implements ITinEdge.FromNode
            Get
                Return m_from
            End Get
        End Property
        Public ReadOnly Property ToNode As ITinNode Implements ITinEdge.ToNode
            Get
                Return m_to
            End Get
        End Property
        Public ReadOnly Property Index As Integer Implements ITinEdge.Index
            Get
                Return m_index
            End Get
        End Property
    End Class

    Public Class TinTriangleItem
        Implements ITinTriangle
        Friend m_nodes(2) As ITinNode
        Friend m_index As Integer
        Public ReadOnly Property Node(i As Integer) As ITinNode Implements ITinTriangle.Node
            Get
                Return m_nodes(i)
            End Get
        End Property
        Public ReadOnly Property Index As Integer Implements ITinTriangle.Index
            Get
                Return m_index
            End Get
        End Property
    End Class

    ''' <summary>An Esri TIN in a folder: the nodes read from nodes.txt, triangulated on opening.</summary>
    Public Class TinFolder
        Implements ITin, ITinAdvanced, IGeoDataset, IDataset
        Public Const NodeFileName As String = "nodes.txt"
        Friend ReadOnly Path As String
        Private ReadOnly m_nodes As New List(Of TinNodeItem)
        Private ReadOnly m_edges As New List(Of TinEdgeItem)
        Private ReadOnly m_triangles As New List(Of TinTriangleItem)
        Private m_sr As ISpatialReference

        Public Shared Function IsTinFolder(ByVal path As String) As Boolean
            Return System.IO.File.Exists(System.IO.Path.Combine(path, NodeFileName))
        End Function

        Public Sub New(ByVal path As String)
            Me.Path = path
            Dim ic As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
            For Each line As String In System.IO.File.ReadAllLines(System.IO.Path.Combine(path, NodeFileName))
                Dim p() As String = line.Split(New Char() {" "c, ControlChars.Tab, ","c}, StringSplitOptions.RemoveEmptyEntries)
                If p.Length < 3 Then Continue For
                m_nodes.Add(New TinNodeItem With {.m_x = Double.Parse(p(0), ic), .m_y = Double.Parse(p(1), ic), .m_z = Double.Parse(p(2), ic), .m_index = m_nodes.Count})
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
            Dim edgeKeys As New HashSet(Of String)
            For i As Integer = 0 To tris.NumGeometries - 1
                Dim cs = tris.GetGeometryN(i).Coordinates
                Dim t As New TinTriangleItem With {.m_index = m_triangles.Count}
                For k As Integer = 0 To 2
                    t.m_nodes(k) = lookup(cs(k).X.ToString("R", ic) & " " & cs(k).Y.ToString("R", ic))
                Next
                m_triangles.Add(t)
                For k As Integer = 0 To 2
                    Dim a As ITinNode = t.m_nodes(k), c As ITinNode = t.m_nodes((k + 1) Mod 3)
                    Dim ek As String = Math.Min(a.Index, c.Index) & "-" & Math.Max(a.Index, c.Index)
                    If edgeKeys.Add(ek) Then m_edges.Add(New TinEdgeItem With {.m_from = a, .m_to = c, .m_index = m_edges.Count})
                Next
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
        Public ReadOnly Property NodeCount As Integer Implements ITinAdvanced.NodeCount
            Get
                Return m_nodes.Count
            End Get
        End Property
        Public ReadOnly Property EdgeCount As Integer Implements ITinAdvanced.EdgeCount
            Get
                Return m_edges.Count
            End Get
        End Property
        Public ReadOnly Property TriangleCount As Integer Implements ITinAdvanced.TriangleCount
            Get
                Return m_triangles.Count
            End Get
        End Property
        Public Function GetNode(index As Integer) As ITinNode Implements ITinAdvanced.GetNode
            Return m_nodes(index)
        End Function
        Public Function GetEdge(index As Integer) As ITinEdge Implements ITinAdvanced.GetEdge
            Return m_edges(index)
        End Function
        Public Function GetTriangle(index As Integer) As ITinTriangle Implements ITinAdvanced.GetTriangle
            Return m_triangles(index)
        End Function
        Public ReadOnly Property Name As String Implements IDataset.Name
            Get
                Return System.IO.Path.GetFileName(Path.TrimEnd("/"c, "\"c))
            End Get
        End Property
        Public ReadOnly Property BrowseName As String Implements IDataset.BrowseName
            Get
                Return Name
            End Get
        End Property
        Public ReadOnly Property Category As String Implements IDataset.Category
            Get
                Return "TIN"
            End Get
        End Property
        Public ReadOnly Property Workspace As IWorkspace Implements IDataset.Workspace
            Get
                Return New FolderWorkspace(System.IO.Path.GetDirectoryName(Path.TrimEnd("/"c, "\"c)))
            End Get
        End Property
        Public ReadOnly Property FullName As IName Implements IDataset.FullName
            Get
                Return Nothing
            End Get
        End Property
        Public Function CanDelete() As Boolean Implements IDataset.CanDelete
            Return True
        End Function
        Public Sub Delete() Implements IDataset.Delete
            StandInData.DeletePath(Path)
        End Sub
    End Class

End Namespace
