' Runs a cut/fill calculation as a geoprocessing tool. It takes a polygon feature layer and a TIN,
' given either as a dataset or as a layer, and writes an output feature class built by the core
' engine's CutFillEsriTin. ParameterInfo defines five parameters whose positions (0 to 4) are the
' indexes that Validate and Execute read. Validate caches those definitions, runs the framework's
' own checks, rewrites paths, and packs a preview schema into the output parameter. Execute
' unpacks the same five positions in order, resolves the TIN, applies the overwrite setting, calls
' the engine and logs the outcome. The generator form and core engine objects are created lazily
' on WindowInterop and reused.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports App

''' <summary>
''' Exposed to the geoprocessing framework only through IGPFunction, so every member below is
''' private and reached through the interface.
''' </summary>
Public Class ETS_GPCutFillEsriTIN
    Implements IGPFunction

#Region "local_vars"
    ''' <summary>
    ''' Scratch value overwritten for each parameter in both Validate and Execute, so it holds only
    ''' the most recently unpacked value.
    ''' </summary>
    Private m_value As IGPValue
    ''' <summary>
    ''' Parameter definitions from ParameterInfo, filled on the first Validate and reused after
    ''' that; element i lines up with element i of the runtime values array.
    ''' </summary>
    Private m_paramvalues As IArray
    ''' <summary>
    ''' Shared helper for unpacking, packing, existence checks, decoding, opening and deleting
    ''' geoprocessing values.
    ''' </summary>
    Private arcGIS As GPUtilities = New GPUtilitiesClass()
#End Region

#Region "IGPFunction Members"

    ''' <summary>
    ''' Besides naming the tool, this text is reused in Execute's log entries and error messages.
    ''' </summary>
    Private ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return StringTable.GetString(18249)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements IGPFunction.FullName
        Get
            ' The name object comes from NameFactory.bd(45) and is cast to IName without further
            ' checks.
            Return CType(NameFactory.bd(45), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 5020
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The StringTable suffix is joined to the application directory with no separator
            ' added between them.
            Return My.Application.Info.DirectoryPath & StringTable.GetString(28457)
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return StringTable.GetString(38706)
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Return StringTable.GetString(4622)
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements IGPFunction.DialogCLSID
        Get
            ' Returning Nothing supplies no custom dialog for the tool.
            Return Nothing
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

    ''' <summary>
    ''' Creates the generator form on first use, then passes its licence answer straight through;
    ''' the two string arguments start empty and are not read afterwards.
    ''' </summary>
    Private Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        If WindowInterop.GeneratorForm Is Nothing Then
            WindowInterop.GeneratorForm = New ETS30_100.STE_GenFRClass
        End If

        Dim tmp_returnVal As String
        Dim tmp_licValues As String = String.Empty
        tmp_returnVal = String.Empty
        Dim retVal As Boolean
        retVal = DirectCast(WindowInterop.GeneratorForm, ETS30_100._STE_GenFR).IsLicensed(tmp_licValues, tmp_returnVal)
        If retVal = True Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds a new parameter array on every read. The order of the Add calls fixes the indexes the
    ''' rest of the class relies on, and any exception while building yields Nothing instead.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements IGPFunction.ParameterInfo
        Get
            '' DEFINE PARAMETERS

            Dim strID As New UIDClass

            Dim parameterArray As IArray
            Try
                ' This UID is the custom control assigned to the field parameter further down.
                strID.Value = StringTable.GetString(31016)
                parameterArray = New ESRI.ArcGIS.esriSystem.Array

                Dim param1 As IGPParameterEdit = New GPParameterClass
                Dim fcDomain As IGPFeatureClassDomain = New GPFeatureClassDomainClass
                ' Limits the first input to polygon feature layers.
                fcDomain.AddType(esriGeometryType.esriGeometryPolygon)
                param1.DataType = New GPFeatureLayerType
                param1.Domain = CType(fcDomain, IGPDomain)
                param1.Value = New GPFeatureLayer
                param1.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param1.DisplayName = StringTable.GetString(29521)
                param1.Name = StringTable.GetString(29548)
                param1.Enabled = True
                param1.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(param1)

                Dim param2 As IGPParameterEdit = New GPParameterClass

                param2.DataType = New DETinType
                ' This second DataType assignment replaces the one before it. Validate and Execute
                ' still accept both a TIN dataset and a TIN layer by checking the value's type
                ' name.
                param2.DataType = New GPTinLayerType
                param2.Value = New DETin
                param2.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param2.DisplayName = StringTable.GetString(28531)
                param2.Enabled = True
                param2.Name = StringTable.GetString(28550)
                param2.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(param2)

                Dim param3 As IGPParameterEdit = New GPParameterClass
                ' Output feature class; Validate later fills its value with a schema derived from
                ' the polygon input.
                param3.DataType = New DEFeatureClassType
                param3.Value = New DEFeatureClass
                param3.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                param3.DisplayName = StringTable.GetString(28569)
                param3.Enabled = True
                param3.Name = StringTable.GetString(28610)
                param3.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(param3)

                Dim param4 As IGPParameterEdit = New GPParameterClass


                param4.DataType = New FieldType
                ' Accepts only numeric fields: small integer, integer, single and double.
                Dim tmp_fld_domain As IGPFieldDomain = New GPFieldDomainClass
                tmp_fld_domain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                tmp_fld_domain.AddType(esriFieldType.esriFieldTypeInteger)
                tmp_fld_domain.AddType(esriFieldType.esriFieldTypeSingle)
                tmp_fld_domain.AddType(esriFieldType.esriFieldTypeDouble)
                param4.Domain = CType(tmp_fld_domain, IGPDomain)
                param4.Value = New FieldClass()
                param4.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param4.DisplayName = StringTable.GetString(37679)
                param4.Enabled = True
                ' The dependency uses the same name string as the first parameter, so the field
                ' choices come from the polygon layer.
                param4.AddDependency(StringTable.GetString(29548))
                param4.Name = StringTable.GetString(37702)
                param4.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                param4.ControlCLSID = strID
                parameterArray.Add(param4)

                Dim param5 As IGPParameterEdit = New GPParameterClass
                ' Optional double; Execute reads an empty value as 0.0.
                param5.DataType = New GPDoubleType
                param5.Value = New GPDouble
                param5.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param5.DisplayName = StringTable.GetString(38755)
                param5.Enabled = True
                param5.Name = StringTable.GetString(37864)
                param5.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameterArray.Add(param5)

                Return parameterArray

            Catch
                ' Any failure while building the definitions returns Nothing rather than a partial
                ' array.
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Returns one message per parameter. The framework's checks run first; the extra checks below
    ''' only touch parameters whose unpacked value is not empty.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim fcInputLayer As IFeatureClass = Nothing
        Dim gpMessage As IGPMessage
        Dim param As IGPParameter
        Dim gpMessages As IGPMessages = New GPMessagesClass
        Dim paramvar As IGPParameter
        Dim tmp_val As String = String.Empty

        Try
            If m_paramvalues Is Nothing Then
                ' Cached so the definitions are built once, not on every validation pass.
                m_paramvalues = ParameterInfo
            End If
            ' Produces the base message list that the later ReplaceError calls overwrite by
            ' parameter index.
            gpMessages = arcGIS.InternalValidate(m_paramvalues, paramvalues, updateValues, True, envMgr)

            Dim bExists As Boolean
            For i As Integer = 0 To m_paramvalues.Count - 1 Step 1
                param = CType(m_paramvalues.Element(i), IGPParameter)
                paramvar = CType(paramvalues.Element(i), IGPParameter)
                ' Unpacking resolves variables to their underlying value before testing IsEmpty.
                m_value = arcGIS.UnpackGPValue(paramvar)

                gpMessage = gpMessages.GetMessage(i)
                If Not m_value.IsEmpty Then


                    ' Polygon input: if it exists and its path contains the StringTable marker,
                    ' the path is converted and written back into the value before the layer is
                    ' decoded.
                    If (i = 0) Then
                        bExists = arcGIS.Exists(m_value)
                        If (bExists) Then
                            Dim tmp_layer As String = m_value.GetAsText()

                            If tmp_layer.Contains(StringTable.GetString(28454)) Then
                                tmp_layer = FileTypeResolver.ETG_ConvertPathToETSFormat(tmp_layer)
                                m_value.SetAsText(tmp_layer)
                            End If
                            arcGIS.DecodeFeatureLayer(m_value, fcInputLayer, Nothing)
                        End If

                    ElseIf (i = 1) Then
                        bExists = arcGIS.Exists(m_value)
                        If (bExists) Then
                            Dim tmp_lyr As String = m_value.GetAsText()
                            Dim vObj As Object
                            ' Same path conversion as the polygon input, applied to the TIN value
                            ' when it exists.
                            If tmp_lyr.Contains(StringTable.GetString(28454)) Then
                                tmp_lyr = FileTypeResolver.ETG_ConvertPathToETSFormat(tmp_lyr)
                                vObj = CType(m_value.SetAsText(tmp_lyr), IGPMessage)
                            End If
                            ' Accepts only the two type names Execute handles, one as a TIN
                            ' dataset and one as a TIN layer; any other type replaces this
                            ' parameter's message with an error.
                            If m_value.DataType.Name = StringTable.GetString(28783) Or m_value.DataType.Name = StringTable.GetString(28804) Then
                            Else
                                gpMessages.ReplaceError(i, 2, param.Name & StringTable.GetString(28815))
                            End If
                        End If

                    ElseIf (i = 2) Then
                        ' Output: the converted path is used only to extract the feature class
                        ' name and is not written back into the value.
                        Dim sField As String = m_value.GetAsText
                        If sField.Contains(StringTable.GetString(28454)) Then
                            sField = FileTypeResolver.ETG_ConvertPathToETSFormat(sField)
                        End If
                        Dim fieldname As String = FileTypeResolver.ET_GetFeatureClassNameFromPath(sField)

                        ' The preview schema is built only when a name can be taken from the path.
                        If fieldname <> String.Empty Then
                            Dim pApplicationParam As IGPParameter
                            Dim pipeTin As IGPValue

                            ' Reads the polygon input straight from the runtime values. If it is
                            ' empty, the rest of this block is skipped and validation moves on to
                            ' parameters 3 and 4.
                            pApplicationParam = CType(paramvalues.Element(0), IGPParameter)
                            pipeTin = arcGIS.UnpackGPValue(pApplicationParam)

                            Dim tmpFeatureClass As IDETable
                            If pipeTin.IsEmpty() Then Continue For

                            tmpFeatureClass = arcGIS.DecodeDETable(pipeTin)
                            Dim pFeatClass As IDEFeatureClass
                            pFeatClass = CType(tmpFeatureClass, IDEFeatureClass)
                            Dim pFCFields As IFieldsEdit
                            pFCFields = CType(tmpFeatureClass.Fields, IFieldsEdit)

                            Dim pTmpFCFields As IFieldsEdit
                            ' Works on a clone so that adding fields never changes the input
                            ' table's own field set.
                            pTmpFCFields = CType(CType(pFCFields, IClone).Clone, IFieldsEdit)
                            Dim pFields As IFields = Nothing

                            ' Two recognised output names each get fields from a reference-surface
                            ' helper. Any other name sets an error and leaves the loop, so
                            ' parameters 3 and 4 receive no extra checks on that pass.
                            Select Case fieldname
                                Case StringTable.GetString(27872)
                                    pFields = FileTypeResolver.CreateTmpNetFieldFromReferenceSurface(pTmpFCFields)
                                Case StringTable.GetString(27891)
                                    pFields = FileTypeResolver.CreateTmpNetinnerFieldFromReferenceSurface(pTmpFCFields)
                                Case Else
                                    gpMessages.ReplaceError(i, 2, param.DisplayName & StringTable.GetString(30458))
                                    Exit For
                            End Select

                            ' When a helper returns Nothing, the clone of the input fields is kept
                            ' as the schema.
                            If pFields Is Nothing Then
                                'DO NOTHING NOT A FACTOR
                            Else
                                pTmpFCFields = CType(pFields, IFieldsEdit)
                            End If

                            ' FindField returns -1 when a name is absent, so each of the five
                            ' result fields is added only once. For example, if the input already
                            ' has the string field, only the missing double fields are added.
                            Dim idx As Long = pTmpFCFields.FindField(StringTable.GetString(38848))
                            If idx = -1 Then
                                Dim pField As IFieldEdit = New FieldClass()
                                pField.Name = StringTable.GetString(38848)
                                pField.Type = esriFieldType.esriFieldTypeString
                                pTmpFCFields.AddField(pField)
                            End If
                            idx = pTmpFCFields.FindField(StringTable.GetString(38867))
                            If idx = -1 Then
                                Dim pField As IFieldEdit = New FieldClass()
                                pField.Name = StringTable.GetString(38867)
                                pField.Type = esriFieldType.esriFieldTypeDouble
                                pTmpFCFields.AddField(pField)
                            End If

                            idx = pTmpFCFields.FindField(StringTable.GetString(38880))
                            If idx = -1 Then
                                Dim pField As IFieldEdit = New FieldClass()
                                pField.Name = StringTable.GetString(38880)
                                pField.Type = esriFieldType.esriFieldTypeDouble
                                pTmpFCFields.AddField(pField)
                            End If

                            idx = pTmpFCFields.FindField(StringTable.GetString(38895))
                            If idx = -1 Then
                                Dim pField As IFieldEdit = New FieldClass()
                                pField.Name = StringTable.GetString(38895)
                                pField.Type = esriFieldType.esriFieldTypeDouble
                                pTmpFCFields.AddField(pField)
                            End If

                            idx = pTmpFCFields.FindField(StringTable.GetString(31375))
                            If idx = -1 Then
                                Dim pField As IFieldEdit = New FieldClass()
                                pField.Name = StringTable.GetString(31375)
                                pField.Type = esriFieldType.esriFieldTypeDouble
                                pTmpFCFields.AddField(pField)
                            End If

                            ' Clones the output value, copies the input's shape type and the
                            ' prepared fields into it, then packs it back so the output parameter
                            ' shows this schema before the tool runs.
                            Dim vObj As IGPValue = CType(CType(m_value, IClone).Clone, IGPValue)
                            Dim pFeatClasNew As IDEFeatureClass = CType(vObj, IDEFeatureClass)
                            pFeatClasNew.ShapeType = pFeatClass.ShapeType
                            Dim pTableNew As IDETable = CType(pFeatClasNew, IDETable)
                            pTableNew.Fields = pTmpFCFields
                            vObj = CType(pTableNew, IGPValue)

                            arcGIS.PackGPValue(vObj, paramvar)
                        End If
                    End If
                End If
            Next

            Return gpMessages
        Catch
            ' Any exception becomes one error wrapping Err.Description. Messages gathered before
            ' the exception are still returned.
            gpMessages.AddError(2, StringTable.GetString(28942) & Err.Description & StringTable.GetString(28949))
            Return gpMessages
        End Try
    End Function

    ''' <summary>
    ''' Reads the five runtime values by position, each unpacked first when it is a variable. Errors
    ''' are reported through message and the sub exits, so nothing is thrown back to the framework.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim fcInputLayer As IFeatureClass = Nothing
        Dim tinInput As ITin = Nothing
        Dim param As IGPParameter
        Dim pMeasureLayer As IFeatureClass = Nothing
        Dim fcOutputFeatureClass As IFeatureClass

        Try
            If WindowInterop.CoreEngine Is Nothing Then
                ' Created on first use and then kept on WindowInterop for later runs.
                WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass
            End If
            ' From here on the local m_paramvalues holds the runtime values. The definitions
            ' Validate built stay in the field.
            Dim m_paramvalues As IArray = paramvalues
            param = CType(m_paramvalues.Element(0), IGPParameter)
            m_value = param.Value
            If TypeOf m_value Is IGPVariable Then
                m_value = arcGIS.UnpackGPValue(m_value)
            End If

            ' Yields the polygon feature class that the engine call receives as its first
            ' argument.
            arcGIS.DecodeFeatureLayer(m_value, fcInputLayer, Nothing)

            param = CType(m_paramvalues.Element(1), IGPParameter)
            m_value = param.Value
            If TypeOf m_value Is IGPVariable Then
                m_value = arcGIS.UnpackGPValue(m_value)
            End If
            ' A TIN is opened directly from a dataset value or taken from a TIN layer's Dataset.
            ' Any other type, or a dataset value that does not exist, adds an error and the tool
            ' stops.
            If m_value.DataType.Name = StringTable.GetString(28804) Then
                If arcGIS.Exists(m_value) Then
                    Dim itemds As IDataset = arcGIS.OpenDataset(m_value)
                    ' The opened dataset is cast directly to ITin.
                    tinInput = CType(itemds, ITin)
                Else
                    message.AddError(2, param.Name & StringTable.GetString(29011))
                    Exit Sub
                End If
            ElseIf m_value.DataType.Name = StringTable.GetString(28783) Then
                ' A TIN layer is decoded and its Dataset used, with no separate existence check in
                ' this branch.
                Dim tinLayer As ITinLayer = CType(arcGIS.DecodeLayer(m_value), ITinLayer)
                tinInput = tinLayer.Dataset
            Else
                message.AddError(2, param.Name & StringTable.GetString(29011))
                Exit Sub
            End If



            param = CType(m_paramvalues.Element(2), IGPParameter)
            m_value = param.Value
            If TypeOf m_value Is IGPVariable Then
                m_value = arcGIS.UnpackGPValue(m_value)
            End If
            ' The output's path text, not the value object, is what the engine receives as the
            ' output name.
            Dim outFeatClass As String = m_value.GetAsText

            ' The environment manager is cast to read the OverwriteOutput setting.
            Dim gpEnvMgr As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)
            ' An existing output is deleted only when the environment allows overwriting.
            ' Otherwise an error is added and the tool stops.
            If arcGIS.Exists(m_value) Then
                If gpEnvMgr.OverwriteOutput = True Then
                    message.AddWarning(outFeatClass & StringTable.GetString(29070))
                    ' Deletion happens before the engine runs, so a later engine failure leaves no
                    ' output at all.
                    arcGIS.Delete(m_value)
                Else
                    message.AddError(2, outFeatClass & StringTable.GetString(29133))
                    Exit Sub
                End If
            End If


            Dim selDirection As String
            param = CType(m_paramvalues.Element(3), IGPParameter)
            m_value = param.Value
            If TypeOf m_value Is IGPVariable Then
                m_value = arcGIS.UnpackGPValue(m_value)
            End If
            ' The optional field parameter is passed on as plain text, which may be empty when no
            ' field was chosen.
            selDirection = m_value.GetAsText

            param = CType(m_paramvalues.Element(4), IGPParameter)
            m_value = param.Value
            If TypeOf m_value Is IGPVariable Then
                m_value = arcGIS.UnpackGPValue(m_value)
            End If

            Dim forceheight As Double
            If m_value.IsEmpty Then
                forceheight = 0.0
            Else
                Dim tmpVal As String = m_value.GetAsText
                ' CDbl converts by the current culture, so "12.5" gives 12.5. Text that does not
                ' convert throws and is reported by the Catch below.
                forceheight = CDbl(tmpVal)
            End If

            ' Starts empty; whatever it holds after the engine call is appended to the failure
            ' message.
            Dim typeOfCut As String = String.Empty
            LogFile.ET_WriteLogEntry(StringTable.GetString(29319), DisplayName, True)
            ' The engine returns the new feature class, or Nothing to signal failure.
            fcOutputFeatureClass = WindowInterop.CoreEngine.CutFillEsriTin(fcInputLayer, tinInput, outFeatClass, forceheight, selDirection, typeOfCut)

            If fcOutputFeatureClass Is Nothing Then
                ' On failure, an error plus a failure log entry are written; both branches then
                ' write the same closing log entry.
                message.AddError(2, StringTable.GetString(29330) & DisplayName & typeOfCut)
                LogFile.ET_WriteLogEntry(StringTable.GetString(29365), DisplayName, True)
                LogFile.ET_WriteLogEntry(StringTable.GetString(29376), StringTable.GetString(29445), False)
                Exit Sub
            Else
                LogFile.ET_WriteLogEntry(StringTable.GetString(29448), DisplayName, True)
                LogFile.ET_WriteLogEntry(StringTable.GetString(29376), StringTable.GetString(29445), False)
            End If

        Catch
            ' Any exception, including a failed cast or conversion above, is reported as a single
            ' error that carries Err.Description.
            message.AddError(2, DisplayName & StringTable.GetString(30517) & Err.Description)
        End Try

    End Sub

#End Region
End Class
