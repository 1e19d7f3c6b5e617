' Replacement for the missing core engine assembly ETS30_100: the engine methods of group Polylines,
' declared with the signatures their GP callers and dialogs imply. Each reads the input feature class
' of the ArcObjects stand-in, runs the polyline kernels (PolylineKernels, TinKernels.Footprint) and
' writes a new shapefile at the path the caller names; Nothing with the reason in the ByRef message.

Imports System.Collections.Generic
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Partial Public Interface _ETS_Core
    Function CleanContours(ByVal pContourFC As IFeatureClass, ByVal sOutputPath As String, ByVal sHeightField As String, ByVal dTolerance As Double, ByRef sMessage As String) As IFeatureClass
    Function CleanSpikes(ByVal pFCInUnsplinedLine As IFeatureClass, ByVal sOutputPath As String, ByVal ZSpikeHeight As Double, ByVal DescriptiveCriterion As Boolean, ByVal ZSpikeDistance As Double, ByRef sMessage As String) As IFeatureClass
    Function CleanSpikes(ByVal pFC As IFeatureClass, ByVal sOutputPath As String, ByVal tolerance As Object, ByVal bPercent As Boolean, ByVal dNoData As Double, ByRef sMessage As String) As IFeatureClass
    Function SplitPolylinesZBySlope(ByVal pInputFC As IFeatureClass, ByVal sOutputPath As String, ByVal dClassBound1 As Double, ByVal dClassBound2 As Double, ByVal dNoData As Double, ByVal bPercent As Object, ByVal sIntersectPath As String, ByRef pIntersectFC As IFeatureClass, ByRef sMessage As String) As IFeatureClass
    Function PolylineZCharacteristics(ByVal pInputFC As IFeatureClass, ByVal value1 As Boolean, ByVal pOutputFC As String, ByVal pUseZ As Integer, ByVal pNumOfLen As Integer, ByVal pthreshold As Double, ByRef pOutFile As String) As IFeatureClass
    Function OffsetZ(ByVal inputFC As IFeatureClass, ByVal outFCSTR As String, ByVal dblZValue As Double, ByRef strStepName As String) As IFeatureClass
    Function MultiplyZ(ByVal pInputFeatureClass As IFeatureClass, ByVal sOutputData As String, ByVal dConversionFactor As Double, ByRef sErrorMessage As String) As IFeatureClass
    Function MultipatchToPolygon(ByVal multipatchClass As IFeatureClass, ByVal sOutputFeat As String, ByRef msgSTR As String) As IFeatureClass
End Interface

Partial Public Class ETS_CoreClass

    ''' <summary>The input is there and holds polylines with Z; else the reason.</summary>
    Private Shared Function CheckZLines(ByVal fc As IFeatureClass, ByRef sMessage As String) As Boolean
        If fc Is Nothing Then sMessage = "No input feature class." : Return False
        If fc.ShapeType <> esriGeometryType.esriGeometryPolyline Then sMessage = "The input does not hold polylines." : Return False
        If Not PolylineData.HasZ(fc) Then sMessage = "The input has no Z values." : Return False
        Return True
    End Function

    ''' <summary>Called by ETS_GPCleanContourGaps.vb and frmCleanContoursWizard.vb: joins the
    ''' contour pieces of one height (the value of sHeightField) whose ends lie within dTolerance
    ''' of each other; one output polyline per joined contour, with its height.</summary>
    Public Function CleanContours(ByVal pContourFC As IFeatureClass, ByVal sOutputPath As String, ByVal sHeightField As String, ByVal dTolerance As Double, ByRef sMessage As String) As IFeatureClass Implements _ETS_Core.CleanContours
        If pContourFC Is Nothing OrElse pContourFC.ShapeType <> esriGeometryType.esriGeometryPolyline Then sMessage = "The input does not hold polylines." : Return Nothing
        Dim iHeight As Integer = pContourFC.FindField(sHeightField)
        If iHeight < 0 Then sMessage = "The height field " & sHeightField & " is not in the input." : Return Nothing
        If dTolerance < 0 Then sMessage = "The gap tolerance is negative." : Return Nothing
        Dim lines As New List(Of (Height As Double, Points As P3()))
        For Each f As IFeature In TinData.FeaturesOf(pContourFC)
            Dim v As Object = f.Value(iHeight)
            If v Is Nothing OrElse v Is DBNull.Value Then Continue For
            For Each part As P3() In TinData.PartsOf(f.Shape)
                lines.Add((CDbl(v), part))
            Next
        Next
        Dim joined = PolylineKernels.JoinContours(lines, dTolerance)
        Dim out = PolylineData.CreateOutput(sOutputPath, Nothing, esriGeometryType.esriGeometryPolyline, sMessage, sHeightField & ":D")
        If out Is Nothing Then Return Nothing
        For Each l In joined
            out.Add(PolylineData.MakeShape(esriGeometryType.esriGeometryPolyline, {l.Points}, Nothing), Nothing, (sHeightField, CObj(l.Height)))
        Next
        Return out.Finish()
    End Function

    ''' <summary>Writes a copy of a polyline class with each part passed through clean.</summary>
    Private Shared Function CopyLines(ByVal fc As IFeatureClass, ByVal sOutputPath As String, ByVal clean As Func(Of P3(), P3()), ByRef sMessage As String) As IFeatureClass
        Dim out = PolylineData.CreateOutput(sOutputPath, fc, fc.ShapeType, sMessage)
        If out Is Nothing Then Return Nothing
        For Each f As IFeature In TinData.FeaturesOf(fc)
            Dim parts As New List(Of P3())
            For Each part As P3() In TinData.PartsOf(f.Shape)
                parts.Add(clean(part))
            Next
            out.Add(PolylineData.MakeShape(fc.ShapeType, parts, out.SpatialReference), f)
        Next
        Return out.Finish()
    End Function

    ''' <summary>Called by ETS_GPCleanPolylineZSpikes.vb: drops the vertices whose Z departs by
    ''' more than ZSpikeHeight from the line between their neighbours. The descriptive criterion
    ''' describes a spike by its depth and its extent: both neighbours within ZSpikeDistance (a
    ''' distance of 0 or less sets no limit); the tolerance criterion by its depth alone.</summary>
    Public Function CleanSpikes(ByVal pFCInUnsplinedLine As IFeatureClass, ByVal sOutputPath As String, ByVal ZSpikeHeight As Double, ByVal DescriptiveCriterion As Boolean, ByVal ZSpikeDistance As Double, ByRef sMessage As String) As IFeatureClass Implements _ETS_Core.CleanSpikes
        If Not CheckZLines(pFCInUnsplinedLine, sMessage) Then Return Nothing
        If ZSpikeHeight < 0 Then sMessage = "The spike depth is negative." : Return Nothing
        Dim maxDistance As Double = If(DescriptiveCriterion, ZSpikeDistance, 0)
        Dim isSpike As Func(Of P3, P3, P3, Boolean) = Function(a, b, c) PolylineKernels.IsHeightSpike(a, b, c, ZSpikeHeight, maxDistance)
        Return CopyLines(pFCInUnsplinedLine, sOutputPath, Function(pts) PolylineKernels.CleanSpikes(pts, isSpike), sMessage)
    End Function

    ''' <summary>Called by frmCleanSpikes.vb: a vertex rising above (or falling below) both
    ''' neighbours more steeply than the tolerance (percent or degrees) is a spike; it is kept with
    ''' Z set to the no-data value.</summary>
    Public Function CleanSpikes(ByVal pFC As IFeatureClass, ByVal sOutputPath As String, ByVal tolerance As Object, ByVal bPercent As Boolean, ByVal dNoData As Double, ByRef sMessage As String) As IFeatureClass Implements _ETS_Core.CleanSpikes
        If Not CheckZLines(pFC, sMessage) Then Return Nothing
        Dim tol As Double = CDbl(tolerance)
        If tol < 0 Then sMessage = "The slope tolerance is negative." : Return Nothing
        Dim isSpike As Func(Of P3, P3, P3, Boolean) = Function(a, b, c) PolylineKernels.IsSlopeSpike(a, b, c, tol, bPercent)
        Return CopyLines(pFC, sOutputPath, Function(pts) PolylineKernels.CleanSpikes(pts, isSpike, dNoData), sMessage)
    End Function

    ''' <summary>Called by frmETS_PolylineZSlope.vb and ETS_GPSplitPolylineBySlope.vb: splits each
    ''' 3D polyline where the slope class changes. The two bounds divide the slopes (percent or
    ''' degrees) into three classes (0 up to the lower bound, up to the upper bound, above); a
    ''' segment with a Z at or below dNoData has class -1. Each part keeps the input's attributes
    ''' with its class and number; with sIntersectPath, the split vertices are written there as
    ''' points with the classes on both sides.</summary>
    Public Function SplitPolylinesZBySlope(ByVal pInputFC As IFeatureClass, ByVal sOutputPath As String, ByVal dClassBound1 As Double, ByVal dClassBound2 As Double, ByVal dNoData As Double, ByVal bPercent As Object, ByVal sIntersectPath As String, ByRef pIntersectFC As IFeatureClass, ByRef sMessage As String) As IFeatureClass Implements _ETS_Core.SplitPolylinesZBySlope
        If Not CheckZLines(pInputFC, sMessage) Then Return Nothing
        Dim percent As Boolean = CBool(bPercent)
        Dim breaks As New List(Of Double) From {Math.Min(dClassBound1, dClassBound2), Math.Max(dClassBound1, dClassBound2)}
        If breaks(0) = breaks(1) Then breaks.RemoveAt(1)
        Dim out = PolylineData.CreateOutput(sOutputPath, pInputFC, esriGeometryType.esriGeometryPolyline, sMessage, "SLPCLSSD:L", "SLPSGMNTN:L")
        If out Is Nothing Then Return Nothing
        Dim pts As PolylineData.OutputClass = Nothing
        If Not String.IsNullOrEmpty(sIntersectPath) Then
            pts = PolylineData.CreateOutput(sIntersectPath, Nothing, esriGeometryType.esriGeometryPoint, sMessage, "SRCID:L", "CLSFROM:L", "CLSTO:L")
            If pts Is Nothing Then Return Nothing
        End If
        For Each f As IFeature In TinData.FeaturesOf(pInputFC)
            For Each part As P3() In TinData.PartsOf(f.Shape)
                Dim pieces = PolylineKernels.SplitBySlope(part, breaks, percent, dNoData, 2)
                For i As Integer = 0 To pieces.Count - 1
                    out.Add(PolylineData.MakeShape(esriGeometryType.esriGeometryPolyline, {pieces(i).Points}, out.SpatialReference), f,
                            ("SLPCLSSD", CObj(pieces(i).SlopeClass)), ("SLPSGMNTN", CObj(pieces(i).SegmentNo)))
                    If pts IsNot Nothing AndAlso i > 0 Then
                        pts.Add(PolylineData.MakeShape(esriGeometryType.esriGeometryPoint, {pieces(i).Points}, out.SpatialReference), Nothing,
                                ("SRCID", CObj(f.OID)), ("CLSFROM", CObj(pieces(i - 1).SlopeClass)), ("CLSTO", CObj(pieces(i).SlopeClass)))
                    End If
                Next
            Next
        Next
        If pts IsNot Nothing Then pIntersectFC = pts.Finish()
        Return out.Finish()
    End Function

    ''' <summary>Called by ETS_GPPolylineZChars.vb and frmZCharsWizard.vb: per polyline its vertex
    ''' count, 2D and 3D length, lowest, highest and mean Z, Z range, start and end Z, overall and
    ''' steepest slope (degrees) and bounding box; Z values rounded to pUseZ decimals, lengths to
    ''' pNumOfLen; vertices with Z at or below pthreshold count as no data. Written to a new class
    ''' at pOutputFC; with no output named and value1 False (the same shapes), written into the
    ''' input's own file.</summary>
    Public Function PolylineZCharacteristics(ByVal pInputFC As IFeatureClass, ByVal value1 As Boolean, ByVal pOutputFC As String, ByVal pUseZ As Integer, ByVal pNumOfLen As Integer, ByVal pthreshold As Double, ByRef pOutFile As String) As IFeatureClass Implements _ETS_Core.PolylineZCharacteristics
        If Not CheckZLines(pInputFC, pOutFile) Then Return Nothing
        If pUseZ < 0 OrElse pUseZ > 15 OrElse pNumOfLen < 0 OrElse pNumOfLen > 15 Then pOutFile = "The number of decimals lies outside 0 to 15." : Return Nothing
        Dim feats As List(Of IFeature) = TinData.FeaturesOf(pInputFC).ToList()
        Dim target As String = pOutputFC
        If String.IsNullOrEmpty(target) AndAlso Not value1 Then
            Dim ds As IDataset = CType(pInputFC, IDataset)
            target = System.IO.Path.Combine(ds.Workspace.PathName, ds.Name)
            StandInData.DeletePath(target)
        End If
        Dim out = PolylineData.CreateOutput(target, pInputFC, esriGeometryType.esriGeometryPolyline, pOutFile,
                                           "ID:L", "CNT:L", "LEN2D:D", "LEN3D:D", "MINZ:D", "MAXZ:D", "MEANZ:D", "MINMAX:D", "BASEZ:D", "ENDZ:D",
                                           "SLOPE:D", "MAXSLOPE:D", "MINBOXX:D", "MAXBOXX:D", "MINBOXY:D", "MAXBOXY:D")
        If out Is Nothing Then Return Nothing
        Dim rz As Func(Of Double, Object) = Function(v) If(Double.IsNaN(v), DBNull.Value, CObj(Math.Round(v, pUseZ)))
        Dim rl As Func(Of Double, Object) = Function(v) If(Double.IsNaN(v), DBNull.Value, CObj(Math.Round(v, pNumOfLen)))
        For Each f As IFeature In feats
            Dim all As New List(Of P3)
            For Each part As P3() In TinData.PartsOf(f.Shape)
                all.AddRange(part)
            Next
            Dim c As LineChars = PolylineKernels.LineCharacteristics(all, pthreshold)
            out.Add(f.Shape, f, ("ID", CObj(f.OID)), ("CNT", CObj(c.VertexCount)), ("LEN2D", rl(c.Length2D)), ("LEN3D", rl(c.Length3D)),
                    ("MINZ", rz(c.MinZ)), ("MAXZ", rz(c.MaxZ)), ("MEANZ", rz(c.MeanZ)), ("MINMAX", rz(c.MaxZ - c.MinZ)),
                    ("BASEZ", rz(c.StartZ)), ("ENDZ", rz(c.EndZ)), ("SLOPE", rz(c.Slope)), ("MAXSLOPE", rz(c.MaxSlope)),
                    ("MINBOXX", CObj(c.MinX)), ("MAXBOXX", CObj(c.MaxX)), ("MINBOXY", CObj(c.MinY)), ("MAXBOXY", CObj(c.MaxY)))
        Next
        Return out.Finish()
    End Function

    ''' <summary>Called by ETS_GPOffsetZs.vb and frmMultiplyOffsetZs.vb: a copy of the Z-aware
    ''' input with every vertex Z plus dblZValue.</summary>
    Public Function OffsetZ(ByVal inputFC As IFeatureClass, ByVal outFCSTR As String, ByVal dblZValue As Double, ByRef strStepName As String) As IFeatureClass Implements _ETS_Core.OffsetZ
        If inputFC Is Nothing Then strStepName = "No input feature class." : Return Nothing
        If Not PolylineData.HasZ(inputFC) Then strStepName = "The input has no Z values." : Return Nothing
        Return CopyLines(inputFC, outFCSTR, Function(pts) PolylineKernels.OffsetZ(pts, dblZValue), strStepName)
    End Function

    ''' <summary>Called by ETS_GPMultiplyZs.vb and frmMultiplyOffsetZs.vb: a copy of the Z-aware
    ''' input with every vertex Z times dConversionFactor.</summary>
    Public Function MultiplyZ(ByVal pInputFeatureClass As IFeatureClass, ByVal sOutputData As String, ByVal dConversionFactor As Double, ByRef sErrorMessage As String) As IFeatureClass Implements _ETS_Core.MultiplyZ
        If pInputFeatureClass Is Nothing Then sErrorMessage = "No input feature class." : Return Nothing
        If Not PolylineData.HasZ(pInputFeatureClass) Then sErrorMessage = "The input has no Z values." : Return Nothing
        Return CopyLines(pInputFeatureClass, sOutputData, Function(pts) PolylineKernels.MultiplyZ(pts, dConversionFactor), sErrorMessage)
    End Function

    ''' <summary>Called by ETS_GPMultipatchToPolygon.vb and frmMultipatchToFromPolygon.vb: the
    ''' footprint of each multipatch (the 2D union of its faces, each face triangulated in plan, so
    ''' a concave face keeps its shape) as a polygon with Z, keeping the multipatch's attributes.</summary>
    Public Function MultipatchToPolygon(ByVal multipatchClass As IFeatureClass, ByVal sOutputFeat As String, ByRef msgSTR As String) As IFeatureClass Implements _ETS_Core.MultipatchToPolygon
        If multipatchClass Is Nothing Then msgSTR = "No input feature class." : Return Nothing
        If multipatchClass.ShapeType <> esriGeometryType.esriGeometryMultiPatch AndAlso multipatchClass.ShapeType <> esriGeometryType.esriGeometryPolygon Then
            msgSTR = "The input does not hold multipatches." : Return Nothing
        End If
        Dim out = PolylineData.CreateOutput(sOutputFeat, multipatchClass, esriGeometryType.esriGeometryPolygon, msgSTR)
        If out Is Nothing Then Return Nothing
        For Each f As IFeature In TinData.FeaturesOf(multipatchClass)
            Dim tris As New List(Of P3())
            For Each face As P3() In TinData.PartsOf(f.Shape)
                Dim n As Integer = face.Length
                If n > 1 AndAlso face(0).X = face(n - 1).X AndAlso face(0).Y = face(n - 1).Y AndAlso face(0).Z = face(n - 1).Z Then n -= 1
                If n < 3 Then Continue For
                Dim plan As NetTopologySuite.Geometries.Geometry = New NetTopologySuite.Geometries.GeometryFactory().CreatePolygon(face.Take(n).Concat({face(0)}).Select(Function(v) CType(New NetTopologySuite.Geometries.CoordinateZ(v.X, v.Y, v.Z), NetTopologySuite.Geometries.Coordinate)).ToArray())
                If Not plan.IsValid Then plan = plan.Buffer(0)
                Dim pieces = NetTopologySuite.Triangulate.Polygon.PolygonTriangulator.Triangulate(plan)
                For i As Integer = 0 To pieces.NumGeometries - 1
                    tris.Add(pieces.GetGeometryN(i).Coordinates.Take(3).Select(Function(c) New P3(c.X, c.Y, c.Z)).ToArray())
                Next
            Next
            For Each poly As List(Of P3()) In TinVolumeKernels.Footprint(tris)
                out.Add(PolylineData.MakeShape(esriGeometryType.esriGeometryPolygon, poly, out.SpatialReference), f)
            Next
        Next
        Return out.Finish()
    End Function

End Class
