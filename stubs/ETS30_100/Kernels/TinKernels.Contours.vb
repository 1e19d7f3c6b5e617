' Part of the stand-in for the missing engine ETS30_100: contour kernel on a plain triangle list
' (InterpolateContoursETTin, InterpolateContoursEsriTin). Each triangle is cut at every contour
' height; the pieces are joined into polylines carrying their height.

Imports System.Collections.Generic

Friend Module TinContourKernels

    ''' <summary>The contour heights base + k * interval lying within [zMin, zMax].</summary>
    Public Function ContourLevels(ByVal zMin As Double, ByVal zMax As Double, ByVal baseZ As Double, ByVal interval As Double) As List(Of Double)
        Dim result As New List(Of Double)
        If Not (interval > 0) OrElse Double.IsNaN(zMin) OrElse Double.IsNaN(zMax) Then Return result
        Dim k0 As Long = CLng(Math.Ceiling((zMin - baseZ) / interval))
        Dim k1 As Long = CLng(Math.Floor((zMax - baseZ) / interval))
        For k As Long = k0 To k1
            result.Add(baseZ + k * interval)
        Next
        Return result
    End Function

    ''' <summary>Contour polylines of the TIN at base + k * interval: each triangle's piece at each
    ''' height, joined across triangles into polylines (closed where the contour closes). Every
    ''' vertex has Z = the height. A vertex exactly at a height counts as above it, so a contour
    ''' along an edge is drawn once.</summary>
    Public Function Contours(ByVal tris As IList(Of P3()), ByVal baseZ As Double, ByVal interval As Double) As List(Of (Height As Double, Points As P3()))
        Dim result As New List(Of (Height As Double, Points As P3()))
        Dim zMin As Double = Double.PositiveInfinity, zMax As Double = Double.NegativeInfinity
        For Each t As P3() In tris
            For Each v As P3 In t
                zMin = Math.Min(zMin, v.Z) : zMax = Math.Max(zMax, v.Z)
            Next
        Next
        For Each h As Double In ContourLevels(zMin, zMax, baseZ, interval)
            Dim segs As New List(Of (P3, P3))
            For Each t As P3() In tris
                Dim pts As New List(Of P3)
                For k As Integer = 0 To 2
                    Dim a As P3 = t(k), b As P3 = t((k + 1) Mod 3)
                    If (a.Z >= h) <> (b.Z >= h) Then pts.Add(Crossing(a, b, h))
                Next
                If pts.Count = 2 AndAlso Not pts(0).Key.Equals(pts(1).Key) Then segs.Add((pts(0), pts(1)))
            Next
            For Each line As P3() In JoinSegments(segs)
                result.Add((h, line))
            Next
        Next
        Return result
    End Function

    ''' <summary>The point at height h on edge a-b, computed from the edge's lower-left end so that
    ''' both triangles sharing the edge give the same coordinates.</summary>
    Private Function Crossing(ByVal a As P3, ByVal b As P3, ByVal h As Double) As P3
        If b.X < a.X OrElse (b.X = a.X AndAlso b.Y < a.Y) Then
            Dim s As P3 = a : a = b : b = s
        End If
        If a.Z = h Then Return New P3(a.X, a.Y, h)
        If b.Z = h Then Return New P3(b.X, b.Y, h)
        Dim t As Double = (h - a.Z) / (b.Z - a.Z)
        Return New P3(a.X + t * (b.X - a.X), a.Y + t * (b.Y - a.Y), h)
    End Function

    ''' <summary>Joins segments sharing end points into polylines: open chains first (from ends met
    ''' by an odd number of segments), then closed loops.</summary>
    Public Function JoinSegments(ByVal segs As IList(Of (P3, P3))) As List(Of P3())
        Dim atKey As New Dictionary(Of (Double, Double), List(Of Integer))
        For i As Integer = 0 To segs.Count - 1
            For Each p As P3 In New P3() {segs(i).Item1, segs(i).Item2}
                Dim l As List(Of Integer) = Nothing
                If Not atKey.TryGetValue(p.Key, l) Then
                    l = New List(Of Integer)
                    atKey.Add(p.Key, l)
                End If
                l.Add(i)
            Next
        Next
        Dim used(segs.Count - 1) As Boolean
        Dim result As New List(Of P3())
        Dim starts As New List(Of (P3, Integer))
        For i As Integer = 0 To segs.Count - 1
            For Each p As P3 In New P3() {segs(i).Item1, segs(i).Item2}
                If atKey(p.Key).Count Mod 2 = 1 Then starts.Add((p, i))
            Next
        Next
        For i As Integer = 0 To segs.Count - 1
            starts.Add((segs(i).Item1, i))
        Next
        For Each st As (P3, Integer) In starts
            If used(st.Item2) Then Continue For
            Dim line As New List(Of P3) From {st.Item1}
            Dim cur As P3 = st.Item1
            Dim seg As Integer = st.Item2
            Do
                used(seg) = True
                Dim other As P3 = If(segs(seg).Item1.Key.Equals(cur.Key), segs(seg).Item2, segs(seg).Item1)
                line.Add(other)
                cur = other
                seg = -1
                For Each j As Integer In atKey(cur.Key)
                    If Not used(j) Then seg = j : Exit For
                Next
            Loop While seg >= 0
            result.Add(line.ToArray())
        Next
        Return result
    End Function

    ''' <summary>Smooths a polyline by corner cutting (each pass replaces every inner corner by
    ''' points at a quarter and three quarters of its two segments); the end points stay, and a
    ''' closed line stays closed. Z is cut the same way.</summary>
    Public Function SmoothLine(ByVal pts As P3(), ByVal passes As Integer) As P3()
        Dim cur As P3() = pts
        For p As Integer = 1 To passes
            If cur.Length < 3 Then Exit For
            Dim closed As Boolean = cur(0).Key.Equals(cur(cur.Length - 1).Key)
            Dim nxt As New List(Of P3)
            If Not closed Then nxt.Add(cur(0))
            For i As Integer = 0 To cur.Length - 2
                Dim a As P3 = cur(i), b As P3 = cur(i + 1)
                Dim q As New P3(0.75 * a.X + 0.25 * b.X, 0.75 * a.Y + 0.25 * b.Y, 0.75 * a.Z + 0.25 * b.Z)
                Dim r As New P3(0.25 * a.X + 0.75 * b.X, 0.25 * a.Y + 0.75 * b.Y, 0.25 * a.Z + 0.75 * b.Z)
                If closed OrElse i > 0 Then nxt.Add(q)
                If closed OrElse i < cur.Length - 2 Then nxt.Add(r)
            Next
            If closed Then nxt.Add(nxt(0)) Else nxt.Add(cur(cur.Length - 1))
            cur = nxt.ToArray()
        Next
        Return cur
    End Function

End Module
