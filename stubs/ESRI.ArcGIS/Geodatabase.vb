' Plain stand-in for ArcGIS Desktop (ArcObjects), namespace ESRI.ArcGIS.Geodatabase: workspaces,
' datasets, feature classes, fields, features, cursors and filters. A feature class is a shapefile
' in a folder workspace (read and written through StandInData); its features are kept in memory
' while open and written back when stored. Only the members FenlaNia calls.

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase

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

    Public Enum esriWorkspaceType
        esriFileSystemWorkspace = 0
        esriLocalDatabaseWorkspace = 1
        esriRemoteDatabaseWorkspace = 2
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
        WriteOnly Property GridCount_2() As Integer
        WriteOnly Property GridSize_2(ByVal index As Integer) As Double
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
        Public WriteOnly Property GridCount_2 As Integer Implements IGeometryDefEdit.GridCount_2
            Set(v As Integer)
            End Set
        End Property
        Public WriteOnly Property GridSize_2(index As Integer) As Double Implements IGeometryDefEdit.GridSize_2
            Set(v As Double)
            End Set
        End Property
        Public Function Clone() As IClone Implements IClone.Clone
            Return CType(MemberwiseClone(), IClone)
        End Function
        Public Function IsEqual(other As IClone) As Boolean Implements IClone.IsEqual
            Return other Is Me
        End Function
    End Class

    Public Class GeometryDefClass
        Inherits GeometryDef
    End Class

    Public Interface IField
        ReadOnly Property Name() As String
        ReadOnly Property AliasName() As String
        ReadOnly Property Type() As esriFieldType
        ReadOnly Property Length() As Integer
        ReadOnly Property Precision() As Integer
        ReadOnly Property Scale() As Integer
        ReadOnly Property Editable() As Boolean
        ReadOnly Property IsNullable() As Boolean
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
        WriteOnly Property Precision_2() As Integer
        WriteOnly Property Scale_2() As Integer
        WriteOnly Property Editable_2() As Boolean
        WriteOnly Property IsNullable_2() As Boolean
        WriteOnly Property GeometryDef_2() As IGeometryDef
    End Interface

    ''' <summary>A field; as a geoprocessing value (data type FieldType) its text is the field name.</summary>
    Public Class Field
        Inherits GPValueBase
        Implements IFieldEdit
        Private m_alias As String
        Private m_type As esriFieldType = esriFieldType.esriFieldTypeString
        Private m_length As Integer
        Private m_precision, m_scale As Integer
        Private m_editable As Boolean = True
        Private m_nullable As Boolean = True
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
        Public ReadOnly Property AliasName As String Implements IField.AliasName
            Get
                Return If(m_alias, m_text)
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
        Public ReadOnly Property Precision As Integer Implements IField.Precision
            Get
                Return m_precision
            End Get
        End Property
        Public ReadOnly Property Scale As Integer Implements IField.Scale
            Get
                Return m_scale
            End Get
        End Property
        Public ReadOnly Property Editable As Boolean Implements IField.Editable
            Get
                Return m_editable
            End Get
        End Property
        Public ReadOnly Property IsNullable As Boolean Implements IField.IsNullable
            Get
                Return m_nullable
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
        Public WriteOnly Property AliasName_2 As String Implements IFieldEdit.AliasName_2
            Set(v As String)
                m_alias = v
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
        Public WriteOnly Property Precision_2 As Integer Implements IFieldEdit.Precision_2
            Set(v As Integer)
                m_precision = v
            End Set
        End Property
        Public WriteOnly Property Scale_2 As Integer Implements IFieldEdit.Scale_2
            Set(v As Integer)
                m_scale = v
            End Set
        End Property
        Public WriteOnly Property Editable_2 As Boolean Implements IFieldEdit.Editable_2
            Set(v As Boolean)
                m_editable = v
            End Set
        End Property
        Public WriteOnly Property IsNullable_2 As Boolean Implements IFieldEdit.IsNullable_2
            Set(v As Boolean)
                m_nullable = v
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
        WriteOnly Property FieldCount_2() As Integer
        WriteOnly Property Field_2(ByVal index As Integer) As IField
        Sub DeleteAllFields()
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
        Public WriteOnly Property FieldCount_2 As Integer Implements IFieldsEdit.FieldCount_2
            Set(v As Integer)
                While m_fields.Count < v
                    m_fields.Add(Nothing)
                End While
            End Set
        End Property
        Public WriteOnly Property Field_2(index As Integer) As IField Implements IFieldsEdit.Field_2
            Set(v As IField)
                While m_fields.Count <= index
                    m_fields.Add(Nothing)
                End While
                m_fields(index) = v
            End Set
        End Property
        Public Sub DeleteAllFields() Implements IFieldsEdit.DeleteAllFields
            m_fields.Clear()
        End Sub
        Public Function Clone() As IClone Implements IClone.Clone
            Dim c As New Fields
            c.m_fields = m_fields.Select(Function(f) If(TypeOf f Is IClone, CType(CType(f, IClone).Clone(), IField), f)).ToList()
            Return c
        End Function
        Public Function IsEqual(other As IClone) As Boolean Implements IClone.IsEqual
            Return other Is Me
        End Function
    End Class

    Public Class FieldsClass
        Inherits Fields
    End Class

    Public Interface IWorkspace
        ReadOnly Property PathName() As String
        ReadOnly Property Type() As esriWorkspaceType
        ReadOnly Property WorkspaceFactory() As IWorkspaceFactory
        ReadOnly Property DatasetNames(ByVal DatasetType As esriDatasetType) As IEnumDatasetName
    End Interface

    Public Interface IWorkspaceFactory
        Function OpenFromFile(ByVal fileName As String, ByVal hWnd As Integer) As IWorkspace
        Function IsWorkspace(ByVal fileName As String) As Boolean
        Function Open(ByVal ConnectionProperties As IPropertySet, ByVal hWnd As Integer) As IWorkspace
    End Interface

    Public Interface IWorkspaceFactory2
        Inherits IWorkspaceFactory
    End Interface

    Public Interface IDataset
        ReadOnly Property Name() As String
        ReadOnly Property BrowseName() As String
        ReadOnly Property Category() As String
        ReadOnly Property Workspace() As IWorkspace
        ReadOnly Property FullName() As IName
        Function CanDelete() As Boolean
        Sub Delete()
    End Interface

    Public Interface IGeoDataset
        ReadOnly Property Extent() As IEnvelope
        ReadOnly Property SpatialReference() As ISpatialReference
    End Interface

    Public Interface IFeatureWorkspace
        Function OpenFeatureClass(ByVal name As String) As IFeatureClass
        Function CreateFeatureClass(ByVal name As String, ByVal fields As IFields, ByVal CLSID As UID, ByVal EXTCLSID As UID, ByVal featureType As esriFeatureType, ByVal shapeFieldName As String, ByVal configKeyword As String) As IFeatureClass
    End Interface

    Public Interface IQueryFilter
        Property WhereClause() As String
        Property SubFields() As String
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
        Public Property SubFields As String = "*" Implements IQueryFilter.SubFields
    End Class

    Public Class QueryFilterClass
        Inherits QueryFilter
    End Class

    Public Class SpatialFilter
        Inherits QueryFilter
        Implements ISpatialFilter
        Public Property Geometry As IGeometry Implements ISpatialFilter.Geometry
        Public Property GeometryField As String = "Shape" Implements ISpatialFilter.GeometryField
        Public Property SpatialRel As esriSpatialRelEnum = esriSpatialRelEnum.esriSpatialRelIntersects Implements ISpatialFilter.SpatialRel
        ''' <summary>Plain: nothing is reprojected, so the output reference is only kept.</summary>
        Public Sub set_OutputSpatialReference(ByVal FieldName As String, ByVal OutputSpatialReference As ISpatialReference) Implements ISpatialFilter.set_OutputSpatialReference
            m_outputReference = OutputSpatialReference
        End Sub
        Private m_outputReference As ISpatialReference
    End Class

    Public Class SpatialFilterClass
        Inherits SpatialFilter
    End Class

    Public Interface IRow
        Property Value(ByVal index As Integer) As Object
        ReadOnly Property Fields() As IFields
        ReadOnly Property OID() As Integer
        Sub Store()
        Sub Delete()
    End Interface

    Public Interface IFeature
        Inherits IRow
        Property Shape() As IGeometry
        ReadOnly Property ShapeCopy() As IGeometry
        ReadOnly Property Extent() As IEnvelope
    End Interface

    Public Interface IFeatureBuffer
        Property Value(ByVal index As Integer) As Object
        Property Shape() As IGeometry
    End Interface

    Public Interface IFeatureCursor
        Function NextFeature() As IFeature
        Function InsertFeature(ByVal buffer As IFeatureBuffer) As Object
        Sub UpdateFeature(ByVal feature As IFeature)
        Sub DeleteFeature()
        Sub Flush()
    End Interface

    Public Interface IClass
        ReadOnly Property Fields() As IFields
        Function FindField(ByVal name As String) As Integer
        ReadOnly Property HasOID() As Boolean
        ReadOnly Property OIDFieldName() As String
    End Interface

    Public Interface IObjectClass
        Inherits IClass
        ReadOnly Property AliasName() As String
    End Interface

    Public Interface ITable
        Inherits IClass
        Function RowCount(ByVal filter As IQueryFilter) As Integer
    End Interface

    Public Interface IFeatureClass
        Inherits IObjectClass
        ReadOnly Property ShapeType() As esriGeometryType
        ReadOnly Property ShapeFieldName() As String
        ReadOnly Property FeatureType() As esriFeatureType
        Function FeatureCount(ByVal filter As IQueryFilter) As Integer
        Function Search(ByVal filter As IQueryFilter, ByVal Recycling As Boolean) As IFeatureCursor
        Function Update(ByVal filter As IQueryFilter, ByVal Recycling As Boolean) As IFeatureCursor
        Function Insert(ByVal useBuffering As Boolean) As IFeatureCursor
        Function CreateFeature() As IFeature
        Function CreateFeatureBuffer() As IFeatureBuffer
        Function GetFeature(ByVal ID As Integer) As IFeature
    End Interface

End Namespace
