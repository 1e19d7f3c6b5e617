' Part of the stand-in for the missing engine ETS30_100: plain kernels on 3D polylines, with no
' ArcObjects types. Joining contour pieces across gaps (CleanContours), removing Z spikes
' (CleanSpikes), splitting by slope class (SplitPolylinesZBySlope), per-line Z characteristics
' (PolylineZCharacteristics), and shifting or scaling Z (OffsetZ, MultiplyZ).

Imports System.Collections.Generic

''' <summary>Characteristics of one 3D polyline. Z statistics, 3D length and slopes leave out
''' vertices whose Z is NaN or at or below the no-data value; slopes are in degrees (percent =
''' TinKernels.SlopePercent). Slope is the overall gradient from first to last valid vertex over
''' the 2D length between them; MaxSlope the steepest segment.</summary>
Friend Structure LineChars
    Public VertexCount As Integer
    Public Length2D As Double
    Public Length3D As Double
    Public MinZ As Double
    Public MaxZ As Double
    Public MeanZ As Double
    Public StartZ As Double
    Public EndZ As Double
    Public Slope As Double
    Public MaxSlope As Double
    Public MinX As Double
    Public MaxX As Double
    Public MinY As Double
    Public MaxY As Double
End Structure

Friend Module PolylineKernels

    Private Function Dist2D(ByVal a As P3, ByVal b As P3) As Double
        Return Math.Sqrt((b.X - a.X) ^ 2 + (b.Y - a.Y) ^ 2)
    End Function

    Private Function Valid(ByVal p As P3, ByVal noData As Double) As Boolean
        Return Not Double.IsNaN(p.Z) AndAlso p.Z > noData
    End Function

#Region "CleanContours"

    ''' <summary>Joins contour pieces of the same height whose ends lie within tolerance of each
    ''' other (CleanContours). Repeatedly the closest such gap is bridged (reversing a piece where
    ''' needed; ends that coincide are not doubled); a piece whose own two ends lie within
    ''' tolerance is closed. Closed pieces are left as they are.</summary>
    Public Function JoinContours(ByVal lines As IEnumerable(Of (Height As Double, Points As P3())), ByVal tolerance As Double) As List(Of (Height As Double, Points As P3()))
        Dim result As New List(Of (Height As Double, Points As P3()))
        Dim groups As New Dictionary(Of Double, List(Of List(Of P3)))
        Dim heights As New List(Of Double)
        For Each l As (Height As Double, Points As P3()) In lines
            If l.Points Is Nothing OrElse l.Points.Length = 0 Then Continue For
            If Not groups.ContainsKey(l.Height) Then groups.Add(l.Height, New List(Of List(Of P3))) : heights.Add(l.Height)
            groups(l.Height).Add(New List(Of P3)(l.Points))
        Next
        For Each h As Double In heights
            Dim open As List(Of List(Of P3)) = groups(h)
            Do
                Dim best As Double = Double.PositiveInfinity
                Dim bi As Integer = -1, bj As Integer = -1
                Dim bEndI As Boolean = False, bEndJ As Boolean = False
                For i As Integer = 0 To open.Count - 1
                    If IsClosed(open(i)) Then Continue For
                    ' The piece's own gap.
                    If open(i).Count > 2 Then
                        Dim d As Double = Dist2D(open(i)(0), open(i)(open(i).Count - 1))
                        If d < best Then best = d : bi = i : bj = i
                    End If
                    For j As Integer = i + 1 To open.Count - 1
                        If IsClosed(open(j)) Then Continue For
                        For Each ei As Boolean In {False, True}
                            For Each ej As Boolean In {False, True}
                                Dim d As Double = Dist2D(EndOf(open(i), ei), EndOf(open(j), ej))
                                If d < best Then best = d : bi = i : bj = j : bEndI = ei : bEndJ = ej
                            Next
                        Next
                    Next
                Next
                If best > tolerance Then Exit Do
                If bi = bj Then
                    Dim l As List(Of P3) = open(bi)
                    l.Add(l(0))
                    Continue Do
                End If
                ' Join so that the end bEndI of piece i meets the end bEndJ of piece j.
                Dim a As List(Of P3) = open(bi), b As List(Of P3) = open(bj)
                If Not bEndI Then a.Reverse()
                If bEndJ Then b.Reverse()
                If best = 0 Then b.RemoveAt(0)
                a.AddRange(b)
                open.RemoveAt(bj)
            Loop
            For Each l As List(Of P3) In open
                result.Add((h, l.ToArray()))
            Next
        Next
        Return result
    End Function

    Private Function IsClosed(ByVal l As List(Of P3)) As Boolean
        Return l.Count > 2 AndAlso l(0).X = l(l.Count - 1).X AndAlso l(0).Y = l(l.Count - 1).Y
    End Function

    Private Function EndOf(ByVal l As List(Of P3), ByVal last As Boolean) As P3
        Return If(last, l(l.Count - 1), l(0))
    End Function

#End Region

#Region "CleanSpikes"

    ''' <summary>A vertex standing out above (or below) both neighbours more steeply than the
    ''' tolerance, in degrees or, with percent, percent rise.</summary>
    Public Function IsSlopeSpike(ByVal prev As P3, ByVal cur As P3, ByVal nxt As P3, ByVal tolerance As Double, ByVal percent As Boolean) As Boolean
        Dim s1 As Double = Steepness(prev, cur, percent), s2 As Double = Steepness(nxt, cur, percent)
        If Double.IsNaN(s1) OrElse Double.IsNaN(s2) Then Return False
        Return (s1 > tolerance AndAlso s2 > tolerance) OrElse (s1 < -tolerance AndAlso s2 < -tolerance)
    End Function

    ''' <summary>Signed steepness of the rise from a to b, degrees or percent.</summary>
    Private Function Steepness(ByVal a As P3, ByVal b As P3, ByVal percent As Boolean) As Double
        Dim d As Double = Dist2D(a, b), dz As Double = b.Z - a.Z
        If Double.IsNaN(dz) Then Return Double.NaN
        If d = 0 Then
            If dz = 0 Then Return 0
            Return If(percent, Math.Sign(dz) * Double.PositiveInfinity, Math.Sign(dz) * 90.0)
        End If
        Return If(percent, 100 * dz / d, Math.Atan(dz / d) * 180 / Math.PI)
    End Function

    ''' <summary>A vertex whose Z departs by more than height from the line between its neighbours
    ''' (interpolated by 2D distance), and, where maxDistance is above 0, whose neighbours both lie
    ''' within maxDistance of it.</summary>
    Public Function IsHeightSpike(ByVal prev As P3, ByVal cur As P3, ByVal nxt As P3, ByVal height As Double, ByVal maxDistance As Double) As Boolean
        Dim d1 As Double = Dist2D(prev, cur), d2 As Double = Dist2D(cur, nxt)
        If maxDistance > 0 AndAlso (d1 > maxDistance OrElse d2 > maxDistance) Then Return False
        Dim expected As Double = If(d1 + d2 = 0, (prev.Z + nxt.Z) / 2, prev.Z + (nxt.Z - prev.Z) * d1 / (d1 + d2))
        Return Math.Abs(cur.Z - expected) > height
    End Function

    ''' <summary>The polyline with its spikes cleaned (CleanSpikes): each inner vertex is judged
    ''' between the last vertex that was no spike and the next vertex; a spike is dropped, or, when
    ''' setZ is not NaN, kept with Z = setZ (the no-data value). End vertices stay.</summary>
    Public Function CleanSpikes(ByVal pts As IList(Of P3), ByVal isSpike As Func(Of P3, P3, P3, Boolean), Optional ByVal setZ As Double = Double.NaN) As P3()
        Dim result As New List(Of P3)
        Dim prev As P3 = Nothing
        For i As Integer = 0 To pts.Count - 1
            If i > 0 AndAlso i < pts.Count - 1 AndAlso isSpike(prev, pts(i), pts(i + 1)) Then
                If Not Double.IsNaN(setZ) Then result.Add(New P3(pts(i).X, pts(i).Y, setZ))
            Else
                result.Add(pts(i))
                prev = pts(i)
            End If
        Next
        Return result.ToArray()
    End Function

#End Region

#Region "SplitPolylinesZBySlope"

    ''' <summary>Splits a 3D polyline where the slope class changes (SplitPolylinesZBySlope). Each
    ''' segment's class is TinKernels.ClassOf(|slope|, breaks), slope in degrees or percent; a
    ''' segment with an end at or below noData (or NaN) gets class -1. Neighbouring segments of one
    ''' class make one part. A part with fewer than minVertices vertices joins the part before it
    ''' (the first part joins the next), taking that part's class. The parts share their split
    ''' vertices; SegmentNo counts the parts from 1.</summary>
    Public Function SplitBySlope(ByVal pts As IList(Of P3), ByVal breaks As IList(Of Double), ByVal percent As Boolean,
                                 ByVal noData As Double, ByVal minVertices As Integer) As List(Of (SlopeClass As Integer, SegmentNo As Integer, Points As P3()))
        Dim parts As New List(Of (Cls As Integer, Pts As List(Of P3)))
        For i As Integer = 1 To pts.Count - 1
            Dim a As P3 = pts(i - 1), b As P3 = pts(i)
            Dim cls As Integer
            If Not Valid(a, noData) OrElse Not Valid(b, noData) Then
                cls = -1
            Else
                cls = TinKernels.ClassOf(Math.Abs(Steepness(a, b, percent)), breaks)
            End If
            If parts.Count > 0 AndAlso parts(parts.Count - 1).Cls = cls Then
                parts(parts.Count - 1).Pts.Add(b)
            Else
                parts.Add((cls, New List(Of P3) From {a, b}))
            End If
        Next
        Do While parts.Count > 1
            Dim small As Integer = parts.FindIndex(Function(q) q.Pts.Count < minVertices)
            If small < 0 Then Exit Do
            Dim into As Integer = If(small > 0, small - 1, 1)
            Dim first As Integer = Math.Min(small, into), second As Integer = Math.Max(small, into)
            Dim merged As New List(Of P3)(parts(first).Pts)
            merged.AddRange(parts(second).Pts.GetRange(1, parts(second).Pts.Count - 1))
            parts(first) = (parts(into).Cls, merged)
            parts.RemoveAt(second)
            ' Parts now side by side with one class become one.
            For k As Integer = parts.Count - 2 To 0 Step -1
                If parts(k).Cls = parts(k + 1).Cls Then
                    parts(k).Pts.AddRange(parts(k + 1).Pts.GetRange(1, parts(k + 1).Pts.Count - 1))
                    parts.RemoveAt(k + 1)
                End If
            Next
        Loop
        Dim result As New List(Of (SlopeClass As Integer, SegmentNo As Integer, Points As P3()))
        For i As Integer = 0 To parts.Count - 1
            result.Add((parts(i).Cls, i + 1, parts(i).Pts.ToArray()))
        Next
        Return result
    End Function

#End Region

#Region "PolylineZCharacteristics"

    ''' <summary>Length, Z and slope characteristics of a 3D polyline (PolylineZCharacteristics).
    ''' E.g. (0,0,0)-(3,4,12): Length2D 5, Length3D 13, Slope atan(12/5) = 67.38 degrees.</summary>
    Public Function LineCharacteristics(ByVal pts As IList(Of P3), ByVal noData As Double) As LineChars
        Dim c As New LineChars
        c.VertexCount = pts.Count
        c.MinZ = Double.NaN : c.MaxZ = Double.NaN : c.MeanZ = Double.NaN
        c.StartZ = Double.NaN : c.EndZ = Double.NaN : c.Slope = Double.NaN : c.MaxSlope = Double.NaN
        c.MinX = Double.PositiveInfinity : c.MinY = Double.PositiveInfinity
        c.MaxX = Double.NegativeInfinity : c.MaxY = Double.NegativeInfinity
        Dim zSum As Double, zCount As Integer
        Dim firstValid As Integer = -1, lastValid As Integer = -1
        Dim run2D As Double, startRun As Double, endRun As Double
        For i As Integer = 0 To pts.Count - 1
            Dim p As P3 = pts(i)
            c.MinX = Math.Min(c.MinX, p.X) : c.MaxX = Math.Max(c.MaxX, p.X)
            c.MinY = Math.Min(c.MinY, p.Y) : c.MaxY = Math.Max(c.MaxY, p.Y)
            If i > 0 Then
                Dim a As P3 = pts(i - 1)
                Dim d As Double = Dist2D(a, p)
                run2D += d
                c.Length2D += d
                If Valid(a, noData) AndAlso Valid(p, noData) Then
                    c.Length3D += Math.Sqrt(d * d + (p.Z - a.Z) ^ 2)
                    Dim s As Double = Math.Abs(Steepness(a, p, False))
                    If Double.IsNaN(c.MaxSlope) OrElse s > c.MaxSlope Then c.MaxSlope = s
                Else
                    c.Length3D += d
                End If
            End If
            If Valid(p, noData) Then
                If firstValid < 0 Then firstValid = i : startRun = run2D
                lastValid = i : endRun = run2D
                If zCount = 0 OrElse p.Z < c.MinZ Then c.MinZ = p.Z
                If zCount = 0 OrElse p.Z > c.MaxZ Then c.MaxZ = p.Z
                zSum += p.Z
                zCount += 1
            End If
        Next
        If zCount > 0 Then
            c.MeanZ = zSum / zCount
            c.StartZ = pts(firstValid).Z
            c.EndZ = pts(lastValid).Z
            Dim run As Double = endRun - startRun
            If run > 0 Then c.Slope = Math.Atan((c.EndZ - c.StartZ) / run) * 180 / Math.PI
        End If
        Return c
    End Function

#End Region

#Region "OffsetZ, MultiplyZ"

    ''' <summary>Every vertex's Z plus offset (OffsetZ).</summary>
    Public Function OffsetZ(ByVal pts As IList(Of P3), ByVal offset As Double) As P3()
        Dim result(pts.Count - 1) As P3
        For i As Integer = 0 To pts.Count - 1
            result(i) = New P3(pts(i).X, pts(i).Y, pts(i).Z + offset)
        Next
        Return result
    End Function

    ''' <summary>Every vertex's Z times factor (MultiplyZ).</summary>
    Public Function MultiplyZ(ByVal pts As IList(Of P3), ByVal factor As Double) As P3()
        Dim result(pts.Count - 1) As P3
        For i As Integer = 0 To pts.Count - 1
            result(i) = New P3(pts(i).X, pts(i).Y, pts(i).Z * factor)
        Next
        Return result
    End Function

#End Region

End Module
