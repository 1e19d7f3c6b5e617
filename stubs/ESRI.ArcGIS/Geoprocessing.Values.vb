' Plain stand-in for ArcGIS Desktop (ArcObjects), namespace ESRI.ArcGIS.Geodatabase: the
' geoprocessing values, data types, data elements, names and messages that FenlaNia calls. A value
' keeps its text; a data element's text is the catalog path of the data it names (a shapefile, an
' ASCII grid file or a TIN folder, see StandInData).

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase

    Public Enum esriGPMessageType
        esriGPMessageTypeInformative = 0
        esriGPMessageTypeDefinition = 1
        esriGPMessageTypeStart = 2
        esriGPMessageTypeStop = 3
        esriGPMessageTypeWarning = 50
        esriGPMessageTypeError = 100
        esriGPMessageTypeEmpty = 101
        esriGPMessageTypeGDBError = 102
        esriGPMessageTypeAbort = 300
    End Enum

    Public Interface IGPMessage
        Property Type() As esriGPMessageType
        Property Description() As String
        Property ErrorCode() As Integer
        Function IsError() As Boolean
    End Interface

    Public Class GPMessage
        Implements IGPMessage, IClone
        Public Property Type As esriGPMessageType = esriGPMessageType.esriGPMessageTypeEmpty Implements IGPMessage.Type
        Public Property Description As String = "" Implements IGPMessage.Description
        Public Property ErrorCode As Integer Implements IGPMessage.ErrorCode
        Public Function IsError() As Boolean Implements IGPMessage.IsError
            Return Type = esriGPMessageType.esriGPMessageTypeError OrElse Type = esriGPMessageType.esriGPMessageTypeAbort
        End Function
        Public Function Clone() As IClone Implements IClone.Clone
            Return New GPMessage With {.Type = Type, .Description = Description, .ErrorCode = ErrorCode}
        End Function
        Public Overrides Function ToString() As String
            Return Description
        End Function
    End Class

    ''' <summary>A list of messages; Validate gives one per parameter, in parameter order.</summary>
    Public Interface IGPMessages
        Inherits IGPMessage
        ReadOnly Property Count() As Integer
        Function GetMessage(ByVal index As Integer) As IGPMessage
        Sub Add(ByVal message As IGPMessage)
        Sub AddWarning(ByVal message As String)
        Sub AddError(ByVal errorCode As Integer, ByVal message As String)
        Sub ReplaceError(ByVal index As Integer, ByVal errorCode As Integer, ByVal message As String)
        Sub ReplaceWarning(ByVal index As Integer, ByVal message As String)
        Sub Replace(ByVal index As Integer, ByVal message As IGPMessage)
    End Interface

    Public Class GPMessages
        Inherits GPMessage
        Implements IGPMessages
        Private ReadOnly m_list As New List(Of IGPMessage)
        Public ReadOnly Property Count As Integer Implements IGPMessages.Count
            Get
                Return m_list.Count
            End Get
        End Property
        Public Function GetMessage(index As Integer) As IGPMessage Implements IGPMessages.GetMessage
            Return m_list(index)
        End Function
        Public Sub Add(message As IGPMessage) Implements IGPMessages.Add
            m_list.Add(message)
        End Sub
        Private Sub Put(ByVal t As esriGPMessageType, ByVal code As Integer, ByVal text As String)
            m_list.Add(New GPMessage With {.Type = t, .ErrorCode = code, .Description = text})
        End Sub
        Public Sub AddWarning(message As String) Implements IGPMessages.AddWarning
            Put(esriGPMessageType.esriGPMessageTypeWarning, 0, message)
        End Sub
        Public Sub AddError(errorCode As Integer, message As String) Implements IGPMessages.AddError
            Put(esriGPMessageType.esriGPMessageTypeError, errorCode, message)
        End Sub
        Private Sub SetAt(index As Integer, m As IGPMessage)
            While m_list.Count <= index
                m_list.Add(New GPMessage)
            End While
            m_list(index) = m
        End Sub
        Public Sub ReplaceError(index As Integer, errorCode As Integer, message As String) Implements IGPMessages.ReplaceError
            SetAt(index, New GPMessage With {.Type = esriGPMessageType.esriGPMessageTypeError, .ErrorCode = errorCode, .Description = message})
        End Sub
        Public Sub ReplaceWarning(index As Integer, message As String) Implements IGPMessages.ReplaceWarning
            SetAt(index, New GPMessage With {.Type = esriGPMessageType.esriGPMessageTypeWarning, .Description = message})
        End Sub
        Public Sub Replace(index As Integer, message As IGPMessage) Implements IGPMessages.Replace
            SetAt(index, message)
        End Sub
    End Class

    Public Class GPMessagesClass
        Inherits GPMessages
    End Class

    ''' <summary>A geoprocessing data type; Name is the type's name as ESRI documents it.</summary>
    Public Interface IGPDataType
        ReadOnly Property Name() As String
        Function CreateValue(ByVal text As String) As IGPValue
    End Interface

    ''' <summary>A geoprocessing value, kept as text.</summary>
    Public Interface IGPValue
        ReadOnly Property DataType() As IGPDataType
        Function IsEmpty() As Boolean
        Sub Empty()
        Function GetAsText() As String
        Function SetAsText(ByVal text As String) As IGPMessage
    End Interface

    ''' <summary>A model variable holding a value (not made here; callers test for it).</summary>
    Public Interface IGPVariable
        Property Value() As IGPValue
    End Interface

    ''' <summary>The common part of every data type of the stand-in.</summary>
    Public MustInherit Class GPDataTypeBase
        Implements IGPDataType, IClone
        Public MustOverride ReadOnly Property Name As String Implements IGPDataType.Name
        Protected MustOverride Function NewValue() As IGPValue
        Public Function CreateValue(text As String) As IGPValue Implements IGPDataType.CreateValue
            Dim v As IGPValue = NewValue()
            Dim m As IGPMessage = v.SetAsText(text)
            If m IsNot Nothing AndAlso m.IsError() Then Return Nothing
            Return v
        End Function
        Public Function Clone() As IClone Implements IClone.Clone
            Return CType(MemberwiseClone(), IClone)
        End Function
    End Class

    ''' <summary>The common part of every value of the stand-in: the text, and an error when the
    ''' text does not fit the value's type.</summary>
    Public MustInherit Class GPValueBase
        Implements IGPValue, IClone
        Protected m_text As String = ""
        Friend TextError As String
        Public MustOverride ReadOnly Property DataType As IGPDataType Implements IGPValue.DataType
        Public Overridable Function IsEmpty() As Boolean Implements IGPValue.IsEmpty
            Return String.IsNullOrEmpty(m_text)
        End Function
        Public Overridable Sub Empty() Implements IGPValue.Empty
            m_text = ""
            TextError = Nothing
        End Sub
        Public Overridable Function GetAsText() As String Implements IGPValue.GetAsText
            Return m_text
        End Function
        ''' <summary>Checks the text for the value's type; "" when it fits, else the reason.</summary>
        Protected Overridable Function Parse(ByVal text As String) As String
            Return ""
        End Function
        Public Function SetAsText(text As String) As IGPMessage Implements IGPValue.SetAsText
            m_text = If(text, "")
            Dim reason As String = If(m_text = "", "", Parse(m_text))
            Dim m As New GPMessage With {.Type = esriGPMessageType.esriGPMessageTypeInformative}
            If reason <> "" Then
                TextError = reason
                m.Type = esriGPMessageType.esriGPMessageTypeError
                m.ErrorCode = 2
                m.Description = reason
            Else
                TextError = Nothing
            End If
            Return m
        End Function
        Public Overridable Function Clone() As IClone Implements IClone.Clone
            Return CType(MemberwiseClone(), IClone)
        End Function
        Public Overrides Function ToString() As String
            Return GetAsText()
        End Function
    End Class

    ''' <summary>A name of a geoprocessing tool, as a factory lists it.</summary>
    Public Interface IGPName
        Property Name() As String
        Property DisplayName() As String
        Property Category() As String
        Property Description() As String
    End Interface

    Public Interface IEnumGPName
        Function [Next]() As IGPName
    End Interface

    Public Class EnumGPName
        Inherits ESRI.ArcGIS.esriSystem.Array
        Implements IEnumGPName
        Private m_pos As Integer
        ''' <summary>
        ''' Each enumerator can be walked only once: once it has reached the end it keeps returning
        ''' Nothing, since this stub offers no Reset, unlike the IEnumGPName interface of
        ''' ArcObjects.
        ''' </summary>
        Public Function [Next]() As IGPName Implements IEnumGPName.Next
            If m_pos >= Count Then Return Nothing
            m_pos += 1
            Return CType(Element(m_pos - 1), IGPName)
        End Function
    End Class

    ''' <summary>A domain limits the values a parameter takes.</summary>
    Public Interface IGPDomain
        Function MemberOf(ByVal value As IGPValue) As IGPMessage
    End Interface

    Public Interface IGPCodedValueDomain
        Inherits IGPDomain
        Sub AddCode(ByVal value As IGPValue, ByVal name As String)
        Sub AddStringCode(ByVal value As String, ByVal name As String)
    End Interface

End Namespace
