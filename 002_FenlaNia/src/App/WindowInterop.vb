' Holds state shared across the application rather than logic: the profile form with its start and
' end points, current polyline and length totals, the generator form and core engine, busy and
' loaded flags, colour constants and HTML Help command codes, along with ANSI Win32 imports for
' window handling and help display.
Imports FenlaNia
Namespace Global.App
Module WindowInterop
    Public Const DefaultHandle As Integer = -8

    Public ProfileForm As FenlaNia.frmETS_Profile
    Public ProfileName As String
    Public StartPoint As ESRI.ArcGIS.Geometry.IPoint
    Public EndPoint As ESRI.ArcGIS.Geometry.IPoint
    Public Const NoValue As Double = -1000000000
    Public CurrentPolyline As ESRI.ArcGIS.Geometry.IPolyline
    Public MeasuredLength As Double
    Public SegmentLength As Double
    Public RunningTotal As Double

    ' Commonly used colors
    Public Const ColorBlack As Integer = 0
    Public Const ColorWhite As Integer = &HFFFFFF
    ''' <summary>
    ''' Colours follow the Windows COLORREF order 0x00BBGGRR, so blue sits in the high byte and red
    ''' in the low one.
    ''' </summary>
    Public Const ColorBlue As Integer = &HFF0000
    Public Const ColorGreen As Integer = &HFF00
    Public Const ColorRed As Integer = &HFF

    Public GeneratorForm As ETS30_100.STE_GenFR
    Public CoreEngine As ETS30_100.ETS_Core

    Private sKeyPressed As String
    Private lKeyPress As Integer

    ' HTML Help commands
    Friend Const HH_DISPLAY_TOPIC As Integer = 0
    Private Const HH_SET_WIN_TYPE As Integer = 4
    Private Const HH_GET_WIN_TYPE As Integer = 5
    Private Const HH_GET_WIN_HANDLE As Integer = 6
    Private Const HH_DISPLAY_TEXT_POPUP As Integer = 14
    Private Const HH_HELP_CONTEXT As Integer = 15
    Private Const HH_TP_HELP_CONTEXTMENU As Integer = 16
    Private Const HH_TP_HELP_WM_HELP As Integer = 17

    Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal hwnd As Integer, ByVal nIndex As Integer, ByVal wNewLong As Integer) As Long
    Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Integer) As Long
    Declare Function GetWindowRect Lib "user32.dll" (ByVal hwnd As Integer, ByRef lpRect As RECT) As Integer
    Friend Declare Function HtmlHelp Lib "hhctrl.ocx" Alias "HtmlHelpA" (ByVal hwndCaller As Integer, ByVal pszFile As String, ByVal uCommand As Integer, ByVal dwData As String) As Integer

    ''' <summary>
    ''' Created once when the module is first used and then shared by every caller, so its state
    ''' persists between uses.
    ''' </summary>
    Public Options As LayerComboForm = New LayerComboForm

    Public IsBusy As Boolean = False
    Public IsLoaded As Boolean = False

    ''' <summary>
    ''' Field order matches the Win32 RECT layout, which GetWindowRect fills through its ByRef
    ''' argument.
    ''' </summary>
    Public Structure RECT
        Dim Left As Integer
        Dim Top As Integer
        Dim Right As Integer
        Dim Bottom As Integer
    End Structure
End Module
End Namespace
