' Plain stand-in for ArcGIS Desktop (ArcObjects): additions for ET TINs: the unique
' value renderer frmTINSlopeAspect sets on its result layers. The stand-in
' draws nothing; the renderer keeps what it is given so it can be read back.

Imports System.Collections.Generic

Namespace ESRI.ArcGIS.Carto

    Public Interface IFeatureRenderer
    End Interface

    ''' <summary>Symbols by the value of up to FieldCount fields, each with a label; other values
    ''' take the default symbol when UseDefaultSymbol.</summary>
    Public Interface IUniqueValueRenderer
        Inherits IFeatureRenderer
        Property FieldCount() As Integer
        Property Field(ByVal index As Integer) As String
        Property FieldType(ByVal index As Integer) As Boolean
        Property DefaultSymbol() As ESRI.ArcGIS.Display.ISymbol
        Property UseDefaultSymbol() As Boolean
        Sub AddValue(ByVal value As String, ByVal heading As String, ByVal symbol As ESRI.ArcGIS.Display.ISymbol)
        Property Label(ByVal key As String) As String
    End Interface

    Public Class UniqueValueRenderer
        Implements IUniqueValueRenderer
        Private ReadOnly m_fields As New Dictionary(Of Integer, String)
        Private ReadOnly m_types As New Dictionary(Of Integer, Boolean)
        Private ReadOnly m_values As New List(Of (Value As String, Heading As String, Symbol As ESRI.ArcGIS.Display.ISymbol))
        Private ReadOnly m_labels As New Dictionary(Of String, String)
        Public Property FieldCount As Integer Implements IUniqueValueRenderer.FieldCount
        Public Property Field(index As Integer) As String Implements IUniqueValueRenderer.Field
            Get
                Return If(m_fields.ContainsKey(index), m_fields(index), Nothing)
            End Get
            Set(value As String)
                m_fields(index) = value
            End Set
        End Property
        Public Property FieldType(index As Integer) As Boolean Implements IUniqueValueRenderer.FieldType
            Get
                Return m_types.ContainsKey(index) AndAlso m_types(index)
            End Get
            Set(value As Boolean)
                m_types(index) = value
            End Set
        End Property
        Public Property DefaultSymbol As ESRI.ArcGIS.Display.ISymbol Implements IUniqueValueRenderer.DefaultSymbol
        Public Property UseDefaultSymbol As Boolean Implements IUniqueValueRenderer.UseDefaultSymbol
        Public Sub AddValue(value As String, heading As String, symbol As ESRI.ArcGIS.Display.ISymbol) Implements IUniqueValueRenderer.AddValue
            m_values.Add((value, heading, symbol))
        End Sub
        Public Property Label(key As String) As String Implements IUniqueValueRenderer.Label
            Get
                Return If(m_labels.ContainsKey(key), m_labels(key), key)
            End Get
            Set(v As String)
                m_labels(key) = v
            End Set
        End Property
    End Class

    ''' <summary>A feature layer seen from its drawing side: its renderer and display field.</summary>
    Partial Public Interface IGeoFeatureLayer
        Inherits IFeatureLayer
        Property Renderer() As IFeatureRenderer
        Property DisplayField() As String
    End Interface

    Partial Public Class FeatureLayer
        Implements IGeoFeatureLayer
        Public Property Renderer As IFeatureRenderer Implements IGeoFeatureLayer.Renderer
        Public Property DisplayField As String Implements IGeoFeatureLayer.DisplayField
    End Class

End Namespace
