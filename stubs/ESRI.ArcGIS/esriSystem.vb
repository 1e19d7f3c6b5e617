' Plain stand-in for ArcGIS Desktop (ArcObjects), namespace ESRI.ArcGIS.esriSystem: only the
' types and members that FenlaNia calls.

Namespace ESRI.ArcGIS.esriSystem

    ''' <summary>A unique identifier of a COM class or interface, by GUID or ProgId.</summary>
    Public Interface IUID
        Property Value() As Object
    End Interface

    Public Class UID
        Implements IUID
        Private m_value As Object
        Public Property Value() As Object Implements IUID.Value
            Get
                Return m_value
            End Get
            Set(ByVal v As Object)
                m_value = v
            End Set
        End Property
    End Class

    Public Class UIDClass
        Inherits UID
    End Class

    ''' <summary>A list of objects, indexed from 0.</summary>
    Public Interface IArray
        ReadOnly Property Count() As Integer
        ReadOnly Property Element(ByVal index As Integer) As Object
        Sub Add(ByVal unk As Object)
    End Interface

    Public Class Array
        Implements IArray
        Protected ReadOnly m_items As New List(Of Object)
        Public ReadOnly Property Count() As Integer Implements IArray.Count
            Get
                Return m_items.Count
            End Get
        End Property
        Public ReadOnly Property Element(ByVal index As Integer) As Object Implements IArray.Element
            Get
                Return m_items(index)
            End Get
        End Property
        Public Sub Add(ByVal unk As Object) Implements IArray.Add
            m_items.Add(unk)
        End Sub
    End Class

    Public Class ArrayClass
        Inherits Array
    End Class

    ''' <summary>A name object: a light reference that opens the object it names.</summary>
    Public Interface IName
    End Interface

    ''' <summary>An object that can copy itself.</summary>
    Public Interface IClone
        Function Clone() As IClone
    End Interface

    ''' <summary>Lets a long operation be cancelled; here nothing cancels unless Cancel is called.</summary>
    Public Interface ITrackCancel
        Function [Continue]() As Boolean
    End Interface

    Public Class TrackCancel
        Implements ITrackCancel
        Private m_cancelled As Boolean
        Public Function [Continue]() As Boolean Implements ITrackCancel.Continue
            Return Not m_cancelled
        End Function
    End Class

End Namespace

Namespace ESRI.ArcGIS.esriSystem
    Public Interface IPropertySet
        Sub SetProperty(ByVal Name As String, ByVal Value As Object)
        Function GetProperty(ByVal Name As String) As Object
    End Interface

    Public Class PropertySet
        Implements IPropertySet
        Private ReadOnly m_values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Public Sub SetProperty(ByVal Name As String, ByVal Value As Object) Implements IPropertySet.SetProperty
            m_values(Name) = Value
        End Sub
        Public Function GetProperty(ByVal Name As String) As Object Implements IPropertySet.GetProperty
            Dim v As Object = Nothing
            m_values.TryGetValue(Name, v)
            Return v
        End Function
    End Class
End Namespace
