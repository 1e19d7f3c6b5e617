' Defines a geoprocessing tool that takes a TIN, given either as a TIN dataset or as a TIN layer,
' and hands it to a shared core engine that writes a point feature class carrying an aspect text
' field. The framework reads ParameterInfo for the two parameters, calls Validate while the user
' edits them, and calls Execute to run the tool. Validate caches the parameter definitions in a
' field on first use and reshapes the output value into a point schema. Execute resolves the input
' to an ITin, handles an existing output according to the overwrite setting, runs the engine and
' logs the outcome.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports App
Imports esriGeodatabase = ESRI.ArcGIS.Geodatabase
Imports esriGeoprocessing = ESRI.ArcGIS.Geoprocessing
Imports esriSystem = ESRI.ArcGIS.esriSystem

Public Class ETS_GPAspectFromEsriTIN
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

    ''' <summary>
    ''' Scratch holder for whichever parameter value is being examined; Validate and Execute
    ''' overwrite it for each parameter in turn, so it carries no meaning between calls.
    ''' </summary>
    Private m_inputInTin As IGPValue = Nothing
    ''' <summary>
    ''' Parameter definitions built from ParameterInfo on the first Validate call and reused on
    ''' every later call, so they are created once per tool instance.
    ''' </summary>
    Private m_paramvalues As IArray = Nothing
    Private m_gpUtilities As esriGeoprocessing.GPUtilities = New esriGeoprocessing.GPUtilities

#Region "IGPFunction Members"

    Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return My.Resources.Strings.GPAsFrES
        End Get
    End Property

    Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return NameFactory.bd(37)
        End Get
    End Property

    Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 5030
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            Return My.Application.Info.DirectoryPath & My.Resources.Strings.ET_Tooltips
        End Get
    End Property

    Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return My.Resources.Strings.ET_GPDistributionEsriTIN_XML
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return My.Resources.Strings.GPASFESN
        End Get
    End Property

    Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    ''' <summary>
    ''' Delegates the license check to the shared generator form, creating that form on first use;
    ''' resName and resCheck go in empty and whatever they hold afterwards is not used here.
    ''' </summary>
    Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        Dim resName As String
        Dim resCheck As String

        'make sure the ET_EngineObject is instantiated
        If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New ETS30_100.STE_GenFR
        resName = String.Empty : resCheck = String.Empty
        If WindowInterop.GeneratorForm.IsLicensed(resName, resCheck) Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Builds a fresh array of two required definitions each time it is read: index 0 is the input
    ''' TIN and index 1 is the output feature class. Validate and Execute address parameters by
    ''' these positions, so reordering them here breaks both. Any exception yields Nothing.
    ''' </summary>
    Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                Dim paramvars As IArray = New esriSystem.ArrayClass
                Dim parameter As IGPParameterEdit

                'inTin
                parameter = New GPParameterClass
                parameter.DataType = New DETinType
                parameter.DataType = New GPTinLayerType
                ' The default value is an empty TIN dataset element, so an unset parameter reads
                ' as empty and Validate skips its custom checks.
                parameter.Value = New DETin
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = My.Resources.Strings.GPvlrESTIN
                parameter.Enabled = True
                parameter.Name = My.Resources.Strings.GPvlrESTINN
                parameter.ParameterType = esriGeoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                paramvars.Add(parameter)

                'fCover
                parameter = New GPParameterClass
                ' Declared as a general feature class here; Validate later narrows the value to
                ' points with an aspect field.
                parameter.DataType = New DEFeatureClassType
                parameter.Value = New DEFeatureClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                parameter.DisplayName = My.Resources.Strings.GPAsFrPoint
                parameter.Enabled = True
                parameter.Name = My.Resources.Strings.GPAsFrPointN
                parameter.ParameterType = esriGeoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                paramvars.Add(parameter)

                Return paramvars

            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the framework's standard validation against the cached definitions, then adds
    ''' tool-specific checks per parameter. Messages are indexed by parameter position, so
    ''' ReplaceError(i, ...) overrides the result for parameter i only. With two definitions the
    ''' loop runs for i = 0 (input) and i = 1 (output); an empty value leaves its standard message
    ''' untouched.
    ''' </summary>
    Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim fcInput As IFeatureClass = Nothing
        Dim pGPMessage As IGPMessage
        Dim gpMessages As IGPMessages = New GPMessages

        Dim ST_tinpath As String = String.Empty


        Try
            If m_paramvalues Is Nothing Then
                m_paramvalues = ParameterInfo
            End If

            ' Standard checks run first and produce one message per parameter; the custom checks
            ' below can only replace those messages, not add parameters.
            gpMessages = m_gpUtilities.InternalValidate(m_paramvalues, paramvalues, updateValues, True, envMgr)

            Dim pParam As IGPParameter
            Dim pGPValue As IGPParameter
            Dim i As Integer = 0
            For i = 0 To m_paramvalues.Count - 1
                pParam = m_paramvalues.Element(i)
                pGPValue = paramvalues.Element(i)
                ' Unpacking turns a variable or reference into its underlying value before its
                ' type, text or existence is tested.
                m_inputInTin = m_gpUtilities.UnpackGPValue(pGPValue)

                pGPMessage = gpMessages.GetMessage(i)

                If Not m_inputInTin.IsEmpty Then
                    Select Case i
                        Case 0 'in esri TIN

                            ' The type check runs only for an input that exists; for a missing
                            ' input the standard message from InternalValidate stands.
                            If m_gpUtilities.Exists(m_inputInTin) Then

                                'check if catalog path contains "''"If found strip one 
                                Dim strInDS As String = m_inputInTin.GetAsText
                                If strInDS.Contains(g_ET.ETs.ETS) Then
                                    'strip one "'"
                                    strInDS = FileTypeResolver.ETG_FileNameWithoutQuotes(strInDS)

                                    ' Writing the stripped text back into the unpacked value makes
                                    ' the type check below work on the cleaned path.
                                    m_inputInTin.SetAsText(strInDS)
                                End If
                                'Check catalog path design regarding DE VB object requirement:
                                'This code fails if m_pGPValue is an other object than a string containing a catalog path like $$Datasetname$$
                                'if m_pGPValue is a layer object No exception is thrown

                                If m_inputInTin.DataType.Name = My.Resources.Strings.gpGPTinLayerType _
                                    Or m_inputInTin.DataType.Name = My.Resources.Strings.gpDETinType Then
                                Else
                                    ' Only the TIN layer and TIN dataset type names pass; any
                                    ' other type turns parameter 0's message into an error with
                                    ' code 2.
                                    gpMessages.ReplaceError(i, 2, pParam.Name & My.Resources.Strings.GPAsFrSPnv)
                                End If
                            End If
                        ' Nothing is rejected for the output; instead its value is rebuilt so the
                        ' output's shape and fields are known before the tool runs.
                        Case 1 'out featureClass covering theme
                            Dim outPath As String = m_inputInTin.GetAsText
                            If outPath.Contains(g_ET.ETs.ETS) Then
                                'strip one "'"
                                outPath = FileTypeResolver.ETG_FileNameWithoutQuotes(outPath)
                            End If
                            ' A schema is attached only when a feature class name can be taken
                            ' from the path; an empty name leaves the value as entered.
                            Dim outFile As String = FileTypeResolver.ET_GetFeatureClassNameFromPath(outPath)
                            If outFile <> String.Empty Then
                                Dim qFieldsEdit As IFieldsEdit = Nothing
                                Dim qFields As IFields = New esriGeodatabase.FieldsClass
                                If qFields IsNot Nothing Then qFieldsEdit = CType(qFields, IFieldsEdit)
                                ' FindField returns -1 when no field has the name, and that case
                                ' adds the aspect field as a string field.
                                Dim lFieldIdx As Int64 = qFieldsEdit.FindField(My.Resources.Strings.FNASPECT)
                                If lFieldIdx = -1 Then
                                    ' couldn't find field so add it
                                    Dim tmpFieldEdit1 As IFieldEdit = New Field
                                    tmpFieldEdit1.Name = My.Resources.Strings.FNASPECT
                                    tmpFieldEdit1.Type = esriFieldType.esriFieldTypeString
                                    qFieldsEdit.AddField(tmpFieldEdit1)
                                End If

                                ' The value is cloned and the clone reshaped, leaving the unpacked
                                ' original unchanged; the cast expects a DE feature class, and any
                                ' other object lands in the Catch below.
                                Dim outGPVar As IClone = CType(m_inputInTin, IClone)
                                Dim pDEFC As IDEFeatureClass = CType(outGPVar.Clone, IDEFeatureClass)
                                pDEFC.ShapeType = esriGeometryType.esriGeometryPoint
                                Dim pDE As IDETable = pDEFC
                                pDE.Fields = qFieldsEdit
                                Dim outDEVal As IGPValue = CType(pDE, IGPValue)

                                ' Packing writes the point-shaped element with its field list back
                                ' into the parameter the framework passed in, which is how the
                                ' reshaped schema replaces the entered value.
                                Call m_gpUtilities.PackGPValue(outDEVal, pGPValue)
                            End If

                    End Select

                End If

            Next i

            Return gpMessages

        Catch ex As Exception
            ' Any exception returns the messages gathered so far plus one error carrying the
            ' exception text.
            gpMessages.AddError(2, My.Resources.Strings.GPFnVldError & Err.Description & ".")
            Return gpMessages
        End Try


    End Function

    ''' <summary>
    ''' Reads the live parameter values in the order ParameterInfo defines, resolves the input to an
    ''' ITin, checks the output location and then calls the engine. Each failure path adds an error
    ''' to message and returns without throwing.
    ''' </summary>
    Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim tin As ITin = Nothing
        Dim outFeatureCover As IFeatureClass
        Dim pGPParam As IGPParameter
        Dim outFeatureClass As IFeatureClass = Nothing

        Try
            'make sure the ET_Core is instantiated
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_Core

            ' A local holds this run's values, so the definitions Validate keeps stay in the field.
            Dim m_paramvalues As IArray = paramvalues
            Dim pGPVar As IGPVariable

            'parameter 0 is inESRITIN and needs to be validated
            pGPParam = m_paramvalues.Element(0)
            m_inputInTin = pGPParam.Value

            ' A variable wraps its value, so unpacking is needed before the data type name can be
            ' tested below.
            pGPVar = TryCast(m_inputInTin, IGPVariable)
            If pGPVar IsNot Nothing Then
                m_inputInTin = m_gpUtilities.UnpackGPValue(m_inputInTin)
            End If
            ' A TIN dataset is opened only when its path exists. A TIN layer is decoded and its
            ' dataset taken. A missing dataset or any other type reports an error on parameter 0
            ' and the tool stops.
            Select Case m_inputInTin.DataType.Name
                Case My.Resources.Strings.gpDETinType
                    If m_gpUtilities.Exists(m_inputInTin) Then
                        Dim inDs As IDataset = m_gpUtilities.OpenDataset(m_inputInTin)
                        tin = CType(inDs, ITin)
                    Else
                        message.AddError(2, pGPParam.Name & My.Resources.Strings.GPasFrPnv)
                        Return
                    End If

                Case My.Resources.Strings.gpGPTinLayerType
                    Dim gPTinLayer As ITinLayer = m_gpUtilities.DecodeLayer(m_inputInTin)
                    tin = gPTinLayer.Dataset

                Case Else
                    message.AddError(2, pGPParam.Name & My.Resources.Strings.GPasFrPnv)
                    Return
            End Select

            'parameter 1 is outFeatureCover
            pGPParam = m_paramvalues.Element(1)
            m_inputInTin = pGPParam.Value
            ' The output value is unwrapped the same way as the input before its text and
            ' existence are read.
            If TypeOf (m_inputInTin) Is IGPVariable Then m_inputInTin = m_gpUtilities.UnpackGPValue(m_inputInTin)
            Dim outFeatureCoverName As String = m_inputInTin.GetAsText
            Dim envm As IGeoProcessorSettings = envMgr
            ' An existing output is deleted with a warning when the environment allows
            ' overwriting; otherwise the run stops with an error before the engine is called.
            If m_gpUtilities.Exists(m_inputInTin) Then
                If envm.OverwriteOutput Then
                    message.AddWarning(outFeatureCoverName & My.Resources.Strings.ET_WarningOutputAlreadyExisted)
                    m_gpUtilities.Delete(m_inputInTin)
                Else
                    message.AddError(2, outFeatureCoverName & My.Resources.Strings.ET_ErrorOutputAlreadyExisted)
                    Return
                End If
            End If

            '-------------------------------------------------------------------------------
            ' perform operation
            Dim errorReport As String = String.Empty
            '-------------------------------------------------------------------------------
            'Log start of execution
            LogFile.ET_WriteLogEntry(My.Resources.Strings.ET_LogStartExecScriptMsg, DisplayName, True)

            ' The engine returns the created feature class, or Nothing with a reason placed in
            ' errorReport; that text is appended to the error reported below.
            outFeatureCover = WindowInterop.CoreEngine.AspectFromEsriTin(tin, outFeatureCoverName, errorReport)
            If outFeatureCover Is Nothing Then
                message.AddError(2, My.Resources.Strings.GPAsFrErrExecFailed & DisplayName & errorReport)
                ' A failed run still writes the end and finished log entries, the finished one
                ' marked with the failure text.
                LogFile.ET_WriteLogEntry(My.Resources.Strings.ET_LogEnd, DisplayName, True)
                LogFile.ET_WriteLogEntry(My.Resources.Strings.ET_LogFinished, My.Resources.Strings.GPAsFrErrExecFailed, False)
                Return
            End If
            LogFile.ET_WriteLogEntry(My.Resources.Strings.ET_LogSucceeded, DisplayName, True)
            LogFile.ET_WriteLogEntry(My.Resources.Strings.ET_LogFinished, My.Resources.Strings.ET_GeneralSucceeded, False)

        Catch ex As Exception
            ' Unexpected exceptions become a single error built from the display name and
            ' exception text; nothing is rethrown, and no end or finished log entry is written on
            ' this path.
            Dim strmsg As String = DisplayName & My.Resources.Strings.GPasFrExErrorTIN & Err.Description
            message.AddError(2, strmsg)

        End Try

    End Sub

#End Region


End Class
