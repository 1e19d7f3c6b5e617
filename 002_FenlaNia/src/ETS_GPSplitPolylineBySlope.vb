' Defines a geoprocessing tool that takes a polyline layer with Z values and slope settings and
' hands them to an external core routine, which returns a line feature class. ParameterInfo lays
' out seven parameters in fixed positions, and both Validate and Execute read them by those same
' indexes, so the order there must not change. Validate runs on each edit: it requires Z values on
' the input and builds the schemas of the two output feature classes ahead of the run. Execute
' unpacks the runtime values, deletes or refuses outputs that already exist, fills defaults for
' the optional numbers, and calls the core routine. The field pInValue is shared scratch space
' that both Validate and Execute overwrite for each parameter they read.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports App


''' <summary>
''' The geoprocessing framework drives this class through IGPFunction: it reads the descriptive
''' properties and ParameterInfo, calls Validate whenever values change, and then calls Execute.
''' </summary>
Public Class ETS_GPSplitPolylineBySlope


    Implements IGPFunction
    ''' <summary>
    ''' Scratch slot for the parameter value being handled right now; Validate and Execute each
    ''' overwrite it for every parameter, so it carries no meaning between calls.
    ''' </summary>
    Private pInValue As IGPValue
    ''' <summary>
    ''' Validate fills this lazily with the parameter definitions; Execute reads the runtime
    ''' values from a local of the same name and leaves this field alone.
    ''' </summary>
    Private paramvarArray As IArray
    ''' <summary>
    ''' One GPUtilities instance serves every call for validation, unpacking, packing, existence
    ''' checks, deletes and layer decoding.
    ''' </summary>
    Private gpUtilities2 As GPUtilities = New GPUtilities


#Region "IGPFunction Members"
    ''' <summary>
    ''' Execute also puts this name into its log entries and error messages.
    ''' </summary>
    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get

            Return ETS_Constants.GPSplitPolylineBySlopeDisplayName

        End Get
    End Property

    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return NameFactory.bd(33)
        End Get
    End Property


    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 5020 'INFO: help topic number
        End Get
    End Property

    ''' <summary>
    ''' The running application's folder and the constant are joined as they are, with no separator
    ''' added, so the constant must supply any separator it needs.
    ''' </summary>
    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            Return My.Application.Info.DirectoryPath & ETS_Constants.ETS_GPHelpFile
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get

            Return ETS_Constants.ET_GPMetaDataFile

        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ETS_Constants.ET_GPSplitPlineBySlope
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            'INFO: We don't want to support a dialog so we return nothing.
            Return Nothing
        End Get
    End Property


    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        'There is no special renderer
        Return Nothing
    End Function

    ''' <summary>
    ''' A new interop licensing object is asked each time, and its answer is passed straight
    ''' through; the module list and error text it fills in are ignored.
    ''' </summary>
    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' See if we are licensed to be used. If not return false.

        Dim pETSGenFuncRestriction As ETS30_100.STE_GenFR  'Local STE_GenFR interop class
        ' The local is always Nothing at this point, so a new instance is created on every call.
        If pETSGenFuncRestriction Is Nothing Then pETSGenFuncRestriction = New ETS30_100.STE_GenFRClass

        Dim sModListOUT As String = String.Empty
        Dim sErrorMSGOut As String = String.Empty
        If pETSGenFuncRestriction.IsLicensed(sModListOUT, sErrorMSGOut) = True Then Return True

        Return False

    End Function

    ''' <summary>
    ''' Builds a new array on every read, in this order: 0 input polyline layer, 1 output line
    ''' class, 2 Less/Greater choice, 3 derived output class, 4 and 5 optional whole numbers, 6
    ''' optional double. Validate and Execute depend on these positions.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Dim parameterArray As IArray
            Try
                parameterArray = New ESRI.ArcGIS.esriSystem.Array

                'param 0 layer name 

                Dim paramL0 As IGPParameterEdit = New GPParameter
                ' The domain accepts only polyline layers; the Z-value requirement is checked
                ' separately in Validate.
                Dim ODomain As IGPFeatureClassDomain = New GPFeatureClassDomain
                ODomain.AddType(esriGeometryType.esriGeometryPolyline)
                paramL0.DataType = New GPFeatureLayerType
                paramL0.Domain = ODomain
                paramL0.Value = New GPFeatureLayer
                paramL0.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                paramL0.DisplayName = ETS_Constants.ParInFCLineDisplayName
                paramL0.Name = ETS_Constants.ParInFCLine
                paramL0.Enabled = True
                paramL0.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(paramL0)


                ' Index 1 is the required output line class; Validate fills in its field list from
                ' the input layer's fields.
                Dim param As IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameter
                param.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType
                param.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                param.DisplayName = ETS_Constants.OutLineShapeFileDisplayName
                param.Enabled = True
                param.Name = ETS_Constants.ET_OutLine
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(param)

                param = New GPParameter()
                param.DataType = New GPStringType()
                param.Value = New GPString()
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = ETS_Constants.ETStringBySlopeParameter
                param.Enabled = True
                param.Name = ETS_Constants.ET_StringBySlopeParameter
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                ' Each code uses the same constant for its value and its label, so the value text
                ' is exactly that constant, and Execute compares it with ETS_Constants.Less.
                Dim siDomain As IGPCodedValueDomain = New GPCodedValueDomain
                siDomain.AddStringCode(ETS_Constants.Less, ETS_Constants.Less)
                siDomain.AddStringCode(ETS_Constants.Greater, ETS_Constants.Greater)
                param.Domain = siDomain
                parameterArray.Add(param)

                param = New GPParameter
                param.DataType = New DEFeatureClassType
                param.Value = New DEFeatureClass
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                param.DisplayName = ETS_Constants.LowSlopeAreaResultShapeFileDisplayName
                param.Enabled = True
                param.Name = ETS_Constants.ET_LowSlopeAreaResult
                ' Marked Derived, yet Execute still reads its text and passes it to the core call;
                ' Validate gives it a point schema with its own fields.
                param.ParameterType = esriGPParameterType.esriGPParameterTypeDerived

                parameterArray.Add(param)

                param = New GPParameter
                param.DataType = New GPLongType
                param.Value = New GPLong
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = ETS_Constants.MinSlopeDistance
                param.Enabled = True
                param.Name = ETS_Constants.ET_MinSlopeDistance
                param.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                ' Empty is allowed, and otherwise the value must be from 0 through 8 with both
                ' ends included; Execute uses 2 when the value is left empty.
                Dim pNumDomain As IGPNumericDomain = New GPNumericDomain
                pNumDomain.AllowEmpty = True
                pNumDomain.LowLimit = 0
                pNumDomain.LowLimitInclusive = True
                pNumDomain.SetHighLimit(True, 8)
                param.Domain = pNumDomain
                parameterArray.Add(param)

                param = New GPParameter
                param.DataType = New GPLongType
                param.Value = New GPLong
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = ETS_Constants.MinSlopeLength
                param.Enabled = True
                param.Name = ETS_Constants.ET_MinSlopeLength
                param.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                ' Same 0 to 8 inclusive range and empty rule as index 4; Execute also defaults
                ' this one to 2.
                Dim pNumDomainLength As IGPNumericDomain = New GPNumericDomain
                pNumDomainLength.AllowEmpty = True
                pNumDomainLength.LowLimit = 0
                pNumDomainLength.LowLimitInclusive = True
                pNumDomainLength.SetHighLimit(True, 8)
                param.Domain = pNumDomainLength
                parameterArray.Add(param)

                ' No domain is set here; Execute uses a fallback whenever the text is not numeric.
                param = New GPParameter
                param.DataType = New GPDoubleType
                param.Value = New GPDouble
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = ETS_Constants.MinSlopePercentParameter
                param.Enabled = True
                param.Name = ETS_Constants.ET_MinSlopePercent
                param.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameterArray.Add(param)


                Return parameterArray
            Catch ex As Exception
                ' The caller gets Nothing rather than a partial array; in Validate, reading Count
                ' on it then throws, and the catch there returns the validate-failed message.
                Return Nothing
            End Try
        End Get
    End Property
#End Region

#Region "Function Validate"
    ''' <summary>
    ''' First runs the standard internal validation against the parameter definitions, then adds
    ''' checks for specific indexes and rewrites the output schemas inside paramvalues, so the
    ''' tool's outputs show their fields before Execute runs.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim i As Integer
        Dim j As Long
        Dim pInValue1 As IFeatureClass = Nothing
        Dim newField As IFieldEdit
        Dim oFields As IFieldsEdit
        Dim pMessage As IGPMessage

        Dim pMessages As IGPMessages = New GPMessages
        Dim paramfile As String = String.Empty
        oFields = Nothing
        newField = Nothing

        Try
            ' The definitions are cached once, because every read of ParameterInfo builds a new
            ' array.
            If paramvarArray Is Nothing Then
                paramvarArray = Me.ParameterInfo
            End If

            ' The internal validation result becomes the message list; later checks replace the
            ' message at the same index, so each message stays paired with its parameter.
            pMessages = gpUtilities2.InternalValidate(Me.paramvarArray, paramvalues, updateValues, True, envMgr)

            For i = 0 To paramvarArray.Count - 1
                Dim parameter As IGPParameter = paramvarArray.Element(i)
                Dim pGPParameter As IGPParameter = paramvalues.Element(i)

                ' Unpacking resolves a variable to the value behind it, so the checks below see
                ' real data.
                pInValue = gpUtilities2.UnpackGPValue(pGPParameter)

                ' Each parameter's message is fetched by the same index as the parameter itself.
                pMessage = pMessages.GetMessage(i)
                'Make sure that a Derived has a value
                If pInValue.IsEmpty() = False Then

                    ' Take action for specific parameters...
                    If i = 0 Then
                        ' Only validate if pinvalue exists...
                        If gpUtilities2.Exists(pInValue) = True Then
                            ' If the layer text contains the Lft marker, it is converted to ETS
                            ' format and written back into the value before decoding.
                            Dim layerName As String = pInValue.GetAsText
                            If layerName.Contains(ETS_Constants.Lft) = True Then
                                layerName = FileTypeResolver.ETG_ConvertPathToETSFormat(layerName)
                                pInValue.SetAsText(layerName)
                            End If
                            ' Decoding fills pInValue1 with the input feature class; the query
                            ' filter is not requested.
                            gpUtilities2.DecodeFeatureLayer(pInValue, pInValue1, Nothing)
                            ' An input without Z values turns index 0's message into an error.
                            If SpatialFunctions.ET_FCHasZ(pInValue1) = False Then
                                pMessages.ReplaceError(i, 2, parameter.DisplayName & ETS_Constants.NumberIsMandatory)
                                ' Returning here skips the custom checks for later parameters,
                                ' which keep only their internal validation messages.
                                Return pMessages
                            End If
                        End If
                    ElseIf i = 1 Then
                        ' Deal with previous features for error layer
                        Dim layerName As String = pInValue.GetAsText

                        ' The name is converted here but not written back; it is used only to get
                        ' the class name below.
                        If layerName.Contains(ETS_Constants.Lft) = True Then
                            layerName = FileTypeResolver.ETG_ConvertPathToETSFormat(layerName)

                        End If
                        ' Only the class name at the end of the output path picks the schema; for
                        ' example, a path whose class name is ETError selects the FenlaNia error
                        ' field set.
                        Dim errorLayerName As String = FileTypeResolver.ET_GetFeatureClassNameFromPath(layerName)
                        If errorLayerName <> String.Empty Then
                            ' The output schema is built from the input layer, so while the input
                            ' is empty Continue For moves to the next parameter and leaves this
                            ' output untouched.
                            Dim pGPParameter1 As IGPParameter = paramvalues.Element(0)
                            Dim pInValue0 As IGPValue = gpUtilities2.UnpackGPValue(pGPParameter1)
                            If pInValue0.IsEmpty() Then Continue For
                            Dim pDETable As IDETable = gpUtilities2.DecodeDETable(pInValue0)
                            Dim pFC As IDEFeatureClass = TryCast(pDETable, IDEFeatureClass)
                            ' The input's fields are cloned so that the fields added below never
                            ' change the input's own field set.
                            Dim pFieldsEDIT As IFieldsEdit = TryCast(pDETable.Fields, IFieldsEdit)
                            Dim pClone As IClone = pFieldsEDIT
                            oFields = pClone.Clone()
                            Dim pNewFields As ESRI.ArcGIS.Geodatabase.IFields = Nothing
                            ' One case matches a literal string and the other matches a constant;
                            ' any other class name sets an error on this parameter and ends
                            ' validation.
                            Select Case errorLayerName
                                Case "ETError"
                                    pNewFields = FileTypeResolver.ReturnFenlaNiaErrorFields(CType(oFields, IFields))
                                Case Is = ETS_Constants.ETErrorPoint
                                    pNewFields = FileTypeResolver.ReturnPointErrorFields(CType(oFields, IFields))
                                Case Else
                                    pMessages.ReplaceError(i, 2, parameter.DisplayName & ETS_Constants.CannotBeCreated)
                                    Return pMessages
                            End Select

                            ' If the resolver returns Nothing, the plain clone of the input fields
                            ' is kept.
                            If pNewFields IsNot Nothing Then oFields = CType(pNewFields, IFieldsEdit)

                            ' Each block below adds a field only when FindField returns -1, so a
                            ' field the input already has keeps its own type and is not added a
                            ' second time.
                            j = oFields.FindField(ETS_Constants.AssignedArea)
                            If j = -1 Then
                                newField = New ESRI.ArcGIS.Geodatabase.Field
                                newField.Name = ETS_Constants.AssignedArea
                                newField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                oFields.AddField(newField)
                            End If

                            j = oFields.FindField(ETS_Constants.ETSoilMSKStart)
                            If j = -1 Then
                                newField = New ESRI.ArcGIS.Geodatabase.Field
                                newField.Name = ETS_Constants.ETSoilMSKStart
                                newField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                oFields.AddField(newField)
                            End If

                            j = oFields.FindField(ETS_Constants.ETSoilMSKEnd)
                            If j = -1 Then
                                newField = New ESRI.ArcGIS.Geodatabase.Field
                                newField.Name = ETS_Constants.ETSoilMSKEnd
                                newField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                oFields.AddField(newField)
                            End If

                            j = oFields.FindField(ETS_Constants.ETSoilMSKVbl)
                            If j = -1 Then
                                newField = New ESRI.ArcGIS.Geodatabase.Field
                                newField.Name = ETS_Constants.ETSoilMSKVbl
                                newField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                oFields.AddField(newField)
                            End If

                            'Create MSK Fields
                            j = oFields.FindField(ETS_Constants.BGT_MSK0)
                            If j = -1 Then
                                newField = New ESRI.ArcGIS.Geodatabase.Field
                                newField.Name = ETS_Constants.BGT_MSK0
                                newField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                oFields.AddField(newField)
                            End If

                            ' MSK_Distance is the only string field in this set; the two slope
                            ' fields further down are integers and the rest are doubles.
                            j = oFields.FindField(ETS_Constants.MSK_Distance)
                            If j = -1 Then
                                newField = New ESRI.ArcGIS.Geodatabase.Field
                                newField.Name = ETS_Constants.MSK_Distance
                                newField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString
                                oFields.AddField(newField)
                            End If

                            j = oFields.FindField(ETS_Constants.BGT1_MSK1)
                            If j = -1 Then
                                newField = New ESRI.ArcGIS.Geodatabase.Field
                                newField.Name = ETS_Constants.BGT1_MSK1
                                newField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                oFields.AddField(newField)
                            End If
                            j = oFields.FindField(ETS_Constants.BGT2_MSK2)
                            If j = -1 Then
                                newField = New ESRI.ArcGIS.Geodatabase.Field
                                newField.Name = ETS_Constants.BGT2_MSK2
                                newField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                oFields.AddField(newField)
                            End If
                            j = oFields.FindField(ETS_Constants.DableLineCalc)
                            If j = -1 Then
                                newField = New ESRI.ArcGIS.Geodatabase.Field
                                newField.Name = ETS_Constants.DableLineCalc
                                newField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                                oFields.AddField(newField)
                            End If
                            j = oFields.FindField(ETS_Constants.ET_SlopeClassID)
                            If j = -1 Then
                                newField = New ESRI.ArcGIS.Geodatabase.Field
                                newField.Name = ETS_Constants.ET_SlopeClassID
                                newField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger
                                oFields.AddField(newField)
                            End If
                            j = oFields.FindField(ETS_Constants.ET_SlopeSegmentNo)
                            If j = -1 Then
                                newField = New ESRI.ArcGIS.Geodatabase.Field
                                newField.Name = ETS_Constants.ET_SlopeSegmentNo
                                newField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger
                                oFields.AddField(newField)
                            End If

                            ' The output parameter's own value is cloned, given polyline shape and
                            ' the merged fields, and packed back so the framework shows the output
                            ' schema.
                            pClone = pInValue
                            Dim pNewValue As IGPValue = pClone.Clone()
                            pFC = pNewValue
                            pFC.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline
                            pDETable = pFC
                            pDETable.Fields = oFields
                            pNewValue = pDETable
                            gpUtilities2.PackGPValue(pNewValue, pGPParameter)
                        End If
                    ElseIf i = 3 Then

                        ' This schema starts from an empty collection, so it does not depend on
                        ' the input layer.
                        oFields = New Fields

                        ' On an empty collection FindField always returns -1, so all four fields
                        ' are added, the first of them with geometry type.
                        j = oFields.FindField(ETS_Constants.ET_BasisID)
                        If j = -1 Then
                            newField = New ESRI.ArcGIS.Geodatabase.Field
                            newField.Name = ETS_Constants.ET_BasisID
                            newField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeGeometry
                            oFields.AddField(newField)
                        End If

                        j = oFields.FindField(ETS_Constants.ET_FCHasStartEndID)
                        If j = -1 Then
                            newField = New ESRI.ArcGIS.Geodatabase.Field
                            newField.Name = ETS_Constants.ET_FCHasStartEndID
                            newField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                            oFields.AddField(newField)
                        End If

                        j = oFields.FindField(ETS_Constants.ET_FCHasNodeKID)
                        If j = -1 Then
                            newField = New ESRI.ArcGIS.Geodatabase.Field
                            newField.Name = ETS_Constants.ET_FCHasNodeKID
                            newField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString
                            oFields.AddField(newField)
                        End If

                        j = oFields.FindField(ETS_Constants.ET_FCHasHeadSlopePercent)
                        If j = -1 Then
                            newField = New ESRI.ArcGIS.Geodatabase.Field
                            newField.Name = ETS_Constants.ET_FCHasHeadSlopePercent
                            newField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                            oFields.AddField(newField)
                        End If

                        ' The derived output's value is cloned, set to point shape with these
                        ' fields, and packed back into its parameter.
                        Dim pClone As IClone = pInValue
                        Dim pNewValue As IGPValue = pClone.Clone()
                        Dim pFC As IDEFeatureClass = pNewValue
                        pFC.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint
                        Dim pDETable1 As IDETable = pFC
                        pDETable1.Fields = oFields
                        pNewValue = pDETable1
                        gpUtilities2.PackGPValue(pNewValue, pGPParameter)
                    End If
                End If
            Next i
            ' Returns the internal messages together with any replacements made above.
            Return pMessages
        Catch ex As Exception
            ' Any exception, including a Nothing definitions array, becomes one error message
            ' built from Err.Description.
            pMessages.AddError(2, ETS_Constants.GP_ValidateFailed & Err.Description & ".")
            Return pMessages
        End Try

    End Function
#End Region

#Region "Function Execute"
    ''' <summary>
    ''' Reads each runtime value by position, resolves variables to their values, applies the
    ''' overwrite rule to both outputs, fills defaults, then calls the core routine and logs the
    ''' result.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, _
      ByVal TrackCancel As ESRI.ArcGIS.esriSystem.ITrackCancel, _
      ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, _
      ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pInFeatureClass As IFeatureClass = Nothing
        Dim pOutLine As IFeatureClass
        Dim gpParam As IGPParameter
        Dim pInName As String
        Dim pOutLineData As IFeatureClass = Nothing

        Try
            ' Make sure instance of ETS Toolbar functions initialized
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_Core

            ' From here on, the local paramvarArray holds the runtime values. The parameter
            ' definitions Validate built stay in the field.
            Dim paramvarArray As IArray = paramvalues

            ' Prepare InFeature
            gpParam = paramvarArray.Element(0)
            ' The value may be a variable reference, so it is unpacked before the layer is
            ' decoded.
            pInValue = gpParam.Value

            'Cast the IGPValue object to an IGPVariable object. Check the pInVariable
            'for a Nothing value.
            Dim pInVariable As IGPVariable = TryCast(pInValue, IGPVariable)
            If pInVariable IsNot Nothing Then
                'Use the IGPUtilities2 object to unpack the IgpVariable object.
                pInValue = gpUtilities2.UnpackGPValue(pInValue)
            End If

            'INFO: **Call the IGPUtilities DecodeFeatureLayer method to retrieve the
            'input feature class and optional query filter.
            gpUtilities2.DecodeFeatureLayer(pInValue, pInFeatureClass, Nothing)

            ' Prepare string InName
            gpParam = paramvarArray.Element(1)
            ' Index 1 holds the output name; its text is passed to the core call and used in
            ' messages.
            pInValue = gpParam.Value
            'Cast the IGPValue object to an IGPVariable object. Check the pInVariable
            'for a Nothing value.
            pInVariable = TryCast(pInValue, IGPVariable)
            If pInVariable IsNot Nothing Then
                'Use the IGPUtilities2 object to unpack the IgpVariable object.
                pInValue = gpUtilities2.UnpackGPValue(pInValue)
            End If
            ' Set value of variables
            pInName = pInValue.GetAsText

            ' The geoprocessor settings supply the OverwriteOutput flag used for both outputs.
            Dim pGPSettings As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)
            ' With overwrite on, the existing output is deleted with a warning so the core call
            ' can create it again; otherwise an error message is added and the run stops.
            If gpUtilities2.Exists(pInValue) = True Then
                If pGPSettings.OverwriteOutput = True Then
                    message.AddWarning(pInName + ETS_Constants.GP_UpdateExisting)
                    gpUtilities2.Delete(pInValue)
                Else
                    message.AddError(2, pInName + ETS_Constants.GP_FCAlreadyExists)
                    Exit Sub
                End If
            End If

            ' Prepare bystring
            gpParam = paramvarArray.Element(2)
            pInValue = gpParam.Value
            ' Same unpacking as above, written as a type test.
            If TypeOf (pInValue) Is IGPVariable Then
                pInValue = gpUtilities2.UnpackGPValue(pInValue)
            End If
            Dim bystring As String = pInValue.GetAsText
            Dim bySlopeLess As Boolean
            ' Only an exact match with Less sets true; Greater, or any other text, gives false.
            If bystring = ETS_Constants.Less Then
                bySlopeLess = True
            Else
                bySlopeLess = False
            End If

            ' Prepare bisecstring
            gpParam = paramvarArray.Element(3)
            pInValue = gpParam.Value
            If TypeOf (pInValue) Is IGPVariable Then
                pInValue = gpUtilities2.UnpackGPValue(pInValue)
            End If
            Dim bisecstring As String = pInValue.GetAsText

            ' Prepare outline name
            If Len(bisecstring) <> 0 Then
                ' When a path is given for index 3, the same overwrite rule applies to it; an
                ' empty path skips this check, and the empty text still goes to the core call.
                pGPSettings = CType(envMgr, IGeoProcessorSettings)
                If gpUtilities2.Exists(pInValue) = True Then
                    If pGPSettings.OverwriteOutput = True Then
                        message.AddWarning(pInName + ETS_Constants.GP_UpdateExisting)
                        gpUtilities2.Delete(pInValue)
                    Else
                        message.AddError(2, pInName + ETS_Constants.GP_FCAlreadyExists)
                        Exit Sub
                    End If
                End If
            End If

            ' Prepare Minimum Nodes in a Slope
            gpParam = paramvarArray.Element(4)
            pInValue = gpParam.Value

            Dim pInVariable1 As IGPVariable = TryCast(pInValue, IGPVariable)
            If pInVariable1 IsNot Nothing Then
                pInValue = gpUtilities2.UnpackGPValue(pInValue)
            End If
            Dim minNodeInSlope As Integer
            ' Empty text falls back to 2, and otherwise CInt converts it: "" gives 2 and "5" gives
            ' 5. A conversion failure ends in the catch below.
            If Len(pInValue.GetAsText) = 0 Then
                minNodeInSlope = 2
            Else
                minNodeInSlope = CInt(pInValue.GetAsText)
            End If

            ' Prepare Minimum Nodes in a Slope
            gpParam = paramvarArray.Element(5)
            pInValue = gpParam.Value
            Dim pInVariable2 As IGPVariable = TryCast(pInValue, IGPVariable)
            If pInVariable2 IsNot Nothing Then
                pInValue = gpUtilities2.UnpackGPValue(pInValue)
            End If

            Dim minnodeinclassslope As Integer
            ' Same rule as index 4: empty gives 2, otherwise the text is converted.
            If Len(pInValue.GetAsText) = 0 Then
                minnodeinclassslope = 2
            Else
                minnodeinclassslope = CInt(pInValue.GetAsText)
            End If

            ' Prepare Minimum Slope Percent
            gpParam = paramvarArray.Element(6)
            pInValue = gpParam.Value

            Dim pInVariable3 As IGPVariable = TryCast(pInValue, IGPVariable)
            If pInVariable3 IsNot Nothing Then
                pInValue = gpUtilities2.UnpackGPValue(pInValue)
            End If
            Dim minHeadSlopePercent As Double
            ' IsNumeric guards the conversion: "2.5" gives 2.5, while empty or non-numeric text
            ' gives -1000000000.
            If IsNumeric(pInValue.GetAsText) = True Then
                minHeadSlopePercent = CDbl(pInValue.GetAsText)
            Else
                minHeadSlopePercent = -1000000000
            End If

            ' Both start empty and are passed to the core call; errorLayerName is added to the
            ' failure message as it stands after that call.
            Dim errorFeatureClass As IFeatureClass = Nothing
            Dim errorLayerName As String = String.Empty
            ' Logs the start of the run under the tool's display name before the core call.
            LogFile.ET_WriteLogEntry(ETS_Constants.ET_Function, DisplayName, True)

            ' The arguments are passed by position and must stay in this order; the returned
            ' feature class decides whether the run succeeded.
            pOutLine = WindowInterop.CoreEngine.SplitPolylinesZBySlope _
                        (pInFeatureClass, pInName, minNodeInSlope, minnodeinclassslope, _
                         minHeadSlopePercent, bySlopeLess, bisecstring, errorFeatureClass, errorLayerName)

            ' A Nothing result is treated as failure: an error is added, the failure and a
            ' separator are logged, and the sub exits.
            If pOutLine Is Nothing Then

                message.AddError(2, ETS_Constants.FailedMSG_Execute & DisplayName & errorLayerName)
                LogFile.ET_WriteLogEntry(ETS_Constants.WriteLineData, DisplayName, True)
                LogFile.ET_WriteLogEntry(ETS_Constants.LogSeparatorLine, ETS_Constants.BlankLine, False)
                Exit Sub
            End If

            ' On success, completion and a separator line are written to the log.
            LogFile.ET_WriteLogEntry(ETS_Constants.Completed_Sub_Execute, DisplayName, True)
            LogFile.ET_WriteLogEntry(ETS_Constants.LogSeparatorLine, ETS_Constants.BlankLine, False)
        Catch
            ' Any exception in the run becomes a single error message carrying Err.Description.
            message.AddError(2, DisplayName & ETS_Constants.FailedMSGExec & Err.Description)
        End Try

    End Sub

#End Region

End Class
