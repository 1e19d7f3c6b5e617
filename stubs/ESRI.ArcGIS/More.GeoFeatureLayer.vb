' Plain stand-in for ArcGIS Desktop (ArcObjects): additions for polylines and Z
' values): the feature layer's renderer-side interface that frmZCharsWizard declares.

Namespace ESRI.ArcGIS.Carto

    ''' <summary>A feature layer seen from its drawing side; the stand-in draws nothing, so it adds no member.</summary>
    Public Interface IGeoFeatureLayer
        Inherits IFeatureLayer
    End Interface

End Namespace
