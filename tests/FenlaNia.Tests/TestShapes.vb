Imports System.IO
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>Small shapefiles the tests write.</summary>
Friend Module TestShapes

    ''' <summary>Writes folder\name (".shp" added when missing) of the geometry type t, Z aware when
    ''' hasZ, with the given fields; each row a geometry followed by its field values in order.
    ''' Returns the path.</summary>
    Public Function WriteShapefile(ByVal folder As String, ByVal name As String, ByVal t As esriGeometryType, ByVal hasZ As Boolean, ByVal fields() As (Name As String, Type As esriFieldType), ByVal ParamArray rows()() As Object) As String
        Dim flds As IFieldsEdit = New Fields
        Dim gd As IGeometryDefEdit = New GeometryDef
        gd.GeometryType_2 = t
        gd.HasZ_2 = hasZ
        Dim shp As IFieldEdit = New Field
        shp.Name_2 = "Shape" : shp.Type_2 = esriFieldType.esriFieldTypeGeometry : shp.GeometryDef_2 = gd
        flds.AddField(shp)
        For Each fd In fields
            Dim f As IFieldEdit = New Field
            f.Name_2 = fd.Name : f.Type_2 = fd.Type
            flds.AddField(f)
        Next
        Dim fc As IFeatureClass = CType(New FolderWorkspace(folder), IFeatureWorkspace).CreateFeatureClass(name, flds, Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
        Dim cur As IFeatureCursor = fc.Insert(True)
        For Each r As Object() In rows
            Dim buf As IFeatureBuffer = fc.CreateFeatureBuffer()
            buf.Shape = CType(r(0), IGeometry)
            For i As Integer = 1 To r.Length - 1
                buf.Value(fc.FindField(fields(i - 1).Name)) = r(i)
            Next
            cur.InsertFeature(buf)
        Next
        cur.Flush()
        Return Path.Combine(folder, If(name.EndsWith(".shp"), name, name & ".shp"))
    End Function

    ''' <summary>The rectangle x0..x1, y0..y1 as a polygon of one ring.</summary>
    Public Function Rectangle(ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double) As Polygon
        Dim pg As New Polygon
        Dim ring As New List(Of IPoint)
        For Each xy As Double() In {New Double() {x0, y0}, New Double() {x0, y1}, New Double() {x1, y1}, New Double() {x1, y0}, New Double() {x0, y0}}
            Dim p As IPoint = New ESRI.ArcGIS.Geometry.Point
            p.PutCoords(xy(0), xy(1))
            ring.Add(p)
        Next
        pg.Parts.Add(ring)
        Return pg
    End Function

End Module
