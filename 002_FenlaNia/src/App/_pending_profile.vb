' TEMPORARY (profile branch): minimal versions of members the profile window needs before their
' files are in the build. Only the members the profile files call. The lead replaces every piece
' with the owners' versions at merge, then deletes this file.
' The profile window's dialogs still out of the build come first.
Public Class frmETS_AddLayer
    Inherits System.Windows.Forms.Form
    Public profNames As List(Of String)
    Public layerNames As List(Of String)
    Public displayType As String
    Public defList As New List(Of FenlaNia.ZalsaZo.graphDefinition)
    Friend cmbLay, cmbSurface, FieldListCombo, RecordTypeCombo As New System.Windows.Forms.ComboBox
    Friend BufferTextBox As New System.Windows.Forms.TextBox
    Friend StackedCheck As New System.Windows.Forms.CheckBox
End Class
Public Class frmETS_SaveInLayer
    Inherits System.Windows.Forms.Form
    Public pPolyline As ESRI.ArcGIS.Geometry.IPolyline
    Friend LayerLabel As New System.Windows.Forms.Label
    Friend SurfaceComboBox As New System.Windows.Forms.ComboBox
    Public Sub New(ByRef mainForm As frmETS_Profile)
    End Sub
End Class
Public Class frmETS_SaveNewLayer
    Inherits System.Windows.Forms.Form
    Public pPolyline As ESRI.ArcGIS.Geometry.IPolyline
    Friend SurfaceComboBox As New System.Windows.Forms.ComboBox
    Public Sub New(ByRef mainForm As frmETS_Profile)
    End Sub
End Class
Public Class frmETS_InterLineOptions
    Inherits System.Windows.Forms.Form
    Public Sub New(ByRef mainForm As frmETS_Profile)
    End Sub
    Public Sub initInterLineProperties(ByRef pProfileSym As FenlaNia.ZalsaZo.profileSymbology)
    End Sub
End Class
Public Class frmETS_PointPointOptions
    Inherits System.Windows.Forms.Form
    Public Sub New(ByRef mainForm As frmETS_Profile, ByVal profName As String)
    End Sub
End Class
Public Class frmETS_ProfileOnView
    Inherits System.Windows.Forms.Form
    Public pPolyline As ESRI.ArcGIS.Geometry.IPolyline
    Friend cmbSurface As New System.Windows.Forms.ComboBox
    Public Sub New(ByRef mainForm As frmETS_Profile)
    End Sub
End Class
Public Class frmETS_ProfileOnLayout
    Inherits System.Windows.Forms.Form
    Public pPolyline As ESRI.ArcGIS.Geometry.IPolyline
    Public Sub New(ByRef mainForm As frmETS_Profile)
    End Sub
End Class
Public Class frmETS_OpenProject
    Inherits System.Windows.Forms.Form
    Friend FileNameTextBox As New System.Windows.Forms.TextBox
    Public Sub New(ByRef mainForm As frmETS_Profile)
    End Sub
End Class

' TEMPORARY: the profile window's station marker on the map, which no file holds yet.
Namespace Global.App
    Partial Module GraphicElementHelpers
        Public Sub ShowStationOnMap(ByVal pPolyline As Object, ByVal station As Double, ByVal mode As String)
        End Sub
    End Module
End Namespace

Namespace Global.App
    ' PENDING (names/cmds): the names the profile window reads and no file holds yet.
    Public Module ProfileNames_Pending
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
    ' PENDING (names): the statistics dialog's row captions and number format, the save-data
    ' dialog's "every surface" entry.
    Public Module ProfileStatsNames_Pending
        Public Const ET_STATISTICS As String = "Statistics"
        Public Const ET_STF_DIST_LONG As String = "Elevation change"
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

' PENDING (names): the save-data dialog's "every surface" entry.
Public Module ETConstant
    Public Const EMPTY_SURFACE_NAME As String = "<All surfaces>"
End Module

' PENDING (names): the project dialog's layer states and project types.
Public Module ETG
    Public Const STAT_IMPORTED_OK As String = "Imported"
    Public Const STAT_IMPORTED_ERROR As String = "Not found"
    Public Const PROJECT_TYPE_NEW As String = "New"
End Module
