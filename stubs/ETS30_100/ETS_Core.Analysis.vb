' Replacement for the missing core engine assembly ETS30_100: the engine methods of group Analysis,
' declared with the signatures their GP callers imply. The raster analysis methods (cut/fill,
' volume, viewshed, zonal statistics, contours from a raster) compute through the kernels in
' Kernels/RasterKernelsSurface.vb and write their result where the caller names it; on failure
' they return Nothing with the reason in their ByRef message.

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Partial Public Interface _ETS_Core
    Function CutFillRaster(ByVal inputFeatureClass As IFeatureClass, ByVal surfRaster As IRaster, ByVal strRasterPath As String, ByVal strRasterFile As String, ByVal strName As String, ByVal strPaddingValue As String, ByRef strOutMessage As String) As IRasterDataset2
    Function VolumeOfRaster(ByVal pRInRst As IRaster, ByVal RDSName As String, ByVal RDSDir As String, ByVal RasterExt As String, ByVal compare_type As String, ByVal surface_level As Double, ByRef strProcMsg As String) As IRasterDataset2
    Function ViewshedRaster(ByVal featureclass As IFeatureClass, ByVal pRaster As IRaster, ByVal rsName As String, ByVal rsPath As String, ByVal rsLayerName As String, ByVal heightValue As String, ByVal minmaxRes As Double, ByVal setRadius As Boolean, ByVal minRadius As Double, ByVal maxRadius As Double, ByVal refractCoef As Double, ByRef errMsg As String) As IRasterDataset
    Function ZonalStatistics(ByVal pInFeatureClass As IFeatureClass, ByVal pRaster As IRaster, ByVal sOutputFC As String, ByVal sParam As String, ByRef sParam2 As String) As IFeatureClass
    Function InterpolateContoursRaster(ByVal pRaster As IRaster, ByVal strOutputContours As String, ByVal dInterval As Double, ByVal dBase As Double, ByVal tolerance As Object, ByVal bSmooth As Boolean, ByRef strMsg As String, Optional ByVal bForceZ As Boolean = False) As IFeatureClass
End Interface

Partial Public Class ETS_CoreClass

    ''' <summary>Called by ETS_GPRasterCutFill.vb.</summary>
    Public Function CutFillRaster(ByVal inputFeatureClass As IFeatureClass, ByVal surfRaster As IRaster, ByVal strRasterPath As String, ByVal strRasterFile As String, ByVal strName As String, ByVal strPaddingValue As String, ByRef strOutMessage As String) As IRasterDataset2 Implements _ETS_Core.CutFillRaster
        ' strRasterPath, strRasterFile: the output's folder and name (as the raster-name check
        ' splits them); strName: its format; strPaddingValue: the polygon field holding each pad's
        ' level. Cells: surface minus pad level inside the pads (cut positive, fill negative).
        Try
            If inputFeatureClass Is Nothing OrElse surfRaster Is Nothing Then strOutMessage = "CutFillRaster: no pad polygons or no surface" : Return Nothing
            If inputFeatureClass.FindField(strPaddingValue) < 0 Then strOutMessage = "CutFillRaster: no field " & strPaddingValue : Return Nothing
            Dim surface As KGrid = AnalysisData.GridOfRaster(surfRaster)
            Dim pads As List(Of KShape) = FeatureData.ShapesOf(inputFeatureClass, strPaddingValue)
            Dim cf As KGrid = RasterKernelsSurface.CutFillGrid(surface, pads)
            Dim cutArea, cutVolume, fillArea, fillVolume As Double
            RasterKernelsSurface.CutFillTotals(cf, cutArea, cutVolume, fillArea, fillVolume)
            strOutMessage = String.Format(Globalization.CultureInfo.InvariantCulture, "Cut area {0} volume {1}; fill area {2} volume {3}", cutArea, cutVolume, fillArea, fillVolume)
            Return RasterData.WriteGrid(cf, strRasterPath, strRasterFile, False, EngineData.SpatialReferenceOf(surfRaster))
        Catch ex As Exception
            strOutMessage = "CutFillRaster: " & ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>Called by ETS_GPRasterVolume.vb.</summary>
    Public Function VolumeOfRaster(ByVal pRInRst As IRaster, ByVal RDSName As String, ByVal RDSDir As String, ByVal RasterExt As String, ByVal compare_type As String, ByVal surface_level As Double, ByRef strProcMsg As String) As IRasterDataset2 Implements _ETS_Core.VolumeOfRaster
        ' RDSName, RDSDir: the output's folder and name (as the raster-name check splits them);
        ' RasterExt: its format. compare_type: ABOVE/greater, BELOW/less, BOTH/= against
        ' surface_level; each cell holds its volume. The totals come back in strProcMsg.
        Try
            If pRInRst Is Nothing Then strProcMsg = "VolumeOfRaster: no input raster" : Return Nothing
            Dim area, volume As Double
            Dim v As KGrid = RasterKernelsSurface.VolumeGrid(AnalysisData.GridOfRaster(pRInRst), surface_level, compare_type, area, volume)
            strProcMsg = String.Format(Globalization.CultureInfo.InvariantCulture, "Area {0} volume {1}", area, volume)
            Return RasterData.WriteGrid(v, RDSName, RDSDir, False, EngineData.SpatialReferenceOf(pRInRst))
        Catch ex As Exception
            strProcMsg = "VolumeOfRaster: " & ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>Called by ETS_GPViewshed.vb.</summary>
    Public Function ViewshedRaster(ByVal featureclass As IFeatureClass, ByVal pRaster As IRaster, ByVal rsName As String, ByVal rsPath As String, ByVal rsLayerName As String, ByVal heightValue As String, ByVal minmaxRes As Double, ByVal setRadius As Boolean, ByVal minRadius As Double, ByVal maxRadius As Double, ByVal refractCoef As Double, ByRef errMsg As String) As IRasterDataset Implements _ETS_Core.ViewshedRaster
        ' rsName, rsPath: the output's folder and name (as the raster-name check splits them);
        ' rsLayerName: its format. heightValue: the observer field holding each observer's offset
        ' above the surface. From the viewshed dialog: minmaxRes the cutoff angle (degrees below
        ' the horizontal, 0 = none), setRadius the earth-curvature correction, minRadius the
        ' refraction coefficient, maxRadius the radio-wave factor (effective earth radius, 1 =
        ' none), refractCoef the target offset. Each cell: how many observers see it.
        Try
            If featureclass Is Nothing OrElse pRaster Is Nothing Then errMsg = "ViewshedRaster: no observers or no surface" : Return Nothing
            Dim observers As List(Of KShape) = FeatureData.ShapesOf(featureclass, heightValue)
            If String.IsNullOrEmpty(heightValue) OrElse featureclass.FindField(heightValue) < 0 Then observers.ForEach(Sub(o) o.Value = 0)
            Dim radio As Double = If(maxRadius > 0, maxRadius, 1)
            Dim refraction As Double = 1 - (1 - minRadius) / radio
            Dim v As KGrid = RasterKernelsSurface.ViewshedGrid(AnalysisData.GridOfRaster(pRaster), observers, refractCoef, minmaxRes, setRadius, refraction, 0, 0)
            Return RasterData.WriteGrid(v, rsName, rsPath, True, EngineData.SpatialReferenceOf(pRaster))
        Catch ex As Exception
            errMsg = "ViewshedRaster: " & ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>Called by ETS_GPZonalStatistics.vb.</summary>
    Public Function ZonalStatistics(ByVal pInFeatureClass As IFeatureClass, ByVal pRaster As IRaster, ByVal sOutputFC As String, ByVal sParam As String, ByRef sParam2 As String) As IFeatureClass Implements _ETS_Core.ZonalStatistics
        ' sOutputFC: full path of the output polygons; sParam: the statistics type (tool) or prefix
        ' (dialog), named into the fields as the tool's Validate declares them: its first three
        ' characters and "_RS", then _MIN _MAX _RNG _AVG _SUM _VAR _STD _MED _PRC (percent of the
        ' zone's cells holding data) _MAJ _MNT. The zones' own fields are copied. sParam2
        ' receives the reason on failure.
        Try
            If pInFeatureClass Is Nothing OrElse pRaster Is Nothing Then sParam2 = "ZonalStatistics: no zones or no value raster" : Return Nothing
            Dim values As KGrid = AnalysisData.GridOfRaster(pRaster)
            Dim zones As List(Of KShape) = FeatureData.ShapesOf(pInFeatureClass, Nothing)
            Dim stats As List(Of RasterKernelsSurface.KZoneStats) = RasterKernelsSurface.ZonalStats(values, zones)
            Dim names() As String = {"_MIN", "_MAX", "_RNG", "_AVG", "_SUM", "_VAR", "_STD", "_MED", "_PRC", "_MAJ", "_MNT"}
            Dim extra As New List(Of IField)
            Dim copied As New List(Of Integer)
            For i As Integer = 0 To pInFeatureClass.Fields.FieldCount - 1
                Dim f As IField = pInFeatureClass.Fields.Field(i)
                If f.Type = esriFieldType.esriFieldTypeOID OrElse f.Type = esriFieldType.esriFieldTypeGeometry Then Continue For
                extra.Add(f) : copied.Add(i)
            Next
            Dim prefix As String = If(sParam, "")
            If Len(prefix) > 3 Then prefix = Left(prefix, 3) & "_RS" Else If Len(prefix) <> 0 Then prefix &= "_RS"
            For Each n As String In names
                extra.Add(AnalysisData.NewField(prefix & n, If(n = "_MIN", esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeDouble)))
            Next
            Dim out As IFeatureClass = AnalysisData.NewFeatureClass(sOutputFC, esriGeometryType.esriGeometryPolygon, False, CType(pInFeatureClass, IGeoDataset).SpatialReference, extra)
            Dim cur As IFeatureCursor = pInFeatureClass.Search(Nothing, False)
            Dim ins As IFeatureCursor = out.Insert(True)
            Dim src As IFeature = cur.NextFeature()
            Dim k As Integer = 0
            While src IsNot Nothing
                Dim buf As IFeatureBuffer = out.CreateFeatureBuffer()
                buf.Shape = src.ShapeCopy
                For j As Integer = 0 To copied.Count - 1
                    buf.Value(2 + j) = src.Value(copied(j))
                Next
                Dim st As RasterKernelsSurface.KZoneStats = stats(k)
                Dim prc As Double = If(st.CellCount = 0, Double.NaN, 100.0 * st.Count / st.CellCount)
                Dim vals() As Double = {st.Min, st.Max, st.Range, st.Mean, st.Sum, st.Variance, st.Std, st.Median, prc, st.Majority, st.Minority}
                For j As Integer = 0 To vals.Length - 1
                    buf.Value(2 + copied.Count + j) = If(Double.IsNaN(vals(j)), CObj(DBNull.Value), CObj(vals(j)))
                Next
                ins.InsertFeature(buf)
                k += 1
                src = cur.NextFeature()
            End While
            ins.Flush()
            Return out
        Catch ex As Exception
            sParam2 = "ZonalStatistics: " & ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>Called by ETS_GPContoursFromRaster.vb and frmInterpolateContours.vb (raster mode):
    ''' contour polylines at dBase + k * dInterval written to the shapefile strOutputContours, the
    ''' height in field CONTOURHEIGHT (the field the tool declares) and as the vertices' Z (0 with
    ''' bForceZ, the dialog's "Force Z to zero"). Each line is smoothed by tolerance passes of corner
    ''' cutting (the dialog's tolerance; 0 from the tool), at least one with bSmooth (the tool's smoothing).</summary>
    Public Function InterpolateContoursRaster(ByVal pRaster As IRaster, ByVal strOutputContours As String, ByVal dInterval As Double, ByVal dBase As Double, ByVal tolerance As Object, ByVal bSmooth As Boolean, ByRef strMsg As String, Optional ByVal bForceZ As Boolean = False) As IFeatureClass Implements _ETS_Core.InterpolateContoursRaster
        Try
            If pRaster Is Nothing Then strMsg = "InterpolateContoursRaster: no input raster" : Return Nothing
            If dInterval <= 0 Then strMsg = "InterpolateContoursRaster: the interval must be greater than 0" : Return Nothing
            Dim g As KGrid = AnalysisData.GridOfRaster(pRaster)
            Dim lines As List(Of KShape) = RasterKernelsSurface.ContourLines(g, dInterval, dBase)
            Dim out As IFeatureClass = AnalysisData.NewFeatureClass(strOutputContours, esriGeometryType.esriGeometryPolyline, True,
                CType(pRaster, ESRI.ArcGIS.DataSourcesRaster.IRasterProps).SpatialReference,
                New IField() {AnalysisData.NewField("CONTOURHEIGHT", esriFieldType.esriFieldTypeDouble)})
            Dim ins As IFeatureCursor = out.Insert(True)
            Dim hIdx As Integer = out.FindField("CONTOURHEIGHT")
            Dim passes As Integer = If(bSmooth, Math.Max(1, CInt(tolerance)), CInt(tolerance))
            For Each l As KShape In lines
                Dim buf As IFeatureBuffer = out.CreateFeatureBuffer()
                Dim path As KXY() = TinContourKernels.SmoothLine(l.Parts(0).Select(Function(q) New P3(q.X, q.Y, 0)).ToArray(), passes).Select(Function(q) New KXY(q.X, q.Y)).ToArray()
                buf.Shape = AnalysisData.PolylineOf(path, If(bForceZ, 0, l.Value), True)
                buf.Value(hIdx) = l.Value
                ins.InsertFeature(buf)
            Next
            ins.Flush()
            Return out
        Catch ex As Exception
            strMsg = "InterpolateContoursRaster: " & ex.Message
            Return Nothing
        End Try
    End Function

End Class
