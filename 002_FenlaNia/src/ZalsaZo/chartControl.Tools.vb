Imports App

Namespace ZalsaZo
Partial Public Class chartControl

    ''' <summary>
    ''' A chart ready to take profiles: its pane and collections made and initChart run, as the
    ''' profile window uses it; the mouse wheel zooms.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Me.DoubleBuffered = True
        m_chartPane = New chartDetails
        m_ColProfiles = New Collection
        m_ColSymbology = New Collection
        m_ColLabelPoints = New Collection
        m_colNames = New List(Of layerDef)
        m_zoomScaleStep = 1.1F
        m_Tool = String.Empty
        activeProfile = String.Empty
        initChart()
        AddHandler Me.MouseWheel, AddressOf zoommouseScroll
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        m_zoomStartPoint = e.Location
        m_SelectPoint = e.Location
        m_stateControl = "down"
    End Sub

    ''' <summary>The pan tool moves the chart with the pressed mouse.</summary>
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        If m_stateControl <> "down" OrElse m_Tool <> StringTable.sw(41680) Then Return
        m_chartPane.offsetX += e.X - m_zoomStartPoint.X
        m_chartPane.offsetY += e.Y - m_zoomStartPoint.Y
        m_zoomStartPoint = e.Location
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' What a click (or a drag for zoom in and measure) does with the tool the profile window set:
    ''' zoom in or out about the point (zoom in to a dragged box), identify the active profile at
    ''' the station, measure from press to release, add a label at the station, delete the label
    ''' under the mouse.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        If m_stateControl <> "down" Then Return
        m_stateControl = String.Empty
        Try
            Dim posX As Single = e.X - m_chartPane.pxLeft
            Dim posY As Single = m_chartPane.pxBottom - e.Y
            Select Case m_Tool
                Case StringTable.sw(41652)
                    Dim w As Integer = Math.Abs(e.X - m_SelectPoint.X), h As Integer = Math.Abs(e.Y - m_SelectPoint.Y)
                    If w > 5 AndAlso h > 5 Then
                        ' A box: zoomed about its centre until it fills the pane's width.
                        ApplyZoom((e.X + m_SelectPoint.X) / 2 - m_chartPane.pxLeft, m_chartPane.pxBottom - (e.Y + m_SelectPoint.Y) / 2, m_chartPane.paneWidth / w, m_chartPane.paneHeight / h)
                    Else
                        ApplyZoom(posX, posY, 2, 2)
                    End If
                Case StringTable.sw(41665)
                    ApplyZoom(posX, posY, 0.5, 0.5)
                Case StringTable.sw(41687)
                    mouseclickIdentify(e.Location)
                    Return
                Case StringTable.sw(41704)
                    Dim dx As Double = (e.X - m_SelectPoint.X) / m_chartPane.scaleX
                    Dim dz As Double = (m_SelectPoint.Y - e.Y) / m_chartPane.scaleY
                    Dim text As String = Math.Sqrt(dx * dx + dz * dz).ToString("f1") & " (dX " & Math.Abs(dx).ToString("f1") & ", dZ " & dz.ToString("f1") & ")"
                    If WindowInterop.ProfileForm IsNot Nothing AndAlso Not WindowInterop.ProfileForm.IsDisposed Then WindowInterop.ProfileForm.ScaleTextBox.Text = text
                    toolTip = If(toolTip, New ToolTip)
                    toolTip.Show(text, Me, e.X + 10, e.Y, 3000)
                Case StringTable.sw(41719)
                    Dim zyX As Double = (e.X - m_chartPane.pxLeft - m_chartPane.offsetX) / m_chartPane.scaleX
                    If zyX >= m_chartPane.xMin AndAlso zyX <= m_chartPane.xMax Then UpdateLabelPoints(zyX)
                Case StringTable.sw(41730)
                    Dim details As New labelDetails
                    If HitTestLabel(e.Location, details) Then RemoveLabelPoint(details.labelProfile, details.labelIndex)
            End Select
            Me.Refresh()
        Catch ex As Exception
            LogFile.ET_WriteLogEntry("Error: " & ex.Message & SpatialFunctions.ET_GetVerString, Me.Name & ".OnMouseUp ", False)
        End Try
    End Sub

End Class
End Namespace
