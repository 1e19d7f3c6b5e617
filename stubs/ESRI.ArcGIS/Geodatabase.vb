' Plain stand-in for ArcGIS Desktop (ArcObjects), namespace ESRI.ArcGIS.Geodatabase: workspaces,
' datasets, feature classes, fields, features, cursors and filters. A feature class is a shapefile
' in a folder workspace (read and written through StandInData); its features are kept in memory
' while open and written back when stored. Only the members FenlaNia calls.

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase

    ''' <summary>
    ''' Declares the field, spatial-relation and filter enums and the interfaces that the classes
    ''' here implement. GeometryDef and Field are filled through their write-only _2 properties and
    ''' read back through the read-only interfaces. A Field's name is the text of its geoprocessing
    ''' value: Name_2 sets it through SetAsText, and Name reads it back. Fields.FindField matches
    ''' names ignoring case and gives -1 when none matches, and Fields.Clone copies each field that
    ''' implements IClone while keeping the others as they are. FileDataset takes its name from the
    ''' last part of its path, gives the folder around that path as its workspace, and passes Delete
    ''' to StandInData.DeletePath.
    ''' </summary>
    Public Enum esriFieldType
        esriFieldTypeSmallInteger = 0
        esriFieldTypeInteger = 1
        esriFieldTypeSingle = 2
        esriFieldTypeDouble = 3
        esriFieldTypeString = 4
        esriFieldTypeDate = 5
        esriFieldTypeOID = 6
        esriFieldTypeGeometry = 7
        esriFieldTypeBlob = 8
        esriFieldTypeRaster = 9
        esriFieldTypeGUID = 10
        esriFieldTypeGlobalID = 11
        esriFieldTypeXML = 12
    End Enum

    Public Enum esriSpatialRelEnum
        esriSpatialRelUndefined = 0
        esriSpatialRelIntersects = 1
        esriSpatialRelEnvelopeIntersects = 2
        esriSpatialRelIndexIntersects = 3
        esriSpatialRelTouches = 4
        esriSpatialRelOverlaps = 5
        esriSpatialRelCrosses = 6
        esriSpatialRelWithin = 7
        esriSpatialRelContains = 8
        esriSpatialRelRelation = 9
    End Enum

    Public Interface IGeometryDef
        ReadOnly Property GeometryType() As esriGeometryType
        ReadOnly Property HasZ() As Boolean
        ReadOnly Property HasM() As Boolean
        ReadOnly Property SpatialReference() As ISpatialReference
    End Interface

    Public Interface IGeometryDefEdit
        Inherits IGeometryDef
        WriteOnly Property GeometryType_2() As esriGeometryType
        WriteOnly Property HasZ_2() As Boolean
        WriteOnly Property HasM_2() As Boolean
        WriteOnly Property SpatialReference_2() As ISpatialReference
    End Interface

    Public Class GeometryDef
        Implements IGeometryDefEdit, IClone
        Private m_type As esriGeometryType
        Private m_z, m_m As Boolean
        Private m_sr As ISpatialReference
        Public ReadOnly Property GeometryType As esriGeometryType Implements IGeometryDef.GeometryType
            Get
                Return m_type
            End Get
        End Property
        Public ReadOnly Property HasZ As Boolean Implements IGeometryDef.HasZ
            Get
                Return m_z
            End Get
        End Property
        Public ReadOnly Property HasM As Boolean Implements IGeometryDef.HasM
            Get
                Return m_m
            End Get
        End Property
        Public ReadOnly Property SpatialReference As ISpatialReference Implements IGeometryDef.SpatialReference
            Get
                Return m_sr
            End Get
        End Property
        Public WriteOnly Property GeometryType_2 As esriGeometryType Implements IGeometryDefEdit.GeometryType_2
            Set(v As esriGeometryType)
                m_type = v
            End Set
        End Property
        Public WriteOnly Property HasZ_2 As Boolean Implements IGeometryDefEdit.HasZ_2
            Set(v As Boolean)
                m_z = v
            End Set
        End Property
        Public WriteOnly Property HasM_2 As Boolean Implements IGeometryDefEdit.HasM_2
            Set(v As Boolean)
                m_m = v
            End Set
        End Property
        Public WriteOnly Property SpatialReference_2 As ISpatialReference Implements IGeometryDefEdit.SpatialReference_2
            Set(v As ISpatialReference)
                m_sr = v
            End Set
        End Property
        Public Function Clone() As IClone Implements IClone.Clone
            Return CType(MemberwiseClone(), IClone)
        End Function
    End Class

    Public Interface IField
        ReadOnly Property Name() As String
        ReadOnly Property Type() As esriFieldType
        ReadOnly Property Length() As Integer
        ReadOnly Property GeometryDef() As IGeometryDef
    End Interface

    Public Interface IFieldEdit
        Inherits IField
        Shadows Property Name() As String
        Shadows Property Type() As esriFieldType
        WriteOnly Property Name_2() As String
        WriteOnly Property AliasName_2() As String
        WriteOnly Property Type_2() As esriFieldType
        WriteOnly Property Length_2() As Integer
        WriteOnly Property GeometryDef_2() As IGeometryDef
    End Interface

    ''' <summary>A field; as a geoprocessing value (data type FieldType) its text is the field name.</summary>
    Public Class Field
        Inherits GPValueBase
        Implements IFieldEdit
        Private m_type As esriFieldType = esriFieldType.esriFieldTypeString
        Private m_length As Integer
        Private m_geomDef As IGeometryDef
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New FieldType
            End Get
        End Property
        Public ReadOnly Property Name As String Implements IField.Name
            Get
                Return m_text
            End Get
        End Property
        Public ReadOnly Property Type As esriFieldType Implements IField.Type
            Get
                Return m_type
            End Get
        End Property
        Public ReadOnly Property Length As Integer Implements IField.Length
            Get
                Return m_length
            End Get
        End Property
        Public ReadOnly Property GeometryDef As IGeometryDef Implements IField.GeometryDef
            Get
                Return m_geomDef
            End Get
        End Property
        Private Property EditName As String Implements IFieldEdit.Name
            Get
                Return Name
            End Get
            Set(v As String)
                Name_2 = v
            End Set
        End Property
        Private Property EditType As esriFieldType Implements IFieldEdit.Type
            Get
                Return m_type
            End Get
            Set(v As esriFieldType)
                m_type = v
            End Set
        End Property
        Public WriteOnly Property Name_2 As String Implements IFieldEdit.Name_2
            Set(v As String)
                SetAsText(v)
            End Set
        End Property
        ''' <summary>
        ''' The alias is dropped: in ArcObjects, IFieldEdit.AliasName_2 sets the field's alias name,
        ''' but this setter keeps nothing.
        ''' </summary>
        Public WriteOnly Property AliasName_2 As String Implements IFieldEdit.AliasName_2
            Set(v As String)
            End Set
        End Property
        Public WriteOnly Property Type_2 As esriFieldType Implements IFieldEdit.Type_2
            Set(v As esriFieldType)
                m_type = v
            End Set
        End Property
        Public WriteOnly Property Length_2 As Integer Implements IFieldEdit.Length_2
            Set(v As Integer)
                m_length = v
            End Set
        End Property
        Public WriteOnly Property GeometryDef_2 As IGeometryDef Implements IFieldEdit.GeometryDef_2
            Set(v As IGeometryDef)
                m_geomDef = v
            End Set
        End Property
    End Class

    Public Class FieldClass
        Inherits Field
    End Class

    Public Class FieldType
        Inherits GPDataTypeBase
        Public Overrides ReadOnly Property Name As String
            Get
                Return "Field"
            End Get
        End Property
        Protected Overrides Function NewValue() As IGPValue
            Return New Field
        End Function
    End Class

    Public Class FieldTypeClass
        Inherits FieldType
    End Class

    Public Interface IFields
        ReadOnly Property FieldCount() As Integer
        ReadOnly Property Field(ByVal index As Integer) As IField
        Function FindField(ByVal name As String) As Integer
    End Interface

    Public Interface IFieldsEdit
        Inherits IFields
        Sub AddField(ByVal field As IField)
    End Interface

    Public Class Fields
        Implements IFieldsEdit, IClone
        Private m_fields As New List(Of IField)
        Public ReadOnly Property FieldCount As Integer Implements IFields.FieldCount
            Get
                Return m_fields.Count
            End Get
        End Property
        Public ReadOnly Property Field(index As Integer) As IField Implements IFields.Field
            Get
                Return m_fields(index)
            End Get
        End Property
        Public Function FindField(name As String) As Integer Implements IFields.FindField
            For i As Integer = 0 To m_fields.Count - 1
                If String.Equals(m_fields(i).Name, name, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function
        Public Sub AddField(field As IField) Implements IFieldsEdit.AddField
            m_fields.Add(field)
        End Sub
        Public Function Clone() As IClone Implements IClone.Clone
            Dim c As New Fields
            c.m_fields = m_fields.Select(Function(f) If(TypeOf f Is IClone, CType(CType(f, IClone).Clone(), IField), f)).ToList()
            Return c
        End Function
    End Class

    Public Class FieldsClass
        Inherits Fields
    End Class

    Public Interface IWorkspace
        ReadOnly Property PathName() As String
        ReadOnly Property DatasetNames(ByVal DatasetType As esriDatasetType) As IEnumDatasetName
    End Interface

    Public Interface IWorkspaceFactory
        Function OpenFromFile(ByVal fileName As String, ByVal hWnd As Integer) As IWorkspace
        Function Open(ByVal ConnectionProperties As IPropertySet, ByVal hWnd As Integer) As IWorkspace
    End Interface

    Public Interface IWorkspaceFactory2
        Inherits IWorkspaceFactory
    End Interface

    Public Interface IDataset
        ReadOnly Property Name() As String
        ReadOnly Property BrowseName() As String
        ReadOnly Property Workspace() As IWorkspace
        Function CanDelete() As Boolean
        Sub Delete()
    End Interface

    ''' <summary>IDataset of the data kept at a path (a grid, a shapefile, a TIN folder, a folder of them): named by
    ''' its file or folder, in the folder workspace around it, deleted with its files.</summary>
    Public MustInherit Class FileDataset
        Implements IDataset
        Friend ReadOnly Path As String
        Protected Sub New(ByVal path As String)
            Me.Path = path
        End Sub
        Public Overridable ReadOnly Property Name As String Implements IDataset.Name
            Get
                Return System.IO.Path.GetFileName(Path.TrimEnd("/"c, "\"c))
            End Get
        End Property
        Public ReadOnly Property BrowseName As String Implements IDataset.BrowseName
            Get
                Return Name
            End Get
        End Property
        Public Overridable ReadOnly Property Workspace As IWorkspace Implements IDataset.Workspace
            Get
                Return New FolderWorkspace(System.IO.Path.GetDirectoryName(Path.TrimEnd("/"c, "\"c)))
            End Get
        End Property
        Public Function CanDelete() As Boolean Implements IDataset.CanDelete
            Return True
        End Function
        Public Sub Delete() Implements IDataset.Delete
            StandInData.DeletePath(Path)
        End Sub
    End Class

    Public Interface IGeoDataset
        ReadOnly Property Extent() As IEnvelope
        ReadOnly Property SpatialReference() As ISpatialReference
    End Interface

    Public Interface IFeatureWorkspace
        Function CreateFeatureClass(ByVal name As String, ByVal fields As IFields, ByVal CLSID As UID, ByVal EXTCLSID As UID, ByVal featureType As esriFeatureType, ByVal shapeFieldName As String, ByVal configKeyword As String) As IFeatureClass
    End Interface

    Public Interface IQueryFilter
        Property WhereClause() As String
    End Interface

    Public Interface IQueryFilter2
        Inherits IQueryFilter
    End Interface

    Public Interface ISpatialFilter
        Inherits IQueryFilter
        Property Geometry() As IGeometry
        Property GeometryField() As String
        Property SpatialRel() As esriSpatialRelEnum
        Sub set_OutputSpatialReference(ByVal FieldName As String, ByVal OutputSpatialReference As ISpatialReference)
    End Interface

    Public Class QueryFilter
        Implements IQueryFilter2
        Public Property WhereClause As String = "" Implements IQueryFilter.WhereClause
    End Class

    Public Class SpatialFilter
        Inherits QueryFilter
        Implements ISpatialFilter
        Public Property Geometry As IGeometry Implements ISpatialFilter.Geometry
        Public Property GeometryField As String = "Shape" Implements ISpatialFilter.GeometryField
        Public Property SpatialRel As esriSpatialRelEnum = esriSpatialRelEnum.esriSpatialRelIntersects Implements ISpatialFilter.SpatialRel
        ''' <summary>Plain: nothing is reprojected.</summary>
        Public Sub set_OutputSpatialReference(ByVal FieldName As String, ByVal OutputSpatialReference As ISpatialReference) Implements ISpatialFilter.set_OutputSpatialReference
        End Sub
    End Class

    Public Interface IRow
        Property Value(ByVal index As Integer) As Object
        ReadOnly Property Fields() As IFields
        ReadOnly Property OID() As Integer
        Sub Store()
    End Interface

    Public Interface IFeature
        Inherits IRow
        Property Shape() As IGeometry
        ReadOnly Property ShapeCopy() As IGeometry
    End Interface

    Public Interface IFeatureBuffer
        Property Value(ByVal index As Integer) As Object
        Property Shape() As IGeometry
    End Interface

    Public Interface IFeatureCursor
        Function NextFeature() As IFeature
        Function InsertFeature(ByVal buffer As IFeatureBuffer) As Object
        Sub Flush()
    End Interface

    Public Interface IClass
        ReadOnly Property Fields() As IFields
        Function FindField(ByVal name As String) As Integer
    End Interface

    Public Interface IObjectClass
        Inherits IClass
        ReadOnly Property AliasName() As String
    End Interface

    Public Interface ITable
        Inherits IClass
    End Interface

    Public Interface IFeatureClass
        Inherits IObjectClass
        ReadOnly Property ShapeType() As esriGeometryType
        ReadOnly Property ShapeFieldName() As String
        ReadOnly Property FeatureType() As esriFeatureType
        Function FeatureCount(ByVal filter As IQueryFilter) As Integer
        Function Search(ByVal filter As IQueryFilter, ByVal Recycling As Boolean) As IFeatureCursor
        Function Insert(ByVal useBuffering As Boolean) As IFeatureCursor
        Function CreateFeature() As IFeature
        Function CreateFeatureBuffer() As IFeatureBuffer
        Function GetFeature(ByVal ID As Integer) As IFeature
    End Interface

End Namespace
