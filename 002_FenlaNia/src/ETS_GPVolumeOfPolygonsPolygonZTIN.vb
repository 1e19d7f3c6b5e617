' A geoprocessing tool that takes two polygon feature layers, an output feature class, an optional
' numeric field of the first layer and an optional double, and passes them to the core engine's
' VolumeOfPolygonsETTin call, which builds the output. ParameterInfo fixes the five parameters in
' a set order, and Validate and Execute both read them by position 0 to 4, so that order is the
' contract between them. Validate rejects a second layer that fails the Z check and prepares the
' output schema from the first layer's fields. Execute unpacks the values, handles an existing
' output according to the overwrite setting, calls the engine and reports the outcome through GP
' messages and the log file.
Imports System
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports App


''' <summary>
''' The geoprocessing framework reaches these private members only through IGPFunction: it reads
''' ParameterInfo for the dialog, calls Validate while values are edited, and calls Execute to run
''' the tool.
''' </summary>
Public Class ETS_GPVolumeOfPolygonsPolygonZTIN
    Implements IGPFunction

#Region " GP Local Variables "
    ''' <summary>
    ''' Scratch slot for the parameter value being handled; Validate and Execute overwrite it for
    ''' each parameter, so after a call it holds only the last value read.
    ''' </summary>
    Dim pInVal As IGPValue
    ''' <summary>
    ''' Holds parameter definitions when Validate fills it from ParameterInfo, but Execute replaces
    ''' it with the runtime values; Validate only rebuilds it when it is Nothing, so a later
    ''' Validate reuses whatever Execute stored.
    ''' </summary>
    Dim pParamArray As IArray
    ''' <summary>
    ''' One helper instance shared by Validate and Execute for unpacking, decoding, existence
    ''' checks, deletion and packing of GP values.
    ''' </summary>
    Dim pGPUtil As GPUtilities = New GPUtilities
#End Region

#Region " GP Properties 4 ArcCatalog "

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            ' The same display name is reused in Execute's log entries and error messages.
            Return StringTable.sSupport(40390)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(NameFactory.bd(44), IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 5020
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' Help file path is the application's install directory joined with a suffix from the
            ' string table.
            Return My.Application.Info.DirectoryPath & StringTable.sSupport(28457)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return StringTable.sSupport(40457)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return StringTable.sSupport(4555)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing lets the framework use its default tool dialog.
            Return Nothing
        End Get
    End Property

    'Function to get the Renderer
    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No custom renderer is supplied for any parameter.
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' The generator form is created once and kept in WindowInterop, so later licence checks
        ' reuse the same instance.
        If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New ETS30_100.STE_GenFRClass
        Dim pETGPL As ETS30_100.STE_GenFR = WindowInterop.GeneratorForm
        Dim strActCode As String = String.Empty
        Dim strVersion As String = String.Empty
        ' The two empty strings are passed to IsLicensed and not read afterwards; the tool counts
        ' as licensed only when that call returns True.
        If pETGPL.IsLicensed(strActCode, strVersion) = True Then Return True Else Return False
    End Function

    ''' <summary>
    ''' Builds a new array on every Get with five parameters in this order: 0 polygon layer, 1
    ''' polygon layer, 2 output feature class, 3 optional numeric field, 4 optional double.
    ''' </summary>
    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Dim SavePath As New ESRI.ArcGIS.esriSystem.UID
            Try
                ' SavePath is used below as the ControlCLSID of the field parameter.
                SavePath.Value = StringTable.sSupport(31016)
                'Define new Array
                Dim pFeatureClassArr As New ESRI.ArcGIS.esriSystem.Array
                'define new Parameter
                Dim pParam As IGPParameterEdit = New GPParameter
                ' The domain limits the first input to polygon feature classes.
                Dim pFCDomain As IGPFeatureClassDomain = New GPFeatureClassDomain
                'Input Layer
                pFCDomain.AddType(esriGeometryType.esriGeometryPolygon)
                pParam.DataType = New GPFeatureLayerType
                pParam.Domain = pFCDomain
                pParam.Value = New GPFeatureLayer
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = StringTable.sSupport(29521)
                pParam.Name = StringTable.sSupport(29548)
                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Position 0; the field parameter and Validate's output schema both depend on this
                ' layer.
                pFeatureClassArr.Add(pParam)

                ''Input cutting polygons
                pParam = New GPParameter
                pFCDomain = New GPFeatureClassDomain
                ''Input Layer
                pFCDomain.AddType(esriGeometryType.esriGeometryPolygon)
                pParam.DataType = New GPFeatureLayerType
                pParam.Domain = pFCDomain
                pParam.Value = New GPFeatureLayer
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = StringTable.sSupport(28531)
                pParam.Name = StringTable.sSupport(38971)
                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Position 1; Validate also requires this layer's feature class to pass ET_FCHasZ.
                pFeatureClassArr.Add(pParam)

                'Output feature layer
                pParam = New GPParameter
                ' The output has no domain; Validate later replaces its value with a feature class
                ' carrying the prepared field set.
                pParam.DataType = New DEFeatureClassType
                pParam.Value = New DEFeatureClass
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = StringTable.sSupport(28569)
                pParam.Enabled = True
                pParam.Name = StringTable.sSupport(28610)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pFeatureClassArr.Add(pParam)


                'Height reference
                pParam = New GPParameter
                pParam.DataType = New FieldType
                Dim pFieldDomain As IGPFieldDomain
                pFieldDomain = New GPFieldDomain
                ' Only the four numeric field types are offered.
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                pParam.Domain = pFieldDomain
                pParam.Value = New Field
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = StringTable.sSupport(37679)
                pParam.Enabled = True
                ' The dependency key must equal the Name of parameter 0, because that is what
                ' makes the field list come from the first layer.
                pParam.AddDependency(StringTable.sSupport(29548))
                pParam.Name = StringTable.sSupport(37702)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                ' The field parameter is shown with the control identified by SavePath.
                pParam.ControlCLSID = SavePath
                pFeatureClassArr.Add(pParam)


                ' Position 4; Execute treats an empty value as 0.
                pParam = New GPParameter
                pParam.DataType = New GPDoubleType
                pParam.Value = New GPDouble
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = StringTable.sSupport(38755)
                pParam.Enabled = True
                pParam.Name = StringTable.sSupport(37864)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pFeatureClassArr.Add(pParam)


                Return pFeatureClassArr
            Catch
                ' A Nothing result makes Validate fail on pParamArray.Count, which its Catch turns
                ' into a general error message.
                Return Nothing
            End Try
        End Get
    End Property
#End Region

#Region " Validate "
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim pFClass As IFeatureClass = Nothing
        Dim pMsg As IGPMessage
        Dim pMessage As IGPMessages = New GPMessages
        Dim pUpdatedParam As IGPParameter
        Dim pcurrentParam As IGPParameter

        Dim strCalcField As String = String.Empty
        Try
            ' Built lazily so repeated validations reuse one set of definitions.
            If pParamArray Is Nothing Then pParamArray = Me.IGPFunction_ParameterInfo
            ' The framework's own validation yields one message per parameter, and the loop below
            ' may replace the message at the same index.
            pMessage = pGPUtil.InternalValidate(pParamArray, paramvalues, updateValues, True, envMgr)
            Dim i As Integer = 0
            ' Walks definitions and values in parallel by index, so paramvalues must follow the
            ' same order as ParameterInfo.
            Do While i <= pParamArray.Count - 1
                pUpdatedParam = CType(pParamArray.Element(i), IGPParameter)
                pcurrentParam = CType(paramvalues.Element(i), IGPParameter)
                pInVal = pGPUtil.UnpackGPValue(pcurrentParam)
                pMsg = pMessage.GetMessage(i)
                ' Empty values are skipped, so unset optional parameters and inputs not yet chosen
                ' get no extra checks.
                If pInVal.IsEmpty = False Then
                    Select Case i
                        Case 0
                            If pGPUtil.Exists(pInVal) = True Then
                                strCalcField = pInVal.GetAsText
                                ' Paths containing the marker string are rewritten by
                                ' ETG_ConvertPathToETSFormat and written back into the value; the
                                ' message returned by SetAsText is ignored.
                                If strCalcField.Contains(StringTable.sSupport(28454)) Then
                                    strCalcField = FileTypeResolver.ETG_ConvertPathToETSFormat(strCalcField)
                                    Dim pGPMsg As IGPMessage = pInVal.SetAsText(strCalcField)
                                End If
                                ' The feature class decoded here is not used for case 0 and is
                                ' overwritten in case 1.
                                pGPUtil.DecodeFeatureLayer(pInVal, pFClass, Nothing)
                            End If
                        Case 1
                            If pGPUtil.Exists(pInVal) = True Then
                                strCalcField = pInVal.GetAsText
                                If strCalcField.Contains(StringTable.sSupport(28454)) Then
                                    strCalcField = FileTypeResolver.ETG_ConvertPathToETSFormat(strCalcField)
                                    Dim pGPMsg As IGPMessage = pInVal.SetAsText(strCalcField)
                                End If
                                pGPUtil.DecodeFeatureLayer(pInVal, pFClass, Nothing)
                                ' When the second layer fails the Z check, its message becomes an
                                ' error and Exit Do stops the loop, so the output schema is not
                                ' prepared in this pass.
                                If SpatialFunctions.ET_FCHasZ(pFClass) = False Then
                                    pMessage.ReplaceError(i, 2, pUpdatedParam.DisplayName & StringTable.sSupport(29575))
                                    Exit Do
                                End If
                            End If
                        Case 2
                            ' Unlike the inputs, the output is handled even if it does not exist
                            ' yet, and the converted path is kept only locally, not written back.
                            strCalcField = pInVal.GetAsText
                            If strCalcField.Contains(StringTable.sSupport(28454)) Then strCalcField = FileTypeResolver.ETG_ConvertPathToETSFormat(strCalcField)
                            'no special characters for feature class name possible
                            Dim stOut As String = FileTypeResolver.ETG_GetFileType(strCalcField)
                            ' An empty file type from ETG_GetFileType leaves the output value
                            ' untouched.
                            If Not stOut = String.Empty Then
                                Dim cpParameter As IGPParameter = TryCast(paramvalues.Element(0), IGPParameter)
                                Dim cpValue As IGPValue = pGPUtil.UnpackGPValue(cpParameter)
                                ' Without a first input there is no schema to copy, so the output
                                ' is left as it is.
                                If cpValue.IsEmpty() Then Exit Select
                                Dim pDETable As IDETable = pGPUtil.DecodeDETable(cpValue)
                                Dim pFCEdit As IDEFeatureClass
                                pFCEdit = CType(pDETable, IDEFeatureClass)
                                ''Prepare Field for new attribute
                                Dim pFieldsEdit As IFieldsEdit = CType(pDETable.Fields, IFieldsEdit)
                                ' Fields are edited on a clone so the input layer's own field set
                                ' is not changed.
                                Dim pCloneFields As IClone = CType(pFieldsEdit, IClone)
                                Dim pNewFieldsEdit As IFieldsEdit = CType(pCloneFields.Clone, IFieldsEdit)
                                Dim pFields As IFields = Nothing
                                ' Only two recognised file types pass: one gets GenVolField, the
                                ' other GenAreaField; any other type sets an error on the output
                                ' and ends the loop.
                                Select Case stOut
                                    Case StringTable.sSupport(27872)
                                        pFields = FileTypeResolver.GenVolField(CType(pNewFieldsEdit, IFields))
                                    Case StringTable.sSupport(27891)
                                        pFields = FileTypeResolver.GenAreaField(CType(pNewFieldsEdit, IFields))
                                    Case Else
                                        pMessage.ReplaceError(i, 2, pUpdatedParam.DisplayName & StringTable.sSupport(30458))
                                        Exit Do
                                End Select
                                ' If the generator returns Nothing, the cloned fields are kept
                                ' unchanged.
                                If Not pFields Is Nothing Then pNewFieldsEdit = CType(pFields, IFieldsEdit)
                                ' Each of the four double fields is added only when FindField
                                ' returns -1, so validating again does not duplicate them; for
                                ' example, if the input already has a field with the first name,
                                ' only the other three are appended.
                                Dim _index As Long = pNewFieldsEdit.FindField(StringTable.sSupport(40352))
                                If _index = -1 Then
                                    Dim _newField As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                    _newField.Name = StringTable.sSupport(40352)
                                    _newField.Type = esriFieldType.esriFieldTypeDouble
                                    pNewFieldsEdit.AddField(_newField)
                                End If
                                _index = pNewFieldsEdit.FindField(StringTable.sSupport(40371))
                                If _index = -1 Then
                                    Dim _newField As IFieldEdit = New Field
                                    _newField.Name = StringTable.sSupport(40371)
                                    _newField.Type = esriFieldType.esriFieldTypeDouble
                                    pNewFieldsEdit.AddField(_newField)
                                End If
                                _index = pNewFieldsEdit.FindField(StringTable.sSupport(38895))
                                If _index = -1 Then
                                    Dim _newField As IFieldEdit = New Field
                                    _newField.Name = StringTable.sSupport(38895)
                                    _newField.Type = esriFieldType.esriFieldTypeDouble
                                    pNewFieldsEdit.AddField(_newField)
                                End If
                                _index = pNewFieldsEdit.FindField(StringTable.sSupport(31375))
                                If _index = -1 Then
                                    Dim _newField As IFieldEdit = New Field
                                    _newField.Name = StringTable.sSupport(31375)
                                    _newField.Type = esriFieldType.esriFieldTypeDouble
                                    pNewFieldsEdit.AddField(_newField)
                                End If
                                ''update output
                                Dim cpClone As IClone = CType(pInVal, IClone)
                                Dim pInValClone As IGPValue = CType(cpClone.Clone, IGPValue)
                                Dim _output As IDEFeatureClass = CType(pInValClone, IDEFeatureClass)
                                _output.ShapeType = pFCEdit.ShapeType
                                Dim XY As IDETable = CType(_output, IDETable)
                                XY.Fields = CType(pNewFieldsEdit, IFields)
                                pInValClone = CType(XY, IGPValue)
                                pGPUtil.PackGPValue(pInValClone, pcurrentParam)
                            End If
                    End Select
                End If
                i = i + 1
            Loop
            'return the messages
            Return pMessage
        Catch
            ' Any exception adds one general error carrying Err.Description; if InternalValidate
            ' had already run, its messages remain in the same collection.
            pMessage.AddError(2, StringTable.sSupport(28942) & Err.Description & StringTable.sSupport(28949))
            Return pMessage
        End Try
    End Function

#End Region

#Region " Execute "
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pParameter As IGPParameter
        Dim pFeatureClassBase As IFeatureClass = Nothing
        Dim pFeatureClassNewSheet As IFeatureClass
        Dim pFeatureClassSheet As IFeatureClass = Nothing
        Dim pFeatureClass As IFeatureClass = Nothing
        Dim plVertical As Double
        Try

            ''check existence of core class
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass
            ''get parameters
            pParamArray = paramvalues
            pParameter = CType(pParamArray.Element(0), IGPParameter)
            pInVal = pParameter.Value
            ' Values that arrive as model variables are unpacked to their underlying value before
            ' decoding.
            If TypeOf pInVal Is IGPVariable Then
                pInVal = pGPUtil.UnpackGPValue(pInVal)
            End If
            pGPUtil.DecodeFeatureLayer(pInVal, pFeatureClassBase, Nothing)

            'get new sheet
            pParameter = CType(pParamArray.Element(1), IGPParameter)
            pInVal = pParameter.Value
            If TypeOf pInVal Is IGPVariable Then
                pInVal = pGPUtil.UnpackGPValue(pInVal)
            End If
            ''check the new sheet layer
            pGPUtil.DecodeFeatureLayer(pInVal, pFeatureClassSheet, Nothing)

            pParameter = CType(pParamArray.Element(2), IGPParameter)
            pInVal = pParameter.Value
            If TypeOf pInVal Is IGPVariable Then pInVal = pGPUtil.UnpackGPValue(pInVal)
            ' The output's text form is what the engine receives as the result layer.
            Dim resultLayer As String = pInVal.GetAsText()

            Dim pgeoproSettings As ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings = CType(envMgr, ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings)
            ' An existing output is deleted with a warning when overwriting is enabled; otherwise
            ' the run stops with an error before the engine is called.
            If pGPUtil.Exists(pInVal) Then
                If pgeoproSettings.OverwriteOutput Then
                    message.AddWarning(resultLayer & StringTable.sSupport(29070))
                    pGPUtil.Delete(pInVal)
                Else
                    message.AddError(2, resultLayer & StringTable.sSupport(29133))
                    Exit Sub
                End If
            End If

            pParameter = CType(pParamArray.Element(3), IGPParameter)
            pInVal = pParameter.Value
            If TypeOf pInVal Is IGPVariable Then
                pInVal = pGPUtil.UnpackGPValue(pInVal)
            End If
            ' Text of the optional field parameter, which may be empty when no field was chosen.
            Dim sHc As String = pInVal.GetAsText

            pParameter = CType(pParamArray.Element(4), IGPParameter)
            pInVal = pParameter.Value
            If TypeOf pInVal Is IGPVariable Then
                pInVal = pGPUtil.UnpackGPValue(pInVal)
            End If

            ' An empty double becomes 0; otherwise CDbl parses the text in the current culture,
            ' and text that does not parse throws and reaches the Catch.
            If pInVal.IsEmpty = True Then
                plVertical = 0
            Else
                plVertical = CDbl(pInVal.GetAsText)
            End If

            ' Receives detail text from the engine, which is appended to the error when the call
            ' fails.
            Dim sOut As String = String.Empty
            LogFile.ET_WriteLogEntry(StringTable.sSupport(29319), Me.IGPFunction_DisplayName, True)
            ' A Nothing result is the only failure signal checked; the returned feature class is
            ' not used further here.
            pFeatureClassNewSheet = WindowInterop.CoreEngine.VolumeOfPolygonsETTin(pFeatureClassBase, pFeatureClassSheet, resultLayer, plVertical, sHc, sOut)
            If pFeatureClassNewSheet Is Nothing Then
                message.AddError(2, StringTable.sSupport(29330) & Me.IGPFunction_DisplayName & sOut)
                LogFile.ET_WriteLogEntry(StringTable.sSupport(29365), Me.IGPFunction_DisplayName, True)
                LogFile.ET_WriteLogEntry(StringTable.sSupport(29376), StringTable.sSupport(29445), False)
                Exit Sub
            End If
            ' On success only log entries are written; no GP message is added.
            LogFile.ET_WriteLogEntry(StringTable.sSupport(29448), Me.IGPFunction_DisplayName, True)
            LogFile.ET_WriteLogEntry(StringTable.sSupport(29376), StringTable.sSupport(29445), False)
        Catch
            ' Any exception during unpacking, deletion or the engine call ends in a single error
            ' holding the display name and Err.Description.
            message.AddError(2, Me.IGPFunction_DisplayName & StringTable.sSupport(30517) & Err.Description)
        End Try
    End Sub

#End Region

End Class
