' The named texts and keys of frmETS_Visibility (module Localization), written from their
' callers: the layer-list keys and surface types it passes to and compares with App.LayerFinder's
' answers (LayerFinder's own values), its captions and messages.
Public Module Localization

    ''' <summary>Layer-list key of the observer and target layers: point layers.</summary>
    Public ReadOnly sw_Location1 As String = gETSpotLayerType_CNA
    ''' <summary>Layer-list key of the surfaces: Esri TIN and polygon Z TIN (ET TIN) layers.</summary>
    Public ReadOnly sw_Reference_surface As String = gETOverviewBreakType
    ''' <summary>Surface type of an Esri TIN layer.</summary>
    Public ReadOnly SurfaceType_TIN As String = gETBreakDelineateType
    ''' <summary>Surface type of an ET TIN (polygon Z TIN) layer.</summary>
    Public ReadOnly SurfaceType_ET_GeoTIN As String = gETTINBREAKAREA

    Public Const sw_Visibility As String = "Visibility"
    Public Const sw_VisibilitySurfaceDesc As String = "Finds the parts of the sight lines from each observer to each target that are visible and hidden over the TIN surface."
    Public Const sw_Noobserver_point As String = "There are no point or TIN layers in the map."
    Public Const Msgbox_Infomation_text As String = "Information"
    Public Const Msgbox_Warning_text As String = "Warning"
    Public Const sw_Form_initialization_problem As String = "Some layers have an unknown coordinate system; a planar system is assumed."
    Public Const sw_NoReferenceSurfaces As String = "Some surfaces have an unknown coordinate system and are not listed."
    Public Const sw_CancelTheForm As String = "Do you want to cancel?"
    Public Const sw_QuitForm As String = "Cancel"
    Public Const Info_COPY_Original_Shape As String = "Starting visibility"
    Public Const msgbox_VIS_End As String = "The visibility lines were written."
    Public Const msgbox_TviOn As String = "No visibility lines were written."
    Public Const Warning_VIS_Process As String = "Visibility failed"
    Public Const msgbox_GenerateLayers As String = "Choose the observer, target and surface layers first."
    ''' <summary>Caption of the output chooser.</summary>
    Public Const Result_ETS_vL As String = "Output visibility feature class"

End Module
