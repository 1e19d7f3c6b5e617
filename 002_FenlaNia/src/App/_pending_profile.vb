' TEMPORARY (profile branch): minimal versions of App members that other helpers own (the app helper
' brings LayerFinder in) and that the profile window needs before those land. Only the members the
' profile files call. The lead replaces every piece with the owners' versions at merge, then deletes
' this file.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ArcMapUI

Namespace Global.App



End Namespace

' TEMPORARY (profile branch): its own dialogs and map-drawing helpers whose files are not in the
' build yet (they need more of the ArcObjects stand-in); each piece is dropped as its file comes in.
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

' TEMPORARY (map and profile branches, joined): GraphicElementHelpers' drawing of texts, symbols,
' lines, polygons and profiles, selection and deletion of graphics, while App/GraphicElementHelpers.vb
' is out of the build (it needs the stand-in's graphic element and symbol types).
Namespace Global.App

    ''' <summary>A graphic as the pending drawing helpers make it: geometry, name, type and, for a
    ''' text, its text.</summary>
    Public Class PendingMapElement
        Implements IElement, IElementProperties2
        Public Property Geometry As IGeometry Implements IElement.Geometry
        Public Property Name As String Implements IElementProperties.Name
        Public Property Type As String Implements IElementProperties.Type
        Public Property CustomProperty As Object Implements IElementProperties.CustomProperty
        Public Property Text As String
        ''' <summary>A group's members.</summary>
        Public Property Members As New List(Of IElement)
    End Class

    Partial Module GraphicElementHelpers
        Public Sub ShowStationOnMap(ByVal pPolyline As Object, ByVal station As Double, ByVal mode As String)
        End Sub
        Public Sub ETS_DeleteGraphicElements(ByVal sName As String, ByVal bMap As Boolean, ByVal bAll As Boolean)
        End Sub
        Public Sub ETS_DrawPolyline(ByVal pPl As ESRI.ArcGIS.Geometry.IPolyline, ByVal bMap As Boolean, ByVal sName As String, ByVal lColor As Integer, ByVal dWidth As Double, ByVal iStyle As Integer)
        End Sub
        Public Sub ETS_DrawPoint(ByVal pPoint As ESRI.ArcGIS.Geometry.IPoint, ByVal bMap As Boolean, ByVal sName As String, ByVal iStyle As Integer, ByVal lColor As Integer, ByVal dSize As Double)
        End Sub
        Public Sub ETS_DrawVisibilityOnMap(ByVal pPolyline As ESRI.ArcGIS.Geometry.IPolyline, ByVal visCollection As Collection)
        End Sub
        Private Sub AddPendingElement(ByVal g As IGeometry, ByVal sName As String, ByVal sText As String, ByVal bMap As Boolean)
            Dim pMxDoc As IMxDocument = FenlaNia.ETHelperFunctions.m_App.Document
            Dim kind As String = If(sText IsNot Nothing, "Text", If(TypeOf g Is IPoint, "Marker", If(TypeOf g Is IPolygon, "Polygon", "Line")))
            Dim e As New PendingMapElement With {.Geometry = g, .Name = sName, .Text = sText, .Type = kind}
            Dim gc As IGraphicsContainer = If(bMap, CType(pMxDoc.FocusMap, IGraphicsContainer), CType(pMxDoc.PageLayout, IGraphicsContainer))
            gc.AddElement(e, 0)
        End Sub

        Public Sub ETS_DrawText(ByVal pPoint As IPoint, ByVal sText As String, ByVal bMap As Boolean, ByVal sName As String, Optional ByVal lColor As Integer = 255, Optional ByVal sFontName As String = "Arial", Optional ByVal iFontSize As Integer = 8, Optional ByVal bBold As Boolean = False, Optional ByVal bItalic As Boolean = False, Optional ByVal bUnderline As Boolean = False)
            AddPendingElement(pPoint, sName, sText, bMap)
        End Sub

        Sub ETS_DrawVisibilitySymbol(ByVal pPoint As IPoint, ByVal sName As String)
            Dim pMxDoc As IMxDocument = FenlaNia.ETHelperFunctions.m_App.Document
            CType(pMxDoc.FocusMap, IGraphicsContainer).AddElement(New PendingMapElement With {.Geometry = pPoint, .Name = sName, .CustomProperty = sName, .Type = "Marker"}, 0)
        End Sub

        Sub ETS_DrawSymbol(ByVal pPoint As IPoint, Optional ByVal sName As String = "")
            AddPendingElement(pPoint, sName, Nothing, True)
        End Sub

        Public Sub ETS_DrawPolylineGraphic(ByVal pPl As IPolyline, Optional ByVal sName As String = "")
            If pPl IsNot Nothing Then AddPendingElement(pPl, sName, Nothing, True)
        End Sub

        Public Sub ETS_DrawPolygonGraphic(ByVal pPolygon As IPolygon, Optional ByVal sName As String = "")
            If pPolygon IsNot Nothing Then AddPendingElement(pPolygon, sName, Nothing, True)
        End Sub

        ''' <summary>The selected graphics of the focus map made one group graphic.</summary>
        Function ET_GroupSelectedGraphics() As Boolean
            Dim pMap As IMap = CType(FenlaNia.ETHelperFunctions.m_App.Document, IMxDocument).FocusMap
            Dim sel As IGraphicsContainerSelect = pMap
            If sel.ElementSelectionCount = 0 Then Return False
            Dim grp As New PendingMapElement With {.Type = "Group"}
            Dim en As IEnumElement = sel.SelectedElements
            Dim e As IElement = en.Next()
            While e IsNot Nothing
                grp.Members.Add(e)
                e = en.Next()
            End While
            Dim env As IEnvelope = Nothing
            For Each m As IElement In grp.Members
                CType(pMap, IGraphicsContainer).DeleteElement(m)
                If env Is Nothing Then env = m.Geometry.Envelope Else env.Union(m.Geometry.Envelope)
            Next
            grp.Geometry = env
            sel.UnselectAllElements()
            CType(pMap, IGraphicsContainer).AddElement(grp, 0)
            sel.SelectElement(grp)
            Return True
        End Function

        Function ET_DeleteSelectedGraphics() As Boolean
            Dim pMap As IMap = CType(FenlaNia.ETHelperFunctions.m_App.Document, IMxDocument).FocusMap
            Dim sel As IGraphicsContainerSelect = pMap
            If sel.ElementSelectionCount = 0 Then Return False
            Dim en As IEnumElement = sel.SelectedElements
            Dim e As IElement = en.Next()
            While e IsNot Nothing
                CType(pMap, IGraphicsContainer).DeleteElement(e)
                e = en.Next()
            End While
            sel.UnselectAllElements()
            Return True
        End Function

        Function ET_CountSelectedGraphics() As Long
            Return CType(CType(FenlaNia.ETHelperFunctions.m_App.Document, IMxDocument).FocusMap, IGraphicsContainerSelect).ElementSelectionCount
        End Function

        ''' <summary>The edit layer is never suitable: the stand-in editor has no edit session.</summary>
        Function ETS_IsSuitableAll(ByVal sTyp As String) As Boolean
            Return False
        End Function

        ''' <summary>The profile laid on the line: at each profile station the line's point with the
        ''' profile's height as Z.</summary>
        Function ETS_ProfileAsPolyline(ByRef pProfile As FenlaNia.ZalsaZo.Profile, ByRef pPolyline As IPolyline) As IPolyline
            Dim pl As New Polyline
            pl.ZAware = True
            For Each p As IPoint In PendingStations(pProfile, pPolyline)
                pl.AddPoint(p)
            Next
            Return pl
        End Function

        Function ETS_ProfileAsPolygon(ByRef pProfile As FenlaNia.ZalsaZo.Profile, ByRef pPolyline As IPolyline) As IPolygon
            Dim pg As New Polygon
            pg.ZAware = True
            For Each p As IPoint In PendingStations(pProfile, pPolyline)
                pg.AddPoint(p)
            Next
            If pg.PointCount = 0 Then Return Nothing
            Return pg
        End Function

        Private Function PendingStations(ByVal pProfile As FenlaNia.ZalsaZo.Profile, ByVal pPolyline As IPolyline) As List(Of IPoint)
            Dim l As New List(Of IPoint)
            Dim pc As IPointCollection = pPolyline
            For Each pp As FenlaNia.ZalsaZo.profPoint In pProfile.pointList
                Dim s As Double = pp.Station, total As Double = 0
                For i As Integer = 1 To pc.PointCount - 1
                    Dim a As IPoint = pc.Point(i - 1), b As IPoint = pc.Point(i)
                    Dim len As Double = Math.Sqrt((b.X - a.X) ^ 2 + (b.Y - a.Y) ^ 2)
                    If s <= total + len + 0.000001 OrElse i = pc.PointCount - 1 Then
                        Dim f As Double = If(len = 0, 0, Math.Max(0, Math.Min(1, (s - total) / len)))
                        Dim p As IPoint = New Point
                        p.PutCoords(a.X + f * (b.X - a.X), a.Y + f * (b.Y - a.Y))
                        p.Z = pp.Height
                        l.Add(p)
                        Exit For
                    End If
                    total += len
                Next
            Next
            Return l
        End Function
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
