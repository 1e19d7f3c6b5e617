' Plain stand-in for ArcGIS Desktop (ArcObjects), namespace ESRI.ArcGIS.esriSystem: only the
' types and members that FenlaNia calls.

Namespace ESRI.ArcGIS.esriSystem

    ''' <summary>A unique identifier of a COM class or interface, by GUID or ProgId.</summary>
    Public Interface IUID
        Property Value() As Object
        Property SubType() As Integer
    End Interface

    Public Class UID
        Implements IUID
        Private m_value As Object
        Private m_subType As Integer
        Public Property Value() As Object Implements IUID.Value
            Get
                Return m_value
            End Get
            Set(ByVal v As Object)
                m_value = v
            End Set
        End Property
        Public Property SubType() As Integer Implements IUID.SubType
            Get
                Return m_subType
            End Get
            Set(ByVal v As Integer)
                m_subType = v
            End Set
        End Property
    End Class

End Namespace
