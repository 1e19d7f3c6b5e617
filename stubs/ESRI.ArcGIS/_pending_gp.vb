' Plain stand-in for ArcGIS Desktop (ArcObjects): minimal versions of types another helper owns
' (Carto map, Display symbols), written here only so the GP part builds; to be reconciled.

Namespace ESRI.ArcGIS.Carto

    Public Interface IMap
        ReadOnly Property LayerCount() As Integer
        ReadOnly Property Layer(ByVal index As Integer) As ILayer
        Sub AddLayer(ByVal layer As ILayer)
    End Interface

    Public Interface IActiveView
        Sub Refresh()
    End Interface

End Namespace

Namespace ESRI.ArcGIS.Display

    Public Interface IColor
    End Interface

    Public Interface ISimpleFillSymbol
        Property Color() As IColor
    End Interface

End Namespace
