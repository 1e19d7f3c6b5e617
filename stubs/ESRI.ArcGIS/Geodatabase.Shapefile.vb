' Plain stand-in for ArcGIS Desktop (ArcObjects): feature classes kept as shapefiles in a folder
' workspace, read and written with NetTopologySuite.IO.Esri.Shapefile (Z values kept); multipatches
' keep their MultiPatch shape type, whose records the stand-in turns and reads itself.

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports NTS = NetTopologySuite
Imports NetTopologySuite.IO.Esri

Namespace ESRI.ArcGIS.Geodatabase

    ''' <summary>A folder of shapefiles (and of ASCII grids and TIN folders).</summary>
    Public Class FolderWorkspace
        Inherits FileDataset
        Implements IWorkspace, IFeatureWorkspace
        ''' <summary>
        ''' Mimics ArcObjects feature classes over shapefiles in a folder. Each
        ''' ShapefileFeatureClass holds all its features in memory, loaded through NetTopologySuite,
        ''' and Save rewrites the whole shapefile, turning it into a MultiPatch file when needed.
        ''' Cursors walk lists picked by Select_. Inserted features stay marked unsaved until a
        ''' Flush, a Store, a reload of the same path or process exit. Feature values are kept in
        ''' field order, with the shape and the OID served from their own slots.
        ''' </summary>
        Private ReadOnly m_path As String
        Public Sub New(ByVal path As String)
            MyBase.New(path)
            m_path = path
        End Sub
        Public ReadOnly Property PathName As String Implements IWorkspace.PathName
            Get
                Return m_path
            End Get
        End Property
        Public Function CreateFeatureClass(name As String, fields As IFields, CLSID As UID, EXTCLSID As UID, featureType As esriFeatureType, shapeFieldName As String, configKeyword As String) As IFeatureClass Implements IFeatureWorkspace.CreateFeatureClass
            Dim path As String = System.IO.Path.Combine(m_path, name)
            If Not path.EndsWith(".shp", StringComparison.OrdinalIgnoreCase) Then path &= ".shp"
            Dim fc As New ShapefileFeatureClass(path, fields, shapeFieldName)
            fc.Save()
            Return fc
        End Function
        Public Overrides ReadOnly Property Workspace As IWorkspace
            Get
                Return Me
            End Get
        End Property
    End Class

    ''' <summary>One feature: a geometry and its attribute values, in field order.</summary>
    Public Class StandInFeature
        Implements IFeature, IFeatureBuffer
        Friend Owner As ShapefileFeatureClass
        Friend Values As New List(Of Object)
        Friend m_oid As Integer = -1
        Friend Sub New(ByVal owner As ShapefileFeatureClass)
            Me.Owner = owner
            For i As Integer = 0 To owner.Fields.FieldCount - 1
                Values.Add(DBNull.Value)
            Next
        End Sub
        Public Property Value(index As Integer) As Object Implements IRow.Value, IFeatureBuffer.Value
            Get
                If index = Owner.ShapeIndex Then Return Shape
                If index = Owner.OidIndex Then Return m_oid
                Return Values(index)
            End Get
            Set(v As Object)
                If index = Owner.ShapeIndex Then
                    Shape = CType(v, IGeometry)
                Else
                    Values(index) = v
                End If
            End Set
        End Property
        Public ReadOnly Property Fields As IFields Implements IRow.Fields
            Get
                Return Owner.Fields
            End Get
        End Property
        Public ReadOnly Property OID As Integer Implements IRow.OID
            Get
                Return m_oid
            End Get
        End Property
        Public Property Shape As IGeometry Implements IFeature.Shape, IFeatureBuffer.Shape
        Public ReadOnly Property ShapeCopy As IGeometry Implements IFeature.ShapeCopy
            Get
                Return If(Shape Is Nothing, Nothing, CType(CType(Shape, IClone).Clone(), IGeometry))
            End Get
        End Property
        Public Sub Store() Implements IRow.Store
            Owner.StoreFeature(Me)
        End Sub
    End Class

    ''' <summary>A cursor over the features that pass a filter (where clause "FIELD = value" or a
    ''' spatial filter), or an insert cursor.</summary>
    Public Class StandInFeatureCursor
        Implements IFeatureCursor
        Private ReadOnly m_fc As ShapefileFeatureClass
        Private ReadOnly m_items As List(Of StandInFeature)
        Private m_pos As Integer
        Friend Sub New(fc As ShapefileFeatureClass, items As List(Of StandInFeature))
            m_fc = fc : m_items = items
        End Sub
        Public Function NextFeature() As IFeature Implements IFeatureCursor.NextFeature
            If m_items Is Nothing OrElse m_pos >= m_items.Count Then Return Nothing
            m_pos += 1
            Return m_items(m_pos - 1)
        End Function
        Public Function InsertFeature(buffer As IFeatureBuffer) As Object Implements IFeatureCursor.InsertFeature
            Dim f As New StandInFeature(m_fc)
            Dim src As StandInFeature = TryCast(buffer, StandInFeature)
            If src IsNot Nothing Then f.Values = New List(Of Object)(src.Values)
            f.Shape = buffer.Shape
            m_fc.AddFeature(f)
            m_fc.MarkUnsaved()
            Return f.OID
        End Function
        Public Sub Flush() Implements IFeatureCursor.Flush
            m_fc.Save()
        End Sub
    End Class

    ''' <summary>A feature class stored as a shapefile.</summary>
    Public Class ShapefileFeatureClass
        Inherits FileDataset
        Implements IFeatureClass, ITable, IGeoDataset
        Private ReadOnly m_fields As IFields
        Friend Features As New List(Of StandInFeature)
        Private m_nextOid As Integer
        Friend ShapeIndex As Integer = -1
        Friend OidIndex As Integer = -1
        Private m_geomDef As IGeometryDef

        ''' <summary>A new, empty feature class with the given fields (an OID field is added when missing).</summary>
        Friend Sub New(ByVal path As String, ByVal fields As IFields, ByVal shapeFieldName As String)
            MyBase.New(path)
            m_fields = fields
            ShapeIndex = -1
            For i As Integer = 0 To fields.FieldCount - 1
                If fields.Field(i).Type = esriFieldType.esriFieldTypeGeometry Then ShapeIndex = i : m_geomDef = fields.Field(i).GeometryDef
                If fields.Field(i).Type = esriFieldType.esriFieldTypeOID Then OidIndex = i
            Next
        End Sub

        Friend Sub AddFeature(f As StandInFeature)
            f.m_oid = m_nextOid
            m_nextOid += 1
            Features.Add(f)
        End Sub

        Friend Sub StoreFeature(f As StandInFeature)
            If Not Features.Contains(f) Then AddFeature(f)
            Save()
        End Sub

        ''' <summary>Classes with inserted features not yet flushed. As ArcObjects writes a buffered
        ''' insert cursor's features when the cursor is released, they are written before their file
        ''' is read again, or when the program ends.</summary>
        Private Shared ReadOnly s_unsaved As New HashSet(Of ShapefileFeatureClass)

        Shared Sub New()
            AddHandler AppDomain.CurrentDomain.ProcessExit, Sub(s, e) SaveUnsaved(Nothing)
        End Sub

        Friend Sub MarkUnsaved()
            SyncLock s_unsaved
                s_unsaved.Add(Me)
            End SyncLock
        End Sub

        ''' <summary>Writes the unsaved classes stored at path (all of them when path is Nothing).</summary>
        Friend Shared Sub SaveUnsaved(ByVal path As String)
            Dim due As List(Of ShapefileFeatureClass)
            SyncLock s_unsaved
                due = s_unsaved.Where(Function(c) path Is Nothing OrElse c.Path.Replace("\"c, "/"c) = path.Replace("\"c, "/"c)).ToList()
            End SyncLock
            For Each c In due
                c.Save()
            Next
        End Sub

        ''' <summary>Reads a shapefile: schema from its dbf, shapes with Z where the file has them.</summary>
        Friend Shared Function Load(ByVal path As String) As ShapefileFeatureClass
            SaveUnsaved(path)
            Dim shapeType As ShapeType = Shapefile.GetShapeType(path)
            Dim hasZ As Boolean = shapeType.HasZ() OrElse shapeType = NetTopologySuite.IO.Esri.ShapeType.MultiPatch
            Dim fields As New Fields
            Dim oid As New Field
            oid.Name_2 = "FID" : oid.Type_2 = esriFieldType.esriFieldTypeOID
            fields.AddField(oid)
            Dim gd As New GeometryDef
            gd.GeometryType_2 = StandInData.ToEsriType(shapeType)
            gd.HasZ_2 = hasZ
            gd.HasM_2 = shapeType.HasM()
            Dim prj As String = System.IO.Path.ChangeExtension(path, ".prj")
            If System.IO.File.Exists(prj) Then gd.SpatialReference_2 = SpatialReferences.FromText(System.IO.File.ReadAllText(prj))
            Dim shp As New Field
            shp.Name_2 = "Shape" : shp.Type_2 = esriFieldType.esriFieldTypeGeometry : shp.GeometryDef_2 = gd
            fields.AddField(shp)
            Dim feats() As NetTopologySuite.Features.Feature = If(shapeType = NetTopologySuite.IO.Esri.ShapeType.MultiPatch, ReadMultiPatches(path), Shapefile.ReadAllFeatures(path))
            Using reader As New NetTopologySuite.IO.Esri.Dbf.DbfReader(System.IO.Path.ChangeExtension(path, ".dbf"))
                For Each df As NetTopologySuite.IO.Esri.Dbf.Fields.DbfField In reader.Fields
                    Dim f As New Field
                    f.Name_2 = df.Name
                    f.Length_2 = df.Length
                    Select Case df.FieldType
                        Case NetTopologySuite.IO.Esri.Dbf.DbfType.Character
                            f.Type_2 = esriFieldType.esriFieldTypeString
                        Case NetTopologySuite.IO.Esri.Dbf.DbfType.Date
                            f.Type_2 = esriFieldType.esriFieldTypeDate
                        Case NetTopologySuite.IO.Esri.Dbf.DbfType.Numeric
                            f.Type_2 = If(df.NumericScale = 0, esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeDouble)
                        Case Else
                            f.Type_2 = esriFieldType.esriFieldTypeDouble
                    End Select
                    fields.AddField(f)
                Next
            End Using
            Dim fc As New ShapefileFeatureClass(path, fields, "Shape")
            For Each nf In feats
                Dim f As New StandInFeature(fc)
                f.Shape = StandInData.FromNts(nf.Geometry, hasZ, gd.GeometryType = esriGeometryType.esriGeometryMultiPatch)
                If f.Shape IsNot Nothing Then f.Shape.SpatialReference = gd.SpatialReference
                For i As Integer = 0 To fields.FieldCount - 1
                    Dim n As String = fields.Field(i).Name
                    If i <> fc.ShapeIndex AndAlso i <> fc.OidIndex AndAlso nf.Attributes IsNot Nothing AndAlso nf.Attributes.Exists(n) Then f.Values(i) = If(nf.Attributes(n), DBNull.Value)
                Next
                fc.AddFeature(f)
            Next
            Return fc
        End Function

        ''' <summary>Writes the whole feature class back to its shapefile.</summary>
        Friend Sub Save()
            SyncLock s_unsaved
                s_unsaved.Remove(Me)
            End SyncLock
            Dim dir As String = System.IO.Path.GetDirectoryName(Path)
            If dir <> "" Then System.IO.Directory.CreateDirectory(dir)
            Dim dbf As New List(Of NetTopologySuite.IO.Esri.Dbf.Fields.DbfField)
            Dim idx As New List(Of Integer)
            For i As Integer = 0 To m_fields.FieldCount - 1
                Dim f As IField = m_fields.Field(i)
                Dim n As String = Left(f.Name, 10)
                Select Case f.Type
                    Case esriFieldType.esriFieldTypeString
                        dbf.Add(New NetTopologySuite.IO.Esri.Dbf.Fields.DbfCharacterField(n, If(f.Length > 0, Math.Min(f.Length, 254), 50)))
                    Case esriFieldType.esriFieldTypeSmallInteger, esriFieldType.esriFieldTypeInteger
                        dbf.Add(New NetTopologySuite.IO.Esri.Dbf.Fields.DbfNumericInt32Field(n))
                    Case esriFieldType.esriFieldTypeSingle, esriFieldType.esriFieldTypeDouble
                        dbf.Add(New NetTopologySuite.IO.Esri.Dbf.Fields.DbfNumericDoubleField(n))
                    Case esriFieldType.esriFieldTypeDate
                        dbf.Add(New NetTopologySuite.IO.Esri.Dbf.Fields.DbfDateField(n))
                    Case Else
                        Continue For
                End Select
                idx.Add(i)
            Next
            If dbf.Count = 0 Then dbf.Add(New NetTopologySuite.IO.Esri.Dbf.Fields.DbfNumericInt32Field("Id")) : idx.Add(-1)
            Dim hasZ As Boolean = m_geomDef IsNot Nothing AndAlso m_geomDef.HasZ
            Dim options As New NetTopologySuite.IO.Esri.Shapefiles.Writers.ShapefileWriterOptions(StandInData.ToShapeType(ShapeType, hasZ), dbf.ToArray())
            If m_geomDef IsNot Nothing AndAlso m_geomDef.SpatialReference IsNot Nothing Then options.Projection = SpatialReferences.ToText(m_geomDef.SpatialReference)
            Using w = Shapefile.OpenWrite(Path, options)
                For Each feat In Features
                    w.Geometry = StandInData.ToNts(feat.Shape, ShapeType)
                    For k As Integer = 0 To dbf.Count - 1
                        Dim v As Object = If(idx(k) < 0, CObj(feat.OID), feat.Values(idx(k)))
                        If v Is DBNull.Value Then v = Nothing
                        If v IsNot Nothing Then
                            Select Case True
                                Case TypeOf dbf(k) Is NetTopologySuite.IO.Esri.Dbf.Fields.DbfNumericInt32Field : v = CInt(v)
                                Case TypeOf dbf(k) Is NetTopologySuite.IO.Esri.Dbf.Fields.DbfNumericDoubleField : v = CDbl(v)
                                Case TypeOf dbf(k) Is NetTopologySuite.IO.Esri.Dbf.Fields.DbfCharacterField : v = CStr(v)
                            End Select
                        End If
                        w.Fields(k).Value = v
                    Next
                    w.Write()
                Next
            End Using
            If ShapeType = esriGeometryType.esriGeometryMultiPatch Then WriteAsMultiPatch(Path)
        End Sub

        Private Shared Function BigEndian(ByVal b() As Byte, ByVal p As Integer) As Integer
            Return CInt(b(p)) << 24 Or CInt(b(p + 1)) << 16 Or CInt(b(p + 2)) << 8 Or b(p + 3)
        End Function

        Private Shared Function BigEndian(ByVal v As Integer) As Byte()
            Dim r() As Byte = BitConverter.GetBytes(v)
            System.Array.Reverse(r)
            Return r
        End Function

        ''' <summary>Makes the PolygonZ shapefile the package wrote at path a MultiPatch one, as the
        ''' package writes no multipatches: shape type 31, and after each record's part starts the
        ''' part types (each ring an outer ring); the index follows the longer records.</summary>
        Private Shared Sub WriteAsMultiPatch(ByVal path As String)
            Dim src() As Byte = System.IO.File.ReadAllBytes(path)
            Dim shx As String = System.IO.Path.ChangeExtension(path, ".shx")
            Dim index() As Byte = System.IO.File.ReadAllBytes(shx)
            Using o As New System.IO.MemoryStream, w As New System.IO.BinaryWriter(o)
                w.Write(src, 0, 100)
                Dim pos As Integer = 100
                For rec As Integer = 0 To (index.Length - 100) \ 8 - 1
                    Dim c As Integer = pos + 8, words As Integer = BigEndian(src, pos + 4)
                    Dim np As Integer = If(BitConverter.ToInt32(src, c) = 0, 0, BitConverter.ToInt32(src, c + 36))
                    System.Array.Copy(BigEndian(CInt(o.Position \ 2)), 0, index, 100 + 8 * rec, 4)
                    System.Array.Copy(BigEndian(words + 2 * np), 0, index, 104 + 8 * rec, 4)
                    w.Write(src, pos, 4) : w.Write(BigEndian(words + 2 * np))
                    If np = 0 Then
                        w.Write(src, c, words * 2)
                    Else
                        w.Write(31) : w.Write(src, c + 4, 40 + 4 * np)
                        For k As Integer = 1 To np
                            w.Write(2)
                        Next
                        w.Write(src, c + 44 + 4 * np, words * 2 - 44 - 4 * np)
                    End If
                    pos = c + words * 2
                Next
                Dim shp() As Byte = o.ToArray()
                System.Array.Copy(BigEndian(shp.Length \ 2), 0, shp, 24, 4)
                System.Array.Copy(BitConverter.GetBytes(31), 0, shp, 32, 4)
                System.Array.Copy(BitConverter.GetBytes(31), 0, index, 32, 4)
                System.IO.File.WriteAllBytes(path, shp)
                System.IO.File.WriteAllBytes(shx, index)
            End Using
        End Sub

        ''' <summary>The features of a MultiPatch shapefile, which the package does not read: each
        ''' part of a record a polygon of its own (x, y, z), with the record's attributes.</summary>
        Private Shared Function ReadMultiPatches(ByVal path As String) As NetTopologySuite.Features.Feature()
            Dim b() As Byte = System.IO.File.ReadAllBytes(path)
            Dim gf As New NetTopologySuite.Geometries.GeometryFactory
            Dim feats As New List(Of NetTopologySuite.Features.Feature)
            Using dbf As New NetTopologySuite.IO.Esri.Dbf.DbfReader(System.IO.Path.ChangeExtension(path, ".dbf"))
                Dim pos As Integer = 100
                Dim attrs As NetTopologySuite.Features.IAttributesTable = Nothing, deleted As Boolean
                While pos < b.Length AndAlso dbf.Read(attrs, deleted)
                    Dim c As Integer = pos + 8
                    Dim g As NetTopologySuite.Geometries.Geometry = Nothing
                    If BitConverter.ToInt32(b, c) = 31 Then
                        Dim np As Integer = BitConverter.ToInt32(b, c + 36), n As Integer = BitConverter.ToInt32(b, c + 40)
                        Dim starts = Enumerable.Range(0, np).Select(Function(k) BitConverter.ToInt32(b, c + 44 + 4 * k)).Concat({n}).ToArray()
                        Dim xy As Integer = c + 44 + 8 * np, z As Integer = xy + 16 * n + 16
                        g = gf.CreateMultiPolygon(Enumerable.Range(0, np).Select(Function(k) gf.CreatePolygon(Enumerable.Range(starts(k), starts(k + 1) - starts(k)).Select(Function(i) CType(New NetTopologySuite.Geometries.CoordinateZ(BitConverter.ToDouble(b, xy + 16 * i), BitConverter.ToDouble(b, xy + 16 * i + 8), BitConverter.ToDouble(b, z + 8 * i)), NetTopologySuite.Geometries.Coordinate)).ToArray())).ToArray())
                    End If
                    feats.Add(New NetTopologySuite.Features.Feature(g, attrs))
                    attrs = Nothing
                    pos = c + BigEndian(b, pos + 4) * 2
                End While
            End Using
            Return feats.ToArray()
        End Function

        Public ReadOnly Property Fields As IFields Implements IClass.Fields
            Get
                Return m_fields
            End Get
        End Property
        Public Function FindField(name As String) As Integer Implements IClass.FindField
            Return m_fields.FindField(name)
        End Function
        Public ReadOnly Property AliasName As String Implements IObjectClass.AliasName
            Get
                Return Name
            End Get
        End Property
        Public ReadOnly Property ShapeType As esriGeometryType Implements IFeatureClass.ShapeType
            Get
                Return If(m_geomDef Is Nothing, esriGeometryType.esriGeometryNull, m_geomDef.GeometryType)
            End Get
        End Property
        Public ReadOnly Property ShapeFieldName As String Implements IFeatureClass.ShapeFieldName
            Get
                Return If(ShapeIndex >= 0, m_fields.Field(ShapeIndex).Name, "")
            End Get
        End Property
        Public ReadOnly Property FeatureType As esriFeatureType Implements IFeatureClass.FeatureType
            Get
                Return esriFeatureType.esriFTSimple
            End Get
        End Property

        ''' <summary>The features that pass the filter: a where clause "FIELD = value" (or
        ''' "FIELD &gt; value" etc.) and a spatial filter's relation.</summary>
        Friend Function Select_(ByVal filter As IQueryFilter) As List(Of StandInFeature)
            Dim result As New List(Of StandInFeature)
            For Each f In Features
                If StandInData.Passes(f, filter) Then result.Add(f)
            Next
            Return result
        End Function
        Public Function FeatureCount(filter As IQueryFilter) As Integer Implements IFeatureClass.FeatureCount
            Return Select_(filter).Count
        End Function
        ''' <summary>
        ''' Recycling is ignored, and the features handed out are the class's own objects, not
        ''' copies. Unlike ArcObjects, a value set on a searched feature is seen by later searches
        ''' and is written by the next Save even if Store is never called on it.
        ''' </summary>
        Public Function Search(filter As IQueryFilter, Recycling As Boolean) As IFeatureCursor Implements IFeatureClass.Search
            Return New StandInFeatureCursor(Me, Select_(filter))
        End Function
        ''' <summary>
        ''' useBuffering is ignored: InsertFeature adds each feature to the in-memory list at once,
        ''' so searches see it before Flush. In ArcObjects, buffered inserts reach the table only
        ''' when flushed.
        ''' </summary>
        Public Function Insert(useBuffering As Boolean) As IFeatureCursor Implements IFeatureClass.Insert
            Return New StandInFeatureCursor(Me, Nothing)
        End Function
        Public Function CreateFeature() As IFeature Implements IFeatureClass.CreateFeature
            Dim f As New StandInFeature(Me)
            AddFeature(f)
            Return f
        End Function
        Public Function CreateFeatureBuffer() As IFeatureBuffer Implements IFeatureClass.CreateFeatureBuffer
            Return New StandInFeature(Me)
        End Function
        ''' <summary>
        ''' Gives Nothing when no feature has that OID, whereas ArcObjects raises an error.
        ''' </summary>
        Public Function GetFeature(ID As Integer) As IFeature Implements IFeatureClass.GetFeature
            Return Features.FirstOrDefault(Function(f) f.OID = ID)
        End Function
        Public Overrides ReadOnly Property Name As String
            Get
                Return System.IO.Path.GetFileNameWithoutExtension(Path)
            End Get
        End Property
        Public ReadOnly Property Extent As IEnvelope Implements IGeoDataset.Extent
            Get
                Dim e As New Envelope
                For Each f In Features
                    If f.Shape IsNot Nothing Then e.Union(f.Shape.Envelope)
                Next
                e.SpatialReference = SpatialReference
                Return e
            End Get
        End Property
        Public ReadOnly Property SpatialReference As ISpatialReference Implements IGeoDataset.SpatialReference
            Get
                Return If(m_geomDef Is Nothing OrElse m_geomDef.SpatialReference Is Nothing, New UnknownCoordinateSystem, m_geomDef.SpatialReference)
            End Get
        End Property
    End Class

End Namespace

Namespace ESRI.ArcGIS.DataSourcesFile

    Public Class ShapefileWorkspaceFactory
        Implements Geodatabase.IWorkspaceFactory2
        Public Function OpenFromFile(fileName As String, hWnd As Integer) As Geodatabase.IWorkspace Implements Geodatabase.IWorkspaceFactory.OpenFromFile
            If Not System.IO.Directory.Exists(fileName) Then Throw New System.Runtime.InteropServices.COMException("No folder " & fileName)
            Return New Geodatabase.FolderWorkspace(fileName)
        End Function
        ''' <summary>Opens the folder named by the connection's DATABASE property.</summary>
        Public Function Open(ConnectionProperties As esriSystem.IPropertySet, hWnd As Integer) As Geodatabase.IWorkspace Implements Geodatabase.IWorkspaceFactory.Open
            Return OpenFromFile(CStr(ConnectionProperties.GetProperty("DATABASE")), hWnd)
        End Function
    End Class

    Public Class ShapefileWorkspaceFactoryClass
        Inherits ShapefileWorkspaceFactory
    End Class

End Namespace
