' TEMPORARY (chart branch): minimal versions of App members that other helpers own and that the
' chart library (ZalsaZo) needs before those exist. Only the members ZalsaZo calls. The lead
' replaces every piece of this file with the owners' versions at merge, then deletes it.
Imports FenlaNia.ZalsaZo

Namespace Global.App

    ' PENDING: AppConfig (settings window helper). Only the settings the chart reads.
    Public NotInheritable Class AppConfig
        Public Shared ReadOnly Property Settings As PendingChartSettings = New PendingChartSettings
    End Class

    ' PENDING: part of AppConfig.Settings.
    Public Class PendingChartSettings
        Public Property TitleText As String = "Profile"
        Public Property TitleFont As Font = New Font("Arial", 12.0F, FontStyle.Bold)
        Public Property TitleColor As Color = Color.Black
        Public Property TitleBackColor As Color = Color.White
        Public Property TitleBackFillType As String = "Solid"
        Public Property TitleBackLineColor As Color = Color.Black
        Public Property TitleBackDisplay As Boolean = False
        Public Property TitleVisible As Boolean = True
        Public Property TitleLeft As Integer = 60
        Public Property TitleTop As Integer = 10

        Public Property ChartLineColor As Color = Color.Black
        Public Property ChartLineStyle As String = "Solid"
        Public Property ChartLineWidth As Single = 1.0F
        Public Property ChartFillColor As Color = Color.White
        Public Property ChartFillColor2 As Color = Color.LightGray
        Public Property ChartFillType As String = "Solid"
        Public Property ChartFillHatchStyle As String = "Horizontal"
        Public Property ChartFillGradientStyle As String = "Vertical"

        Public Property ControlFillColor As Color = SystemColors.Control
        Public Property ControlFillColor2 As Color = Color.White
        Public Property ControlFillType As String = "Solid"
        Public Property ControlFillHatchStyle As String = "Horizontal"
        Public Property ControlFillGradientStyle As String = "Vertical"

        Public Property AxisXFont As Font = New Font("Arial", 8.0F)
        Public Property AxisXFontColor As Color = Color.Black
        Public Property AxisYFont As Font = New Font("Arial", 8.0F)
        Public Property AxisYFontColor As Color = Color.Black

        Public Property XmajorTickColor As Color = Color.Black
        Public Property XmajorTickLength As Integer = 6
        Public Property XmajorTickVisible As Boolean = True
        Public Property XminorTickColor As Color = Color.Black
        Public Property XminorTickLength As Integer = 3
        Public Property XminorTickVisible As Boolean = True
        Public Property XmajorGridColor As Color = Color.Gray
        Public Property XmajorGridStyle As String = "Dotted"
        Public Property XmajorGridWidth As Single = 1.0F
        Public Property XmajorGridVisible As Boolean = True
        Public Property XminorGridColor As Color = Color.LightGray
        Public Property XminorGridStyle As String = "Dotted"
        Public Property XminorGridWidth As Single = 1.0F
        Public Property XminorGridVisible As Boolean = False

        Public Property YmajorTickColor As Color = Color.Black
        Public Property YmajorTickLength As Integer = 6
        Public Property YmajorTickVisible As Boolean = True
        Public Property YminorTickColor As Color = Color.Black
        Public Property YminorTickLength As Integer = 3
        Public Property YminorTickVisible As Boolean = True
        Public Property YmajorGridColor As Color = Color.Gray
        Public Property YmajorGridStyle As String = "Dotted"
        Public Property YmajorGridWidth As Single = 1.0F
        Public Property YmajorGridVisible As Boolean = True
        Public Property YminorGridColor As Color = Color.LightGray
        Public Property YminorGridStyle As String = "Dotted"
        Public Property YminorGridWidth As Single = 1.0F
        Public Property YminorGridVisible As Boolean = False

        Public Property ChartBaseAuto As Boolean = True
        Public Property ChartBase As Single = 0.0F
        Public Property ZScaleAuto As Boolean = True
        Public Property UserZScale As Double = 1.0

        Public Property VisEarthCurv As Boolean = False
        Public Property VisObserverOffset As Double = 1.7
        Public Property VisTargetOffset As Double = 0.0
        Public Property VisRefraction As Boolean = False
        Public Property VisRefractionValue As Double = 0.13
        Public Property VisRadio As Boolean = False
        Public Property VisRadioValue As Double = 1.0
        Public Property VisLineWidth As Single = 2.0F
        Public Property VisLineStyle As String = "Solid"
        Public Property VisColorVisible As Color = Color.Green
        Public Property VisColorInvisible As Color = Color.Red
        Public Property VisColorNoData As Color = Color.Gray
        Public Property VisDrawBreaklines As Boolean = False
    End Class

    ' PENDING: LogFile (log helper).
    Module LogFile
        Function ET_WriteLogEntry(ByRef sMessage As String, ByRef sFunction As String, ByRef bDate As Boolean) As Boolean
            System.Diagnostics.Trace.WriteLine(sFunction & ": " & sMessage)
            Return True
        End Function
    End Module

    ' PENDING: SpatialFunctions.
    Module SpatialFunctions
        Public Function ET_GetVerString() As String
            Return String.Empty
        End Function
    End Module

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
