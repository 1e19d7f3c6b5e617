' Plain stand-in for ArcGIS Desktop (ArcObjects): data elements, the geoprocessing values that name
' data on disk (ESRI.ArcGIS.Geodatabase and ESRI.ArcGIS.DataSourcesFile). A data element's text is
' the catalog path; what it describes (extent, spatial reference, fields, shape type, bands) is what
' the code set on it, else read from the data at that path.

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase

    Public Interface IDataElement
    End Interface

    Public Interface IDEDataset
        Property DatasetType() As esriDatasetType
    End Interface

    Public Interface IDEGeoDataset
        Property Extent() As IEnvelope
        Property SpatialReference() As ISpatialReference
    End Interface

    Public Interface IDETable
        Property Fields() As IFields
        Property HasOID() As Boolean
        Property OIDFieldName() As String
    End Interface

    Public Interface IDEFeatureClass
        Property ShapeType() As esriGeometryType
        Property FeatureType() As esriFeatureType
    End Interface

    Public Interface IDERasterDataset
        Property BandCount() As Integer
        Property Format() As String
        Property SensorType() As String
    End Interface

    Public Enum esriDatasetType
        esriDTAny = 1
        esriDTFeatureDataset = 4
        esriDTFeatureClass = 5
        esriDTTable = 10
        esriDTRasterDataset = 12
        esriDTText = 14
        esriDTTin = 16
        esriDTLayer = 18
    End Enum

    Public Enum esriFeatureType
        esriFTSimple = 1
        esriFTSimpleJunction = 7
        esriFTSimpleEdge = 8
        esriFTComplexJunction = 9
        esriFTComplexEdge = 10
        esriFTAnnotation = 11
        esriFTCoverageAnnotation = 12
        esriFTDimension = 13
        esriFTRasterCatalogItem = 14
    End Enum

    ''' <summary>The common part of the data elements: the path, and what was set on them.</summary>
    Public MustInherit Class DataElementBase
        Inherits GPValueBase
        Implements IDataElement, IDEDataset, IDEGeoDataset
        Private m_extent As IEnvelope
        Private m_sref As ISpatialReference
        Protected MustOverride ReadOnly Property Kind As esriDatasetType
        ''' <summary>The data at the path opened, or Nothing; used for what was not set.</summary>
        Protected Overridable Function OpenData() As Object
            Return StandInData.OpenPath(GetAsText(), Kind)
        End Function
        ''' <summary>
        ''' The setter discards its value, so the type stays the one fixed by the subclass; in
        ''' ArcObjects DatasetType can be set.
        ''' </summary>
        Public Property DatasetType As esriDatasetType Implements IDEDataset.DatasetType
            Get
                Return Kind
            End Get
            Set(value As esriDatasetType)
            End Set
        End Property
        Public Property Extent As IEnvelope Implements IDEGeoDataset.Extent
            Get
                If m_extent IsNot Nothing Then Return m_extent
                Dim g As IGeoDataset = TryCast(OpenData(), IGeoDataset)
                Return If(g Is Nothing, Nothing, g.Extent)
            End Get
            Set(value As IEnvelope)
                m_extent = value
            End Set
        End Property
        Public Property SpatialReference As ISpatialReference Implements IDEGeoDataset.SpatialReference
            Get
                If m_sref IsNot Nothing Then Return m_sref
                Dim g As IGeoDataset = TryCast(OpenData(), IGeoDataset)
                Return If(g Is Nothing, Nothing, g.SpatialReference)
            End Get
            Set(value As ISpatialReference)
                m_sref = value
            End Set
        End Property
    End Class

    Public Class DEFeatureClass
        Inherits DataElementBase
        Implements IDETable, IDEFeatureClass
        Private m_fields As IFields
        Private m_shapeType As esriGeometryType = esriGeometryType.esriGeometryNull
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New DEFeatureClassType
            End Get
        End Property
        Protected Overrides ReadOnly Property Kind As esriDatasetType
            Get
                Return esriDatasetType.esriDTFeatureClass
            End Get
        End Property
        Public Property Fields As IFields Implements IDETable.Fields
            Get
                If m_fields IsNot Nothing Then Return m_fields
                Dim fc As IFeatureClass = TryCast(OpenData(), IFeatureClass)
                Return If(fc Is Nothing, Nothing, fc.Fields)
            End Get
            Set(value As IFields)
                m_fields = value
            End Set
        End Property
        Public Property HasOID As Boolean = True Implements IDETable.HasOID
        Public Property OIDFieldName As String = "FID" Implements IDETable.OIDFieldName
        Public Property ShapeType As esriGeometryType Implements IDEFeatureClass.ShapeType
            Get
                If m_shapeType <> esriGeometryType.esriGeometryNull Then Return m_shapeType
                Dim fc As IFeatureClass = TryCast(OpenData(), IFeatureClass)
                Return If(fc Is Nothing, esriGeometryType.esriGeometryNull, fc.ShapeType)
            End Get
            Set(value As esriGeometryType)
                m_shapeType = value
            End Set
        End Property
        Public Property FeatureType As esriFeatureType = esriFeatureType.esriFTSimple Implements IDEFeatureClass.FeatureType
        Public Overrides Function Clone() As IClone
            Dim c As DEFeatureClass = CType(MyBase.Clone(), DEFeatureClass)
            If m_fields IsNot Nothing Then c.m_fields = CType(CType(m_fields, IClone).Clone(), IFields)
            Return c
        End Function
    End Class

    Public Class DEFeatureClassClass
        Inherits DEFeatureClass
    End Class

    Public Class DEFeatureClassType
        Inherits GPDataTypeBase
        Public Overrides ReadOnly Property Name As String
            Get
                Return "DEFeatureClass"
            End Get
        End Property
        Protected Overrides Function NewValue() As IGPValue
            Return New DEFeatureClass
        End Function
    End Class

    Public Class DEFeatureClassTypeClass
        Inherits DEFeatureClassType
    End Class

    Public Class DERasterDataset
        Inherits DataElementBase
        Implements IDERasterDataset
        Private m_bands As Integer = -1
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New DERasterDatasetType
            End Get
        End Property
        Protected Overrides ReadOnly Property Kind As esriDatasetType
            Get
                Return esriDatasetType.esriDTRasterDataset
            End Get
        End Property
        Public Property BandCount As Integer Implements IDERasterDataset.BandCount
            Get
                ' With no count set, a raster whose path opens reports one band and any other
                ' reports none, whatever bands the data actually holds.
                If m_bands >= 0 Then Return m_bands
                Return If(OpenData() Is Nothing, 0, 1)
            End Get
            Set(value As Integer)
                m_bands = value
            End Set
        End Property
        Public Property Format As String = "AAIGrid" Implements IDERasterDataset.Format
        Public Property SensorType As String = "" Implements IDERasterDataset.SensorType
    End Class

    Public Class DERasterDatasetClass
        Inherits DERasterDataset
    End Class

    Public Class DERasterDatasetType
        Inherits GPDataTypeBase
        Public Overrides ReadOnly Property Name As String
            Get
                Return "DERasterDataset"
            End Get
        End Property
        Protected Overrides Function NewValue() As IGPValue
            Return New DERasterDataset
        End Function
    End Class

    Public Class DERasterDatasetTypeClass
        Inherits DERasterDatasetType
    End Class

End Namespace

Namespace ESRI.ArcGIS.DataSourcesFile

    ''' <summary>An Esri TIN named by its folder.</summary>
    Public Class DETin
        Inherits Geodatabase.DataElementBase
        Public Overrides ReadOnly Property DataType As Geodatabase.IGPDataType
            Get
                Return New DETinType
            End Get
        End Property
        Protected Overrides ReadOnly Property Kind As Geodatabase.esriDatasetType
            Get
                Return Geodatabase.esriDatasetType.esriDTTin
            End Get
        End Property
    End Class

    Public Class DETinClass
        Inherits DETin
    End Class

    Public Class DETinType
        Inherits Geodatabase.GPDataTypeBase
        Public Overrides ReadOnly Property Name As String
            Get
                Return "DETin"
            End Get
        End Property
        Protected Overrides Function NewValue() As Geodatabase.IGPValue
            Return New DETin
        End Function
    End Class

    Public Class DETinTypeClass
        Inherits DETinType
    End Class

    ''' <summary>A layer file or a layer named by path.</summary>
    Public Class DELayer
        Inherits Geodatabase.DataElementBase
        Public Overrides ReadOnly Property DataType As Geodatabase.IGPDataType
            Get
                Return New DELayerType
            End Get
        End Property
        Protected Overrides ReadOnly Property Kind As Geodatabase.esriDatasetType
            Get
                Return Geodatabase.esriDatasetType.esriDTLayer
            End Get
        End Property
        Protected Overrides Function OpenData() As Object
            Return Nothing
        End Function
    End Class

    Public Class DELayerClass
        Inherits DELayer
    End Class

    Public Class DELayerType
        Inherits Geodatabase.GPDataTypeBase
        Public Overrides ReadOnly Property Name As String
            Get
                Return "DELayer"
            End Get
        End Property
        Protected Overrides Function NewValue() As Geodatabase.IGPValue
            Return New DELayer
        End Function
    End Class

    ''' <summary>Any file named by path.</summary>
    Public Class DEFile
        Inherits Geodatabase.DataElementBase
        Public Overrides ReadOnly Property DataType As Geodatabase.IGPDataType
            Get
                Return New DEFileType
            End Get
        End Property
        Protected Overrides ReadOnly Property Kind As Geodatabase.esriDatasetType
            Get
                Return Geodatabase.esriDatasetType.esriDTAny
            End Get
        End Property
        Protected Overrides Function OpenData() As Object
            Return Nothing
        End Function
    End Class

    Public Class DEFileType
        Inherits Geodatabase.GPDataTypeBase
        Public Overrides ReadOnly Property Name As String
            Get
                Return "DEFile"
            End Get
        End Property
        Protected Overrides Function NewValue() As Geodatabase.IGPValue
            Return New DEFile
        End Function
    End Class

    ''' <summary>A text file named by path.</summary>
    Public Class DETextFile
        Inherits DEFile
        Public Overrides ReadOnly Property DataType As Geodatabase.IGPDataType
            Get
                Return New DETextFileType
            End Get
        End Property
    End Class

    Public Class DETextFileType
        Inherits Geodatabase.GPDataTypeBase
        Public Overrides ReadOnly Property Name As String
            Get
                Return "DETextFile"
            End Get
        End Property
        Protected Overrides Function NewValue() As Geodatabase.IGPValue
            Return New DETextFile
        End Function
    End Class

End Namespace
