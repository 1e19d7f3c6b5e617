' Part of the stand-in for the missing engine ETS30_100: the legend colour ramp that FenlaNia
' creates by its ProgId (App/ClassBreaksHelper.vb): class breaks in the order added, each an upper
' break value with its colour text. SlopeFrom...Tin classes slopes by its values.

Imports System.Runtime.InteropServices

<ComVisible(True), ProgId("ETS30_100.LegendColorRamp")>
Public Class LegendColorRamp
    Private ReadOnly m_values As New List(Of Double)
    Private ReadOnly m_colors As New List(Of String)

    Public Sub AddColor(ByVal value As Double, ByVal color As String)
        m_values.Add(value)
        m_colors.Add(color)
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return m_values.Count
        End Get
    End Property

    ''' <summary>The break values, in the order added.</summary>
    Public ReadOnly Property Values As List(Of Double)
        Get
            Return New List(Of Double)(m_values)
        End Get
    End Property

    Public ReadOnly Property Color(ByVal index As Integer) As String
        Get
            Return m_colors(index)
        End Get
    End Property
End Class
