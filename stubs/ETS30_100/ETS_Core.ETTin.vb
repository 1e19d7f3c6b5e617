' Replacement for the missing core engine assembly ETS30_100: the engine methods of group ETTin,
' declared with the signatures their GP callers imply. An ET TIN is a PolygonZ feature class, one
' triangle a polygon; each method reads its triangles and hands them to the shared triangle-list
' work in EngineData.Tins.vb (which the Esri TIN methods can use too). On failure: Nothing, with the
' reason in the ByRef message.

Imports System.Collections.Generic
Imports System.Linq
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Partial Public Interface _ETS_Core
    Function BuildETTin(ByVal inputFeatureLayer As IFeatureClass, ByVal sName As String, ByVal sPath As String, ByRef outString As String) As IFeatureClass
    Function AnalyzeETTin(ByVal tinLayer As IFeatureClass, ByVal sPolygonName As String, ByVal value1 As Boolean, ByVal True3 As Boolean, ByVal True4 As Boolean, ByVal True5 As Boolean, ByVal domAngle As Double, ByVal zenithAngle As Double, ByVal True8 As Boolean, ByRef strResultMsg As String) As IFeatureClass
    Function SlopeFromETTin(ByVal ipFClass As IFeatureClass, ByVal strOutFClass As String, ByVal vClassbreaks As Object, ByVal blnSlopePercent As Boolean, ByRef strPath As String) As IFeatureClass
    Function AspectFromETTin(ByVal fcInTin As IFeatureClass, ByVal outFeatureCoverName As String, ByRef errorReport As String) As IFeatureClass
    Function EdgesFromETTin(ByVal pInputLayer As IFeatureClass, ByVal strWorkname As String, ByVal bOptimize As Boolean, ByRef strError As String) As IFeatureClass
    Function NodesFromETTin(ByVal pInputFClass As IFeatureClass, ByVal sOutNodesFCLass As String, ByVal bStandAlone As Boolean, ByRef sLogFile As String) As IFeatureClass
    Function PeaksAndSinksFromETTin(ByVal inputFCPoint As IFeatureClass, ByVal outFCName As String, ByVal treatFlatAsAPeak As Boolean, ByVal addXY As Boolean, ByRef message_not_used As String) As IFeatureClass
    Function InterpolateContoursETTin(ByVal InputTIN As IFeatureClass, ByVal strOutputContoursName As String, ByVal dInterval As Double, ByVal dContAttr As Double, ByVal arg4 As Object, ByVal bIndex As Boolean, ByRef strReturnMessage As String, Optional ByVal bForceZ As Boolean = False) As IFeatureClass
    Function VolumeOfETTin(ByVal opFeatArea As IFeatureClass, ByVal dZvalue As Double, ByRef dAreaAbove As Double, ByRef dVolumeAbove As Double, ByRef dAreaBelow As Double, ByRef dVolumeBelow As Double, ByRef sInfo As String) As Boolean
    Function VolumeOfPolygonsETTin(ByVal pFeatureClassBase As IFeatureClass, ByVal pFeatureClassSheet As IFeatureClass, ByVal resultLayer As String, ByVal plVertical As Double, ByVal sHc As String, ByRef sOut As String) As IFeatureClass
    Function CutFillETTin(ByVal polygons As IFeatureClass, ByVal tinFC As IFeatureClass, ByVal strOutFeatClass As String, ByVal dLayerHeight As Double, ByVal heightField As String, ByRef strMsg As String) As IFeatureClass
    Function VisibilityETTin(ByVal pfcBuffer As IFeatureClass, ByVal pToPointFC As IFeatureClass, ByVal pFromPointFC As IFeatureClass, ByVal lyrOutput As String, ByVal ToBasefieldName As String, ByVal FromBasefieldName As String, ByVal bo1 As Boolean, ByVal ds As Double, ByVal dsFactor As Double, ByRef oname As String) As IFeatureClass
    Function PolygonToMultipatchETTin(ByVal inFeatureClass As IFeatureClass, ByVal surfaceFeatureClass As IFeatureClass, ByVal outPutPath As String, ByRef message2 As String) As IFeatureClass
    Function Polygon3DCharsETTin(ByVal pPolygonFC As IFeatureClass, ByVal pInFeatureClass As IFeatureClass, ByVal strOutTinFC As String, ByRef strMsgBreak As String) As IFeatureClass
    Function FeaturesTo3DETTin(ByVal fcInput As IFeatureClass, ByVal tinFC As IFeatureClass, ByVal outName As String, ByVal ownVerticesOnly As Boolean, ByRef message As String) As IFeatureClass
End Interface

Partial Public Class ETS_CoreClass

    ''' <summary>Runs a job, turning an exception into Nothing and its message.</summary>
    Private Shared Function Guard(Of T)(ByVal job As Func(Of T), ByVal name As String, ByRef msg As String) As T
        Try
            msg = String.Empty
            Return job()
        Catch ex As Exception
            msg = name & ": " & ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>The triangles of an ET TIN; throws when it holds none.</summary>
    Private Shared Function ETTriangles(ByVal tin As IFeatureClass) As List(Of P3())
        If tin Is Nothing Then Throw New ArgumentException("no TIN feature class given")
        Dim tris As List(Of P3()) = TinData.TrianglesOfETTin(tin)
        If tris.Count = 0 Then Throw New ArgumentException("the TIN feature class holds no triangles")
        Return tris
    End Function

    ''' <summary>Called by ETS_GPBuildTIN.vb: Delaunay triangulation of every vertex of the input
    ''' features, Z from the field named sPath when the class has it, else the vertex Z.</summary>
    Public Function BuildETTin(ByVal inputFeatureLayer As IFeatureClass, ByVal sName As String, ByVal sPath As String, ByRef outString As String) As IFeatureClass Implements _ETS_Core.BuildETTin
        Return Guard(Function()
                         If inputFeatureLayer Is Nothing Then Throw New ArgumentException("no input features given")
                         Dim zField As Integer = If(String.IsNullOrEmpty(sPath), -1, inputFeatureLayer.FindField(sPath))
                         Dim pts As New List(Of P3)
                         For Each f As IFeature In TinData.FeaturesOf(inputFeatureLayer)
                             Dim z As Double = If(zField >= 0, TinData.NumberOf(f, sPath, Double.NaN), Double.NaN)
                             For Each part As P3() In TinData.PartsOf(f.Shape)
                                 For Each v As P3 In part
                                     pts.Add(If(zField >= 0, New P3(v.X, v.Y, z), v))
                                 Next
                             Next
                         Next
                         Dim tris As List(Of P3()) = TinKernels.BuildTin(pts)
                         If tris.Count = 0 Then Throw New ArgumentException("fewer than three distinct points with heights")
                         Return TinData.WriteTriangles(tris, TinData.OutputPath(sName, inputFeatureLayer), EngineData.SpatialReferenceOf(inputFeatureLayer))
                     End Function, "BuildETTin", outString)
    End Function

    ''' <summary>Called by ETS_GPAnalyzeTIN.vb and frmAnalizeTINWizard.vb: per-triangle
    ''' characteristics as EsriTIN2TIN writes them: elevation, slope, aspect, hillshade (lit from
    ''' azimuth domAngle and altitude zenithAngle) and area, each when its flag is set.</summary>
    Public Function AnalyzeETTin(ByVal tinLayer As IFeatureClass, ByVal sPolygonName As String, ByVal value1 As Boolean, ByVal True3 As Boolean, ByVal True4 As Boolean, ByVal True5 As Boolean, ByVal domAngle As Double, ByVal zenithAngle As Double, ByVal True8 As Boolean, ByRef strResultMsg As String) As IFeatureClass Implements _ETS_Core.AnalyzeETTin
        Return Guard(Function() TinJobs.TrianglesAsPolygons(ETTriangles(tinLayer), EngineData.SpatialReferenceOf(tinLayer), TinData.OutputPath(sPolygonName, tinLayer),
                                                            value1, True3, True4, True5, domAngle, zenithAngle, True8),
                     "AnalyzeETTin", strResultMsg)
    End Function

    ''' <summary>Called by ETS_GPSlopeFromPolygonZTIN.vb: slope per triangle (percent or degrees)
    ''' classed by the breaks (ascending upper bounds).</summary>
    Public Function SlopeFromETTin(ByVal ipFClass As IFeatureClass, ByVal strOutFClass As String, ByVal vClassbreaks As Object, ByVal blnSlopePercent As Boolean, ByRef strPath As String) As IFeatureClass Implements _ETS_Core.SlopeFromETTin
        Return Guard(Function()
                         Dim breaks As List(Of Double) = Nothing
                         If TypeOf vClassbreaks Is System.Collections.IEnumerable AndAlso Not TypeOf vClassbreaks Is String Then
                             breaks = CType(vClassbreaks, System.Collections.IEnumerable).Cast(Of Object)().Select(Function(o) CDbl(o)).OrderBy(Function(b) b).ToList()
                         End If
                         Return TinData.SlopeTriangles(ETTriangles(ipFClass), TinData.OutputPath(strOutFClass, ipFClass), EngineData.SpatialReferenceOf(ipFClass), breaks, blnSlopePercent)
                     End Function, "SlopeFromETTin", strPath)
    End Function

    ''' <summary>Called by ETS_GPAspectFromPolygonZTIN.vb: aspect per triangle.</summary>
    Public Function AspectFromETTin(ByVal fcInTin As IFeatureClass, ByVal outFeatureCoverName As String, ByRef errorReport As String) As IFeatureClass Implements _ETS_Core.AspectFromETTin
        Return Guard(Function() TinData.AspectTriangles(ETTriangles(fcInTin), TinData.OutputPath(outFeatureCoverName, fcInTin), EngineData.SpatialReferenceOf(fcInTin)),
                     "AspectFromETTin", errorReport)
    End Function

    ''' <summary>Called by ETS_GPEdgesPolygonZTIN.vb: the edges; optimized, each shared edge once.</summary>
    Public Function EdgesFromETTin(ByVal pInputLayer As IFeatureClass, ByVal strWorkname As String, ByVal bOptimize As Boolean, ByRef strError As String) As IFeatureClass Implements _ETS_Core.EdgesFromETTin
        Return Guard(Function() TinData.EdgeLines(ETTriangles(pInputLayer), TinData.OutputPath(strWorkname, pInputLayer), EngineData.SpatialReferenceOf(pInputLayer), bOptimize),
                     "EdgesFromETTin", strError)
    End Function

    ''' <summary>Called by ETS_GPNodesPolygonZTIN.vb: the nodes; standalone, each node once (not
    ''' once for every triangle that holds it).</summary>
    Public Function NodesFromETTin(ByVal pInputFClass As IFeatureClass, ByVal sOutNodesFCLass As String, ByVal bStandAlone As Boolean, ByRef sLogFile As String) As IFeatureClass Implements _ETS_Core.NodesFromETTin
        Return Guard(Function() TinData.NodePoints(ETTriangles(pInputFClass), TinData.OutputPath(sOutNodesFCLass, pInputFClass), EngineData.SpatialReferenceOf(pInputFClass), bStandAlone),
                     "NodesFromETTin", sLogFile)
    End Function

    ''' <summary>Called by ETS_GPPeaksAndSinksPolygonZTIN.vb.</summary>
    Public Function PeaksAndSinksFromETTin(ByVal inputFCPoint As IFeatureClass, ByVal outFCName As String, ByVal treatFlatAsAPeak As Boolean, ByVal addXY As Boolean, ByRef message_not_used As String) As IFeatureClass Implements _ETS_Core.PeaksAndSinksFromETTin
        Return Guard(Function() TinData.PeakSinkPoints(ETTriangles(inputFCPoint), TinData.OutputPath(outFCName, inputFCPoint), EngineData.SpatialReferenceOf(inputFCPoint), treatFlatAsAPeak, addXY),
                     "PeaksAndSinksFromETTin", message_not_used)
    End Function

    ''' <summary>Called by ETS_GPContoursFromPolygonZTIN.vb and frmInterpolateContours.vb: contours at
    ''' dContAttr (the base) + k * dInterval, index contours when bIndex, smoothed by arg4 passes (the
    ''' dialog's tolerance; 0 from the tool), Z 0 with bForceZ.</summary>
    Public Function InterpolateContoursETTin(ByVal InputTIN As IFeatureClass, ByVal strOutputContoursName As String, ByVal dInterval As Double, ByVal dContAttr As Double, ByVal arg4 As Object, ByVal bIndex As Boolean, ByRef strReturnMessage As String, Optional ByVal bForceZ As Boolean = False) As IFeatureClass Implements _ETS_Core.InterpolateContoursETTin
        Return Guard(Function() TinData.ContourLines(ETTriangles(InputTIN), TinData.OutputPath(strOutputContoursName, InputTIN), EngineData.SpatialReferenceOf(InputTIN), dInterval, dContAttr, bIndex, CInt(arg4), bForceZ),
                     "InterpolateContoursETTin", strReturnMessage)
    End Function

    ''' <summary>Called by ETS_GPVolumeOfPolygonZTIN.vb: 2D areas and volumes of the whole TIN
    ''' above and below the height.</summary>
    Public Function VolumeOfETTin(ByVal opFeatArea As IFeatureClass, ByVal dZvalue As Double, ByRef dAreaAbove As Double, ByRef dVolumeAbove As Double, ByRef dAreaBelow As Double, ByRef dVolumeBelow As Double, ByRef sInfo As String) As Boolean Implements _ETS_Core.VolumeOfETTin
        Dim v As LevelVolume
        Try
            sInfo = String.Empty
            v = TinVolumeKernels.VolumeAgainstLevel(ETTriangles(opFeatArea), dZvalue)
        Catch ex As Exception
            sInfo = "VolumeOfETTin: " & ex.Message
            Return False
        End Try
        dAreaAbove = v.Area2DAbove : dVolumeAbove = v.VolumeAbove
        dAreaBelow = v.Area2DBelow : dVolumeBelow = v.VolumeBelow
        Return True
    End Function

    ''' <summary>Called by ETS_GPVolumeOfPolygonsPolygonZTIN.vb and frmETS_VolumeForPolygons: per base
    ''' polygon, the volumes of the sheet (the TIN) inside it above and below the polygon's height
    ''' (field sHc, else plVertical).</summary>
    Public Function VolumeOfPolygonsETTin(ByVal pFeatureClassBase As IFeatureClass, ByVal pFeatureClassSheet As IFeatureClass, ByVal resultLayer As String, ByVal plVertical As Double, ByVal sHc As String, ByRef sOut As String) As IFeatureClass Implements _ETS_Core.VolumeOfPolygonsETTin
        Return Guard(Function() TinData.VolumesInPolygons(ETTriangles(pFeatureClassSheet), pFeatureClassBase, TinData.OutputPath(resultLayer, pFeatureClassBase), plVertical, sHc, False),
                     "VolumeOfPolygonsETTin", sOut)
    End Function

    ''' <summary>Called by ETS_GPCutFillPolygonZTIN.vb: per polygon, cut (TIN above the polygon's
    ''' height, field heightField, else dLayerHeight), fill (below) and their difference.</summary>
    Public Function CutFillETTin(ByVal polygons As IFeatureClass, ByVal tinFC As IFeatureClass, ByVal strOutFeatClass As String, ByVal dLayerHeight As Double, ByVal heightField As String, ByRef strMsg As String) As IFeatureClass Implements _ETS_Core.CutFillETTin
        Return Guard(Function() TinData.VolumesInPolygons(ETTriangles(tinFC), polygons, TinData.OutputPath(strOutFeatClass, polygons), dLayerHeight, heightField, True),
                     "CutFillETTin", strMsg)
    End Function

    ''' <summary>Called by ETS_GPVisibilityPolygonZTIN.vb and frmETS_Visibility: sight lines from each
    ''' observer (the first point class, offset field ToBasefieldName) to each target (the second,
    ''' FromBasefieldName) over the TIN, with earth curvature when bo1 (refraction ds, radius factor dsFactor).</summary>
    Public Function VisibilityETTin(ByVal pfcBuffer As IFeatureClass, ByVal pToPointFC As IFeatureClass, ByVal pFromPointFC As IFeatureClass, ByVal lyrOutput As String, ByVal ToBasefieldName As String, ByVal FromBasefieldName As String, ByVal bo1 As Boolean, ByVal ds As Double, ByVal dsFactor As Double, ByRef oname As String) As IFeatureClass Implements _ETS_Core.VisibilityETTin
        Return Guard(Function()
                         If pToPointFC Is Nothing OrElse pFromPointFC Is Nothing Then Throw New ArgumentException("observer or target points missing")
                         Return TinData.SightLines(ETTriangles(pfcBuffer), pToPointFC, pFromPointFC, TinData.OutputPath(lyrOutput, pToPointFC),
                                                       ToBasefieldName, FromBasefieldName, bo1, ds, dsFactor)
                     End Function, "VisibilityETTin", oname)
    End Function

    ''' <summary>Called by ETS_GPPolygonToMultipatchPolygonZTIN.vb: as PolygonToMultipatchEsriTin.</summary>
    Public Function PolygonToMultipatchETTin(ByVal inFeatureClass As IFeatureClass, ByVal surfaceFeatureClass As IFeatureClass, ByVal outPutPath As String, ByRef message2 As String) As IFeatureClass Implements _ETS_Core.PolygonToMultipatchETTin
        Return Guard(Function() TinJobs.DrapedMultipatch(ETTriangles(surfaceFeatureClass), inFeatureClass, TinData.OutputPath(outPutPath, inFeatureClass)),
                     "PolygonToMultipatchETTin", message2)
    End Function

    ''' <summary>Called by ETS_GPPolygon3dCharsPolygonZTIN.vb: pInFeatureClass is the TIN.</summary>
    Public Function Polygon3DCharsETTin(ByVal pPolygonFC As IFeatureClass, ByVal pInFeatureClass As IFeatureClass, ByVal strOutTinFC As String, ByRef strMsgBreak As String) As IFeatureClass Implements _ETS_Core.Polygon3DCharsETTin
        Return Guard(Function() TinData.Polygon3DChars(ETTriangles(pInFeatureClass), pPolygonFC, TinData.OutputPath(strOutTinFC, pPolygonFC)),
                     "Polygon3DCharsETTin", strMsgBreak)
    End Function

    ''' <summary>Called by ETS_GPFeaturesTo3DPolygonZTIN.vb.</summary>
    Public Function FeaturesTo3DETTin(ByVal fcInput As IFeatureClass, ByVal tinFC As IFeatureClass, ByVal outName As String, ByVal ownVerticesOnly As Boolean, ByRef message As String) As IFeatureClass Implements _ETS_Core.FeaturesTo3DETTin
        Return Guard(Function() TinData.FeaturesTo3D(ETTriangles(tinFC), fcInput, TinData.OutputPath(outName, fcInput), ownVerticesOnly),
                     "FeaturesTo3DETTin", message)
    End Function

End Class
