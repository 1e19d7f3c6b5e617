' Plain stand-in for ArcGIS Desktop (ArcObjects), namespace ESRI.ArcGIS.Display: the screen display
' of a view and its transformation between screen pixels and map units. Nothing is drawn; only the
' members FenlaNia calls.

Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Display

    ''' <summary>Between device (pixel) and map coordinates.</summary>
    Public Interface IDisplayTransformation
        Function ToMapPoint(ByVal x As Integer, ByVal y As Integer) As IPoint
        Sub FromMapPoint(ByVal mapPoint As IPoint, ByRef x As Integer, ByRef y As Integer)
    End Interface

    ''' <summary>The display of a view on screen.</summary>
    Public Interface IScreenDisplay
        ReadOnly Property DisplayTransformation() As IDisplayTransformation
        ReadOnly Property hDC() As Integer
        Property ActiveCache() As Short
        Sub StartDrawing(ByVal hDC As Integer, ByVal cacheID As Short)
        Sub FinishDrawing()
    End Interface

    ''' <summary>One pixel is one map unit, x to the right and y upwards from the map origin: the
    ''' stand-in's display has no window, so the host gives its clicks in map units.</summary>
    Public Class DisplayTransformation
        Implements IDisplayTransformation
        Public Function ToMapPoint(ByVal x As Integer, ByVal y As Integer) As IPoint Implements IDisplayTransformation.ToMapPoint
            Dim p As IPoint = New Point()
            p.X = x
            p.Y = y
            Return p
        End Function
        Public Sub FromMapPoint(ByVal mapPoint As IPoint, ByRef x As Integer, ByRef y As Integer) Implements IDisplayTransformation.FromMapPoint
            x = CInt(Math.Round(mapPoint.X))
            y = CInt(Math.Round(mapPoint.Y))
        End Sub
    End Class

    ''' <summary>A display with no window: drawing on it does nothing.</summary>
    Public Class ScreenDisplay
        Implements IScreenDisplay
        Private ReadOnly m_transformation As New DisplayTransformation()
        Private m_cache As Short
        Public ReadOnly Property DisplayTransformation() As IDisplayTransformation Implements IScreenDisplay.DisplayTransformation
            Get
                Return m_transformation
            End Get
        End Property
        Public ReadOnly Property hDC() As Integer Implements IScreenDisplay.hDC
            Get
                Return 0
            End Get
        End Property
        Public Property ActiveCache() As Short Implements IScreenDisplay.ActiveCache
            Get
                Return m_cache
            End Get
            Set(ByVal value As Short)
                m_cache = value
            End Set
        End Property
        Public Sub StartDrawing(ByVal hDC As Integer, ByVal cacheID As Short) Implements IScreenDisplay.StartDrawing
        End Sub
        Public Sub FinishDrawing() Implements IScreenDisplay.FinishDrawing
        End Sub
    End Class

End Namespace
