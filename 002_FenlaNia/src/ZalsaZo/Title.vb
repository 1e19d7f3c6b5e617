Imports App

Namespace ZalsaZo
''' <summary>
''' Title label for the profile chart. It sizes itself to its text, can draw a fill and border
''' behind it, and can be dragged, with its position stored in AppConfig.Settings.
''' </summary>
Public Class Title

    Private _titleText As String
    Private _titleFont As Font
    Private _titleColor As Color

    Private _bDisplayBack As Boolean
    Private _profileLine As BaseLine
    Private _profileFill As Fill

    Private _cursor As Windows.Forms.Cursor
    Private _parentPos As Point
    Private _mouseDowned As String

    Public Sub New()
        MyBase.New()
        ' An empty string means no drag is in progress. MouseDown sets a marker string and MouseUp
        ' clears it.
        _mouseDowned = String.Empty
        InitializeComponent()
        'Set initial style to control so OnPaint() is called
        'to eliminate sizing problems
        SetStyle(CType(0, ControlStyles), True)
        ' Without this style, assigning Color.Transparent to BackColor in OnPaint throws an
        ' ArgumentException.
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        DoubleBuffered = True
    End Sub

    Public Property titleText() As String
        Get
            Return _titleText
        End Get
        Set(ByVal Value As String)
            _titleText = Value
        End Set
    End Property
    Public Property titleFont() As Font
        Get
            Return _titleFont
        End Get
        Set(ByVal Value As Font)
            _titleFont = Value
        End Set
    End Property
    Public Property titleColor() As Color
        Get
            Return _titleColor
        End Get
        Set(ByVal Value As Color)
            _titleColor = Value
        End Set
    End Property
    Public Property displayBack() As Boolean
        Get
            Return _bDisplayBack
        End Get
        Set(ByVal Value As Boolean)
            _bDisplayBack = Value
        End Set
    End Property
    Public Property Border() As BaseLine
        Get
            Return _profileLine
        End Get
        Set(ByVal Value As BaseLine)
            _profileLine = Value
        End Set
    End Property

    Public Property Fill() As Fill
        Get
            Return _profileFill
        End Get
        Set(ByVal Value As Fill)
            _profileFill = Value
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)

        Dim my_brush As Brush
        Dim sizeString As SizeF
        Try
            ' A Nothing text or font makes this throw. The catch then skips drawing entirely.
            sizeString = e.Graphics.MeasureString(_titleText, _titleFont)
            ' The extra pixel covers CInt rounding down. For example, a width of 80.4 becomes 80 +
            ' 1 = 81.
            Size = New Size(CInt(sizeString.Width) + 1, CInt(sizeString.Height) + 1)
            BackColor = Color.Transparent
            'Draw the background rectangle with 3D effects
            If _bDisplayBack Then
                Dim r As New RectangleF(0, 0, sizeString.Width, sizeString.Height)
                ' Fill and Border must be set whenever displayBack is True. Otherwise the
                ' exception is swallowed and the text is not drawn either.
                _profileFill.Draw(e.Graphics, r)
                _profileLine.Draw(e.Graphics, r)
            End If
            my_brush = New SolidBrush(_titleColor)
            Using my_brush
                e.Graphics.DrawString(_titleText, _titleFont, my_brush, 0, 0)
            End Using
        Catch ex As Exception
            'eliminate annoying error from UI display designer
        End Try
    End Sub

    Private Sub Title_MouseEnter(ByVal o As Object, ByVal e As EventArgs) Handles MyBase.MouseEnter
        ' Saves the current cursor so MouseLeave can restore it.
        _cursor = Cursor
        Cursor = Cursors.Hand
    End Sub

    Private Sub Title_MouseLeave(ByVal o As Object, ByVal e As EventArgs) Handles MyBase.MouseLeave
        Cursor = _cursor
    End Sub

    Private Sub Title_MouseDown(ByVal o As Object, ByVal e As MouseEventArgs) Handles MyBase.MouseDown
        Dim pt As New Point(e.X, e.Y)
        'Start of drag and drop - record current mouse position in local screen coordinates
        _parentPos = PointToScreen(pt)
        _mouseDowned = StringTable.sw(43146)
    End Sub

    Private Sub Title_MouseMove(ByVal o As Object, ByVal e As MouseEventArgs) Handles MyBase.MouseMove
        If _mouseDowned <> StringTable.sw(43146) Then Exit Sub
        'Easy to implement mouse movement of control by adjusting the location relative to the 
        'original mouse location. When the user clicks on the control, we only know where
        'they clicked but not why or have any track of actual movement. This method tracks
        'the difference between PointToScreen() of the current and original locations.
        Dim pt As New Point(e.X, e.Y)
        'Get current screen location in local coord clicked by user
        Dim parentPos As Point = PointToScreen(pt)
        'Actual change is the difference from the original
        Dim iainlft As Integer = parentPos.X - _parentPos.X
        ' For example, a start at screen (500,300) and a current point of (507,296) move the
        ' control 7 right and 4 up. (507,296) then becomes the new reference.
        Dim iaintp As Integer = parentPos.Y - _parentPos.Y
        'Only if there is a change in location, do we apply the change. 
        'Otherwise, we get a slight jitter if user just clicks on control
        If (iainlft <> 0) Or (iaintp <> 0) Then
            'Since we are changing location, then save this current screen position for
            'next refinement.
            _parentPos = parentPos
            'Now apply the change to the current location
            Me.Left += iainlft
            Me.Top += iaintp
            'Save current location to save settings
            AppConfig.Settings.TitleLeft = Me.Left
            AppConfig.Settings.TitleTop = Me.Top
        End If
    End Sub

    Private Sub Title_MouseUp(ByVal o As Object, ByVal e As MouseEventArgs) Handles MyBase.MouseUp
        _mouseDowned = String.Empty
    End Sub

    'Repaint the control when it is moved
    Private Sub TitleMove(ByVal o As Object, ByVal e As EventArgs) Handles MyBase.Move
        ' The background is transparent, so the control must repaint over whatever now lies
        ' beneath it.
        Invalidate()
    End Sub

End Class
End Namespace
