' TEMPORARY (chart branch): minimal versions of App members that other helpers own and that the
' chart library (ZalsaZo) needs before those exist. Only the members ZalsaZo calls. The lead
' replaces every piece of this file with the owners' versions at merge, then deletes it.
Imports FenlaNia.ZalsaZo

Namespace Global.App

    ' PENDING: GraphicElementHelpers (map drawing, needs the ArcObjects stand-in).
    Module GraphicElementHelpers
        Public Sub ShowStationOnMap(ByVal pPolyline As Object, ByVal station As Double, ByVal mode As String)
        End Sub
    End Module

    ' PENDING: SurfaceLayerHelpers (profile helper).
    Module SurfaceLayerHelpers
        ''' <summary>Metres to the profile's linear unit; 1 until the surface's unit is read.</summary>
        Public Function GetLinearUnitFactor(ByVal profileName As String) As Double
            Return 1.0
        End Function

        ''' <summary>Lays each crossing path on the surface profile: its height at every station.</summary>
        Public Sub InterpolateProfile(ByRef inter As pInter, ByRef surface As Profile)
            For i As Integer = 0 To inter.pointList.Count - 1
                Dim s As sInter = inter.pointList(i)
                Dim pts As New List(Of PointF)
                For Each pt As PointF In s.grPath.PathPoints
                    pts.Add(New PointF(pt.X, HeightAt(surface, pt.X)))
                Next
                s.grPath = New Drawing2D.GraphicsPath
                If pts.Count > 1 Then s.grPath.AddLines(pts.ToArray)
                inter.pointList(i) = s
            Next
        End Sub

        Private Function HeightAt(ByVal surface As Profile, ByVal station As Single) As Single
            Dim prev As profPoint
            Dim first As Boolean = True
            For Each p As profPoint In surface.pointList
                If p.Station >= station Then
                    If p.Station = station OrElse first Then Return p.Height
                    If p.Height = -1000000000.0F OrElse prev.Height = -1000000000.0F Then Return -1000000000.0F
                    Return prev.Height + (p.Height - prev.Height) * (station - prev.Station) / (p.Station - prev.Station)
                End If
                prev = p
                first = False
            Next
            Return -1000000000.0F
        End Function
    End Module

End Namespace
