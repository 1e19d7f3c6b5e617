' Plain stand-in for ArcGIS Desktop (ArcObjects): additions for the rasters-from-rasters dialogs
' A spatial reference of the stand-in has an XY domain and no Z or M domain.

Namespace ESRI.ArcGIS.Geometry

    Partial Public Interface ISpatialReference
        Function HasXYPrecision() As Boolean
        Function HasZPrecision() As Boolean
        Function HasMPrecision() As Boolean
    End Interface

    Partial Public MustInherit Class SpatialReferenceBase
        Public Function HasXYPrecision() As Boolean Implements ISpatialReference.HasXYPrecision
            Return True
        End Function
        Public Function HasZPrecision() As Boolean Implements ISpatialReference.HasZPrecision
            Return False
        End Function
        Public Function HasMPrecision() As Boolean Implements ISpatialReference.HasMPrecision
            Return False
        End Function
    End Class

End Namespace
