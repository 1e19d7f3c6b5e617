Imports System.IO
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

''' <summary>The ET TIN jobs (JOBS.md F) through their GP tools, behind the licence check: each tool
''' made as the factory makes it, its parameters filled as text, Validate then Execute, on small
''' shapefiles written to a temp folder. An ET TIN is a PolygonZ shapefile, one triangle a polygon.</summary>
Public Class ETTinTests

    Private ReadOnly m_dir As String = Path.Combine(Path.GetTempPath(), "ETTinTests_" & Guid.NewGuid().ToString("N").Substring(0, 8))

    Public Sub New()
        Directory.CreateDirectory(m_dir)
    End Sub

    Private Function P(ByVal name As String) As String
        Return Path.Combine(m_dir, name)
    End Function

    ''' <summary>A shapefile of the given geometry type (Z aware) with one double field "H", one
    ''' feature a (parts, H) pair; points given as x,y,z triples.</summary>
    Private Function Shapes(ByVal name As String, ByVal t As esriGeometryType, ByVal ParamArray feats() As (Parts As Double()(), H As Double)) As String
        Dim flds As IFieldsEdit = New Fields
        Dim oid As IFieldEdit = New Field : oid.Name_2 = "FID" : oid.Type_2 = esriFieldType.esriFieldTypeOID : flds.AddField(oid)
        Dim gd As IGeometryDefEdit = New GeometryDef : gd.GeometryType_2 = t : gd.HasZ_2 = True
        Dim shp As IFieldEdit = New Field : shp.Name_2 = "Shape" : shp.Type_2 = esriFieldType.esriFieldTypeGeometry : shp.GeometryDef_2 = gd : flds.AddField(shp)
        Dim h As IFieldEdit = New Field : h.Name_2 = "H" : h.Type_2 = esriFieldType.esriFieldTypeDouble : flds.AddField(h)
        Dim fc As IFeatureClass = CType(New FolderWorkspace(m_dir), IFeatureWorkspace).CreateFeatureClass(name & ".shp", flds, Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
        Dim cur As IFeatureCursor = fc.Insert(True)
        For Each f In feats
            Dim g As PartsGeometry = If(t = esriGeometryType.esriGeometryPolygon, CType(New Polygon, PartsGeometry), New Polyline)
            Dim geom As IGeometry = g
            For Each part As Double() In f.Parts
                Dim pts As New List(Of IPoint)
                For i As Integer = 0 To part.Length - 1 Step 3
                    Dim q As New ESRI.ArcGIS.Geometry.Point : q.PutCoords(part(i), part(i + 1)) : q.Z = part(i + 2) : q.ZAware = True
                    pts.Add(q)
                Next
                If t = esriGeometryType.esriGeometryPoint Then geom = pts(0) Else g.Parts.Add(pts)
            Next
            If g IsNot Nothing Then g.ZAware = True
            Dim buf As IFeatureBuffer = fc.CreateFeatureBuffer()
            buf.Shape = geom
            buf.Value(fc.FindField("H")) = f.H
            cur.InsertFeature(buf)
        Next
        cur.Flush()
        Return P(name & ".shp")
    End Function

    ''' <summary>The plane z = x / 10 (slope 5.71 degrees, aspect 270) over the square 0..10 as an
    ''' ET TIN of two triangles.</summary>
    Private Function PlaneTin() As String
        Return Shapes("plane", esriGeometryType.esriGeometryPolygon,
                      ({New Double() {0, 0, 0, 0, 10, 0, 10, 10, 1, 0, 0, 0}}, 0),
                      ({New Double() {0, 0, 0, 10, 10, 1, 10, 0, 1, 0, 0, 0}}, 0))
    End Function

    ''' <summary>Runs a tool: each parameter's value made from its text by its data type (Nothing
    ''' leaves the default), Validate, then Execute; returns the error texts.</summary>
    Private Shared Function Run(ByVal tool As IGPFunction, ByVal ParamArray values() As String) As List(Of String)
        Dim pars As IArray = tool.ParameterInfo
        For i As Integer = 0 To values.Length - 1
            If values(i) Is Nothing Then Continue For
            Dim par As IGPParameter = CType(pars.Element(i), IGPParameter)
            CType(par, IGPParameterEdit).Value = par.DataType.CreateValue(values(i))
        Next
        Dim env As New GPEnvironmentManager With {.OverwriteOutput = True}
        tool.Validate(pars, True, env)
        Dim msgs As New GPMessages
        tool.Execute(pars, Nothing, env, msgs)
        Dim errs As New List(Of String)
        For i As Integer = 0 To msgs.Count - 1
            If msgs.GetMessage(i).IsError Then errs.Add(msgs.GetMessage(i).Description)
        Next
        Return errs
    End Function

    ''' <summary>Every row of a shapefile: its shape and its fields by name.</summary>
    Private Shared Function Rows(ByVal file As String) As List(Of (Shape As IGeometry, V As Dictionary(Of String, Object)))
        Dim fc As IFeatureClass = StandInData.OpenFeatureClass(file)
        Dim res As New List(Of (Shape As IGeometry, V As Dictionary(Of String, Object)))
        Dim cur As IFeatureCursor = fc.Search(Nothing, False)
        Dim f As IFeature = cur.NextFeature()
        While f IsNot Nothing
            Dim d As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            For i As Integer = 0 To f.Fields.FieldCount - 1
                d(f.Fields.Field(i).Name) = f.Value(i)
            Next
            res.Add((f.Shape, d))
            f = cur.NextFeature()
        End While
        Return res
    End Function

    <Fact>
    Public Sub BuildTinTriangulatesThePointsWithZFromTheField()
        Dim pts As String = Shapes("pts", esriGeometryType.esriGeometryPoint,
                                   ({New Double() {0, 0, 0}}, 1), ({New Double() {10, 0, 0}}, 2), ({New Double() {0, 10, 0}}, 3), ({New Double() {10, 10, 0}}, 4))
        Dim errs = Run(New FenlaNia.ETS_GPBuildTIN, pts, P("tin.shp"), "H")
        Assert.Empty(errs)
        Dim tris = Rows(P("tin.shp"))
        Assert.Equal(2, tris.Count)
        Assert.Equal(1.0, tris.Min(Function(r) CDbl(r.V("ET_MinZ"))))
        Assert.Equal(4.0, tris.Max(Function(r) CDbl(r.V("ET_MaxZ"))))
    End Sub

End Class
