' Part of the stand-in for the missing engine ETS30_100: moves features between the ArcObjects
' stand-in (shapefile feature classes) and the kernels' plain P3 arrays: P3 parts back to shapes, and
' new output feature classes at a path the caller names, with the input's attributes.

Imports System.Collections.Generic
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Friend Module PolylineData

    ''' <summary>A Z-aware shape of the given type made of parts of P3.</summary>
    Public Function MakeShape(ByVal geomType As esriGeometryType, ByVal parts As IEnumerable(Of P3()), ByVal sr As ISpatialReference) As IGeometry
        If geomType = esriGeometryType.esriGeometryPoint Then
            Dim p0 As P3 = parts.First()(0)
            Dim pt As New Point
            pt.PutCoords(p0.X, p0.Y) : pt.Z = p0.Z : pt.ZAware = True : pt.SpatialReference = sr
            Return pt
        End If
        Dim g As PartsGeometry
        Select Case geomType
            Case esriGeometryType.esriGeometryPolygon : g = New Polygon
            Case esriGeometryType.esriGeometryMultipoint : g = New Multipoint
            Case Else : g = New Polyline
        End Select
        For Each part As P3() In parts
            Dim l As New List(Of IPoint)
            For Each q As P3 In part
                Dim pt As New Point
                pt.PutCoords(q.X, q.Y) : pt.Z = q.Z : pt.ZAware = True
                l.Add(pt)
            Next
            g.Parts.Add(l)
        Next
        g.ZAware = True
        g.SpatialReference = sr
        Return g
    End Function

    ''' <summary>The geometry definition of a feature class (Nothing when it has no shape field).</summary>
    Public Function GeometryDefOf(ByVal fc As IFeatureClass) As IGeometryDef
        Dim i As Integer = fc.FindField(fc.ShapeFieldName)
        If i < 0 Then Return Nothing
        Return fc.Fields.Field(i).GeometryDef
    End Function

    ''' <summary>Whether the feature class stores Z values.</summary>
    Public Function HasZ(ByVal fc As IFeatureClass) As Boolean
        Dim gd As IGeometryDef = GeometryDefOf(fc)
        Return gd IsNot Nothing AndAlso gd.HasZ
    End Function

    ''' <summary>An output feature class. Holds the new class and, for each attribute field
    ''' copied from the input, its index in the input and in the output.</summary>
    Public Class OutputClass
        Public FeatureClass As IFeatureClass
        Public Cursor As IFeatureCursor
        Public SpatialReference As ISpatialReference
        Public CopiedFrom As New List(Of Integer)
        Public CopiedTo As New List(Of Integer)

        ''' <summary>Writes one feature: its shape, the input feature's attributes (when given)
        ''' and named values.</summary>
        Public Sub Add(ByVal shape As IGeometry, ByVal source As IFeature, ByVal ParamArray values() As (Name As String, Value As Object))
            Dim buf As IFeatureBuffer = FeatureClass.CreateFeatureBuffer()
            buf.Shape = shape
            If source IsNot Nothing Then
                For k As Integer = 0 To CopiedFrom.Count - 1
                    buf.Value(CopiedTo(k)) = source.Value(CopiedFrom(k))
                Next
            End If
            For Each v In values
                Dim i As Integer = FeatureClass.FindField(v.Name)
                If i >= 0 Then buf.Value(i) = If(v.Value, DBNull.Value)
            Next
            Cursor.InsertFeature(buf)
        End Sub

        ''' <summary>Writes the features to the file and returns the class.</summary>
        Public Function Finish() As IFeatureClass
            Cursor.Flush()
            Return FeatureClass
        End Function
    End Class

    ''' <summary>Creates a Z-aware feature class at path (a shapefile; the ".shp" may be left
    ''' off) of the given geometry type, with the attribute fields of template (when given) and
    ''' the extra fields ("NAME:D" double, ":L" long integer, ":S" text). Nothing, with the reason
    ''' in sMessage, when the path is empty or data already stands there.</summary>
    Public Function CreateOutput(ByVal path As String, ByVal template As IFeatureClass, ByVal geomType As esriGeometryType,
                                 ByRef sMessage As String, ByVal ParamArray extra() As String) As OutputClass
        If String.IsNullOrEmpty(path) Then sMessage = "No output feature class was named." : Return Nothing
        path = path.Replace("\"c, System.IO.Path.DirectorySeparatorChar)
        If StandInData.Exists(path, esriDatasetType.esriDTFeatureClass) Then sMessage = path & " already exists." : Return Nothing
        Dim dir As String = System.IO.Path.GetDirectoryName(path)
        If String.IsNullOrEmpty(dir) Then sMessage = "No folder was named for " & path : Return Nothing
        Dim out As New OutputClass
        Dim fields As New List(Of IField)
        If template IsNot Nothing Then
            Dim tgd As IGeometryDef = GeometryDefOf(template)
            If tgd IsNot Nothing Then out.SpatialReference = tgd.SpatialReference
        End If
        Dim names As New List(Of String)
        If template IsNot Nothing Then
            For i As Integer = 0 To template.Fields.FieldCount - 1
                Dim f As IField = template.Fields.Field(i)
                If f.Type = esriFieldType.esriFieldTypeOID OrElse f.Type = esriFieldType.esriFieldTypeGeometry Then Continue For
                Dim nf As IFieldEdit = New Field
                nf.Name_2 = f.Name : nf.Type_2 = f.Type : nf.Length_2 = f.Length
                out.CopiedFrom.Add(i)
                out.CopiedTo.Add(fields.Count + 2)
                fields.Add(CType(nf, IField))
                names.Add(f.Name.ToUpperInvariant())
            Next
        End If
        For Each spec As String In extra
            Dim parts() As String = spec.Split(":"c)
            If names.Contains(parts(0).ToUpperInvariant()) Then Continue For
            fields.Add(AnalysisData.NewField(parts(0), If(parts(1) = "L", esriFieldType.esriFieldTypeInteger, If(parts(1) = "S", esriFieldType.esriFieldTypeString, esriFieldType.esriFieldTypeDouble))))
            names.Add(parts(0).ToUpperInvariant())
        Next
        out.FeatureClass = AnalysisData.NewFeatureClass(path, geomType, True, out.SpatialReference, fields)
        out.Cursor = out.FeatureClass.Insert(True)
        Return out
    End Function

End Module
