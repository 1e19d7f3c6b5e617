' PENDING (cmds helper): minimal versions of stand-in types owned by the GP helper (esriSystem,
' Geometry, Geodatabase, DataSources*, Catalog*, the layer types), written only so the ArcMap
' commands build before those files exist. The lead replaces this file with the GP helper's types.
' Where a member would need the GP stand-in's data, it says so instead of answering.

Imports System.Runtime.InteropServices

Namespace ESRI.ArcGIS.esriSystem
    Public Class UIDClass
        Inherits UID
    End Class

    Public Interface IName
        Function Open() As Object
    End Interface

    Public Interface IPropertySet
        Sub SetProperty(ByVal Name As String, ByVal Value As Object)
        Function GetProperty(ByVal Name As String) As Object
    End Interface

    Public Class PropertySet
        Implements IPropertySet
        Private ReadOnly m_values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Public Sub SetProperty(ByVal Name As String, ByVal Value As Object) Implements IPropertySet.SetProperty
            m_values(Name) = Value
        End Sub
        Public Function GetProperty(ByVal Name As String) As Object Implements IPropertySet.GetProperty
            Dim v As Object = Nothing
            m_values.TryGetValue(Name, v)
            Return v
        End Function
    End Class
End Namespace

Namespace ESRI.ArcGIS.Geometry
    Public Enum esriGeometryType
        esriGeometryNull = 0
        esriGeometryPoint = 1
        esriGeometryMultipoint = 2
        esriGeometryPolyline = 3
        esriGeometryPolygon = 4
        esriGeometryEnvelope = 5
        esriGeometryMultiPatch = 9
    End Enum

    Public Interface ISpatialReference
        ReadOnly Property Name() As String
        ReadOnly Property FactoryCode() As Integer
    End Interface
    Public Interface IUnit
        ReadOnly Property Name() As String
    End Interface
    Public Interface ILinearUnit
        Inherits IUnit
        ReadOnly Property MetersPerUnit() As Double
    End Interface
    Public Interface IDatum
        ReadOnly Property FactoryCode() As Integer
    End Interface
    Public Interface IGeographicCoordinateSystem
        Inherits ISpatialReference
        ReadOnly Property Datum() As IDatum
        ReadOnly Property CoordinateUnit() As IUnit
    End Interface
    Public Interface IProjectedCoordinateSystem
        Inherits ISpatialReference
        ReadOnly Property GeographicCoordinateSystem() As IGeographicCoordinateSystem
        ReadOnly Property CoordinateUnit() As ILinearUnit
    End Interface
    Public Interface IUnknownCoordinateSystem
        Inherits ISpatialReference
    End Interface
    Public Class UnknownCoordinateSystem
        Implements IUnknownCoordinateSystem
        Public ReadOnly Property Name() As String Implements ISpatialReference.Name
            Get
                Return "Unknown"
            End Get
        End Property
        Public ReadOnly Property FactoryCode() As Integer Implements ISpatialReference.FactoryCode
            Get
                Return 0
            End Get
        End Property
    End Class

    Public Interface IGeometry
        Property SpatialReference() As ISpatialReference
        ReadOnly Property Envelope() As IEnvelope
        ReadOnly Property IsEmpty() As Boolean
        Sub Project(ByVal newReferenceSystem As ISpatialReference)
    End Interface
    Public Interface IEnvelope
        Inherits IGeometry
        Property XMin() As Double
        Property YMin() As Double
        Property XMax() As Double
        Property YMax() As Double
        ReadOnly Property Width() As Double
        ReadOnly Property Height() As Double
    End Interface
    Public Interface IPoint
        Inherits IGeometry
        Property X() As Double
        Property Y() As Double
    End Interface
    Public Interface IPolyline
        Inherits IGeometry
    End Interface

    Public Class Point
        Implements IPoint
        Private m_sref As ISpatialReference
        Public Property X() As Double Implements IPoint.X
        Public Property Y() As Double Implements IPoint.Y
        Public Property SpatialReference() As ISpatialReference Implements IGeometry.SpatialReference
            Get
                Return m_sref
            End Get
            Set(ByVal value As ISpatialReference)
                m_sref = value
            End Set
        End Property
        Public ReadOnly Property Envelope() As IEnvelope Implements IGeometry.Envelope
            Get
                Throw New NotSupportedException("pending: the GP helper's Geometry stand-in")
            End Get
        End Property
        Public ReadOnly Property IsEmpty() As Boolean Implements IGeometry.IsEmpty
            Get
                Return Double.IsNaN(X) OrElse Double.IsNaN(Y)
            End Get
        End Property
        Public Sub Project(ByVal newReferenceSystem As ISpatialReference) Implements IGeometry.Project
            m_sref = newReferenceSystem
        End Sub
    End Class
End Namespace

Namespace ESRI.ArcGIS.Geodatabase
    Public Enum esriFeatureType
        esriFTSimple = 1
        esriFTAnnotation = 11
    End Enum
    Public Enum esriDatasetType
        esriDTAny = 1
        esriDTFeatureClass = 5
    End Enum
    Public Enum esriSpatialRelEnum
        esriSpatialRelUndefined = 0
        esriSpatialRelIntersects = 1
        esriSpatialRelTouches = 4
        esriSpatialRelOverlaps = 5
        esriSpatialRelCrosses = 6
        esriSpatialRelWithin = 7
        esriSpatialRelContains = 8
    End Enum

    Public Interface IGeometryDef
        ReadOnly Property HasZ() As Boolean
        ReadOnly Property HasM() As Boolean
    End Interface
    Public Interface IField
        ReadOnly Property Name() As String
        ReadOnly Property GeometryDef() As IGeometryDef
    End Interface
    Public Interface IFields
        ReadOnly Property FieldCount() As Integer
        ReadOnly Property Field(ByVal Index As Integer) As IField
        Function FindField(ByVal Name As String) As Integer
    End Interface
    Public Interface IQueryFilter
        Property WhereClause() As String
    End Interface
    Public Interface ISpatialFilter
        Inherits IQueryFilter
        Property Geometry() As ESRI.ArcGIS.Geometry.IGeometry
        Property GeometryField() As String
        Property SpatialRel() As esriSpatialRelEnum
        Sub set_OutputSpatialReference(ByVal FieldName As String, ByVal OutputSpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference)
    End Interface
    Public Class SpatialFilter
        Implements ISpatialFilter
        Public Property WhereClause() As String Implements IQueryFilter.WhereClause
        Public Property Geometry() As ESRI.ArcGIS.Geometry.IGeometry Implements ISpatialFilter.Geometry
        Public Property GeometryField() As String Implements ISpatialFilter.GeometryField
        Public Property SpatialRel() As esriSpatialRelEnum Implements ISpatialFilter.SpatialRel
        Private m_outSref As ESRI.ArcGIS.Geometry.ISpatialReference
        Public Sub set_OutputSpatialReference(ByVal FieldName As String, ByVal OutputSpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference) Implements ISpatialFilter.set_OutputSpatialReference
            m_outSref = OutputSpatialReference
        End Sub
    End Class
    Public Interface IFeatureCursor
    End Interface
    Public Interface IQueryFilter2
        Inherits IQueryFilter
    End Interface
    Public Class QueryFilter
        Implements IQueryFilter2
        Public Property WhereClause() As String Implements IQueryFilter.WhereClause
    End Class
    Public Interface ISelectionSet
        ReadOnly Property Count() As Integer
    End Interface
    Public Interface IGeoDataset
        ReadOnly Property SpatialReference() As ESRI.ArcGIS.Geometry.ISpatialReference
        ReadOnly Property Extent() As ESRI.ArcGIS.Geometry.IEnvelope
    End Interface
    Public Interface IWorkspace
        ReadOnly Property PathName() As String
        ReadOnly Property DatasetNames(ByVal DatasetType As esriDatasetType) As IEnumDatasetName
    End Interface
    Public Interface IWorkspace2
        ReadOnly Property NameExists(ByVal DatasetType As esriDatasetType, ByVal Name As String) As Boolean
    End Interface
    Public Interface IFeatureWorkspace
    End Interface
    Public Interface IDatasetName
        Property Name() As String
    End Interface
    Public Interface IEnumDatasetName
        Function [Next]() As IDatasetName
        Sub Reset()
    End Interface
    Public Interface IFeatureWorkspaceManage
        Function CanDelete(ByVal aName As ESRI.ArcGIS.esriSystem.IName) As Boolean
        Sub DeleteByName(ByVal aName As IDatasetName)
    End Interface
    Public Interface IDataset
        ReadOnly Property Name() As String
        ReadOnly Property BrowseName() As String
        ReadOnly Property Workspace() As IWorkspace
    End Interface
    Public Interface IFeatureClass
        ReadOnly Property AliasName() As String
        ReadOnly Property ShapeType() As ESRI.ArcGIS.Geometry.esriGeometryType
        ReadOnly Property FeatureType() As esriFeatureType
        ReadOnly Property ShapeFieldName() As String
        ReadOnly Property Fields() As IFields
        Function FindField(ByVal Name As String) As Integer
        Function FeatureCount(ByVal QueryFilter As IQueryFilter) As Integer
        Function Search(ByVal filter As IQueryFilter, ByVal Recycling As Boolean) As IFeatureCursor
    End Interface
    Public Interface IWorkspaceFactory
        Function OpenFromFile(ByVal fileName As String, ByVal hWnd As Integer) As IWorkspace
        Function Open(ByVal ConnectionProperties As ESRI.ArcGIS.esriSystem.IPropertySet, ByVal hWnd As Integer) As IWorkspace
    End Interface
    Public Interface IWorkspaceName
        Property ConnectionProperties() As ESRI.ArcGIS.esriSystem.IPropertySet
        Property WorkspaceFactoryProgID() As String
        ReadOnly Property WorkspaceFactory() As IWorkspaceFactory
    End Interface
    Public Class WorkspaceName
        Implements IWorkspaceName
        Public Property ConnectionProperties() As ESRI.ArcGIS.esriSystem.IPropertySet Implements IWorkspaceName.ConnectionProperties
        Public Property WorkspaceFactoryProgID() As String Implements IWorkspaceName.WorkspaceFactoryProgID
        Public ReadOnly Property WorkspaceFactory() As IWorkspaceFactory Implements IWorkspaceName.WorkspaceFactory
            Get
                Throw New NotSupportedException("pending: the GP helper's Geodatabase stand-in")
            End Get
        End Property
    End Class
    Public Class FieldChecker
        Public Property ValidateWorkspace() As IWorkspace
        Public Function ValidateTableName(ByVal TableName As String, ByRef FixedName As String) As Integer
            Throw New NotSupportedException("pending: the GP helper's Geodatabase stand-in")
        End Function
    End Class
End Namespace

Namespace ESRI.ArcGIS.DataSourcesFile
    Public Class ShapefileWorkspaceFactory
        Implements ESRI.ArcGIS.Geodatabase.IWorkspaceFactory
        Public Function OpenFromFile(ByVal fileName As String, ByVal hWnd As Integer) As ESRI.ArcGIS.Geodatabase.IWorkspace Implements ESRI.ArcGIS.Geodatabase.IWorkspaceFactory.OpenFromFile
            Throw New NotSupportedException("pending: the GP helper's DataSourcesFile stand-in")
        End Function
        Public Function Open(ByVal ConnectionProperties As ESRI.ArcGIS.esriSystem.IPropertySet, ByVal hWnd As Integer) As ESRI.ArcGIS.Geodatabase.IWorkspace Implements ESRI.ArcGIS.Geodatabase.IWorkspaceFactory.Open
            Throw New NotSupportedException("pending: the GP helper's DataSourcesFile stand-in")
        End Function
    End Class
End Namespace

Namespace ESRI.ArcGIS.DataSourcesGDB
    Public Class FileGDBWorkspaceFactory
        Inherits ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory
    End Class
    Public Class AccessWorkspaceFactory
        Inherits ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory
    End Class
End Namespace

Namespace ESRI.ArcGIS.Carto
    <Guid("34C20002-4D3C-11D0-92D8-00805F7C28B0")>
    Public Interface ILayer
        Property Name() As String
        Property Visible() As Boolean
        ReadOnly Property Valid() As Boolean
    End Interface
    <Guid("BA119BC4-939A-11D2-A2F4-080009B6F22B")>
    Public Interface ICompositeLayer
        ReadOnly Property Count() As Integer
        ReadOnly Property Layer(ByVal Index As Integer) As ILayer
    End Interface
    <Guid("40A9E885-5533-11d0-98BE-00805F7CED21")>
    Public Interface IFeatureLayer
        Inherits ILayer
        Property FeatureClass() As ESRI.ArcGIS.Geodatabase.IFeatureClass
        ReadOnly Property DataSourceType() As String
    End Interface
    Public Interface IRasterLayer
        Inherits ILayer
    End Interface
    Public Interface ITinLayer
        Inherits ILayer
    End Interface
    Public Interface IFeatureSelection
        ReadOnly Property SelectionSet() As ESRI.ArcGIS.Geodatabase.ISelectionSet
    End Interface
    ''' <summary>A plain layer: a name, shown or not.</summary>
    Public Class PlainLayer
        Implements ILayer
        Private m_name As String
        Private m_visible As Boolean = True
        Public Property Name() As String Implements ILayer.Name
            Get
                Return m_name
            End Get
            Set(ByVal value As String)
                m_name = value
            End Set
        End Property
        Public Property Visible() As Boolean Implements ILayer.Visible
            Get
                Return m_visible
            End Get
            Set(ByVal value As Boolean)
                m_visible = value
            End Set
        End Property
        Public ReadOnly Property Valid() As Boolean Implements ILayer.Valid
            Get
                Return True
            End Get
        End Property
    End Class
End Namespace

Namespace ESRI.ArcGIS.Catalog
    Public Interface IGxObject
        ReadOnly Property FullName() As String
        ReadOnly Property IsValid() As Boolean
        ReadOnly Property InternalObjectName() As ESRI.ArcGIS.esriSystem.IName
    End Interface
    Public Interface IEnumGxObject
        Function [Next]() As IGxObject
        Sub Reset()
    End Interface
    Public Interface IGxObjectFilter
    End Interface
End Namespace

Namespace ESRI.ArcGIS.CatalogUI
    Public Interface IGxDialog
        Property ObjectFilter() As ESRI.ArcGIS.Catalog.IGxObjectFilter
        Property Title() As String
        Property Name() As String
        Property AllowMultiSelect() As Boolean
        ReadOnly Property FinalLocation() As ESRI.ArcGIS.Catalog.IGxObject
        Function DoModalSave(ByVal parentWindow As Integer) As Boolean
        Function DoModalOpen(ByVal parentWindow As Integer, ByRef Selection As ESRI.ArcGIS.Catalog.IEnumGxObject) As Boolean
    End Interface
    Public Interface IGxObjectFilterCollection
        Sub AddFilter(ByVal filter As ESRI.ArcGIS.Catalog.IGxObjectFilter, ByVal default_ As Boolean)
    End Interface
    Public Class GxDialogClass
        Implements IGxDialog, IGxObjectFilterCollection
        Public Property ObjectFilter() As ESRI.ArcGIS.Catalog.IGxObjectFilter Implements IGxDialog.ObjectFilter
        Public Property Title() As String Implements IGxDialog.Title
        Public Property Name() As String Implements IGxDialog.Name
        Public Property AllowMultiSelect() As Boolean Implements IGxDialog.AllowMultiSelect
        Public ReadOnly Property FinalLocation() As ESRI.ArcGIS.Catalog.IGxObject Implements IGxDialog.FinalLocation
            Get
                Throw New NotSupportedException("pending: the GP helper's Catalog stand-in")
            End Get
        End Property
        Public Function DoModalSave(ByVal parentWindow As Integer) As Boolean Implements IGxDialog.DoModalSave
            Throw New NotSupportedException("pending: the GP helper's Catalog stand-in")
        End Function
        Public Function DoModalOpen(ByVal parentWindow As Integer, ByRef Selection As ESRI.ArcGIS.Catalog.IEnumGxObject) As Boolean Implements IGxDialog.DoModalOpen
            Throw New NotSupportedException("pending: the GP helper's Catalog stand-in")
        End Function
        Public Sub AddFilter(ByVal filter As ESRI.ArcGIS.Catalog.IGxObjectFilter, ByVal default_ As Boolean) Implements IGxObjectFilterCollection.AddFilter
            ObjectFilter = filter
        End Sub
    End Class
    Public Class GxFilterFeatureClassesClass
        Implements ESRI.ArcGIS.Catalog.IGxObjectFilter
    End Class
    Public Class GxFilterdBASEFilesClass
        Implements ESRI.ArcGIS.Catalog.IGxObjectFilter
    End Class
    Public Class GxFilterTextFilesClass
        Implements ESRI.ArcGIS.Catalog.IGxObjectFilter
    End Class
    Public Class GxFilterWorkspacesClass
        Implements ESRI.ArcGIS.Catalog.IGxObjectFilter
    End Class
    Public Class GxFilterBasicTypesClass
        Implements ESRI.ArcGIS.Catalog.IGxObjectFilter
    End Class
    Public Interface ISpatialReferenceDialog2
        Function DoModalEdit(ByVal spatialReference As ESRI.ArcGIS.Geometry.ISpatialReference, ByVal isXYOnly As Boolean, ByVal isZ As Boolean, ByVal isM As Boolean, ByVal isPrecision As Boolean, ByVal isDomain As Boolean, ByVal isTolerance As Boolean, ByVal isResolution As Boolean, ByVal hWnd As Integer) As ESRI.ArcGIS.Geometry.ISpatialReference
    End Interface
    Public Class SpatialReferenceDialog
        Implements ISpatialReferenceDialog2
        Public Function DoModalEdit(ByVal spatialReference As ESRI.ArcGIS.Geometry.ISpatialReference, ByVal isXYOnly As Boolean, ByVal isZ As Boolean, ByVal isM As Boolean, ByVal isPrecision As Boolean, ByVal isDomain As Boolean, ByVal isTolerance As Boolean, ByVal isResolution As Boolean, ByVal hWnd As Integer) As ESRI.ArcGIS.Geometry.ISpatialReference Implements ISpatialReferenceDialog2.DoModalEdit
            Throw New NotSupportedException("pending: the GP helper's CatalogUI stand-in")
        End Function
    End Class
End Namespace
