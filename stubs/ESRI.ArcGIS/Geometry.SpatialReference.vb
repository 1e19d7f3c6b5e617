' Plain stand-in for ArcGIS Desktop (ArcObjects), namespace ESRI.ArcGIS.Geometry: spatial
' references by name or WKT only; nothing is reprojected.

Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Geometry

    Public Interface IUnit
        ReadOnly Property Name() As String
    End Interface

    Public Interface ILinearUnit
        Inherits IUnit
        ReadOnly Property MetersPerUnit() As Double
    End Interface

    Public Class LinearUnit
        Implements ILinearUnit
        Public Sub New(ByVal name As String, ByVal metersPerUnit As Double)
            m_name = name : m_mpu = metersPerUnit
        End Sub
        Private ReadOnly m_name As String
        Private ReadOnly m_mpu As Double
        Public ReadOnly Property Name As String Implements IUnit.Name
            Get
                Return m_name
            End Get
        End Property
        Public ReadOnly Property MetersPerUnit As Double Implements ILinearUnit.MetersPerUnit
            Get
                Return m_mpu
            End Get
        End Property
    End Class

    Public Interface ISpatialReference
        Property Name() As String
        ReadOnly Property FactoryCode() As Integer
    End Interface

    Public Interface ISpatialReference2
        Inherits ISpatialReference
    End Interface

    Public Interface IProjectedCoordinateSystem
        Inherits ISpatialReference2
        ReadOnly Property CoordinateUnit() As ILinearUnit
        ReadOnly Property GeographicCoordinateSystem() As IGeographicCoordinateSystem
    End Interface

    Public Interface IGeographicCoordinateSystem
        Inherits ISpatialReference2
        ReadOnly Property Datum() As IDatum
        ReadOnly Property CoordinateUnit() As IUnit
    End Interface

    Public Interface IUnknownCoordinateSystem
        Inherits ISpatialReference2
    End Interface

    ''' <summary>A spatial reference kept as its name and its WKT text (when known).</summary>
    Public MustInherit Class SpatialReferenceBase
        Implements ISpatialReference2, IClone
        Public Property Name As String = "Unknown" Implements ISpatialReference.Name
        Public Property WktText As String = ""
        ''' <summary>The code of the system's own AUTHORITY in the WKT; 0 where it has none.</summary>
        Public ReadOnly Property FactoryCode As Integer Implements ISpatialReference.FactoryCode
            Get
                For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(WktText, "AUTHORITY\[\s*""[^""]*""\s*,\s*""?(\d+)""?\s*\]", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                    Dim before As String = WktText.Substring(0, m.Index)
                    If before.Count(Function(c) c = "["c) - before.Count(Function(c) c = "]"c) = 1 Then Return CInt(m.Groups(1).Value)
                Next
                Return 0
            End Get
        End Property
        Public Function Clone() As IClone Implements IClone.Clone
            Return CType(MemberwiseClone(), IClone)
        End Function
    End Class

    Public Class UnknownCoordinateSystem
        Inherits SpatialReferenceBase
        Implements IUnknownCoordinateSystem
    End Class

    Public Class UnknownCoordinateSystemClass
        Inherits UnknownCoordinateSystem
    End Class

    Public Class ProjectedCoordinateSystem
        Inherits SpatialReferenceBase
        Implements IProjectedCoordinateSystem
        Public ReadOnly Property CoordinateUnit As ILinearUnit Implements IProjectedCoordinateSystem.CoordinateUnit
            Get
                Dim w As String = WktText.ToUpperInvariant()
                ' Only a UNIT whose name begins with Foot (Foot_US included) gives 0.3048 meters
                ' per unit, and every other unit reads as Meter, whereas ArcObjects reports the
                ' system's actual linear unit.
                If w.Contains("UNIT[""FOOT") Then Return New LinearUnit("Foot", 0.3048)
                Return New LinearUnit("Meter", 1.0)
            End Get
        End Property
        ''' <summary>The GEOGCS part of the WKT.</summary>
        Public ReadOnly Property GeographicCoordinateSystem As IGeographicCoordinateSystem Implements IProjectedCoordinateSystem.GeographicCoordinateSystem
            Get
                Dim i As Integer = WktText.IndexOf("GEOGCS[", StringComparison.OrdinalIgnoreCase)
                If i < 0 Then Return New GeographicCoordinateSystem
                Dim depth As Integer = 0, j As Integer = i
                Do While j < WktText.Length
                    If WktText(j) = "["c Then depth += 1
                    If WktText(j) = "]"c Then depth -= 1 : If depth = 0 Then Exit Do
                    j += 1
                Loop
                Return CType(SpatialReferences.FromText(WktText.Substring(i, Math.Min(j + 1, WktText.Length) - i)), IGeographicCoordinateSystem)
            End Get
        End Property
    End Class

    Public Class GeographicCoordinateSystem
        Inherits SpatialReferenceBase
        Implements IGeographicCoordinateSystem
        ''' <summary>The DATUM named in the WKT; its factory code is a number made from that name.</summary>
        Public ReadOnly Property Datum As IDatum Implements IGeographicCoordinateSystem.Datum
            Get
                Dim i As Integer = WktText.IndexOf("DATUM[" & ChrW(34), StringComparison.OrdinalIgnoreCase)
                Dim name As String = ""
                If i >= 0 Then name = WktText.Substring(i + 7, WktText.IndexOf(ChrW(34), i + 7) - i - 7)
                Return New NamedDatum(name)
            End Get
        End Property
        Public ReadOnly Property CoordinateUnit As IUnit Implements IGeographicCoordinateSystem.CoordinateUnit
            Get
                ' Gives a linear unit named Degree with 0 meters per unit, where ArcObjects gives
                ' an angular unit for a geographic system.
                Return New LinearUnit("Degree", 0)
            End Get
        End Property
    End Class

    Public Class NamedDatum
        Implements IDatum
        Private ReadOnly m_name As String
        Public Sub New(ByVal name As String)
            m_name = name
        End Sub
        Public ReadOnly Property FactoryCode As Integer Implements IDatum.FactoryCode
            Get
                ' A 24-bit rolling hash of the upper-cased datum name, so equal names give equal
                ' codes and an empty name gives 0; ArcObjects gives the datum's own factory code
                ' instead.
                Dim code As Integer = 0
                For Each c As Char In m_name.ToUpperInvariant()
                    code = (code * 31 + AscW(c)) And &HFFFFFF
                Next
                Return code
            End Get
        End Property
    End Class

    ''' <summary>Spatial references from and to text (a .prj file's WKT, or a bare name).</summary>
    Public Module SpatialReferences
        Public Function FromText(ByVal text As String) As ISpatialReference
            Dim t As String = If(text, "").Trim()
            Dim sr As SpatialReferenceBase
            If t.StartsWith("PROJCS[", StringComparison.OrdinalIgnoreCase) Then
                sr = New ProjectedCoordinateSystem
            ElseIf t.StartsWith("GEOGCS[", StringComparison.OrdinalIgnoreCase) Then
                sr = New GeographicCoordinateSystem
            Else
                sr = New UnknownCoordinateSystem
                If t <> "" Then sr.Name = t
                Return sr
            End If
            sr.WktText = t
            Dim q1 As Integer = t.IndexOf(""""c)
            Dim q2 As Integer = If(q1 >= 0, t.IndexOf(""""c, q1 + 1), -1)
            If q2 > q1 Then sr.Name = t.Substring(q1 + 1, q2 - q1 - 1)
            Return sr
        End Function
        Public Function ToText(ByVal sr As ISpatialReference) As String
            Dim b As SpatialReferenceBase = TryCast(sr, SpatialReferenceBase)
            If b IsNot Nothing AndAlso b.WktText <> "" Then Return b.WktText
            Return If(sr Is Nothing, "", sr.Name)
        End Function
    End Module

End Namespace

Namespace ESRI.ArcGIS.Geometry
    Public Interface IDatum
        ReadOnly Property FactoryCode() As Integer
    End Interface
End Namespace
