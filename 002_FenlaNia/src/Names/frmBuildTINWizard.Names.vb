' The named values of frmBuildTINWizard, written from their callers: the layer-list key it passes
' to App.LayerFinder (LayerFinder's own value), its captions, messages and help topic.
Public Module frmBuildTINWizard_Names

    ''' <summary>Layer-list key: point or polyline layers (the spots a TIN is built from).</summary>
    Public ReadOnly c0048 As String = gETSpotPolyLayerType_CNA

    Public Const c0259 As String = "The coordinate system is unknown. A planar system is assumed."
    Public Const c0260 As String = "There is no point or polyline layer in the map."
    Public Const c9098 As String = "No layers"
    Public Const c0074 As String = "Build TIN"
    ''' <summary>Help topic of the build TIN dialog.</summary>
    Public Const c0039 As String = "ETHelp.HLP<BuildTIN>"
    Public Const c0229 As String = "Do you want to cancel?"
    Public Const c0072 As String = "Could not overwrite the existing layer "
    Public Const c0073 As String = "; check whether it is in use."
    Public Const c0114 As String = "Points"
    Public Const c0529 As String = "Starting Build TIN"
    Public Const c0443 As String = "The TIN was built."
    Public Const c0444 As String = "Build TIN done"
    Public Const c0446 As String = "Build TIN failed"
    Public Const c0451 As String = "----"
    Public Const c0452 As String = "No TIN was built."
    Public Const c0261 As String = "Choose an input layer first."
    ''' <summary>Caption of the output chooser.</summary>
    Public Const c9099 As String = "Output TIN feature class"

End Module
