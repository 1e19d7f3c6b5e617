' Replacement for the missing core engine assembly ETS30_100: the engine methods of job group Analysis (JOBS.md),
' declared with the signatures their GP callers imply. Not written yet: each returns Nothing and
' says so in its ByRef message.

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Partial Public Interface _ETS_Core
    Function CutFillRaster(ByVal inputFeatureClass As IFeatureClass, ByVal surfRaster As IRaster, ByVal strRasterPath As String, ByVal strRasterFile As String, ByVal strName As String, ByVal strPaddingValue As String, ByRef strOutMessage As String) As IRasterDataset2
    Function VolumeOfRaster(ByVal pRInRst As IRaster, ByVal RDSName As String, ByVal RDSDir As String, ByVal RasterExt As String, ByVal compare_type As String, ByVal surface_level As Double, ByRef strProcMsg As String) As IRasterDataset2
    Function ViewshedRaster(ByVal featureclass As IFeatureClass, ByVal pRaster As IRaster, ByVal rsName As String, ByVal rsPath As String, ByVal rsLayerName As String, ByVal heightValue As String, ByVal minmaxRes As Double, ByVal setRadius As Boolean, ByVal minRadius As Double, ByVal maxRadius As Double, ByVal refractCoef As Double, ByRef errMsg As String) As IRasterDataset
    Function ZonalStatistics(ByVal pInFeatureClass As IFeatureClass, ByVal pRaster As IRaster, ByVal sOutputFC As String, ByVal sParam As String, ByRef sParam2 As String) As IFeatureClass
    Function ETG_ReplaceNoDataValues(ByVal strPath As String, ByVal strFileName As String, ByVal strExtension As String, ByVal cTargetSourceRaster As IRaster, ByVal cReplaceSourceRaster As IRaster, ByVal dblReplaceVal As Double, ByVal value1 As Boolean, ByRef False7 As Boolean) As IRasterDataset2
End Interface

Partial Public Class ETS_CoreClass

    ''' <summary>Called by ETS_GPRasterCutFill.vb.</summary>
    Public Function CutFillRaster(ByVal inputFeatureClass As IFeatureClass, ByVal surfRaster As IRaster, ByVal strRasterPath As String, ByVal strRasterFile As String, ByVal strName As String, ByVal strPaddingValue As String, ByRef strOutMessage As String) As IRasterDataset2 Implements _ETS_Core.CutFillRaster
        strOutMessage = ETS_CoreClass.NotWritten("CutFillRaster")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPRasterVolume.vb.</summary>
    Public Function VolumeOfRaster(ByVal pRInRst As IRaster, ByVal RDSName As String, ByVal RDSDir As String, ByVal RasterExt As String, ByVal compare_type As String, ByVal surface_level As Double, ByRef strProcMsg As String) As IRasterDataset2 Implements _ETS_Core.VolumeOfRaster
        strProcMsg = ETS_CoreClass.NotWritten("VolumeOfRaster")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPViewshed.vb.</summary>
    Public Function ViewshedRaster(ByVal featureclass As IFeatureClass, ByVal pRaster As IRaster, ByVal rsName As String, ByVal rsPath As String, ByVal rsLayerName As String, ByVal heightValue As String, ByVal minmaxRes As Double, ByVal setRadius As Boolean, ByVal minRadius As Double, ByVal maxRadius As Double, ByVal refractCoef As Double, ByRef errMsg As String) As IRasterDataset Implements _ETS_Core.ViewshedRaster
        errMsg = ETS_CoreClass.NotWritten("ViewshedRaster")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPZonalStatistics.vb.</summary>
    Public Function ZonalStatistics(ByVal pInFeatureClass As IFeatureClass, ByVal pRaster As IRaster, ByVal sOutputFC As String, ByVal sParam As String, ByRef sParam2 As String) As IFeatureClass Implements _ETS_Core.ZonalStatistics
        sParam2 = ETS_CoreClass.NotWritten("ZonalStatistics")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPReplaceNoData.vb.</summary>
    Public Function ETG_ReplaceNoDataValues(ByVal strPath As String, ByVal strFileName As String, ByVal strExtension As String, ByVal cTargetSourceRaster As IRaster, ByVal cReplaceSourceRaster As IRaster, ByVal dblReplaceVal As Double, ByVal value1 As Boolean, ByRef False7 As Boolean) As IRasterDataset2 Implements _ETS_Core.ETG_ReplaceNoDataValues
        
        Return Nothing
    End Function

End Class
