' Plain stand-in for ArcGIS Desktop (ArcObjects), namespace ESRI.ArcGIS.Carto: the layer types
' (feature, raster and TIN layers) held in memory over the data they show. Drawing does nothing.

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Carto

    <Guid("34C20002-4D3C-11D0-92D8-00805F7C28B0")>
    Public Interface ILayer
        Property Name() As String
        Property Visible() As Boolean
        ReadOnly Property Valid() As Boolean
    End Interface

    <Guid("40A9E885-5533-11d0-98BE-00805F7CED21")>
    Public Interface IFeatureLayer
        Inherits ILayer
        Property FeatureClass() As IFeatureClass
    End Interface

    <Guid("D02371C7-35F7-11D2-B1F2-00C04F8EDEFF")>
    Public Interface IRasterLayer
        Inherits ILayer
        Sub CreateFromDataset(ByVal rasterDataset As IRasterDataset)
        ReadOnly Property Raster() As IRaster
        ReadOnly Property FilePath() As String
    End Interface

    Public Interface ITinLayer
        Inherits ILayer
        Property Dataset() As ITin
    End Interface

    Public MustInherit Class LayerBase
        Implements ILayer, IGeoDataset, IDataset
        Public Property Name As String = "" Implements ILayer.Name
        Public Property Visible As Boolean = True Implements ILayer.Visible
        Protected MustOverride ReadOnly Property Data As Object
        Public ReadOnly Property Valid As Boolean Implements ILayer.Valid
            Get
                Return Data IsNot Nothing
            End Get
        End Property
        Public ReadOnly Property Extent As IEnvelope Implements IGeoDataset.Extent
            Get
                Dim g As IGeoDataset = TryCast(Data, IGeoDataset)
                Return If(g Is Nothing, New Envelope, g.Extent)
            End Get
        End Property
        Public ReadOnly Property SpatialReference As ISpatialReference Implements IGeoDataset.SpatialReference
            Get
                Dim g As IGeoDataset = TryCast(Data, IGeoDataset)
                Return If(g Is Nothing, Nothing, g.SpatialReference)
            End Get
        End Property
        Private ReadOnly Property IDataset_Name As String Implements IDataset.Name
            Get
                Dim d As IDataset = TryCast(Data, IDataset)
                Return If(d Is Nothing, Name, d.Name)
            End Get
        End Property
        Public ReadOnly Property BrowseName As String Implements IDataset.BrowseName
            Get
                Dim d As IDataset = TryCast(Data, IDataset)
                Return If(d Is Nothing, Name, d.BrowseName)
            End Get
        End Property
        Public ReadOnly Property Workspace As IWorkspace Implements IDataset.Workspace
            Get
                Dim d As IDataset = TryCast(Data, IDataset)
                Return If(d Is Nothing, Nothing, d.Workspace)
            End Get
        End Property
        Public Function CanDelete() As Boolean Implements IDataset.CanDelete
            Return False
        End Function
        Public Sub Delete() Implements IDataset.Delete
        End Sub
    End Class

    Public Class FeatureLayer
        Inherits LayerBase
        Implements IFeatureLayer
        Public Property FeatureClass As IFeatureClass Implements IFeatureLayer.FeatureClass
        Protected Overrides ReadOnly Property Data As Object
            Get
                Return FeatureClass
            End Get
        End Property
    End Class

    Public Class RasterLayer
        Inherits LayerBase
        Implements IRasterLayer
        Private m_raster As IRaster
        Public Sub CreateFromDataset(rasterDataset As IRasterDataset) Implements IRasterLayer.CreateFromDataset
            m_raster = rasterDataset.CreateDefaultRaster()
            Dim d As IDataset = TryCast(rasterDataset, IDataset)
            If d IsNot Nothing AndAlso Name = "" Then Name = d.Name
        End Sub
        Public ReadOnly Property Raster As IRaster Implements IRasterLayer.Raster
            Get
                Return m_raster
            End Get
        End Property
        ''' <summary>The path of the grid file the layer shows.</summary>
        Public ReadOnly Property FilePath As String Implements IRasterLayer.FilePath
            Get
                ' Here the path is read only when the layer's raster is this stub's ASCII grid.
                ' Any other raster gives an empty string, whereas ArcObjects'
                ' IRasterLayer.FilePath gives the file path of the raster the layer shows.
                Dim g As AsciiGridDataset = TryCast(m_raster, AsciiGridDataset)
                Return If(g Is Nothing, "", g.Path)
            End Get
        End Property
        Protected Overrides ReadOnly Property Data As Object
            Get
                Return m_raster
            End Get
        End Property
    End Class

    Public Class TinLayer
        Inherits LayerBase
        Implements ITinLayer
        Public Property Dataset As ITin Implements ITinLayer.Dataset
        Protected Overrides ReadOnly Property Data As Object
            Get
                Return Dataset
            End Get
        End Property
    End Class

End Namespace

Namespace ESRI.ArcGIS.Carto
    <Guid("BA119BC4-939A-11D2-A2F4-080009B6F22B")>
    Public Interface ICompositeLayer
        ReadOnly Property Count() As Integer
        ReadOnly Property Layer(ByVal Index As Integer) As ILayer
    End Interface
    Public Interface IFeatureSelection
        ReadOnly Property SelectionSet() As ESRI.ArcGIS.Geodatabase.ISelectionSet
    End Interface
End Namespace
