' Runs as an ArcGIS geoprocessing tool that takes a polygon feature layer and a TIN and has an
' external core engine write a polygon output feature class. The geoprocessing framework drives
' the class: ParameterInfo defines three parameters, and both Validate and Execute read them by
' position, with 0 for the polygons, 1 for the TIN and 2 for the output. Validate caches that
' template, rewrites input paths that contain a marker string, checks the TIN's data type and
' gives the output parameter a schema. The schema is the input's cloned fields, adjusted for the
' output file type, plus five double fields. Execute opens the inputs, handles an existing output
' according to the overwrite setting, calls the engine and logs the start and outcome. Shared
' objects on WindowInterop are created lazily by whichever call needs them first.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports App

Public Class ETS_GPPolygon3dCharsEsriTIN
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

    ''' <summary>
    ''' Scratch holder for the parameter value being examined; Validate and Execute reassign it for
    ''' each parameter, so it carries nothing useful from one call to the next.
    ''' </summary>
    Private m_value As IGPValue
    ''' <summary>
    ''' Template parameter information, built from ParameterInfo on the first Validate call.
    ''' </summary>
    Private m_paramvalues As IArray
    ''' <summary>
    ''' One helper instance serves every unpack, existence check, decode, pack, open and delete call
    ''' in this class.
    ''' </summary>
    Private m_GPUtils As GPUtilities = New GPUtilities()

    ''' <summary>
    ''' Execute also uses this name in its log entries and error messages, so changing the string
    ''' changes those texts too.
    ''' </summary>
    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return StringTable.GetString(12870)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Dim x As Integer = 23
            ' Returns whatever NameFactory.bd gives for 23, cast to IName.
            Return CType(NameFactory.bd(x), IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 5020
        End Get
    End Property

    ''' <summary>
    ''' The table string is appended straight to the application directory with no separator in
    ''' between, so any separator must come from the string itself.
    ''' </summary>
    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            Return My.Application.Info.DirectoryPath & StringTable.GetString(28457)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return StringTable.GetString(40591)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return StringTable.GetString(3488)
        End Get
    End Property

    ''' <summary>
    ''' Returning Nothing leaves the framework to show its default parameter dialog.
    ''' </summary>
    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    ''' <summary>
    ''' Creates the shared generator form on first use, then reports its licence check; the message
    ''' and value strings handed to the check are not read afterwards.
    ''' </summary>
    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        If IsNothing(WindowInterop.GeneratorForm) Then
            WindowInterop.GeneratorForm = New ETS30_100.STE_GenFRClass
        End If
        Dim v As String
        Dim msg As String = String.Empty
        v = String.Empty
        If CType(WindowInterop.GeneratorForm, ETS30_100._STE_GenFR).IsLicensed(msg, v) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Builds a fresh array on every call, and the order of the three Add calls fixes the indices
    ''' that Validate and Execute rely on; any exception while building yields Nothing instead.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                Dim parameters As IArray = New ESRI.ArcGIS.esriSystem.Array   'Array of parameters

                'Input Polygon Feature Class (FEATURECLASS;Required;Input)
                Dim inputFClassDomain As IGPFeatureClassDomain

                Dim inputFClassParam As IGPParameterEdit = New GPParameterClass()

                ' Restricting the domain to polygons makes the framework reject point or line
                ' layers for the first parameter.
                inputFClassDomain = New GPFeatureClassDomain()
                'Add to the list of allowed geometry types
                inputFClassDomain.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon)

                inputFClassParam.DataType = New GPFeatureLayerType()
                inputFClassParam.Domain = CType(inputFClassDomain, IGPDomain)
                ' An empty layer value is set so that the parameter starts with a value object of
                ' the declared type.
                inputFClassParam.Value = New GPFeatureLayer()

                inputFClassParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                inputFClassParam.DisplayName = StringTable.GetString(29521)
                inputFClassParam.Name = StringTable.GetString(29548)
                inputFClassParam.Enabled = True
                inputFClassParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                parameters.Add(inputFClassParam)

                'Input TIN Dataset (TIN Dataset;Required;Input)
                Dim inputtinParam As IGPParameterEdit = New GPParameterClass()

                inputtinParam.DataType = New ESRI.ArcGIS.DataSourcesFile.DETinType

                inputtinParam.DataType = New GPTinLayerType()
                ' The value is created as a TIN data element; Validate and Execute later tell
                ' dataset and layer inputs apart by the value's data type name.
                inputtinParam.Value = New ESRI.ArcGIS.DataSourcesFile.DETin()

                inputtinParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                inputtinParam.DisplayName = StringTable.GetString(28531)
                inputtinParam.Enabled = True
                inputtinParam.Name = StringTable.GetString(28550)
                inputtinParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                parameters.Add(inputtinParam)

                'Output - Polygon3dFeatureClass - Feature Class
                Dim outFClassParam As IGPParameterEdit = New GPParameterClass()

                ' Declaring the output as a feature class data element lets Validate cast a clone
                ' of the value to IDEFeatureClass and set its shape type and fields.
                outFClassParam.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType()
                outFClassParam.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass()

                outFClassParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                outFClassParam.DisplayName = StringTable.GetString(28569)
                outFClassParam.Enabled = True
                outFClassParam.Name = StringTable.GetString(28610)
                outFClassParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                parameters.Add(outFClassParam)

                Return parameters
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs while parameters are edited: the framework's own checks come first, then per-index
    ''' checks, and the result is one message set indexed like the parameters.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim inFeatureClass As IFeatureClass = Nothing
        Dim msgs As IGPMessages = New GPMessages()

        Try
            'First get the "template" parameter information from the internal metadata
            'The parameter object returned here will contain the parameter datatype, as well as
            'the correct domain type, which just hasn't been set yet (on the parameter)
            If m_paramvalues Is Nothing Then
                m_paramvalues = ParameterInfo
            End If

            ' InternalValidate yields one message per parameter, which is why later errors are
            ' written with ReplaceError at the same index i.
            msgs = m_GPUtils.InternalValidate(m_paramvalues, paramvalues, updateValues, True, envMgr)

            ' Iterates over the template's count, three, and reads the user's array at the same
            ' index, so both arrays must have the same order.
            For i As Integer = 0 To m_paramvalues.Count - 1
                Dim inputvar As IGPParameter, outputvar As IGPParameter
                inputvar = m_paramvalues.Element(i)
                outputvar = paramvalues.Element(i)

                m_value = m_GPUtils.UnpackGPValue(outputvar)

                Dim internalMsgs As IGPMessage = msgs.GetMessage(i)

                ' Empty values are skipped entirely, so an empty output gets no schema and an
                ' empty input gets no extra checks.
                If Not m_value.IsEmpty() Then
                    'Trap for parameter #1 Polygon Feature Class
                    If i = 0 Then
                        ' A missing input keeps whatever message InternalValidate produced and
                        ' skips the path handling.
                        If Not m_GPUtils.Exists(m_value) Then Continue For

                        Dim strPath As String = m_value.GetAsText()
                        ' When the path contains the marker string, it is converted and written
                        ' back into the value, so the decoding below and any later reads see the
                        ' converted form.
                        If strPath.Contains(StringTable.GetString(28454)) Then
                            strPath = FileTypeResolver.ETG_ConvertPathToETSFormat(strPath)
                            Dim msg As IGPMessage = m_value.SetAsText(strPath)
                        End If
                        Dim queryFilter As IQueryFilter = Nothing
                        m_GPUtils.DecodeFeatureLayer(m_value, inFeatureClass, queryFilter)
                    End If

                    'Trap for parameter #2 TIN Dataset
                    If i = 1 Then
                        If Not m_GPUtils.Exists(m_value) Then Continue For

                        Dim strPath As String = m_value.GetAsText()
                        If strPath.Contains(StringTable.GetString(28454)) Then
                            strPath = FileTypeResolver.ETG_ConvertPathToETSFormat(strPath)
                            m_value.SetAsText(strPath)
                        End If

                        ' Only the two accepted type names pass, and they are the same two that
                        ' Execute branches on, one for an opened dataset and one for a layer; any
                        ' other type turns the message at index 1 into an error.
                        If m_value.DataType.Name = StringTable.GetString(28783) _
                            Or m_value.DataType.Name = StringTable.GetString(28804) Then
                            'just testing if the input name is a valid Tin name
                        Else
                            msgs.ReplaceError(i, 2, inputvar.Name & StringTable.GetString(28815))
                        End If
                    End If

                    'Output checks for the parameter #3 - sets the fields of the output feature class
                    If i = 2 Then
                        ' The output path is converted only to look up its file type; unlike the
                        ' inputs, the parameter value itself is not rewritten here.
                        Dim outFeatureClass As String = m_value.GetAsText()
                        If outFeatureClass.Contains(StringTable.GetString(28454)) Then
                            outFeatureClass = FileTypeResolver.ETG_ConvertPathToETSFormat(outFeatureClass)
                        End If

                        ' An empty file type leaves the output schema unset without an error.
                        Dim outType As String = FileTypeResolver.ETG_GetFileType(outFeatureClass)
                        If outType <> String.Empty Then
                            'Create - Polygon 3DChar Feature Class
                            Dim inParam As IGPParameter = paramvalues.Element(0)
                            Dim inValFC As IGPValue = m_GPUtils.UnpackGPValue(inParam)
                            If inValFC.IsEmpty() Then Continue For
                            Dim inDETable As IDETable = m_GPUtils.DecodeDETable(inValFC)
                            Dim inDEFeatureClass As IDEFeatureClass = DirectCast(inDETable, IDEFeatureClass)

                            'Get the fields
                            Dim inFieldsEdit As IFieldsEdit = DirectCast(inDETable.Fields, IFieldsEdit)

                            ' Editing a clone keeps the input's own field collection unchanged
                            ' when fields are added below.
                            Dim tClone As IClone = (CType(inFieldsEdit, IClone))
                            Dim aFields As IFieldsEdit = DirectCast(tClone.Clone, IFieldsEdit)
                            Dim newFields As IFields = Nothing

                            ' The file type selects one of two field updaters; any other type
                            ' marks the output with an error and ends the loop, and since the
                            ' output is the last index, no other parameter is skipped.
                            Select Case outType
                                Case StringTable.GetString(27872)
                                    Dim myFields As IFields = aFields
                                    newFields = FileTypeResolver.UpdatePoly3DCharsZFields(myFields)

                                Case StringTable.GetString(27891)
                                    Dim myFields As IFields = aFields
                                    newFields = FileTypeResolver.UpdatePoly3DCharsZMFields(myFields)

                                Case Else
                                    msgs.ReplaceError(i, 2, inputvar.DisplayName & StringTable.GetString(30458))
                                    Exit For
                            End Select

                            ' If the updater returns Nothing, the unmodified clone is used.
                            If newFields IsNot Nothing Then
                                aFields = CType(newFields, IFieldsEdit)
                            End If

                            'makes sure that the fields we need in the attribute table are there then adds them.
                            Dim FieldIndex As Long
                            Dim newFldEdit As IFieldEdit

                            ' Each of the five fields is added as a double only when no field of
                            ' that name exists, so repeated validation adds no duplicates, and an
                            ' existing field of that name keeps its original type.
                            FieldIndex = aFields.FindField(StringTable.GetString(29826))
                            If FieldIndex = -1 Then
                                newFldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass()
                                newFldEdit.Name = StringTable.GetString(29826)
                                newFldEdit.Type = esriFieldType.esriFieldTypeDouble
                                aFields.AddField(CType(newFldEdit, IField))
                            End If
                            FieldIndex = aFields.FindField(StringTable.GetString(29843))
                            If FieldIndex = -1 Then
                                newFldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass()
                                newFldEdit.Name = StringTable.GetString(29843)
                                newFldEdit.Type = esriFieldType.esriFieldTypeDouble
                                aFields.AddField(CType(newFldEdit, IField))
                            End If
                            FieldIndex = aFields.FindField(StringTable.GetString(31310))
                            If FieldIndex = -1 Then
                                newFldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass()
                                newFldEdit.Name = StringTable.GetString(31310)
                                newFldEdit.Type = esriFieldType.esriFieldTypeDouble
                                aFields.AddField(CType(newFldEdit, IField))
                            End If
                            FieldIndex = aFields.FindField(StringTable.GetString(31375))
                            If FieldIndex = -1 Then
                                newFldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass()
                                newFldEdit.Name = StringTable.GetString(31375)
                                newFldEdit.Type = esriFieldType.esriFieldTypeDouble
                                aFields.AddField(CType(newFldEdit, IField))
                            End If
                            FieldIndex = aFields.FindField(StringTable.GetString(29930))
                            If FieldIndex = -1 Then
                                newFldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass()
                                newFldEdit.Name = StringTable.GetString(29930)
                                newFldEdit.Type = esriFieldType.esriFieldTypeDouble
                                aFields.AddField(CType(newFldEdit, IField))
                            End If

                            'Clones the output value then sets the fields of the feature class
                            Dim valueClone As IClone = CType(m_value, IClone)
                            Dim outvalFc As IGPValue = DirectCast(valueClone.Clone, IGPValue)

                            Dim OutDeFC As IDEFeatureClass = DirectCast(outvalFc, IDEFeatureClass)
                            OutDeFC.ShapeType = esriGeometryType.esriGeometryPolygon
                            Dim OutTable As IDETable = DirectCast(OutDeFC, IDETable)
                            OutTable.Fields = DirectCast(aFields, IFields)
                            outvalFc = DirectCast(OutTable, IGPValue)
                            m_GPUtils.PackGPValue(outvalFc, outputvar)
                        End If
                    End If
                End If
            Next
            Return msgs
        Catch
            msgs.AddError(2, StringTable.GetString(28942) & Err.Description & StringTable.GetString(28949))
            Return msgs
        End Try
    End Function


    ''' <summary>
    ''' Reads the three parameters by position, resolves the TIN from either a dataset or a layer,
    ''' clears or refuses an existing output, and has the core engine build the result.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim inFeatureClass As IFeatureClass = Nothing
        Dim inTIn As ITin = Nothing
        Dim threeDF As IFeatureClass
        Try

            ' The shared core engine is created on first use and reused by later runs.
            If IsNothing(WindowInterop.CoreEngine) Then
                WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass
            End If

            ' This local array hides the cached template field, so Execute works only on the
            ' values passed in.
            Dim m_paramvalues As IArray = paramvalues

            'Get parameter 1 Input features
            Dim inFeatureParam As IGPParameter = m_paramvalues.Element(0)
            m_value = inFeatureParam.Value
            ' Values passed as geoprocessing variables are unpacked so that the decode calls
            ' receive the underlying value.
            If TypeOf m_value Is IGPVariable Then m_value = m_GPUtils.UnpackGPValue(m_value)
            Dim queryFilter As IQueryFilter = Nothing
            m_GPUtils.DecodeFeatureLayer(m_value, inFeatureClass, queryFilter)

            'Get parameter #2 TIN Dataset
            inFeatureParam = m_paramvalues.Element(1)
            m_value = inFeatureParam.Value
            If TypeOf m_value Is IGPVariable Then m_value = m_GPUtils.UnpackGPValue(m_value)

            ' A dataset-typed TIN is opened only if it exists; otherwise inTIn stays Nothing and
            ' the engine call below receives Nothing.
            If m_value.DataType.Name = StringTable.GetString(28804) Then
                If m_GPUtils.Exists(m_value) Then
                    Dim InputTIN As IDataset = m_GPUtils.OpenDataset(m_value)
                    inTIn = DirectCast(InputTIN, ITin)
                End If
            ElseIf m_value.DataType.Name = StringTable.GetString(28783) Then
                ' For a layer-typed TIN, the TIN is taken from the layer's dataset.
                Dim inputTinLayer As ITinLayer = DirectCast(m_GPUtils.DecodeLayer(m_value), ITinLayer)
                inTIn = inputTinLayer.Dataset
            Else
                ' Any other type stops the run before the output location is checked or touched.
                message.AddError(2, inFeatureParam.Name & StringTable.GetString(29011))
                Return
            End If

            'Output Feature Class
            inFeatureParam = m_paramvalues.Element(2)
            m_value = inFeatureParam.Value
            If TypeOf m_value Is IGPVariable Then m_value = m_GPUtils.UnpackGPValue(m_value)
            ' The output text is passed to the engine as entered, without the path conversion
            ' Validate applies.
            Dim outFC As String = m_value.GetAsText
            Dim GpSet As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)
            ' An existing output is deleted with a warning only when the environment allows
            ' overwriting; otherwise the run stops with an error and the existing data is kept.
            If (m_GPUtils.Exists(m_value)) Then
                If (GpSet.OverwriteOutput) Then
                    message.AddWarning(outFC & StringTable.GetString(29070))
                    m_GPUtils.Delete(m_value)
                Else
                    message.AddError(2, outFC & StringTable.GetString(29133))
                    Return
                End If
            End If

            '##############################################################################
            'Generate Polygon 3DChar Feature Class  - input  is Polygon Feature Class
            '##############################################################################

            Dim strFilter As String = String.Empty
            LogFile.ET_WriteLogEntry(StringTable.GetString(29319), (DisplayName), True)

            ' The engine returns the created feature class, and Nothing signals failure.
            threeDF = WindowInterop.CoreEngine.
                Polygon3DCharsEsriTin(inFeatureClass, inTIn, outFC, strFilter)

            ' On failure, an error is reported and a failure entry plus a closing entry are logged
            ' before returning.
            If threeDF Is Nothing Then
                message.AddError(2, StringTable.GetString(29330) & DisplayName & strFilter)
                LogFile.ET_WriteLogEntry(StringTable.GetString(29365), DisplayName, True)
                LogFile.ET_WriteLogEntry(StringTable.GetString(29376), StringTable.GetString(29445), False)
                Return
            End If

            ' Success writes a completion entry followed by the same closing entry the failure
            ' path writes.
            LogFile.ET_WriteLogEntry(StringTable.GetString(29448), (DisplayName), True)
            LogFile.ET_WriteLogEntry(StringTable.GetString(29376), StringTable.GetString(29445), False)

        Catch
            ' Any exception is reported as one error with the tool name and the VB error
            ' description, and the run ends.
            message.AddError(2, (DisplayName) & StringTable.GetString(30517) & Err.Description)
            Return
        End Try
    End Sub

End Class
