' Stand-in engine internals (not part of the original product): moves data between the
' ArcObjects stand-in (rasters as ASCII grids, feature classes as shapefiles) and the plain arrays
' the kernels work on. Used by the engine methods of ETS_Core.Analysis.vb; every engine method that
' writes a feature class creates it through NewFeatureClass.

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesRaster

Friend Module AnalysisData

    ''' <summary>The cells of a raster (band 1) as a KGrid; Nothing when there is no raster.</summary>
    Public Function GridOfRaster(ByVal r As IRaster) As KGrid
        Dim props As IRasterProps = TryCast(r, IRasterProps)
        If props Is Nothing Then Return Nothing
        Dim w As Integer = props.Width, h As Integer = props.Height
        Dim ext As IEnvelope = props.Extent
        Dim ndv As Object = props.NoDataValue
        If TypeOf ndv Is Array Then ndv = CType(ndv, Array).GetValue(0)
        Dim nd As Double = If(ndv Is Nothing, -9999.0, CDbl(ndv))
        Dim g As New KGrid(w, h, ext.XMin, ext.YMin, (ext.XMax - ext.XMin) / w, nd)
        Dim size As IPnt = New Pnt
        size.SetCoords(w, h)
        Dim block As IPixelBlock = r.CreatePixelBlock(size)
        Dim tlc As IPnt = New Pnt
        tlc.SetCoords(0, 0)
        r.Read(tlc, block)
        For row As Integer = 0 To h - 1
            For col As Integer = 0 To w - 1
                g.Values(row, col) = CDbl(block.GetVal(0, col, row))
            Next
        Next
        Return g
    End Function

    ''' <summary>A new shapefile feature class at a full path (".shp" added when missing): shape
    ''' field of the given type, then the extra fields (name, type); an existing one is replaced.</summary>
    Public Function NewFeatureClass(ByVal fullPath As String, ByVal geomType As esriGeometryType, ByVal hasZ As Boolean,
                                    ByVal sr As ISpatialReference, ByVal extra As IList(Of IField)) As IFeatureClass
        If String.IsNullOrEmpty(fullPath) Then Throw New ArgumentException("no output feature class path given")
        Dim folder As String = System.IO.Path.GetDirectoryName(fullPath)
        Dim name As String = System.IO.Path.GetFileName(fullPath)
        If Not name.EndsWith(".shp", StringComparison.OrdinalIgnoreCase) Then name &= ".shp"
        If System.IO.File.Exists(System.IO.Path.Combine(folder, name)) Then StandInData.DeletePath(System.IO.Path.Combine(folder, name))
        Dim flds As IFieldsEdit = New Fields
        Dim oid As IFieldEdit = New Field
        oid.Name_2 = "FID" : oid.Type_2 = esriFieldType.esriFieldTypeOID
        flds.AddField(oid)
        Dim gd As IGeometryDefEdit = New GeometryDef
        gd.GeometryType_2 = geomType : gd.HasZ_2 = hasZ : gd.SpatialReference_2 = sr
        Dim shp As IFieldEdit = New Field
        shp.Name_2 = "Shape" : shp.Type_2 = esriFieldType.esriFieldTypeGeometry : shp.GeometryDef_2 = gd
        flds.AddField(shp)
        For Each f As IField In extra
            flds.AddField(f)
        Next
        Return CType(New FolderWorkspace(folder), IFeatureWorkspace).CreateFeatureClass(name, flds, Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
    End Function

    Public Function NewField(ByVal name As String, ByVal t As esriFieldType) As IField
        Dim f As IFieldEdit = New Field
        f.Name_2 = name : f.Type_2 = t
        If t = esriFieldType.esriFieldTypeString Then f.Length_2 = 50
        Return f
    End Function

    ''' <summary>A polyline through the points of one path, Z = z on every vertex when hasZ.</summary>
    Public Function PolylineOf(ByVal path As KXY(), ByVal z As Double, ByVal hasZ As Boolean) As IGeometry
        Dim pl As New Polyline
        Dim pts As New List(Of IPoint)
        For Each v As KXY In path
            Dim p As IPoint = New ESRI.ArcGIS.Geometry.Point
            p.X = v.X : p.Y = v.Y
            If hasZ Then p.Z = z
            pts.Add(p)
        Next
        pl.Parts.Add(pts)
        pl.ZAware = hasZ
        Return pl
    End Function

End Module
