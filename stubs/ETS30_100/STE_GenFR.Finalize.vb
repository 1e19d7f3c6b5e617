' Stand-in for the licence component of the missing engine assembly ETS30_100 (addition):
' ETS_Finalize2, which the raster calculator calls on each finished raster. Like the rest of
' this licence server stand-in it grants nothing: it leaves the dataset as it is and answers False.

Partial Public Interface _STE_GenFR
    Function ETS_Finalize2(ByVal pRDS As ESRI.ArcGIS.Geodatabase.IRasterDataset2) As Boolean
End Interface

Partial Public Class STE_GenFRClass
    ''' <summary>Grants nothing: the dataset stays as written, the answer is False.</summary>
    Public Function ETS_Finalize2(ByVal pRDS As ESRI.ArcGIS.Geodatabase.IRasterDataset2) As Boolean Implements _STE_GenFR.ETS_Finalize2
        Return False
    End Function
End Class
