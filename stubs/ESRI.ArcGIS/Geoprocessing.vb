' Plain stand-in for ArcGIS Desktop (ArcObjects), namespace ESRI.ArcGIS.Geoprocessing: the function
' and factory interfaces, parameters, simple values, domains, the environment and GPUtilities that
' FenlaNia calls. GPUtilities opens the data a value names from files (see StandInData).

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto

Namespace ESRI.ArcGIS.Geoprocessing

    Public Interface IGPFunction
        ReadOnly Property DisplayName() As String
        ReadOnly Property FullName() As IName
        ReadOnly Property HelpContext() As Integer
        ReadOnly Property HelpFile() As String
        ReadOnly Property MetadataFile() As String
        ReadOnly Property Name() As String
        ReadOnly Property DialogCLSID() As UID
        Function GetRenderer(ByVal pParam As IGPParameter) As Object
        Function IsLicensed() As Boolean
        ReadOnly Property ParameterInfo() As IArray
        Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages
        Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages)
    End Interface

    Public Interface IGPFunctionFactory
        ReadOnly Property [Alias]() As String
        ReadOnly Property CLSID() As UID
        ReadOnly Property Name() As String
        Function GetFunction(ByVal Name As String) As IGPFunction
        Function GetFunctionEnvironments() As IEnumGPEnvironment
        Function GetFunctionName(ByVal Name As String) As IGPName
        Function GetFunctionNames() As IEnumGPName
    End Interface

    ''' <summary>The name of one tool of a factory.</summary>
    Public Class GPFunctionName
        Implements IGPName, IName
        Public Property Name As String Implements IGPName.Name
        Public Property DisplayName As String Implements IGPName.DisplayName
        Public Property Category As String Implements IGPName.Category
        Public Property Description As String Implements IGPName.Description
    End Class

    Public Interface IEnumGPEnvironment
    End Interface

    Public Interface IGPEnvironmentManager
    End Interface

    Public Interface IGeoProcessorSettings
        Property OverwriteOutput() As Boolean
        Property AddOutputsToMap() As Boolean
    End Interface

    Public Interface IGeoProcessorSettings2
        Inherits IGeoProcessorSettings
    End Interface

    ''' <summary>The environment a tool runs in: named settings and the overwrite switch.</summary>
    Public Class GPEnvironmentManager
        Implements IGPEnvironmentManager, IGeoProcessorSettings2
        Public Property OverwriteOutput As Boolean Implements IGeoProcessorSettings.OverwriteOutput
        Public Property AddOutputsToMap As Boolean = True Implements IGeoProcessorSettings.AddOutputsToMap
    End Class

    Public Enum esriGPParameterDirection
        esriGPParameterDirectionInput = 0
        esriGPParameterDirectionOutput = 1
    End Enum

    Public Enum esriGPParameterType
        esriGPParameterTypeRequired = 0
        esriGPParameterTypeOptional = 1
        esriGPParameterTypeDerived = 2
    End Enum

    Public Interface IGPParameter
        Property Name() As String
        Property DisplayName() As String
        Property DataType() As IGPDataType
        Property Value() As IGPValue
        Property Direction() As esriGPParameterDirection
        Property ParameterType() As esriGPParameterType
        Property Enabled() As Boolean
        Property Domain() As IGPDomain
        Property Category() As String
        Property Altered() As Boolean
        Property ControlCLSID() As UID
        ReadOnly Property ParameterDependencies() As IArray
        Sub AddDependency(ByVal name As String)
    End Interface

    Public Interface IGPParameterEdit
        Inherits IGPParameter
    End Interface

    Public Interface IGPParameterEdit2
        Inherits IGPParameterEdit
    End Interface

    Public Interface IGPParameterEdit3
        Inherits IGPParameterEdit2
    End Interface

    Public Class GPParameter
        Implements IGPParameterEdit3, IClone
        Private ReadOnly m_deps As New ESRI.ArcGIS.esriSystem.Array
        Public Property Name As String = "" Implements IGPParameter.Name
        Public Property DisplayName As String = "" Implements IGPParameter.DisplayName
        Public Property DataType As IGPDataType Implements IGPParameter.DataType
        Public Property Value As IGPValue Implements IGPParameter.Value
        Public Property Direction As esriGPParameterDirection Implements IGPParameter.Direction
        Public Property ParameterType As esriGPParameterType Implements IGPParameter.ParameterType
        Public Property Enabled As Boolean = True Implements IGPParameter.Enabled
        Public Property Domain As IGPDomain Implements IGPParameter.Domain
        Public Property Category As String = "" Implements IGPParameter.Category
        Public Property Altered As Boolean Implements IGPParameter.Altered
        Public Property ControlCLSID As UID Implements IGPParameter.ControlCLSID
        Public ReadOnly Property ParameterDependencies As IArray Implements IGPParameter.ParameterDependencies
            Get
                Return m_deps
            End Get
        End Property
        Public Sub AddDependency(name As String) Implements IGPParameter.AddDependency
            m_deps.Add(name)
        End Sub
        Public Function Clone() As IClone Implements IClone.Clone
            Dim c As GPParameter = CType(MemberwiseClone(), GPParameter)
            Dim v As IClone = TryCast(Value, IClone)
            If v IsNot Nothing Then c.Value = CType(v.Clone(), IGPValue)
            Return c
        End Function
    End Class

    Public Class GPParameterClass
        Inherits GPParameter
    End Class

#Region "Simple values"

    Public Class GPDouble
        Inherits GPValueBase
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New GPDoubleType
            End Get
        End Property
        Protected Overrides Function Parse(text As String) As String
            Dim d As Double
            If Double.TryParse(text, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) OrElse Double.TryParse(text, d) Then Return ""
            Return "Invalid value type for parameter: " & text & " is not a number"
        End Function
    End Class

    Public Class GPDoubleClass
        Inherits GPDouble
    End Class

    Public Class GPDoubleType
        Inherits GPDataTypeBase
        Public Overrides ReadOnly Property Name As String
            Get
                Return "GPDouble"
            End Get
        End Property
        Protected Overrides Function NewValue() As IGPValue
            Return New GPDouble
        End Function
    End Class

    Public Class GPDoubleTypeClass
        Inherits GPDoubleType
    End Class

    Public Class GPLong
        Inherits GPValueBase
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New GPLongType
            End Get
        End Property
        Protected Overrides Function Parse(text As String) As String
            Dim n As Integer
            If Integer.TryParse(text, n) Then Return ""
            Return "Invalid value type for parameter: " & text & " is not a whole number"
        End Function
    End Class

    Public Class GPLongClass
        Inherits GPLong
    End Class

    Public Class GPLongType
        Inherits GPDataTypeBase
        Public Overrides ReadOnly Property Name As String
            Get
                Return "GPLong"
            End Get
        End Property
        Protected Overrides Function NewValue() As IGPValue
            Return New GPLong
        End Function
    End Class

    Public Class GPLongTypeClass
        Inherits GPLongType
    End Class

    Public Interface IGPBoolean
        Property Value() As Boolean
    End Interface

    Public Class GPBoolean
        Inherits GPValueBase
        Implements IGPBoolean
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New GPBooleanType
            End Get
        End Property
        Protected Overrides Function Parse(text As String) As String
            Select Case text.ToLowerInvariant()
                Case "true", "false"
                    Return ""
            End Select
            Return "Invalid value type for parameter: " & text & " is not true or false"
        End Function
        Public Overrides Function IsEmpty() As Boolean
            Return False
        End Function
        Public Property Value As Boolean Implements IGPBoolean.Value
            Get
                Return m_text.ToLowerInvariant() = "true"
            End Get
            Set(v As Boolean)
                SetAsText(If(v, "true", "false"))
            End Set
        End Property
    End Class

    Public Class GPBooleanClass
        Inherits GPBoolean
    End Class

    Public Class GPBooleanType
        Inherits GPDataTypeBase
        Public Overrides ReadOnly Property Name As String
            Get
                Return "GPBoolean"
            End Get
        End Property
        Protected Overrides Function NewValue() As IGPValue
            Return New GPBoolean
        End Function
    End Class

    Public Class GPBooleanTypeClass
        Inherits GPBooleanType
    End Class

    Public Class GPString
        Inherits GPValueBase
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New GPStringType
            End Get
        End Property
    End Class

    Public Class GPStringClass
        Inherits GPString
    End Class

    Public Class GPStringType
        Inherits GPDataTypeBase
        Public Overrides ReadOnly Property Name As String
            Get
                Return "GPString"
            End Get
        End Property
        Protected Overrides Function NewValue() As IGPValue
            Return New GPString
        End Function
    End Class

    Public Class GPStringTypeClass
        Inherits GPStringType
    End Class

    Public Interface IGPEnvelope
        Property Envelope() As IEnvelope
        Property Extent() As IEnvelope
    End Interface

    ''' <summary>An envelope as text "xmin ymin xmax ymax".</summary>
    Public Class GPEnvelope
        Inherits GPValueBase
        Implements IGPEnvelope
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New GPEnvelopeType
            End Get
        End Property
        Protected Overrides Function Parse(text As String) As String
            Dim parts() As String = text.Split(New Char() {" "c, ";"c}, StringSplitOptions.RemoveEmptyEntries)
            Dim d As Double
            If parts.Length <> 4 Then Return "Invalid extent: " & text
            For Each p As String In parts
                If Not Double.TryParse(p, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then Return "Invalid extent: " & text
            Next
            Return ""
        End Function
        Public Property Envelope As IEnvelope Implements IGPEnvelope.Envelope, IGPEnvelope.Extent
            Get
                If IsEmpty() OrElse TextError IsNot Nothing Then Return Nothing
                Dim p() As String = m_text.Split(New Char() {" "c, ";"c}, StringSplitOptions.RemoveEmptyEntries)
                Dim e As IEnvelope = New Envelope
                Dim ic As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
                e.PutCoords(Double.Parse(p(0), ic), Double.Parse(p(1), ic), Double.Parse(p(2), ic), Double.Parse(p(3), ic))
                Return e
            End Get
            Set(e As IEnvelope)
                If e Is Nothing Then
                    Empty()
                Else
                    Dim ic As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
                    SetAsText(String.Join(" ", e.XMin.ToString("R", ic), e.YMin.ToString("R", ic), e.XMax.ToString("R", ic), e.YMax.ToString("R", ic)))
                End If
            End Set
        End Property
    End Class

    Public Class GPEnvelopeClass
        Inherits GPEnvelope
    End Class

    Public Class GPEnvelopeType
        Inherits GPDataTypeBase
        Public Overrides ReadOnly Property Name As String
            Get
                Return "GPEnvelope"
            End Get
        End Property
        Protected Overrides Function NewValue() As IGPValue
            Return New GPEnvelope
        End Function
    End Class

    Public Class GPEnvelopeTypeClass
        Inherits GPEnvelopeType
    End Class

    Public Interface IGPSpatialReference
        Property SpatialReference() As ISpatialReference
    End Interface

    ''' <summary>A spatial reference as its name or WKT.</summary>
    Public Class GPSpatialReference
        Inherits GPValueBase
        Implements IGPSpatialReference
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New GPSpatialReferenceType
            End Get
        End Property
        Public Property SpatialReference As ISpatialReference Implements IGPSpatialReference.SpatialReference
            Get
                If IsEmpty() Then Return Nothing
                Return SpatialReferences.FromText(m_text)
            End Get
            Set(value As ISpatialReference)
                If value Is Nothing Then Empty() Else SetAsText(SpatialReferences.ToText(value))
            End Set
        End Property
    End Class

    Public Class GPSpatialReferenceClass
        Inherits GPSpatialReference
    End Class

    Public Class GPSpatialReferenceType
        Inherits GPDataTypeBase
        Public Overrides ReadOnly Property Name As String
            Get
                Return "GPSpatialReference"
            End Get
        End Property
        Protected Overrides Function NewValue() As IGPValue
            Return New GPSpatialReference
        End Function
    End Class

    Public Class GPSpatialReferenceTypeClass
        Inherits GPSpatialReferenceType
    End Class

    Public Class DEGeoDatasetType
        Inherits GPDataTypeBase
        Public Overrides ReadOnly Property Name As String
            Get
                Return "DEGeoDataset"
            End Get
        End Property
        ''' <summary>
        ''' Every value this type makes here is a raster dataset element. The ArcObjects geodataset
        ''' type accepts any geographic dataset, such as a feature class, a raster or a TIN.
        ''' </summary>
        Protected Overrides Function NewValue() As IGPValue
            Return New DERasterDataset
        End Function
    End Class

    Public Class DEGeoDatasetTypeClass
        Inherits DEGeoDatasetType
    End Class

#End Region

#Region "Layer values"

    ''' <summary>A layer value: its text is the path of the data the layer shows.</summary>
    Public MustInherit Class GPLayerBase
        Inherits DataElementBase
    End Class

    Public Class GPFeatureLayer
        Inherits GPLayerBase
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New GPFeatureLayerType
            End Get
        End Property
        Protected Overrides ReadOnly Property Kind As esriDatasetType
            Get
                Return esriDatasetType.esriDTFeatureClass
            End Get
        End Property
    End Class

    Public Class GPFeatureLayerClass
        Inherits GPFeatureLayer
    End Class

    Public Interface IGPFeatureLayerType
    End Interface

    Public Class GPFeatureLayerType
        Inherits GPDataTypeBase
        Implements IGPFeatureLayerType
        Public Overrides ReadOnly Property Name As String
            Get
                Return "GPFeatureLayer"
            End Get
        End Property
        Protected Overrides Function NewValue() As IGPValue
            Return New GPFeatureLayer
        End Function
    End Class

    Public Class GPFeatureLayerTypeClass
        Inherits GPFeatureLayerType
    End Class

    Public Class GPRasterLayer
        Inherits GPLayerBase
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New GPRasterLayerType
            End Get
        End Property
        Protected Overrides ReadOnly Property Kind As esriDatasetType
            Get
                Return esriDatasetType.esriDTRasterDataset
            End Get
        End Property
    End Class

    Public Class GPRasterLayerType
        Inherits GPDataTypeBase
        Public Overrides ReadOnly Property Name As String
            Get
                Return "GPRasterLayer"
            End Get
        End Property
        Protected Overrides Function NewValue() As IGPValue
            Return New GPRasterLayer
        End Function
    End Class

    Public Class GPRasterLayerTypeClass
        Inherits GPRasterLayerType
    End Class

    Public Class GPTinLayer
        Inherits GPLayerBase
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New GPTinLayerType
            End Get
        End Property
        Protected Overrides ReadOnly Property Kind As esriDatasetType
            Get
                Return esriDatasetType.esriDTTin
            End Get
        End Property
    End Class

    Public Class GPTinLayerType
        Inherits GPDataTypeBase
        Public Overrides ReadOnly Property Name As String
            Get
                Return "GPTinLayer"
            End Get
        End Property
        Protected Overrides Function NewValue() As IGPValue
            Return New GPTinLayer
        End Function
    End Class

    Public Class GPTinLayerTypeClass
        Inherits GPTinLayerType
    End Class

#End Region

#Region "Domains"

    Public Interface IGPFeatureClassDomain
        Inherits IGPDomain
        Sub AddType(ByVal shapeType As esriGeometryType)
    End Interface

    ''' <summary>Feature classes (or layers) of the listed geometry types only.</summary>
    Public Class GPFeatureClassDomain
        Implements IGPFeatureClassDomain
        Private ReadOnly m_types As New List(Of esriGeometryType)
        Public Sub AddType(shapeType As esriGeometryType) Implements IGPFeatureClassDomain.AddType
            m_types.Add(shapeType)
        End Sub
        Public Function MemberOf(value As IGPValue) As IGPMessage Implements IGPDomain.MemberOf
            Dim m As New GPMessage With {.Type = esriGPMessageType.esriGPMessageTypeInformative}
            Dim fc As IFeatureClass = TryCast(StandInData.OpenPath(value.GetAsText(), esriDatasetType.esriDTFeatureClass), IFeatureClass)
            If m_types.Count > 0 AndAlso fc IsNot Nothing AndAlso Not m_types.Contains(fc.ShapeType) Then
                m.Type = esriGPMessageType.esriGPMessageTypeError
                m.ErrorCode = 2
                m.Description = "Invalid geometry type: " & fc.ShapeType.ToString()
            End If
            Return m
        End Function
    End Class

    Public Class GPFeatureClassDomainClass
        Inherits GPFeatureClassDomain
    End Class

    Public Interface IGPFieldDomain
        Inherits IGPDomain
        Sub AddType(ByVal fieldType As esriFieldType)
    End Interface

    ''' <summary>Fields of the listed types only.</summary>
    Public Class GPFieldDomain
        Implements IGPFieldDomain
        Private ReadOnly m_types As New List(Of esriFieldType)
        Public Sub AddType(fieldType As esriFieldType) Implements IGPFieldDomain.AddType
            m_types.Add(fieldType)
        End Sub
        Public Function MemberOf(value As IGPValue) As IGPMessage Implements IGPDomain.MemberOf
            Dim m As New GPMessage With {.Type = esriGPMessageType.esriGPMessageTypeInformative}
            Dim f As IField = TryCast(value, IField)
            If f IsNot Nothing AndAlso m_types.Count > 0 AndAlso Not m_types.Contains(f.Type) Then
                m.Type = esriGPMessageType.esriGPMessageTypeError
                m.ErrorCode = 2
                m.Description = "Invalid field type: " & f.Type.ToString()
            End If
            Return m
        End Function
    End Class

    Public Class GPFieldDomainClass
        Inherits GPFieldDomain
    End Class

    ''' <summary>One of a list of values.</summary>
    Public Class GPCodedValueDomain
        Implements IGPCodedValueDomain
        Private ReadOnly m_values As New List(Of IGPValue)
        Private ReadOnly m_names As New List(Of String)
        Public Sub AddCode(value As IGPValue, name As String) Implements IGPCodedValueDomain.AddCode
            m_values.Add(value)
            m_names.Add(name)
        End Sub
        Public Sub AddStringCode(value As String, name As String) Implements IGPCodedValueDomain.AddStringCode
            Dim s As New GPString
            s.SetAsText(value)
            AddCode(s, name)
        End Sub
        Public Function MemberOf(value As IGPValue) As IGPMessage Implements IGPDomain.MemberOf
            Dim m As New GPMessage With {.Type = esriGPMessageType.esriGPMessageTypeInformative}
            Dim t As String = value.GetAsText()
            For i As Integer = 0 To m_values.Count - 1
                If m_values(i).GetAsText() = t OrElse m_names(i) = t Then Return m
            Next
            m.Type = esriGPMessageType.esriGPMessageTypeError
            m.ErrorCode = 2
            m.Description = "The value is not a member of " & String.Join(" | ", m_names)
            Return m
        End Function
    End Class

    Public Class GPCodedValueDomainClass
        Inherits GPCodedValueDomain
    End Class

    Public Interface IGPNumericDomain
        Inherits IGPDomain
        Property AllowEmpty() As Boolean
        Property LowLimit() As Double
        Property LowLimitInclusive() As Boolean
        Sub SetHighLimit(ByVal inclusive As Boolean, ByVal value As Double)
    End Interface

    ''' <summary>A number between MinValue and MaxValue (each bound only when set).</summary>
    Public Class GPNumericDomain
        Implements IGPNumericDomain
        Private m_min As Double = Double.NegativeInfinity
        Private m_max As Double = Double.PositiveInfinity
        Public Property AllowEmpty As Boolean Implements IGPNumericDomain.AllowEmpty
        Public Property LowLimit As Double Implements IGPNumericDomain.LowLimit
            Get
                Return m_min
            End Get
            Set(v As Double)
                m_min = v
            End Set
        End Property
        Public Property LowLimitInclusive As Boolean = True Implements IGPNumericDomain.LowLimitInclusive
        Private m_highInclusive As Boolean = True
        Public Sub SetHighLimit(inclusive As Boolean, value As Double) Implements IGPNumericDomain.SetHighLimit
            m_highInclusive = inclusive
            m_max = value
        End Sub
        Public Function MemberOf(value As IGPValue) As IGPMessage Implements IGPDomain.MemberOf
            Dim m As New GPMessage With {.Type = esriGPMessageType.esriGPMessageTypeInformative}
            Dim d As Double
            If Double.TryParse(value.GetAsText(), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) AndAlso
                (d < m_min OrElse d > m_max OrElse (d = m_min AndAlso Not LowLimitInclusive) OrElse (d = m_max AndAlso Not m_highInclusive)) Then
                m.Type = esriGPMessageType.esriGPMessageTypeError
                m.ErrorCode = 2
                m.Description = "The value is out of the range from " & m_min & " to " & m_max
            End If
            Return m
        End Function
    End Class

    Public Class GPNumericDomainClass
        Inherits GPNumericDomain
    End Class

#End Region

#Region "GPUtilities"

    Public Interface IGPUtilities
        Function UnpackGPValue(ByVal value As Object) As IGPValue
        Sub PackGPValue(ByVal value As IGPValue, ByVal param As IGPParameter)
        Function InternalValidate(ByVal paramInfo As IArray, ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal checkDerived As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages
        Function Exists(ByVal value As IGPValue) As Boolean
        Sub Delete(ByVal value As IGPValue)
        Function OpenDataset(ByVal value As IGPValue) As Object
        Sub DecodeFeatureLayer(ByVal value As IGPValue, ByRef featureClass As IFeatureClass, ByRef queryFilter As IQueryFilter)
        Function DecodeLayer(ByVal value As IGPValue) As ILayer
        Function DecodeDETable(ByVal value As IGPValue) As IDETable
        Function IsDatasetType(ByVal value As IGPValue) As Boolean
    End Interface

    ''' <summary>Opens, checks, packs and unpacks the values of a tool's parameters.</summary>
    Public Class GPUtilities
        Implements IGPUtilities

        Public Function UnpackGPValue(value As Object) As IGPValue Implements IGPUtilities.UnpackGPValue
            Dim p As IGPParameter = TryCast(value, IGPParameter)
            If p IsNot Nothing Then value = p.Value
            Dim v As IGPVariable = TryCast(value, IGPVariable)
            If v IsNot Nothing Then Return v.Value
            Return TryCast(value, IGPValue)
        End Function

        Public Sub PackGPValue(value As IGPValue, param As IGPParameter) Implements IGPUtilities.PackGPValue
            param.Value = value
        End Sub

        ''' <summary>One message per parameter: required values given, text that fits the type,
        ''' inputs that exist, values in the domain, outputs not overwritten unless allowed.</summary>
        Public Function InternalValidate(paramInfo As IArray, paramvalues As IArray, updateValues As Boolean, checkDerived As Boolean, envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPUtilities.InternalValidate
            Dim msgs As New GPMessages
            Dim settings As IGeoProcessorSettings = TryCast(envMgr, IGeoProcessorSettings)
            For i As Integer = 0 To paramInfo.Count - 1
                Dim def As IGPParameter = CType(paramInfo.Element(i), IGPParameter)
                Dim value As IGPValue = If(i < paramvalues.Count, UnpackGPValue(paramvalues.Element(i)), Nothing)
                Dim m As New GPMessage With {.Type = esriGPMessageType.esriGPMessageTypeInformative}
                If value Is Nothing OrElse value.IsEmpty() Then
                    If def.ParameterType = esriGPParameterType.esriGPParameterTypeRequired Then
                        m.Type = esriGPMessageType.esriGPMessageTypeError
                        m.ErrorCode = 2
                        m.Description = def.DisplayName & ": value is required"
                    End If
                ElseIf TypeOf value Is GPValueBase AndAlso CType(value, GPValueBase).TextError IsNot Nothing Then
                    m.Type = esriGPMessageType.esriGPMessageTypeError
                    m.ErrorCode = 2
                    m.Description = def.DisplayName & ": " & CType(value, GPValueBase).TextError
                ElseIf def.Direction = esriGPParameterDirection.esriGPParameterDirectionInput AndAlso TypeOf value Is DataElementBase AndAlso Not Exists(value) Then
                    m.Type = esriGPMessageType.esriGPMessageTypeError
                    m.ErrorCode = 2
                    m.Description = def.DisplayName & ": dataset " & value.GetAsText() & " does not exist or is not supported"
                ElseIf def.Domain IsNot Nothing AndAlso def.Direction = esriGPParameterDirection.esriGPParameterDirectionInput Then
                    TypeFieldFromDependency(value, def, paramInfo, paramvalues)
                    m = CType(def.Domain.MemberOf(value), GPMessage)
                ElseIf def.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput AndAlso TypeOf value Is DataElementBase AndAlso Exists(value) AndAlso (settings Is Nothing OrElse Not settings.OverwriteOutput) Then
                    m.Type = esriGPMessageType.esriGPMessageTypeError
                    m.ErrorCode = 2
                    m.Description = def.DisplayName & ": " & value.GetAsText() & " already exists"
                End If
                msgs.Add(m)
            Next
            Return msgs
        End Function

        ''' <summary>A field value takes its type from the field of that name in the feature class
        ''' of the parameter it depends on, as ArcGIS fills it.</summary>
        Private Sub TypeFieldFromDependency(value As IGPValue, def As IGPParameter, paramInfo As IArray, paramvalues As IArray)
            If Not TypeOf value Is IFieldEdit Then Return
            For d As Integer = 0 To def.ParameterDependencies.Count - 1
                For j As Integer = 0 To Math.Min(paramInfo.Count, paramvalues.Count) - 1
                    If CType(paramInfo.Element(j), IGPParameter).Name <> CStr(def.ParameterDependencies.Element(d)) Then Continue For
                    Dim fc As IFeatureClass = Nothing
                    DecodeFeatureLayer(UnpackGPValue(paramvalues.Element(j)), fc, Nothing)
                    If fc Is Nothing Then Continue For
                    Dim i As Integer = fc.FindField(value.GetAsText())
                    CType(value, IFieldEdit).Type_2 = If(i >= 0, fc.Fields.Field(i).Type, esriFieldType.esriFieldTypeString)
                Next
            Next
        End Sub

        Public Function Exists(value As IGPValue) As Boolean Implements IGPUtilities.Exists
            Dim de As DataElementBase = TryCast(value, DataElementBase)
            If de Is Nothing OrElse value.IsEmpty() Then Return False
            Return StandInData.Exists(value.GetAsText(), CType(de, IDEDataset).DatasetType)
        End Function

        Public Sub Delete(value As IGPValue) Implements IGPUtilities.Delete
            If value Is Nothing OrElse value.IsEmpty() Then Return
            StandInData.DeletePath(value.GetAsText())
        End Sub

        ''' <summary>The data a value names: a layer value gives a layer, a data element the dataset.</summary>
        Public Function OpenDataset(value As IGPValue) As Object Implements IGPUtilities.OpenDataset
            If value Is Nothing OrElse value.IsEmpty() Then Return Nothing
            If TypeOf value Is GPLayerBase Then Return DecodeLayer(value)
            Dim de As IDEDataset = TryCast(value, IDEDataset)
            If de Is Nothing Then Return Nothing
            Return StandInData.OpenPath(value.GetAsText(), de.DatasetType)
        End Function

        ''' <summary>
        ''' The queryFilter argument is never set here, so no definition query or selection of the
        ''' layer reaches the caller. ArcObjects returns the layer's filter through this argument.
        ''' </summary>
        Public Sub DecodeFeatureLayer(value As IGPValue, ByRef featureClass As IFeatureClass, ByRef queryFilter As IQueryFilter) Implements IGPUtilities.DecodeFeatureLayer
            featureClass = Nothing
            If value Is Nothing OrElse value.IsEmpty() Then Return
            featureClass = TryCast(StandInData.OpenPath(value.GetAsText(), esriDatasetType.esriDTFeatureClass), IFeatureClass)
        End Sub

        Public Function DecodeLayer(value As IGPValue) As ILayer Implements IGPUtilities.DecodeLayer
            If value Is Nothing OrElse value.IsEmpty() Then Return Nothing
            Dim kind As esriDatasetType = esriDatasetType.esriDTAny
            Dim de As IDEDataset = TryCast(value, IDEDataset)
            If de IsNot Nothing Then kind = de.DatasetType
            Return StandInData.OpenLayer(value.GetAsText(), kind)
        End Function

        Public Function DecodeDETable(value As IGPValue) As IDETable Implements IGPUtilities.DecodeDETable
            If value Is Nothing Then Return Nothing
            Dim t As IDETable = TryCast(value, IDETable)
            If t IsNot Nothing Then Return t
            Dim de As New DEFeatureClass
            de.SetAsText(value.GetAsText())
            Return de
        End Function

        Public Function IsDatasetType(value As IGPValue) As Boolean Implements IGPUtilities.IsDatasetType
            Return TypeOf value Is DataElementBase
        End Function
    End Class

    Public Class GPUtilitiesClass
        Inherits GPUtilities
    End Class

#End Region

End Namespace

Namespace ESRI.ArcGIS.Geoprocessing

    ''' <summary>Makes data elements (declared by the tools; nothing they call on it is needed yet).</summary>
    Public Interface IDEUtilities
    End Interface

    Public Class DEUtilities
        Implements IDEUtilities
    End Class

    Public Class DEUtilitiesClass
        Inherits DEUtilities
    End Class

End Namespace
