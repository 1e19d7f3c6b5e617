' Part of the stand-in for the missing engine ETS30_100: the legend colour ramp that FenlaNia
' creates by its ProgId (App/ClassBreaksHelper.vb): class breaks in the order added, each an upper
' break value with its colour text. Enumerated, it gives its break values: SlopeFrom...Tin classes
' slopes by them.

Imports System.Runtime.InteropServices

<ComVisible(True), ProgId("ETS30_100.LegendColorRamp")>
Public Class LegendColorRamp
    Implements IEnumerable(Of Double)
    Private ReadOnly m_values As New List(Of Double)
    Private ReadOnly m_colors As New List(Of String)

    Public Sub AddColor(ByVal value As Double, ByVal color As String)
        m_values.Add(value)
        m_colors.Add(color)
    End Sub

    Public Function GetEnumerator() As IEnumerator(Of Double) Implements IEnumerable(Of Double).GetEnumerator
        Return m_values.GetEnumerator()
    End Function

    Private Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return m_values.GetEnumerator()
    End Function
End Class
