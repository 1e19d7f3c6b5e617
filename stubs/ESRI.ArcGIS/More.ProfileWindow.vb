' Plain stand-in for ArcGIS Desktop (ArcObjects): additions for FenlaNia's profile window.
' Surfaces that give a height at a point (ASCII grids through RasterSurface, TIN folders),
' and the geometry members the profile window calls. Only the members FenlaNia calls.

Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase

    ''' <summary>A surface giving heights: NaN where it has none.</summary>
    Public Interface ISurface
        Function GetElevation(ByVal point As IPoint) As Double
    End Interface

    ''' <summary>A TIN's height at a point: the plane of the triangle holding it.</summary>
    Partial Public Class TinFolder
        Implements ISurface
        Public Function GetElevation(point As IPoint) As Double Implements ISurface.GetElevation
            For i As Integer = 0 To TriangleCount - 1
                Dim t As ITinTriangle = GetTriangle(i)
                Dim a As ITinNode = t.Node(0), b As ITinNode = t.Node(1), c As ITinNode = t.Node(2)
                Dim d As Double = (b.Y - c.Y) * (a.X - c.X) + (c.X - b.X) * (a.Y - c.Y)
                If d = 0 Then Continue For
                Dim wa As Double = ((b.Y - c.Y) * (point.X - c.X) + (c.X - b.X) * (point.Y - c.Y)) / d
                Dim wb As Double = ((c.Y - a.Y) * (point.X - c.X) + (a.X - c.X) * (point.Y - c.Y)) / d
                Dim wc As Double = 1 - wa - wb
                If wa >= -0.000000001 AndAlso wb >= -0.000000001 AndAlso wc >= -0.000000001 Then Return wa * a.Z + wb * b.Z + wc * c.Z
            Next
            Return Double.NaN
        End Function
    End Class

End Namespace

Namespace ESRI.ArcGIS.DataSourcesRaster

    ''' <summary>
    ''' A raster as a surface: heights interpolated bilinearly between cell centres; NaN outside the
    ''' grid or next to a NoData cell. Near the grid's edge the nearest cell centres are used.
    ''' </summary>
    Public Class RasterSurface
        Implements Geodatabase.ISurface
        Private m_grid As Geodatabase.GridData
        Public Sub PutRaster(raster As Geodatabase.IRaster, bandIndex As Integer)
            m_grid = CType(raster, Geodatabase.AsciiGridDataset).Grid
        End Sub
        Public Function GetElevation(point As IPoint) As Double Implements Geodatabase.ISurface.GetElevation
            Dim g As Geodatabase.GridData = m_grid
            Dim fx As Double = (point.X - g.XLL) / g.CellSize - 0.5
            Dim fy As Double = (g.YLL + g.NRows * g.CellSize - point.Y) / g.CellSize - 0.5
            If fx < -0.5 OrElse fy < -0.5 OrElse fx > g.NCols - 0.5 OrElse fy > g.NRows - 0.5 Then Return Double.NaN
            fx = Math.Max(0, Math.Min(g.NCols - 1, fx))
            fy = Math.Max(0, Math.Min(g.NRows - 1, fy))
            Dim c0 As Integer = CInt(Math.Floor(fx)), r0 As Integer = CInt(Math.Floor(fy))
            Dim c1 As Integer = Math.Min(c0 + 1, g.NCols - 1), r1 As Integer = Math.Min(r0 + 1, g.NRows - 1)
            Dim tx As Double = fx - c0, ty As Double = fy - r0
            Dim v00 As Double = g.Cells(r0, c0), v01 As Double = g.Cells(r0, c1), v10 As Double = g.Cells(r1, c0), v11 As Double = g.Cells(r1, c1)
            For Each v As Double In {v00, v01, v10, v11}
                If v = g.NoData Then Return Double.NaN
            Next
            Return (v00 * (1 - tx) + v01 * tx) * (1 - ty) + (v10 * (1 - tx) + v11 * tx) * ty
        End Function
    End Class

End Namespace

Namespace ESRI.ArcGIS.Display
    Public Interface ILineSymbol
        Inherits ISymbol
    End Interface
    Public Interface IMarkerSymbol
        Inherits ISymbol
    End Interface
    Public Interface ITextSymbol
        Inherits ISymbol
    End Interface
End Namespace

Namespace ESRI.ArcGIS.Carto
    Public Interface IGroupElement
    End Interface
End Namespace

Namespace ESRI.ArcGIS.esriSystem
    Public Interface IUnitConverter
    End Interface
End Namespace

Namespace ESRI.ArcGIS.Carto
    Public Interface ITinLayer2
        Inherits ITinLayer
    End Interface
    Partial Public Class TinLayer
        Implements ITinLayer2
    End Class
End Namespace

Namespace ESRI.ArcGIS.Geometry

    ''' <summary>Moves and turns a geometry in place.</summary>
    Public Interface ITransform2D
        Sub Rotate(ByVal Origin As IPoint, ByVal rotationAngle As Double)
    End Interface

    ''' <summary>Turns every vertex about Origin by rotationAngle radians, counter-clockwise.</summary>
    Partial Public MustInherit Class PartsGeometry
        Implements ITransform2D
        Public Sub Rotate(Origin As IPoint, rotationAngle As Double) Implements ITransform2D.Rotate
            Dim ox As Double = Origin.X, oy As Double = Origin.Y
            Dim c As Double = Math.Cos(rotationAngle), s As Double = Math.Sin(rotationAngle)
            For Each part In Parts
                For i As Integer = 0 To part.Count - 1
                    Dim p As IPoint = part(i)
                    Dim dx As Double = p.X - ox, dy As Double = p.Y - oy
                    Dim q As IPoint = CType(CType(p, esriSystem.IClone).Clone(), IPoint)
                    q.PutCoords(ox + dx * c - dy * s, oy + dx * s + dy * c)
                    part(i) = q
                Next
            Next
        End Sub
    End Class

    ''' <summary>A straight segment between two points.</summary>
    Public Interface ILine
        ReadOnly Property FromPoint() As IPoint
        ReadOnly Property ToPoint() As IPoint
        Sub PutCoords(ByVal from As IPoint, ByVal [to] As IPoint)
    End Interface

    Public Class Line
        Implements ILine
        Private m_from, m_to As IPoint
        Public ReadOnly Property FromPoint As IPoint Implements ILine.FromPoint
            Get
                Return m_from
            End Get
        End Property
        Public ReadOnly Property ToPoint As IPoint Implements ILine.ToPoint
            Get
                Return m_to
            End Get
        End Property
        Public Sub PutCoords(from As IPoint, [to] As IPoint) Implements ILine.PutCoords
            m_from = from : m_to = [to]
        End Sub
    End Class

    Public Class LineClass
        Inherits Line
    End Class

End Namespace

Namespace ESRI.ArcGIS.Carto
End Namespace

Namespace ESRI.ArcGIS.Geometry

    Public Enum esriSegmentExtension
        esriNoExtension = 0
        esriExtendTangentAtFrom = 1
        esriExtendTangentAtTo = 4
        esriExtendTangents = 5
    End Enum

    Partial Public Interface ICurve
        Sub QueryPoint(ByVal extension As esriSegmentExtension, ByVal distanceAlongCurve As Double, ByVal asRatio As Boolean, ByVal outPoint As IPoint)
    End Interface

    Partial Public MustInherit Class PartsGeometry
        ''' <summary>The point at a distance (or ratio of the length) along the parts, in the XY
        ''' plane; Z interpolated. Without extension the point stays on the curve's ends.</summary>
        Protected Sub QueryPointAlong(ByVal distanceAlongCurve As Double, ByVal asRatio As Boolean, ByVal outPoint As IPoint)
            Dim d As Double = If(asRatio, distanceAlongCurve * PartsLength(), distanceAlongCurve)
            Dim total As Double = 0
            Dim last As IPoint = Nothing
            For Each part In Parts
                For i As Integer = 1 To part.Count - 1
                    Dim a As IPoint = part(i - 1), b As IPoint = part(i)
                    Dim len As Double = Math.Sqrt((b.X - a.X) ^ 2 + (b.Y - a.Y) ^ 2)
                    If d <= total + len AndAlso len > 0 Then
                        Dim f As Double = Math.Max(0, (d - total) / len)
                        outPoint.PutCoords(a.X + f * (b.X - a.X), a.Y + f * (b.Y - a.Y))
                        outPoint.Z = a.Z + f * (b.Z - a.Z)
                        Return
                    End If
                    total += len
                    last = b
                Next
            Next
            If last IsNot Nothing Then
                outPoint.PutCoords(last.X, last.Y)
                outPoint.Z = last.Z
            End If
        End Sub
    End Class

    Partial Public Class Polyline
        ''' <summary>
        ''' The extension argument is ignored in this stub: the point is always clamped to the
        ''' curve's ends, unlike ArcObjects, where an extension such as esriExtendTangents puts a
        ''' distance before the start or past the end on the tangent line beyond the curve.
        ''' </summary>
        Public Sub QueryPoint(extension As esriSegmentExtension, distanceAlongCurve As Double, asRatio As Boolean, outPoint As IPoint) Implements ICurve.QueryPoint
            QueryPointAlong(distanceAlongCurve, asRatio, outPoint)
        End Sub
    End Class

    Partial Public Class Polygon
        ''' <summary>
        ''' As in Polyline.QueryPoint, extension is ignored, so a distance past either end gives the
        ''' ring's end point rather than a point extended along the tangent as in ArcObjects.
        ''' </summary>
        Public Sub QueryPoint(extension As esriSegmentExtension, distanceAlongCurve As Double, asRatio As Boolean, outPoint As IPoint) Implements ICurve.QueryPoint
            QueryPointAlong(distanceAlongCurve, asRatio, outPoint)
        End Sub
    End Class

End Namespace
