' Part of the stand-in for the missing engine ETS30_100: line-of-sight kernel on a plain triangle
' list (VisibilityETTin, VisibilityEsriTin). The ground profile under a sight line from an
' observer to a target is split into the parts the observer sees and the parts hidden from it,
' with observer and target offsets and, when asked, earth curvature and refraction.

Imports System.Collections.Generic

Friend Module TinVisibilityKernels

    ''' <summary>Mean earth radius in metres, for the curvature correction.</summary>
    Public Const EarthRadius As Double = 6371000

    ''' <summary>The sight line from observer to target over the TIN. The observer's eye is at the
    ''' TIN height under it plus observerOffset, the target at the TIN height under it plus
    ''' targetOffset. With useCurvature the ground at horizontal distance d lies lower by
    ''' d^2 * (1 - refraction) / (2 * EarthRadius * radiusFactor) (refraction: coefficient of
    ''' refraction, e.g. 0.13; radiusFactor: effective-radius factor, e.g. 4/3 for radio waves, 1
    ''' for none). Returns the ground profile (points on the TIN, Z the TIN height) cut into
    ''' visible and hidden parts, in order from the observer; targetVisible tells whether the
    ''' target itself is seen. Nothing when observer or target is off the TIN.</summary>
    Public Function SightLine(ByVal index As TinIndex, ByVal observer As P3, ByVal target As P3,
                              ByVal observerOffset As Double, ByVal targetOffset As Double,
                              ByVal useCurvature As Boolean, ByVal refraction As Double, ByVal radiusFactor As Double,
                              ByRef targetVisible As Boolean) As List(Of (Visible As Boolean, Points As P3()))
        targetVisible = False
        Dim z0 As Double = index.ZAt(observer.X, observer.Y)
        Dim z1 As Double = index.ZAt(target.X, target.Y)
        If Double.IsNaN(z0) OrElse Double.IsNaN(z1) Then Return Nothing
        Dim len As Double = Math.Sqrt((target.X - observer.X) ^ 2 + (target.Y - observer.Y) ^ 2)
        Dim eye As Double = z0 + observerOffset
        Dim result As New List(Of (Visible As Boolean, Points As P3()))
        If len = 0 Then
            targetVisible = targetOffset + z1 >= eye OrElse observerOffset >= 0
            result.Add((True, New P3() {New P3(observer.X, observer.Y, z0)}))
            Return result
        End If
        If radiusFactor <= 0 Then radiusFactor = 1

        ' Profile parameters: the ends, every triangle edge crossed, and (with curvature) enough
        ' steps that the curved drop is near linear between them.
        Dim ts As New List(Of Double) From {0.0}
        ts.AddRange(index.EdgeCrossings(observer, target))
        ts.Add(1.0)
        If useCurvature Then
            Dim dense As New List(Of Double)
            For i As Integer = 0 To ts.Count - 2
                dense.Add(ts(i))
                Dim n As Integer = CInt(Math.Ceiling((ts(i + 1) - ts(i)) * 1024))
                For k As Integer = 1 To n - 1
                    dense.Add(ts(i) + (ts(i + 1) - ts(i)) * k / n)
                Next
            Next
            dense.Add(1.0)
            ts = dense
        End If

        Dim prof As New List(Of (T As Double, Ground As Double, Eff As Double))
        For Each t As Double In ts
            Dim x As Double = observer.X + t * (target.X - observer.X)
            Dim y As Double = observer.Y + t * (target.Y - observer.Y)
            Dim g As Double = index.ZAt(x, y)
            If Double.IsNaN(g) Then Continue For
            Dim d As Double = t * len
            Dim eff As Double = g
            If useCurvature Then eff -= d * d * (1 - refraction) / (2 * EarthRadius * radiusFactor)
            prof.Add((t, g, eff))
        Next

        ' Walk the profile keeping the steepest angle (as rise over distance) seen so far; within a
        ' piece the ground's angle changes monotonically, so a piece is visible, hidden, or hidden
        ' then visible from the point where its angle reaches the steepest so far.
        Dim pieces As New List(Of (T0 As Double, T1 As Double, Visible As Boolean))
        Dim maxAngle As Double = Double.NegativeInfinity
        For i As Integer = 0 To prof.Count - 2
            Dim a = prof(i), b = prof(i + 1)
            Dim da As Double = a.T * len, db As Double = b.T * len
            Dim gb As Double = (b.Eff - eye) / db
            If da = 0 Then
                Dim vis As Boolean = eye >= a.Eff
                pieces.Add((a.T, b.T, vis))
                maxAngle = If(vis, gb, Double.PositiveInfinity)
                Continue For
            End If
            Dim ga As Double = (a.Eff - eye) / da
            Const tol As Double = 0.000000000001
            If gb > ga AndAlso ga >= maxAngle - tol Then
                pieces.Add((a.T, b.T, True))
            ElseIf gb > ga AndAlso gb > maxAngle + tol Then
                ' Hidden until the ground's angle reaches maxAngle.
                Dim u As Double = (maxAngle * da - a.Eff + eye) / ((b.Eff - a.Eff) - maxAngle * (db - da))
                u = Math.Max(0, Math.Min(1, u))
                Dim tm As Double = a.T + u * (b.T - a.T)
                pieces.Add((a.T, tm, False))
                pieces.Add((tm, b.T, True))
            Else
                pieces.Add((a.T, b.T, False))
            End If
            maxAngle = Math.Max(maxAngle, Math.Max(ga, gb))
        Next
        Dim last = prof(prof.Count - 1)
        Dim tgtEff As Double = last.Eff + targetOffset
        Dim before As Double = Double.NegativeInfinity
        For i As Integer = 1 To prof.Count - 2
            before = Math.Max(before, (prof(i).Eff - eye) / (prof(i).T * len))
        Next
        targetVisible = (tgtEff - eye) / len >= before - 0.000000000001

        ' Merge neighbouring pieces of one kind into polylines of ground points.
        For Each p As (T0 As Double, T1 As Double, Visible As Boolean) In pieces
            If p.T1 <= p.T0 Then Continue For
            Dim pa As P3 = GroundAt(index, observer, target, p.T0)
            Dim pb As P3 = GroundAt(index, observer, target, p.T1)
            If result.Count > 0 AndAlso result(result.Count - 1).Visible = p.Visible Then
                Dim pts As New List(Of P3)(result(result.Count - 1).Points) From {pb}
                result(result.Count - 1) = (p.Visible, pts.ToArray())
            Else
                result.Add((p.Visible, New P3() {pa, pb}))
            End If
        Next
        Return result
    End Function

    Private Function GroundAt(ByVal index As TinIndex, ByVal a As P3, ByVal b As P3, ByVal t As Double) As P3
        Dim x As Double = a.X + t * (b.X - a.X), y As Double = a.Y + t * (b.Y - a.Y)
        Return New P3(x, y, index.ZAt(x, y))
    End Function

End Module
