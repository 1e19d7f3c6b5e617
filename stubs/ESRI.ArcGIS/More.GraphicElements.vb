' Stand-in additions: the graphic elements and symbols App.GraphicElementHelpers and
' the profile's layout dialog draw with (marker, line, polygon, text and group elements; simple
' marker, line, fill, text and character marker symbols, a text's size; fonts), the selected
' graphics' bounds, a document's default symbols, a polygon's rings. Plain in-memory objects: an element keeps its geometry, name, type, custom
' property and symbol; drawing on screen does nothing.

Namespace stdole
    Public Interface IFontDisp
        Property Name() As String
        Property Size() As Decimal
        Property Bold() As Boolean
        Property Italic() As Boolean
        Property Underline() As Boolean
    End Interface
    Public Class StdFont
        Implements IFontDisp
        Public Property Name As String = "Arial" Implements IFontDisp.Name
        Public Property Size As Decimal = 8 Implements IFontDisp.Size
        Public Property Bold As Boolean Implements IFontDisp.Bold
        Public Property Italic As Boolean Implements IFontDisp.Italic
        Public Property Underline As Boolean Implements IFontDisp.Underline
    End Class
End Namespace

Namespace ESRI.ArcGIS.Display

    Public Interface IDisplay
    End Interface
    Partial Public Class ScreenDisplay
        Implements IDisplay
    End Class

    Public Enum esriSimpleMarkerStyle
        esriSMSCircle = 0
        esriSMSSquare = 1
        esriSMSCross = 2
        esriSMSX = 3
        esriSMSDiamond = 4
    End Enum
    Public Enum esriSimpleLineStyle
        esriSLSSolid = 0
        esriSLSDash = 1
        esriSLSDot = 2
        esriSLSDashDot = 3
        esriSLSDashDotDot = 4
        esriSLSNull = 5
        esriSLSInsideFrame = 6
    End Enum
    Public Enum esriSimpleFillStyle
        esriSFSSolid = 0
        esriSFSNull = 1
        esriSFSHollow = 1
        esriSFSHorizontal = 2
        esriSFSVertical = 3
        esriSFSForwardDiagonal = 4
        esriSFSBackwardDiagonal = 5
        esriSFSCross = 6
        esriSFSDiagonalCross = 7
    End Enum
    Public Enum esriTextHorizontalAlignment
        esriTHALeft = 0
        esriTHACenter = 1
        esriTHARight = 2
        esriTHAFull = 3
    End Enum
    Public Enum esriTextVerticalAlignment
        esriTVATop = 0
        esriTVACenter = 1
        esriTVABaseline = 2
        esriTVABottom = 3
    End Enum

    Partial Public Interface IMarkerSymbol
        Property Color() As IColor
        Property Size() As Double
    End Interface
    Public Interface ISimpleMarkerSymbol
        Inherits IMarkerSymbol
        Property Style() As esriSimpleMarkerStyle
        Property Outline() As Boolean
        Property OutlineSize() As Double
        Property OutlineColor() As IColor
    End Interface
    Public Class SimpleMarkerSymbol
        Implements ISimpleMarkerSymbol
        Public Property Style As esriSimpleMarkerStyle Implements ISimpleMarkerSymbol.Style
        Public Property Size As Double = 8 Implements IMarkerSymbol.Size
        Public Property Color As IColor Implements IMarkerSymbol.Color
        Public Property Outline As Boolean Implements ISimpleMarkerSymbol.Outline
        Public Property OutlineSize As Double Implements ISimpleMarkerSymbol.OutlineSize
        Public Property OutlineColor As IColor Implements ISimpleMarkerSymbol.OutlineColor
    End Class

    Public Interface ICharacterMarkerSymbol
        Inherits IMarkerSymbol
        Property Angle() As Double
        Property CharacterIndex() As Integer
        Property Font() As stdole.IFontDisp
        Property XOffset() As Double
        Property YOffset() As Double
    End Interface
    Public Class CharacterMarkerSymbol
        Implements ICharacterMarkerSymbol
        Public Property Angle As Double Implements ICharacterMarkerSymbol.Angle
        Public Property CharacterIndex As Integer Implements ICharacterMarkerSymbol.CharacterIndex
        Public Property Color As IColor Implements IMarkerSymbol.Color
        Public Property Font As stdole.IFontDisp Implements ICharacterMarkerSymbol.Font
        Public Property Size As Double = 8 Implements IMarkerSymbol.Size
        Public Property XOffset As Double Implements ICharacterMarkerSymbol.XOffset
        Public Property YOffset As Double Implements ICharacterMarkerSymbol.YOffset
    End Class

    Partial Public Interface ILineSymbol
        Property Color() As IColor
        Property Width() As Double
    End Interface
    Public Interface ISimpleLineSymbol
        Inherits ILineSymbol
        Property Style() As esriSimpleLineStyle
    End Interface
    Public Class SimpleLineSymbol
        Implements ISimpleLineSymbol
        Public Property Color As IColor Implements ILineSymbol.Color
        Public Property Style As esriSimpleLineStyle Implements ISimpleLineSymbol.Style
        Public Property Width As Double = 1 Implements ILineSymbol.Width
    End Class

    Partial Public Interface IFillSymbol
        Property Outline() As ILineSymbol
    End Interface
    Partial Public Interface ISimpleFillSymbol
        Property Style() As esriSimpleFillStyle
    End Interface
    Partial Public Class SimpleFillSymbol
        Public Property Style As esriSimpleFillStyle Implements ISimpleFillSymbol.Style
        Public Property Outline As ILineSymbol Implements IFillSymbol.Outline
    End Class

    Partial Public Interface ITextSymbol
        Property Font() As stdole.IFontDisp
        Property Color() As IColor
        Property Size() As Double
        Property HorizontalAlignment() As esriTextHorizontalAlignment
        Property VerticalAlignment() As esriTextVerticalAlignment
        Sub GetTextSize(ByVal hDC As Integer, ByVal transformation As ITransformation, ByVal text As String, ByRef xSize As Double, ByRef ySize As Double)
    End Interface
    Public Class TextSymbol
        Implements ITextSymbol
        Public Property Font As stdole.IFontDisp = New stdole.StdFont() Implements ITextSymbol.Font
        Public Property Color As IColor Implements ITextSymbol.Color
        Public Property Size As Double = 8 Implements ITextSymbol.Size
        Public Property HorizontalAlignment As esriTextHorizontalAlignment Implements ITextSymbol.HorizontalAlignment
        Public Property VerticalAlignment As esriTextVerticalAlignment Implements ITextSymbol.VerticalAlignment
        ''' <summary>The text's width and height in points, set in the symbol's font and size.</summary>
        Public Sub GetTextSize(hDC As Integer, transformation As ITransformation, text As String, ByRef xSize As Double, ByRef ySize As Double) Implements ITextSymbol.GetTextSize
            Dim st As System.Drawing.FontStyle = System.Drawing.FontStyle.Regular
            If Font.Bold Then st = st Or System.Drawing.FontStyle.Bold
            If Font.Italic Then st = st Or System.Drawing.FontStyle.Italic
            If Font.Underline Then st = st Or System.Drawing.FontStyle.Underline
            ' hDC and transformation are ignored here. GDI+ MeasureString on a 72 dpi bitmap makes
            ' one pixel equal one point, so widths can differ from ArcObjects, which measures with
            ' the given device context and transformation.
            Using f As New System.Drawing.Font(Font.Name, CSng(Size), st, System.Drawing.GraphicsUnit.Point), bmp As New System.Drawing.Bitmap(1, 1)
                bmp.SetResolution(72, 72)
                Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp)
                    Dim sz As System.Drawing.SizeF = g.MeasureString(text, f)
                    xSize = sz.Width
                    ySize = sz.Height
                End Using
            End Using
        End Sub
    End Class

End Namespace

Namespace ESRI.ArcGIS.Carto

    Partial Public Interface IElement
        ''' <summary>The element's extent on the display (its geometry's envelope here).</summary>
        Sub QueryBounds(ByVal Display As ESRI.ArcGIS.Display.IDisplay, ByVal Bounds As ESRI.ArcGIS.Geometry.IEnvelope)
    End Interface

    ''' <summary>A graphic: geometry, name, type text and custom property; a copy keeps all four.</summary>
    Public MustInherit Class GraphicElementBase
        Implements IElement, IElementProperties2, ESRI.ArcGIS.esriSystem.IClone
        Protected Sub New(ByVal sType As String)
            Type = sType
        End Sub
        Public Overridable Property Geometry As ESRI.ArcGIS.Geometry.IGeometry Implements IElement.Geometry
        Public Property Name As String = String.Empty Implements IElementProperties.Name
        Public Property Type As String Implements IElementProperties.Type
        Public Property CustomProperty As Object Implements IElementProperties.CustomProperty
        ''' <summary>
        ''' The display is ignored and the result is only the geometry's envelope, so a marker or
        ''' text element's bounds here shrink to its anchor point, unlike ArcObjects, which includes
        ''' the drawn symbol's extent. The envelope is also merged into Bounds rather than replacing
        ''' it, unlike ArcObjects, which fills Bounds afresh. SelectionBounds depends on this
        ''' merging to gather all selected elements.
        ''' </summary>
        Public Sub QueryBounds(ByVal Display As ESRI.ArcGIS.Display.IDisplay, ByVal Bounds As ESRI.ArcGIS.Geometry.IEnvelope) Implements IElement.QueryBounds
            If Geometry IsNot Nothing Then Bounds.Union(Geometry.Envelope)
        End Sub
        ''' <summary>
        ''' Only the geometry is deep-copied. The symbol and custom property stay shared with the
        ''' original through MemberwiseClone, whereas an ArcObjects element clone carries its own
        ''' symbol copy.
        ''' </summary>
        Public Overridable Function Clone() As ESRI.ArcGIS.esriSystem.IClone Implements ESRI.ArcGIS.esriSystem.IClone.Clone
            Dim c As GraphicElementBase = CType(MemberwiseClone(), GraphicElementBase)
            If TypeOf Geometry Is ESRI.ArcGIS.esriSystem.IClone Then c.Geometry = CType(CType(Geometry, ESRI.ArcGIS.esriSystem.IClone).Clone(), ESRI.ArcGIS.Geometry.IGeometry)
            Return c
        End Function
    End Class

    Public Interface IMarkerElement
        Property Symbol() As ESRI.ArcGIS.Display.IMarkerSymbol
    End Interface
    Public Class MarkerElement
        Inherits GraphicElementBase
        Implements IMarkerElement
        Public Sub New()
            MyBase.New("Marker")
        End Sub
        Public Property Symbol As ESRI.ArcGIS.Display.IMarkerSymbol Implements IMarkerElement.Symbol
    End Class

    Public Interface ILineElement
        Property Symbol() As ESRI.ArcGIS.Display.ILineSymbol
    End Interface
    Public Class LineElement
        Inherits GraphicElementBase
        Implements ILineElement
        Public Sub New()
            MyBase.New("Line")
        End Sub
        Public Property Symbol As ESRI.ArcGIS.Display.ILineSymbol Implements ILineElement.Symbol
    End Class

    Public Interface IFillShapeElement
        Property Symbol() As ESRI.ArcGIS.Display.IFillSymbol
    End Interface
    Public Class PolygonElement
        Inherits GraphicElementBase
        Implements IFillShapeElement
        Public Sub New()
            MyBase.New("Polygon")
        End Sub
        Public Property Symbol As ESRI.ArcGIS.Display.IFillSymbol Implements IFillShapeElement.Symbol
    End Class

    Public Interface ITextElement
        Property Text() As String
        Property Symbol() As ESRI.ArcGIS.Display.ITextSymbol
    End Interface
    Public Class TextElement
        Inherits GraphicElementBase
        Implements ITextElement
        Public Sub New()
            MyBase.New("Text")
        End Sub
        Public Property Text As String Implements ITextElement.Text
        Public Property Symbol As ESRI.ArcGIS.Display.ITextSymbol Implements ITextElement.Symbol
    End Class

    Partial Public Interface IGroupElement
        Sub AddElement(ByVal Element As IElement)
        ReadOnly Property ElementCount() As Integer
    End Interface
    ''' <summary>Elements kept together; its geometry is the envelope of theirs.</summary>
    Public Class GroupElement
        Inherits GraphicElementBase
        Implements IGroupElement
        Private m_members As New List(Of IElement)
        Public Sub New()
            MyBase.New("Group")
        End Sub
        Public Sub AddElement(ByVal Element As IElement) Implements IGroupElement.AddElement
            m_members.Add(Element)
        End Sub
        Public ReadOnly Property ElementCount As Integer Implements IGroupElement.ElementCount
            Get
                Return m_members.Count
            End Get
        End Property
        Public Overrides Property Geometry As ESRI.ArcGIS.Geometry.IGeometry
            Get
                Dim env As ESRI.ArcGIS.Geometry.IEnvelope = New ESRI.ArcGIS.Geometry.Envelope()
                For Each m As IElement In m_members
                    If m.Geometry IsNot Nothing Then env.Union(m.Geometry.Envelope)
                Next
                Return env
            End Get
            Set(ByVal value As ESRI.ArcGIS.Geometry.IGeometry)
            End Set
        End Property
        Public Overrides Function Clone() As ESRI.ArcGIS.esriSystem.IClone
            Dim c As GroupElement = CType(MyBase.Clone(), GroupElement)
            c.m_members = m_members.Select(Function(m) CType(CType(m, ESRI.ArcGIS.esriSystem.IClone).Clone(), IElement)).ToList()
            Return c
        End Function
    End Class

    Partial Public Interface IGraphicsContainerSelect
        ''' <summary>The envelope of the selected graphics.</summary>
        Function SelectionBounds(ByVal Display As ESRI.ArcGIS.Display.IScreenDisplay) As ESRI.ArcGIS.Geometry.IEnvelope
        ReadOnly Property SelectedElement(ByVal index As Integer) As IElement
    End Interface
    Partial Public Class GraphicsList
        Public Function SelectionBounds(ByVal Display As ESRI.ArcGIS.Display.IScreenDisplay) As ESRI.ArcGIS.Geometry.IEnvelope Implements IGraphicsContainerSelect.SelectionBounds
            Dim env As ESRI.ArcGIS.Geometry.IEnvelope = New ESRI.ArcGIS.Geometry.Envelope()
            For Each e As IElement In m_selected
                e.QueryBounds(CType(Display, ESRI.ArcGIS.Display.IDisplay), env)
            Next
            Return env
        End Function
        Public ReadOnly Property SelectedElement(ByVal index As Integer) As IElement Implements IGraphicsContainerSelect.SelectedElement
            Get
                Return m_selected(index)
            End Get
        End Property
    End Class

End Namespace

Namespace ESRI.ArcGIS.ArcMapUI
    ''' <summary>The symbols a document gives new graphics.</summary>
    Public Interface IBasicDocumentDefaultSymbols
        ReadOnly Property MarkerSymbol() As ESRI.ArcGIS.Display.IMarkerSymbol
        ReadOnly Property LineSymbol() As ESRI.ArcGIS.Display.ILineSymbol
        ReadOnly Property FillSymbol() As ESRI.ArcGIS.Display.IFillSymbol
    End Interface
    Partial Public Class MxDocument
        Implements IBasicDocumentDefaultSymbols
        Public ReadOnly Property MarkerSymbol As ESRI.ArcGIS.Display.IMarkerSymbol = New ESRI.ArcGIS.Display.SimpleMarkerSymbol() Implements IBasicDocumentDefaultSymbols.MarkerSymbol
        Public ReadOnly Property LineSymbol As ESRI.ArcGIS.Display.ILineSymbol = New ESRI.ArcGIS.Display.SimpleLineSymbol() Implements IBasicDocumentDefaultSymbols.LineSymbol
        Public ReadOnly Property FillSymbol As ESRI.ArcGIS.Display.IFillSymbol = New ESRI.ArcGIS.Display.SimpleFillSymbol() Implements IBasicDocumentDefaultSymbols.FillSymbol
    End Class
End Namespace

Namespace ESRI.ArcGIS.Geometry
    ''' <summary>A closed path of a polygon: exterior when it runs clockwise.</summary>
    Public Interface IRing
        Inherits ICurve
        ReadOnly Property IsExterior() As Boolean
        Sub ReverseOrientation()
        Sub Close()
    End Interface
    ''' <summary>A polygon's part handed out by IGeometryCollection.Geometry, or a path built point by
    ''' point and closed before it goes into a polygon.</summary>
    Public Class Ring
        Inherits Polyline
        Implements IRing
        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryRing
            End Get
        End Property
        ''' <summary>Repeats the first point at the end when the ring is open.</summary>
        Public Sub Close() Implements IRing.Close
            If Parts.Count = 0 OrElse Parts(0).Count = 0 Then Return
            Dim a As IPoint = Parts(0)(0), b As IPoint = Parts(0)(Parts(0).Count - 1)
            If a.X <> b.X OrElse a.Y <> b.Y Then Parts(0).Add(CType(CType(a, ESRI.ArcGIS.esriSystem.IClone).Clone(), IPoint))
        End Sub
        Public ReadOnly Property IsExterior As Boolean Implements IRing.IsExterior
            Get
                Dim pts As List(Of IPoint) = Parts(0)
                Dim a As Double = 0
                For i As Integer = 0 To pts.Count - 1
                    Dim p As IPoint = pts(i), q As IPoint = pts((i + 1) Mod pts.Count)
                    a += p.X * q.Y - q.X * p.Y
                Next
                Return a <= 0
            End Get
        End Property
        Public Sub ReverseOrientation() Implements IRing.ReverseOrientation
            Parts(0).Reverse()
        End Sub
    End Class

    Partial Public Interface IGeometryCollection
        Sub AddGeometry(ByVal inGeometry As IGeometry, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing)
    End Interface
    Partial Public Class PartsGeometry
        ''' <summary>Adds the parts of the given geometry as parts of this one.</summary>
        Public Sub AddGeometry(ByVal inGeometry As IGeometry, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements IGeometryCollection.AddGeometry
            ' before and after are ignored, so parts are always appended at the end, unlike
            ' ArcObjects, which inserts at the position they name.
            For Each part As List(Of IPoint) In CType(inGeometry, PartsGeometry).Parts
                Parts.Add(part.Select(Function(p) CType(CType(p, ESRI.ArcGIS.esriSystem.IClone).Clone(), IPoint)).ToList())
            Next
        End Sub
    End Class
End Namespace
