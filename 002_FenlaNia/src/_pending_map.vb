' TEMPORARY (map branch): minimal versions of members other helpers own, that the map tools call
' before those land: App.LayerFinder's surface lookups (LayerFinder.vb), GraphicElementHelpers'
' drawing of texts, symbols, draped lines and polygons (GraphicElementHelpers.vb, profile branch),
' the profile window's chart and removeProfile and the sample distance dialog (profile branch).
' Only the members the map tools call. The lead replaces each piece with the owner's version at
' merge, then deletes this file.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry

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
