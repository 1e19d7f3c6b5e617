' Plain stand-in for ArcGIS Desktop (ArcObjects), namespace ESRI.ArcGIS.Display: colours and fill
' symbols. TEMPORARY copy of the same types in branch app's More.app.vb (the profile window needs
' them before that branch is merged); the lead drops this file at merge.

Namespace ESRI.ArcGIS.Display

    Public Interface IColor
        Property RGB() As Integer
    End Interface

    Public Interface IRgbColor
        Inherits IColor
        Property Red() As Integer
        Property Green() As Integer
        Property Blue() As Integer
    End Interface

    ''' <summary>A colour held as the OLE value red + green * 256 + blue * 65536.</summary>
    Public Class RgbColor
        Implements IRgbColor
        Public Property RGB As Integer Implements IColor.RGB
        Public Property Red As Integer Implements IRgbColor.Red
            Get
                Return RGB And &HFF
            End Get
            Set(value As Integer)
                RGB = (RGB And Not &HFF) Or (value And &HFF)
            End Set
        End Property
        Public Property Green As Integer Implements IRgbColor.Green
            Get
                Return (RGB >> 8) And &HFF
            End Get
            Set(value As Integer)
                RGB = (RGB And Not &HFF00) Or ((value And &HFF) << 8)
            End Set
        End Property
        Public Property Blue As Integer Implements IRgbColor.Blue
            Get
                Return (RGB >> 16) And &HFF
            End Get
            Set(value As Integer)
                RGB = (RGB And Not &HFF0000) Or ((value And &HFF) << 16)
            End Set
        End Property
    End Class

    Public Class RgbColorClass
        Inherits RgbColor
    End Class

    Public Interface ISymbol
    End Interface

    Public Interface IFillSymbol
        Inherits ISymbol
        Property Color() As IColor
    End Interface

    Public Interface ISimpleFillSymbol
        Inherits IFillSymbol
    End Interface

    Public Class SimpleFillSymbol
        Implements ISimpleFillSymbol
        Public Property Color As IColor Implements IFillSymbol.Color
    End Class


End Namespace
