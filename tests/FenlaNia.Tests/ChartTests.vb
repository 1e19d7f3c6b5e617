Imports System.Drawing
Imports FenlaNia.ZalsaZo

''' <summary>
''' Builds a chart the way ChartOf does, renders it with DrawToBitmap and reads single pixels back
''' at chart coordinates, so each colour assertion checks a spot that the data decides.
''' </summary>
Public Class ChartTests

    ''' <summary>A ridge 1000 long: 100 at both ends, 200 in the middle.</summary>
    Private Shared Function Ridge() As Profile
        Dim p As New Profile("Ridge")
        p.Type = "Free"
        For Each sh As Single() In {New Single() {0, 100}, New Single() {500, 200}, New Single() {1000, 100}}
            p.pointList.Add(New profPoint With {.Station = sh(0), .Height = sh(1), .Type = 0})
        Next
        ' The extent fields match the three points: stations 0 to 1000 and heights 100 to 200.
        p.MinStationing = 0 : p.MaxStationing = 1000 : p.MinHeight = 100 : p.MaxHeight = 200
        Return p
    End Function

    ''' <summary>A chart set up as the profile window sets it up: collections, initChart, configChart.</summary>
    Private Shared Function ChartOf(ByVal prof As Profile) As chartControl
        Dim c As New chartControl With {.Size = New Size(400, 300)}
        c.chartPane = New chartDetails
        c.ColProfiles = New Collection
        c.ColSymbology = New Collection
        c.ColLabelPoints = New Collection
        c.colNames = New List(Of layerDef)
        c.initChart()
        c.ColProfiles.Add(prof, prof.Name)
        c.configChart()
        Return c
    End Function

    ''' <summary>
    ''' Turns chart coordinates into pixels. x grows with station from the pane's left edge plus its
    ''' offset. y counts up from the pane's bottom (pxTop + paneHeight), because bitmap rows grow
    ''' downward, so a greater height gives a smaller y. CInt rounds to the nearest pixel.
    ''' </summary>
    Private Shared Function PixelAt(ByVal bmp As Bitmap, ByVal pane As chartDetails, ByVal station As Double, ByVal height As Double) As Color
        Dim x As Integer = CInt(pane.pxLeft + pane.offsetX + station * pane.scaleX)
        Dim y As Integer = CInt(pane.pxTop + pane.paneHeight + pane.offsetY - height * pane.scaleY)
        Return bmp.GetPixel(x, y)
    End Function

    <Fact>
    Public Sub ChartDrawsTheProfileFilledUpToItsHeights()
        Using c As chartControl = ChartOf(Ridge())
            ' configChart made the symbology keyed by the profile's name. Its fill is replaced
            ' with red before drawing, so the colour under the ridge is known.
            Dim ls As profileSymbology = CType(c.ColSymbology("Ridge"), profileSymbology)
            ls.fill = New Fill(Color.Red)
            Using bmp As New Bitmap(400, 300)
                c.DrawToBitmap(bmp, New Rectangle(0, 0, 400, 300))
                Assert.Equal(400, bmp.Width)
                ' Under the ridge's top (150 at station 500 lies below 200): the profile's fill.
                Assert.Equal(Color.Red.ToArgb(), PixelAt(bmp, c.chartPane, 500, 150).ToArgb())
                ' Above the flank (station 130 has ground at 126), off the grid lines: the chart's own fill.
                Assert.Equal(App.AppConfig.Settings.ChartFillColor.ToArgb(), PixelAt(bmp, c.chartPane, 130, 173).ToArgb())
            End Using
            ' The layer list names the profile, with its legend image.
            Assert.Equal("Ridge", c.colNames(0).pName)
            Assert.Equal(16, c.colNames(0).pImage.Width)
        End Using
    End Sub

    <Fact>
    Public Sub HiddenSightLineIsDrawnInTheInvisibleColour()
        ' An identity matrix leaves the points as pixel coordinates, so (20,10) lies on the
        ' horizontal segment from (2,10) to (38,10). The colour expected comes from the settings,
        ' not from the symbology's black line.
        Dim ls As New profileSymbology("Visibility", New BaseLine(Color.Black, 1.0F, True), New Fill(Color.White))
        Dim hidden As New sVisibility With {.Description = "Hidden",
            .pList = New List(Of PointF) From {New PointF(2, 10), New PointF(38, 10)}}
        Using bmp As New Bitmap(40, 20), g As Graphics = Graphics.FromImage(bmp)
            ls.DrawVisibility(g, hidden, New Drawing2D.Matrix())
            Assert.Equal(App.AppConfig.Settings.VisColorInvisible.ToArgb(), bmp.GetPixel(20, 10).ToArgb())
        End Using
    End Sub

End Class
