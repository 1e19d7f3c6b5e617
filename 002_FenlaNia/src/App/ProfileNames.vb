' The profile window's station marker on the map and the names the profile window reads that no
' other file holds, written from their callers.
Imports ESRI.ArcGIS.Geometry

Namespace Global.App
    Partial Module GraphicElementHelpers
        ''' <summary>Marks the station (distance along the profile line) on the map with a point
        ''' graphic named after the chart tool, replacing the earlier mark of that tool.</summary>
        Public Sub ShowStationOnMap(ByVal pPolyline As Object, ByVal station As Double, ByVal mode As String)
            Dim pCurve As ICurve = TryCast(pPolyline, ICurve)
            If pCurve Is Nothing Then Exit Sub
            Dim pPoint As IPoint = New Point
            pCurve.QueryPoint(esriSegmentExtension.esriNoExtension, station, False, pPoint)
            ETS_DeleteGraphicElements("Station" & mode, True)
            ETS_DrawPoint(pPoint, True, "Station" & mode)
        End Sub
    End Module
End Namespace

Namespace Global.App
    Public Module ProfileNames
        Public Const gstrERROR_CAPTION As String = "Error: "
    End Module

    Partial Public NotInheritable Class SettingsData
        Public Property XmajorTickWidth As Single = 1
        Public Property XminorTickWidth As Single = 1
        Public Property YmajorTickWidth As Single = 1
        Public Property YminorTickWidth As Single = 1
    End Class

    Partial Public NotInheritable Class ImageResources
        Public Shared ReadOnly Property cursorZoomIn() As Byte()
            Get
                Return BlankCursor()
            End Get
        End Property
        Public Shared ReadOnly Property cursorZoomOut() As Byte()
            Get
                Return BlankCursor()
            End Get
        End Property
        Public Shared ReadOnly Property cursorInfo() As Byte()
            Get
                Return BlankCursor()
            End Get
        End Property
        Public Shared ReadOnly Property cursorMeasure() As Byte()
            Get
                Return BlankCursor()
            End Get
        End Property
        Public Shared ReadOnly Property cursorLabel() As Byte()
            Get
                Return BlankCursor()
            End Get
        End Property
        Public Shared ReadOnly Property cursorLabelDelete() As Byte()
            Get
                Return BlankCursor()
            End Get
        End Property
    End Class
End Namespace

Namespace Global.App
    ' the statistics dialog's row captions and number format, the save-data
    ' dialog's "every surface" entry.
    Public Module ProfileStatsNames
        Public Const ET_STATISTICS As String = "Statistics"
        Public Const ET_STF_DIST_LONG As String = "Horizontal distance"
        Public Const ET_FLOW_DIST_TXT As String = "Slope distance"
        Public Const ET_STF_MINZ_TXT As String = "Minimum elevation"
        Public Const ET_STF_MAXZ_TXT As String = "Maximum elevation"
        Public Const ET_STF_ASCENT_DIST_TXT As String = "Ascent distance"
        Public Const ET_STF_DESC_DIST_TXT As String = "Descent distance"
        Public Const ET_STF_FLAT_DIST_TXT As String = "Flat distance"
        Public Const ET_STF_SLOPE_ANG_TXT As String = "Mean slope angle"
        Public Const ET_STF_MIN_ASCENT_ANG_TXT As String = "Minimum ascent angle"
        Public Const ET_STF_MAX_ASCENT_ANG_TXT As String = "Maximum ascent angle"
        Public Const ET_STF_MAX_DESCENT_ANG_TXT As String = "Maximum descent angle"
        Public Const ET_STF_GRIP_DIST_TXT As String = "Distance without elevation"
        Public Const ET_NumFormat As String = "0.00"
        Public Const ET_INF_FILE_SAVED As String = "File saved: "
        Public Const ET_INF_FILE_SAVE_FAILED As String = "The file could not be saved: "
    End Module
End Namespace

' the save-data dialog's "every surface" entry.
Public Module ETConstant
    Public Const EMPTY_SURFACE_NAME As String = "<All surfaces>"
End Module

' the project dialog's layer states and project types.
Public Module ETG
    Public Const STAT_IMPORTED_OK As String = "Imported"
    Public Const STAT_IMPORTED_ERROR As String = "Not found"
    Public Const PROJECT_TYPE_NEW As String = "New"
End Module

Namespace Global.App
    ' written from frmETS_OpenProject, its one caller.
    Partial Module SurfaceLayerHelpers
        ''' <summary>The numeric profile ID a new project's database ID (its first layer's name)
        ''' stands for; -1000000000.0 when the name is no number, so no ID can be made from it.</summary>
        Public Function ET_ConvertToID(ByVal dbID As String, ByVal startPoint As ESRI.ArcGIS.Geometry.IPoint) As Double
            Dim d As Double
            If Double.TryParse(dbID, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then Return d
            Return -1000000000.0
        End Function
    End Module
End Namespace

' the save dialog title of the profile's "save to a new layer".
Partial Public Module ETHelperFunctions
    Public Const ability_createfeature As String = "Save profile points as feature class"
End Module

' the texts the profile-on-map dialog reads by key (line styles in the order of
' the map's line styles, its messages, the tag field of exported graphics), the culture its
' numbers are shown in, and the folder code of the last export.
Partial Public Module ETHelperFunctions
    Public ReadOnly m_RM_Options As New KeyedTexts(New Dictionary(Of String, String) From {
        {"ETS_OP_005", "Solid"}, {"ETS_OP_006", "Dash"}, {"ETS_OP_007", "Dot"},
        {"ETS_OP_034", "Dash Dot"}, {"ETS_OP_035", "Dash Dot Dot"}, {"ETS_OP_000", "None"}})
    Public ReadOnly m_RM_Controls As New KeyedTexts(New Dictionary(Of String, String) From {
        {"ETS_MSG_505", "Graphics saved to layer: "}, {"ETS_MSG_512", "Error: "}})
    Public ReadOnly m_FieldNames As New KeyedTexts(New Dictionary(Of String, String) From {
        {"ETS_FN_001", "GrLayer"}})
    Public ReadOnly g_oc As New NumberCulture
    Public m_LastExportFolderCode As String = String.Empty

    ''' <summary>Texts by key; the key itself where none is written.</summary>
    Public Class KeyedTexts
        Private ReadOnly m_texts As Dictionary(Of String, String)
        Public Sub New(ByVal texts As Dictionary(Of String, String))
            m_texts = texts
        End Sub
        Public Function GetString(ByVal key As String) As String
            Dim s As String = Nothing
            If m_texts.TryGetValue(key, s) Then Return s
            Return key
        End Function
    End Class

    ''' <summary>The culture numbers are shown and read in: the user's.</summary>
    Public Class NumberCulture
        Public Function GetCulture() As Globalization.CultureInfo
            Return Globalization.CultureInfo.CurrentCulture
        End Function
    End Class
End Module

Namespace Global.App
    ' what the profile-on-layout dialog reads: its log texts (": " and the method
    ' the entry comes from), its label brackets, the number format of distances, and the profile
    ' and intersection types it draws, which are the chart's own type names.
    Public Module ProfileLayoutNames
        Public Const gcsError1 As String = "Error: "
        Public Const gcsOpenBr As String = "("
        Public Const gcsCloseBr As String = ")"
        Public Const gcsNoData As String = "No Data"
        Public Const gcsAbove As String = "Above"
        Public Const gcsFormatDists As String = "F"
        Public ReadOnly gcsPoints As String = StringTable.sw(41281)
        Public ReadOnly gcsLines As String = StringTable.sw(41292)
        Public ReadOnly gcsBars As String = StringTable.sw(41301)
        Public ReadOnly gcsPolylines As String = StringTable.sw(41308)
        Public Const gcsMsg14 As String = ": New"
        Public Const gcsMsg15 As String = ": cmdPreview_Click"
        Public Const gcsMsg16 As String = ": Draw_Profile_Line"
        Public Const gcsMsg17 As String = ": DrawHGrids"
        Public Const gcsMsg18 As String = ": DrawVGrids"
        Public Const gcsMsg19 As String = ": DrawProfile"
        Public Const gcsMsg20 As String = ": DrawInterProfile"
        Public Const gcsMsg21 As String = ": DrawPPProfile"
        Public Const gcsMsg22 As String = ": DrawViewshed"
        Public Const gcsMsg23 As String = ": fillSymToFillSymbol"
        Public Const gcsMsg24 As String = ": fillSymToFillSymbol"
        Public Const gcsMsg25 As String = ": lineSymToLineSymbol"
        Public Const gcsMsg26 As String = ": lineSymToLineSymbol"
        Public Const gcsMsg27 As String = ": PointSymToPointSym"
        Public Const gcsMsg28 As String = ": PointSymToPointSym"
        Public Const gcsMsg29 As String = ": LabelFillSym"
        Public Const gcsMsg30 As String = ": TextSymToTextSym"
        Public Const gcsMsg31 As String = ": getDataframeScale"
    End Module
End Namespace
