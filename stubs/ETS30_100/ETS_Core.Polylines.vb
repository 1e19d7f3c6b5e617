' Replacement for the missing core engine assembly ETS30_100: the engine methods of job group Polylines (JOBS.md),
' declared with the signatures their GP callers imply. Not written yet: each returns Nothing and
' says so in its ByRef message.

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Partial Public Interface _ETS_Core
    Function CleanSpikes(ByVal pFCInUnsplinedLine As IFeatureClass, ByVal sOutputPath As String, ByVal ZSpikeHeight As Double, ByVal DescriptiveCriterion As Boolean, ByVal ZSpikeDistance As Double, ByRef sMessage As String) As IFeatureClass
    Function PolylineZCharacteristics(ByVal pInputFC As IFeatureClass, ByVal value1 As Boolean, ByVal pOutputFC As String, ByVal pUseZ As Integer, ByVal pNumOfLen As Integer, ByVal pthreshold As Double, ByRef pOutFile As String) As IFeatureClass
    Function OffsetZ(ByVal inputFC As IFeatureClass, ByVal outFCSTR As String, ByVal dblZValue As Double, ByRef strStepName As String) As IFeatureClass
    Function MultiplyZ(ByVal pInputFeatureClass As IFeatureClass, ByVal sOutputData As String, ByVal dConversionFactor As Double, ByRef sErrorMessage As String) As IFeatureClass
    Function MultipatchToPolygon(ByVal multipatchClass As IFeatureClass, ByVal sOutputFeat As String, ByRef msgSTR As String) As IFeatureClass
End Interface

Partial Public Class ETS_CoreClass

    ''' <summary>Called by ETS_GPCleanPolylineZSpikes.vb.</summary>
    Public Function CleanSpikes(ByVal pFCInUnsplinedLine As IFeatureClass, ByVal sOutputPath As String, ByVal ZSpikeHeight As Double, ByVal DescriptiveCriterion As Boolean, ByVal ZSpikeDistance As Double, ByRef sMessage As String) As IFeatureClass Implements _ETS_Core.CleanSpikes
        sMessage = ETS_CoreClass.NotWritten("CleanSpikes")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPPolylineZChars.vb.</summary>
    Public Function PolylineZCharacteristics(ByVal pInputFC As IFeatureClass, ByVal value1 As Boolean, ByVal pOutputFC As String, ByVal pUseZ As Integer, ByVal pNumOfLen As Integer, ByVal pthreshold As Double, ByRef pOutFile As String) As IFeatureClass Implements _ETS_Core.PolylineZCharacteristics
        pOutFile = ETS_CoreClass.NotWritten("PolylineZCharacteristics")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPOffsetZs.vb.</summary>
    Public Function OffsetZ(ByVal inputFC As IFeatureClass, ByVal outFCSTR As String, ByVal dblZValue As Double, ByRef strStepName As String) As IFeatureClass Implements _ETS_Core.OffsetZ
        strStepName = ETS_CoreClass.NotWritten("OffsetZ")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPMultiplyZs.vb.</summary>
    Public Function MultiplyZ(ByVal pInputFeatureClass As IFeatureClass, ByVal sOutputData As String, ByVal dConversionFactor As Double, ByRef sErrorMessage As String) As IFeatureClass Implements _ETS_Core.MultiplyZ
        sErrorMessage = ETS_CoreClass.NotWritten("MultiplyZ")
        Return Nothing
    End Function

    ''' <summary>Called by ETS_GPMultipatchToPolygon.vb.</summary>
    Public Function MultipatchToPolygon(ByVal multipatchClass As IFeatureClass, ByVal sOutputFeat As String, ByRef msgSTR As String) As IFeatureClass Implements _ETS_Core.MultipatchToPolygon
        msgSTR = ETS_CoreClass.NotWritten("MultipatchToPolygon")
        Return Nothing
    End Function

End Class
