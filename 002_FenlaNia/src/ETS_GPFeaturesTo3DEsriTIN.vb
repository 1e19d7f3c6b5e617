' Runs a geoprocessing tool that takes input features, a TIN, an output feature class path and an
' optional flag, and passes them to the core engine's FeaturesTo3DEsriTin routine. ParameterInfo
' defines the four parameters, and their positions 0 to 3 are the indices that Validate and
' Execute use. Validate runs first. It checks and rewrites paths, accepts only two TIN data type
' names, and builds the output schema from the input's fields and shape type. Execute then unpacks
' each value in the same order, resolves the TIN, handles an existing output, and calls the
' engine. m_pGPUtilities is shared by both, m_paramvalues caches the definitions, and m_pArguments
' is reused as scratch for whichever value is current.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Carto
Imports App

''' <summary>
''' Implements IGPFunction, so the geoprocessing framework drives it: it reads the descriptive
''' properties and ParameterInfo, calls Validate as values change, and calls Execute to run.
''' </summary>
Public Class ETS_GPFeaturesTo3DEsriTIN
    Implements IGPFunction
    ''' <summary>
    ''' Holds the unpacked value of the parameter being handled right now. It is overwritten for
    ''' each parameter in both Validate and Execute, so its contents mean nothing between calls.
    ''' </summary>
    Private m_pArguments As IGPValue
    ''' <summary>
    ''' Filled lazily by Validate from ParameterInfo and then reused. Its element order must match
    ''' the indices used in both Validate and Execute.
    ''' </summary>
    Private m_paramvalues As IArray
    Private m_pGPUtilities As GPUtilities

    Public Sub New()
        ' Created once per tool instance. It supplies unpacking, existence checks, decoding and
        ' packing for every method below.
        m_pGPUtilities = New GPUtilities
    End Sub

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            'Description: A descriptive name for this function
            Return StringTable.sw(13882)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            'Description: The fully qualified name
            '  The fully qualified name can be created by instantiating an IName object from a Type using the class factory support.
            Return CType(NameFactory.bd(27), IName)
        End Get
    End Property

    ''' <summary>
    ''' Context ID used together with the file that IGPFunction_HelpFile returns.
    ''' </summary>
    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            'Description: The context ID within the help file
            Return 5020
        End Get
    End Property

    ''' <summary>
    ''' Resolved against the directory of the running application, so the help location follows the
    ''' install folder.
    ''' </summary>
    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            'Description: THe full path to the help file
            Return My.Application.Info.DirectoryPath & StringTable.sw(28457)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            'Description: The name of the metadata file for this function
            Return StringTable.sw(30295)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            'Description:The function type
            Return StringTable.sw(3744)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' No custom dialog class is supplied.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        ' No custom renderer is given for any parameter.
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' The generator form is created on first use and kept in WindowInterop, so later calls
        ' reuse it. The version and extension out values are filled by IsLicensed but ignored
        ' here.
        If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New ETS30_100.STE_GenFRClass
        Dim strVersion As String = String.Empty : Dim strExtension As String = String.Empty
        If WindowInterop.GeneratorForm.IsLicensed(strVersion, strExtension) Then Return True
        Return False
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                ' The order of the Add calls fixes the indices: 0 is the features, 1 the TIN, 2
                ' the output and 3 the flag. Reordering them breaks both Validate and Execute.
                Dim pParameters As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim pParam As IGPParameterEdit

                ' Input features
                pParam = New GPParameterClass
                pParam.DataType = New GPFeatureLayerType
                pParam.Value = New GPFeatureLayer
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = StringTable.sw(29521)
                pParam.Name = StringTable.sw(29548)
                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParameters.Add(pParam)

                ' Input TIN
                pParam = New GPParameterClass
                pParam.DataType = New DETinType
                pParam.DataType = New GPTinLayerType
                pParam.Value = New DETin
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = StringTable.sw(28531)
                pParam.Enabled = True
                pParam.Name = StringTable.sw(28550)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParameters.Add(pParam)

                ' Output
                pParam = New GPParameterClass
                pParam.DataType = New DEFeatureClassType
                pParam.Value = New DEFeatureClass
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = StringTable.sw(28569)
                pParam.Enabled = True
                pParam.Name = StringTable.sw(28610)
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParameters.Add(pParam)

                ' Boolean option
                pParam = New GPParameterClass
                pParam.DataType = New GPBooleanType
                pParam.Value = New GPBoolean
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = StringTable.sw(30354)
                pParam.Enabled = True
                pParam.Name = StringTable.sw(30431)
                ' This is the only optional parameter. Execute still casts its value to
                ' IGPBoolean, so it relies on the GPBoolean created here.
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParameters.Add(pParam)

                Return pParameters
            Catch ex As Exception
                ' Any failure while building the list returns Nothing rather than a partial list.
                Return Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim intIdx As Integer : Dim pInputFeatureClass As IFeatureClass = Nothing : Dim pMsg As IGPMessage
        Dim pMessages As IGPMessages = New GPMessages : Dim pParameter As IGPParameter : Dim pGPParameter As IGPParameter
        Dim strDirectory As String = String.Empty

        Try
            ' Definitions are built on the first Validate and kept. InternalValidate checks the
            ' user's values against them and returns one message per parameter.
            If m_paramvalues Is Nothing Then m_paramvalues = IGPFunction_ParameterInfo
            pMessages = m_pGPUtilities.InternalValidate(m_paramvalues, paramvalues, updateValues, True, envMgr)

            ' The loop counts the definitions and indexes paramvalues by the same position, so
            ' both arrays must have the same length and order.
            For intIdx = 0 To m_paramvalues.Count - 1
                pParameter = m_paramvalues.Element(intIdx)
                pGPParameter = paramvalues.Element(intIdx)
                m_pArguments = m_pGPUtilities.UnpackGPValue(pGPParameter)
                pMsg = pMessages.GetMessage(intIdx)

                'Skip if empty...
                If m_pArguments.IsEmpty Then GoTo Finish

                ' Each case ends by jumping to Finish or leaving the Select, and both just advance
                ' to the next parameter.
                Select Case intIdx
                    Case 0 'Input features
                        ' A missing input skips the path rewrite, leaving only what
                        ' InternalValidate reported at this index.
                        If m_pGPUtilities.Exists(m_pArguments) = False Then GoTo Finish

                        strDirectory = m_pArguments.GetAsText
                        ' When the path text contains the marker string, it is converted by
                        ' FileTypeResolver and written back into the value, so later steps see the
                        ' converted form.
                        If strDirectory.Contains(StringTable.sw(28454)) Then
                            strDirectory = FileTypeResolver.ETG_ConvertPathToETSFormat(strDirectory)
                            pMsg = m_pArguments.SetAsText(strDirectory)
                        End If

                        Dim pQueryFilter As IQueryFilter = Nothing
                        m_pGPUtilities.DecodeFeatureLayer(m_pArguments, pInputFeatureClass, pQueryFilter)
                        GoTo Finish
                    Case 1 'Input TIN
                        If m_pGPUtilities.Exists(m_pArguments) = False Then GoTo Finish

                        strDirectory = m_pArguments.GetAsText
                        If strDirectory.Contains(StringTable.sw(28454)) Then
                            strDirectory = FileTypeResolver.ETG_ConvertPathToETSFormat(strDirectory)
                            pMsg = m_pArguments.SetAsText(strDirectory)
                        End If

                        ' Only the two data type names that Execute also branches on are accepted.
                        ' Anything else replaces this parameter's message with an error of code 2.
                        If m_pArguments.DataType.Name = StringTable.sw(28783) Or m_pArguments.DataType.Name = StringTable.sw(28804) Then Exit Select
                        pMessages.ReplaceError(intIdx, 2, pParameter.Name & StringTable.sw(28815))

                        GoTo Finish
                    Case 2 'Output
                        ' The output need not exist yet. Its path is converted only to classify
                        ' the target, and here the converted text is not written back to the
                        ' value.
                        strDirectory = m_pArguments.GetAsText
                        If strDirectory.Contains(StringTable.sw(28454)) Then
                            strDirectory = FileTypeResolver.ETG_ConvertPathToETSFormat(strDirectory)
                        End If
                        ' An empty classification means the target kind is unknown, so no schema
                        ' is built for it.
                        Dim strParentDirectory As String = FileTypeResolver.ETG_GetFileType(strDirectory)
                        If strParentDirectory = String.Empty Then GoTo Finish

                        ' The output schema comes from input parameter 0. If no input is set yet,
                        ' the output keeps its current definition.
                        Dim pGPParam1 As IGPParameter = paramvalues.Element(0)
                        Dim pGPValue1 As IGPValue = m_pGPUtilities.UnpackGPValue(pGPParam1)
                        If pGPValue1.IsEmpty() Then GoTo Finish
                        Dim pDETable As IDETable = m_pGPUtilities.DecodeDETable(pGPValue1)
                        ' The same decoded object is viewed as a feature class so its shape type
                        ' can be copied to the output.
                        Dim pDEFeatureClass As IDEFeatureClass = pDETable

                        Dim pFieldsEdit As IFieldsEdit = pDETable.Fields
                        ' The input's fields are cloned so that building the output schema cannot
                        ' change the input's field set.
                        Dim pClone As IClone = CType(pFieldsEdit, ESRI.ArcGIS.esriSystem.IClone)
                        Dim pClonedFieldsEdit As IFieldsEdit = CType(pClone.Clone, ESRI.ArcGIS.Geodatabase.IFieldsEdit)
                        Dim pFields As IFields = Nothing

                        ' Each of the two recognised target kinds gets fields from its own
                        ' builder. Any other kind gets an error, and Exit For stops validation, so
                        ' parameter 3 is not checked on that pass.
                        Select Case strParentDirectory
                            Case StringTable.sw(27872)
                                pFields = FileTypeResolver.ETG_CreateFeatFields(CType(pClonedFieldsEdit, IFields))
                            Case StringTable.sw(27891)
                                pFields = FileTypeResolver.ETG_CreateGDBFeatFields(CType(pClonedFieldsEdit, IFields))
                            Case Else
                                pMessages.ReplaceError(intIdx, 2, pParameter.DisplayName & StringTable.sw(30458))
                                Exit For
                        End Select

                        ' If a builder returns Nothing, the unchanged clone of the input fields
                        ' becomes the output schema.
                        If Not pFields Is Nothing Then pClonedFieldsEdit = pFields

                        ' The output value is cloned, given the input's shape type and the new
                        ' fields, then packed back into the user's parameter. This lets the dialog
                        ' show the output schema before Execute runs.
                        pClone = CType(m_pArguments, ESRI.ArcGIS.esriSystem.IClone)
                        Dim pGPValue2 As IGPValue = CType(pClone.Clone, IGPValue)
                        Dim pDEFeatureClass2 As IDEFeatureClass = CType(pGPValue2, ESRI.ArcGIS.Geodatabase.IDEFeatureClass)
                        pDEFeatureClass2.ShapeType = pDEFeatureClass.ShapeType
                        Dim pDETable2 As IDETable = pDEFeatureClass2
                        pDETable2.Fields = pClonedFieldsEdit
                        pGPValue2 = pDETable2
                        m_pGPUtilities.PackGPValue(pGPValue2, pGPParameter)
                End Select
Finish:
            Next

            Return pMessages
        Catch ex As Exception
            ' Any exception adds one error containing Err.Description and returns it alongside the
            ' messages gathered so far.
            pMessages.AddError(2, StringTable.sw(28942) & Err.Description & StringTable.sw(28949))
            Return pMessages
        End Try
    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pParameter As IGPParameter : Dim pInputFeatureClass As IFeatureClass = Nothing
        Dim pTin As ITin = Nothing : Dim pInputBoolean As IGPBoolean : Dim pOutputTin As IFeatureClass
        Dim strOutputTin As String : Dim pSetting As IGeoProcessorSettings

        Try
            ' The core engine is created on first use and kept in WindowInterop, so later runs
            ' reuse the same instance.
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass 'Initialize the Class...

            'in_features: (GPFeatureLayer)
            ' A local holds this run's values, so the definitions Validate uses stay in the field.
            Dim m_paramvalues As IArray = paramvalues : pParameter = m_paramvalues.Element(0) : m_pArguments = pParameter.Value
            ' A value passed as a variable is unpacked to the value it holds. Every parameter
            ' below repeats this step before it is read.
            Dim pGPVariable As IGPVariable = TryCast(m_pArguments, IGPVariable)
            If Not pGPVariable Is Nothing Then m_pArguments = m_pGPUtilities.UnpackGPValue(m_pArguments)
            Dim pQueryFilter As IQueryFilter = Nothing
            m_pGPUtilities.DecodeFeatureLayer(m_pArguments, pInputFeatureClass, pQueryFilter)

            'dem_surface: (GPTinLayer)
            pParameter = m_paramvalues.Element(1) : m_pArguments = pParameter.Value
            pGPVariable = TryCast(m_pArguments, IGPVariable)
            If Not pGPVariable Is Nothing Then m_pArguments = m_pGPUtilities.UnpackGPValue(m_pArguments)
            ' A TIN dataset is opened only if it exists; a TIN layer is decoded to reach its
            ' dataset. Without a TIN an error is added and the tool stops.
            Select Case m_pArguments.DataType.Name
                Case StringTable.sw(28804)
                    If m_pGPUtilities.Exists(m_pArguments) = True Then pTin = CType(m_pGPUtilities.OpenDataset(m_pArguments), ESRI.ArcGIS.Geodatabase.ITin)
                Case StringTable.sw(28783)
                    pTin = CType(m_pGPUtilities.DecodeLayer(m_pArguments), ESRI.ArcGIS.Carto.ITinLayer).Dataset
                Case Else
                    message.AddError(2, pParameter.Name & StringTable.sw(29011))
                    Exit Sub
            End Select
            ' This catches a TIN dataset that does not exist, which leaves pTin as Nothing, as
            ' well as a layer that returns no dataset.
            If pTin Is Nothing Then
                message.AddError(2, pParameter.Name & StringTable.sw(29011))
                Exit Sub
            End If

            'output_features: (DEFeatureClass)
            pParameter = m_paramvalues.Element(2) : m_pArguments = pParameter.Value
            pGPVariable = TryCast(m_pArguments, IGPVariable)
            If Not pGPVariable Is Nothing Then m_pArguments = m_pGPUtilities.UnpackGPValue(m_pArguments)
            ' The output path is captured before any delete, because it is what the core engine
            ' receives.
            strOutputTin = m_pArguments.GetAsText
            ' The environment manager is read as settings only to check OverwriteOutput.
            pSetting = CType(envMgr, IGeoProcessorSettings)
            ' For an existing output, overwrite on gives a warning and deletes the old data before
            ' the run. Overwrite off gives an error and the tool stops before the engine is
            ' called.
            If m_pGPUtilities.Exists(m_pArguments) Then
                If pSetting.OverwriteOutput Then
                    message.AddWarning(strOutputTin & StringTable.sw(29070))
                    m_pGPUtilities.Delete(m_pArguments)
                Else : message.AddError(2, strOutputTin & StringTable.sw(29133))
                    Exit Sub
                End If
            End If

            'preserve_shape: (GPBoolean)
            pParameter = m_paramvalues.Element(3) : m_pArguments = pParameter.Value
            pGPVariable = TryCast(m_pArguments, IGPVariable)
            If Not pGPVariable Is Nothing Then m_pArguments = m_pGPUtilities.UnpackGPValue(m_pArguments)
            ' The direct cast expects the unpacked value to be an IGPBoolean.
            pInputBoolean = CType(m_pArguments, ESRI.ArcGIS.Geoprocessing.IGPBoolean)
            Dim bolPreserveShape As Boolean = pInputBoolean.Value
            Dim strOutputMsgs As String = String.Empty

            'Call core routine.
            LogFile.ET_WriteLogEntry(StringTable.sw(29319), Me.IGPFunction_DisplayName, True)
            ' The engine returns the created feature class, or Nothing on failure. On failure,
            ' strOutputMsgs carries its text into the error message.
            pOutputTin = WindowInterop.CoreEngine.FeaturesTo3DEsriTin(pInputFeatureClass, pTin, strOutputTin, bolPreserveShape, strOutputMsgs)
            ' Both outcomes write two log entries. Only the first carries the tool's display name
            ' with the True flag.
            If pOutputTin Is Nothing Then
                message.AddError(2, StringTable.sw(29330) & Me.IGPFunction_DisplayName & strOutputMsgs)
                LogFile.ET_WriteLogEntry(StringTable.sw(29365), Me.IGPFunction_DisplayName, True)
                LogFile.ET_WriteLogEntry(StringTable.sw(29376), StringTable.sw(29445), False)
            Else
                LogFile.ET_WriteLogEntry(StringTable.sw(29448), Me.IGPFunction_DisplayName, True)
                LogFile.ET_WriteLogEntry(StringTable.sw(29376), StringTable.sw(29445), False)
            End If
        Catch ex As Exception
            ' Any exception during Execute becomes a single error naming the tool and
            ' Err.Description. Messages added earlier stay in place.
            message.AddError(2, Me.IGPFunction_DisplayName & StringTable.sw(30517) & Err.Description)
        End Try
    End Sub

End Class
