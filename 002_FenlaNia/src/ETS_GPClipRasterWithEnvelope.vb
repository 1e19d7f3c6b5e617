' Defines an ArcGIS geoprocessing tool that clips an input raster, given as a layer or a dataset,
' to a rectangular envelope and writes the result as a new raster dataset. ParameterInfo declares
' four parameters in a fixed order: input raster, output raster, an optional geodataset, and a
' required envelope. Validate and Execute both read the parameters by position, so that order must
' be kept. Validate runs as values change: it resolves paths, checks the pixel type and output
' name, and fills the envelope from the optional dataset unless the user has edited the envelope.
' It also packs an output description carrying that extent back into the output parameter. Execute
' frees the output name, converts the raster to integer when needed, has the core engine clip it,
' then builds pyramids and writes log entries.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geoprocessing
Imports System.Reflection
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.DataSourcesFile
Imports App

Public Class ETS_GPClipRasterWithEnvelope
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

    ''' <summary>
    ''' Value of the parameter currently being handled. Validate and Execute overwrite it at each
    ''' step, so it carries no meaning between calls.
    ''' </summary>
    Dim m_inputVal As ESRI.ArcGIS.Geodatabase.IGPValue
    ''' <summary>
    ''' Parameter definitions, built on the first Validate call and reused afterwards. Validate
    ''' walks its Count, so its order matches paramvalues.
    ''' </summary>
    Dim m_paramInfoArray As ESRI.ArcGIS.esriSystem.IArray
    ''' <summary>
    ''' Shared helper used to unpack, open, check, pack and validate geoprocessing values.
    ''' </summary>
    Dim m_gpUtils As ESRI.ArcGIS.Geoprocessing.GPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilitiesClass
    Dim m_DEUtilities As ESRI.ArcGIS.Geoprocessing.IDEUtilities = New ESRI.ArcGIS.Geoprocessing.DEUtilitiesClass
    ''' <summary>
    ''' The last optional-dataset value seen by Validate, compared by reference so the extent is
    ''' refilled only when that value object changes.
    ''' </summary>
    Dim m_lastObject As ESRI.ArcGIS.Geodatabase.IGPValue = Nothing
    ''' <summary>
    ''' Also used as the tool label in Execute's log entries and error messages.
    ''' </summary>
    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            'the name of the function as displayed in the toolbox
            Return "Clip Raster with Envelope"

        End Get
    End Property

    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            'use the function factory to access this tool
            Return NameFactory.bd(12)

        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get

            Return 5070

        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            'searchs for the tool help file in the similary directory as the assembly dll
            Return My.Application.Info.DirectoryPath & StringTable.GetString(28457)

        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get

            Return StringTable.GetString(36041)

        End Get
    End Property

    ''' <summary>
    ''' The scripting identifier of the tool, distinct from the display name shown above.
    ''' </summary>
    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            'name of the tool
            Return "ClipRastertoEnvelope_ets"

        End Get
    End Property

    ''' <summary>
    ''' Returning Nothing lets the framework use its default tool dialog.
    ''' </summary>
    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID

        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' No custom renderer is supplied for any parameter.
    ''' </summary>
    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    ''' <summary>
    ''' The licence answer comes from the shared generator form. The two version strings are passed
    ''' for it to fill and are then ignored.
    ''' </summary>
    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed

        ' Created at most once and kept on WindowInterop, so later calls and other tools reuse the
        ' same instance.
        If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New ETS30_100.STE_GenFR

        Dim aVersion As String = String.Empty
        Dim eVersion As String = String.Empty

        If WindowInterop.GeneratorForm.IsLicensed(aVersion, eVersion) Then Return True

        Return False


    End Function

    ''' <summary>
    ''' A new array is built on every call. Positions 0 to 3 are what Validate and Execute index, so
    ''' adding or reordering parameters means updating both. Any exception while building yields
    ''' Nothing.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get

            Try
                Dim [paramArray] As IArray = New ESRI.ArcGIS.esriSystem.Array
                'this is an input parameter
                'provide 1 input datatype

                Dim InputLayerParam As IGPParameterEdit = New GPParameter

                'In geoprocessing and Python a raster dataset and raster layer 
                'are interchangeable as input
                InputLayerParam.DataType = New DERasterDatasetType
                InputLayerParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPRasterLayerType
                ' The default value is an empty raster dataset element; Validate resolves the real
                ' layer or dataset.
                InputLayerParam.Value = New DERasterDataset
                InputLayerParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                InputLayerParam.DisplayName = "Input Raster Dataset"
                InputLayerParam.Enabled = True
                InputLayerParam.Name = "in_raster"
                InputLayerParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                [paramArray].Add(InputLayerParam)

                'nect parameter
                InputLayerParam = New GPParameter
                ' The output is described as a raster dataset element; Validate later replaces its
                ' value with a clone that carries the clip extent and one band.
                InputLayerParam.DataType = New DERasterDatasetType
                InputLayerParam.Value = New DERasterDataset
                InputLayerParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                InputLayerParam.DisplayName = "Output Raster Dataset"
                InputLayerParam.Enabled = True
                InputLayerParam.Name = "out_raster"
                InputLayerParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                [paramArray].Add(InputLayerParam)

                'third param is an optional dataset whose extent can be used
                InputLayerParam = New GPParameter

                ' Any geodataset is accepted here; only its extent and spatial reference are used,
                ' to seed parameter 3 and to compare with the raster.
                InputLayerParam.DataType = New DEGeoDatasetType
                InputLayerParam.Value = New DELayer
                InputLayerParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                InputLayerParam.DisplayName = "in_features"
                InputLayerParam.Enabled = True
                InputLayerParam.Name = "in_features"
                InputLayerParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                [paramArray].Add(InputLayerParam)

                'create the extent Parameter
                InputLayerParam = New GPParameter
                ' The clip rectangle itself; Execute reads only this parameter to decide where to
                ' clip.
                InputLayerParam.DataType = New GPEnvelopeType
                InputLayerParam.Value = New GPEnvelope
                InputLayerParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                InputLayerParam.DisplayName = "extent"
                InputLayerParam.Enabled = True
                InputLayerParam.Name = "extent"
                InputLayerParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Links the extent to in_features so the framework treats it as dependent on that
                ' parameter; the actual filling of the envelope happens in Validate.
                InputLayerParam.AddDependency("in_features")
                [paramArray].Add(InputLayerParam)
                Return [paramArray]
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Starts from the framework's own messages, one per parameter index. Each pass of the loop
    ''' then replaces the message at that index with tool-specific errors or warnings. Values
    ''' computed at earlier indexes feed later ones.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim arrayOfParameters As IGPParameter
        Dim param As IGPParameter
        Dim theGpMessages As ESRI.ArcGIS.Geodatabase.IGPMessages = New GPMessages
        Dim i As Integer
        Dim rOutput As ESRI.ArcGIS.Geodatabase.IGPValue

        'pull Raster dataset from Input Parameter (paramvalues.Element(0)

        Dim inputRaster As IRaster
        Dim inputRasterDataset As IRasterDataset2 = Nothing
        Dim inputRasterLayer As IRasterLayer = Nothing
        Dim rasterDataSet As IDataset
        Dim pixelType As Short
        Dim rasterErrorMessage As String
        Dim dontNeedSref As IGPParameter

        inputRaster = Nothing
        rasterDataSet = Nothing
        dontNeedSref = Nothing
        Dim theSRef As ESRI.ArcGIS.Geometry.ISpatialReference = Nothing
        Dim theRasterExtent As IEnvelope = Nothing
        Dim theRasterExtentSRef As ISpatialReference = Nothing
        Dim theInGeoDataset As ESRI.ArcGIS.Geodatabase.IDEGeoDataset = Nothing

        Try

            ' Lazily caches the definitions so InternalValidate and the loop bound see the same
            ' four parameters.
            If Me.m_paramInfoArray Is Nothing Then m_paramInfoArray = ParameterInfo
            'get messages from parameter values
            theGpMessages = m_gpUtils.InternalValidate(m_paramInfoArray, paramvalues, updateValues, True, envMgr)

            ' Order matters: index 0 sets theSRef, which index 2 compares against. Index 1 sets
            ' theInGeoDataset and dontNeedSref, which index 3 needs to pack the derived output.
            For i = 0 To m_paramInfoArray.Count - 1
                arrayOfParameters = m_paramInfoArray.Element(i)
                param = paramvalues.Element(i)
                'Retrieve the value of input parameter
                m_inputVal = m_gpUtils.UnpackGPValue(param)

                Dim pmessage As ESRI.ArcGIS.Geodatabase.IGPMessage = theGpMessages.GetMessage(i)

                ' Empty value check
                If Not m_inputVal.IsEmpty() Then
                    If i = 0 Then
                        Dim inputRasterStr As String
                        inputRasterStr = m_inputVal.GetAsText()

                        If m_gpUtils.Exists(m_inputVal) Then
                            ' resolve a relative name to its full name from the toc.
                            If inputRasterStr.Contains(StringTable.GetString(28454)) Then
                                inputRasterStr = FileTypeResolver.ETG_ConvertPathToETSFormat(inputRasterStr)
                                m_inputVal.SetAsText(inputRasterStr)
                            End If

                            ' The data type name picks the route: a layer is opened through the
                            ' helper, a dataset yields its full raster. Any other type leaves
                            ' inputRaster Nothing.
                            If m_inputVal.DataType.Name = StringTable.GetString(30779) Then
                                inputRasterLayer = DirectCast(m_gpUtils.OpenDataset(m_inputVal), ESRI.ArcGIS.Carto.IRasterLayer)
                                inputRaster = RasterHelpers.ETG_OpenRasterFromLayer(inputRasterLayer)

                            ElseIf m_inputVal.DataType.Name = StringTable.GetString(30806) Then
                                inputRasterDataset = m_gpUtils.OpenDataset(m_inputVal)
                                inputRaster = inputRasterDataset.CreateFullRaster()

                            End If

                            ' The pixel type is returned through the ByRef argument. A code of 99
                            ' turns this parameter's message into an error.
                            rasterErrorMessage = RasterHelpers.ETG_GetPixelType(inputRaster, pixelType)
                            ' Kept only for the spatial reference comparison when the optional
                            ' dataset is handled at index 2.
                            If inputRaster IsNot Nothing Then theSRef = DirectCast(inputRaster, ESRI.ArcGIS.DataSourcesRaster.IRasterProps).SpatialReference

                            Select Case pixelType
                                Case 99
                                    theGpMessages.ReplaceError(i, 2, arrayOfParameters.Name & StringTable.GetString(30837))
                            End Select

                        Else
                            ' not an existing dataset: take its extent and spatial reference
                            theInGeoDataset = m_inputVal
                            ' A value that does not exist yet is read as a data element for its
                            ' extent and spatial reference.
                            theRasterExtent = theInGeoDataset.Extent
                            theRasterExtentSRef = theInGeoDataset.SpatialReference

                        End If

                    ElseIf i = 1 Then
                        ' Remembers the output parameter so index 3 can pack the derived output
                        ' description into it.
                        dontNeedSref = paramvalues.Element(i)

                        Dim outputname, errormessage, outputWorkspace As String
                        Dim promptForDelete As Boolean
                        ' All four are passed by reference and filled by the name check.
                        outputname = String.Empty : outputWorkspace = String.Empty : errormessage = String.Empty : promptForDelete = False
                        Dim _outputRaster As String = m_inputVal.GetAsText()
                        If _outputRaster.Contains(StringTable.GetString(28454)) Then
                            _outputRaster = FileTypeResolver.ETG_ConvertPathToETSFormat(_outputRaster)
                            m_inputVal.SetAsText(_outputRaster)
                        End If

                        ' The helper splits the path into workspace and name and returns a status
                        ' string. The first status leaves the framework message untouched, the
                        ' second is reported as an invalid workspace, and any other text is
                        ' appended to the parameter name as the error.
                        Dim validResult As String = RasterFileUtils.ETG_IsValidRasterName(_outputRaster, outputWorkspace, outputname, errormessage, promptForDelete, True)
                        Select Case validResult

                            Case StringTable.GetString(30084)

                            Case StringTable.GetString(30089)
                                theGpMessages.ReplaceError(i, 2, "Invalid Output Workspace.")

                            Case Else
                                theGpMessages.ReplaceError(i, 2, arrayOfParameters.Name & " -" & validResult)

                        End Select

                        ' Cloning lets index 3 change the extent and band count on a copy, which
                        ' is then packed back as the output value.
                        Dim theClone As ESRI.ArcGIS.esriSystem.IClone = m_inputVal
                        theInGeoDataset = theClone.Clone()

                    ElseIf i = 2 Then

                        Dim _inputDatasetStr As String
                        _inputDatasetStr = m_inputVal.GetAsText()
                        If m_gpUtils.Exists(m_inputVal) Then
                            If _inputDatasetStr.Contains(StringTable.GetString(28454)) Then
                                _inputDatasetStr = FileTypeResolver.ETG_ConvertPathToETSFormat(_inputDatasetStr)
                                m_inputVal.SetAsText(_inputDatasetStr)
                            End If
                            ' The same value object as in the previous call means the envelope was
                            ' already derived from it, so the extent is not reset on every
                            ' validation pass.
                            If m_lastObject Is m_inputVal Then
                                Continue For
                            End If
                            m_lastObject = m_inputVal
                            Dim extentParam As ESRI.ArcGIS.Geoprocessing.IGPParameter
                            ' The envelope is fetched by fixed position 3, so it must stay the
                            ' fourth parameter.
                            extentParam = paramvalues.Element(3)
                            ' Altered means the user has edited the envelope. Their values are
                            ' kept and never overwritten from the dataset.
                            If extentParam.Altered Then
                                Continue For
                            End If
                            'Get the envelope of the dataset
                            If m_gpUtils.IsDatasetType(m_inputVal) Then
                                Dim geoDataset As IGeoDataset
                                geoDataset = m_gpUtils.OpenDataset(m_inputVal)

                                ' set extent from inputs.
                                Dim gpEnvelope2 As ESRI.ArcGIS.Geoprocessing.IGPEnvelope = New ESRI.ArcGIS.Geoprocessing.GPEnvelope
                                ' The dataset extent is wrapped in a new GP envelope and packed
                                ' into parameter 3 as its value.
                                gpEnvelope2.Extent = geoDataset.Extent
                                Dim aGPValue As ESRI.ArcGIS.Geodatabase.IGPValue = gpEnvelope2
                                m_gpUtils.PackGPValue(aGPValue, extentParam)
                                'check warning messages from extent dialog when input changes.
                                'revalidate paramter 3 because it really isn't until you set the varpptype string that
                                'the datatype from input features is set.  Make sure that the extent envelop tool has
                                'default values now.

                                Dim earlierMessages As ESRI.ArcGIS.Geodatabase.IGPMessages = theGpMessages
                                ' Validation is rerun so the message for parameter 3 reflects the
                                ' newly packed envelope. This rebuilds every message, including
                                ' those already customised in this pass.
                                theGpMessages = m_gpUtils.InternalValidate(m_paramInfoArray, paramvalues, updateValues, True, envMgr)
                                ' Restores the earlier indexes' tool-specific messages. At i = 2,
                                ' messages 0 and 1 are copied back from the set held before the
                                ' rerun.
                                For k As Integer = 0 To i - 1
                                    theGpMessages.Replace(k, earlierMessages.GetMessage(k))
                                Next
                                ' A spatial reference that differs from the input raster's only
                                ' raises a warning; the tool can still run.
                                If SpatialFunctions.ET_CompareSrefs(theSRef, geoDataset.SpatialReference) Then
                                    ' good to go.
                                Else
                                    theGpMessages.ReplaceWarning(i, StringTable.GetString(36240))
                                End If
                            Else
                                theGpMessages.ReplaceError(i, 2, arrayOfParameters.Name & StringTable.GetString(36454))
                            End If
                        ElseIf Not m_lastObject Is m_inputVal Then
                            m_lastObject = m_inputVal
                            Dim extentParam As ESRI.ArcGIS.Geoprocessing.IGPParameter
                            extentParam = paramvalues.Element(3)

                            If (Not extentParam.Altered) Then
                                'Get the envelope of the dataset
                                Dim _inputDataset As IDEGeoDataset = m_gpUtils.UnpackGPValue(m_inputVal)

                                Dim gpEnvelope2 As ESRI.ArcGIS.Geoprocessing.IGPEnvelope = New ESRI.ArcGIS.Geoprocessing.GPEnvelope
                                gpEnvelope2.Extent = _inputDataset.Extent
                                Dim aGPValue As ESRI.ArcGIS.Geodatabase.IGPValue = gpEnvelope2
                                m_gpUtils.PackGPValue(aGPValue, extentParam)
                                Dim earlierMessages As ESRI.ArcGIS.Geodatabase.IGPMessages = theGpMessages
                                ' Same rerun and restore of messages as in the branch above, so
                                ' only this parameter and the ones after it take new messages.
                                theGpMessages = m_gpUtils.InternalValidate(m_paramInfoArray, paramvalues, updateValues, True, envMgr)
                                For k As Integer = 0 To i - 1
                                    theGpMessages.Replace(k, earlierMessages.GetMessage(k))
                                Next
                                If SpatialFunctions.ET_CompareSrefs(theSRef, _inputDataset.SpatialReference) Then
                                    ' good to go.
                                Else
                                    theGpMessages.ReplaceWarning(i, StringTable.GetString(36240))
                                End If
                            End If
                        End If
                    ElseIf i = 3 Then
                        ' Without a data element from the earlier passes there is nothing to
                        ' attach the extent to, so no output description is derived.
                        If theInGeoDataset Is Nothing Then Continue For

                        'dimension as theGPEnvelope envelope
                        Dim theGPEnv As ESRI.ArcGIS.Geoprocessing.IGPEnvelope
                        theGPEnv = m_inputVal
                        If theGPEnv Is Nothing Then Continue For

                        ' An empty envelope leaves the output parameter as validation already set
                        ' it.
                        If theGPEnv.Extent.IsEmpty Then Continue For

                        ' The clip extent is written onto the cloned element, so the output
                        ' describes the clipped area rather than the full raster.
                        theInGeoDataset.Extent = theGPEnv.Extent
                        Dim outputDataset As IDataElement

                        Dim theRasterDataElem As IDERasterDataset = theInGeoDataset
                        ' The output is described as single-band before being packed into the
                        ' output parameter held in dontNeedSref.
                        theRasterDataElem.BandCount = 1
                        outputDataset = theRasterDataElem
                        'set output
                        rOutput = outputDataset
                        m_gpUtils.PackGPValue(rOutput, dontNeedSref)
                    Else

                        ' Applies to any parameter past the fourth: its text is converted to
                        ' Double, and values below zero are reported as errors.
                        Dim fromValue As Double = m_inputVal.GetAsText
                        Dim minimum As Double = 0

                        If fromValue < minimum Then
                            theGpMessages.ReplaceError(i, 2, (arrayOfParameters.DisplayName) & StringTable.GetString(32761))
                        End If

                    End If

                End If

            Next

            ' The messages are returned per parameter index, as the framework expects.
            Return theGpMessages
        Catch

            ' Any exception shows a message box and adds one general error rather than
            ' propagating, so the dialog still gets a message set.
            Dim response As MsgBoxResult = MsgBox(Err.Description)
            theGpMessages.AddError(2, "There is an error with one of the input values" & Err.Description & "Please check your Inputs and try again.")
            Return theGpMessages
        End Try

    End Function

    ''' <summary>
    ''' Reads parameters 0, 1 and 3 by position. Errors are reported through message rather than
    ''' thrown, and any exception is caught at the end with its description added.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Try
            Dim passed As Boolean
            Dim theSref As ESRI.ArcGIS.Geometry.ISpatialReference = Nothing
            Dim theClipEnvelope As IEnvelope = Nothing

            ' The core engine is created once and shared through WindowInterop, like the generator
            ' form in IsLicensed.
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_Core

            'a local array holds the run's values; the class wide definitions stay for Validate.
            Dim m_paramInfoArray As ESRI.ArcGIS.esriSystem.IArray = paramvalues

            Dim parameter As IGPParameter

            'Process:get the raster from the Layer
            parameter = m_paramInfoArray.Element(0)
            m_inputVal = parameter.Value

            'Process:this code will ensure it is a true type
            If TypeOf m_inputVal Is IGPVariable Then
                m_inputVal = m_gpUtils.UnpackGPValue(m_inputVal)
            End If
            Dim inputRaster As IRaster = Nothing
            Dim inputRasterDataset As IRasterDataset2 = Nothing
            Dim ipInputRasterLayer As IRasterLayer = Nothing

            ' Same layer-or-dataset routing as Validate. Any other type records an error and
            ' leaves inputRaster Nothing.
            If m_inputVal.DataType.Name = StringTable.GetString(30779) Then
                ipInputRasterLayer = m_gpUtils.OpenDataset(m_inputVal)
                inputRaster = RasterHelpers.ETG_OpenRasterFromLayer(ipInputRasterLayer)
            ElseIf m_inputVal.DataType.Name = StringTable.GetString(30806) Then
                inputRasterDataset = m_gpUtils.OpenDataset(m_inputVal)
                inputRaster = inputRasterDataset.CreateFullRaster()
            Else
                message.AddError(2, parameter.Name & StringTable.GetString(29011))

            End If

            'Process:Verify Output Raster name
            parameter = m_paramInfoArray.Element(1)
            m_inputVal = parameter.Value
            'this code will ensure it is a true type
            If TypeOf m_inputVal Is IGPVariable Then
                m_inputVal = m_gpUtils.UnpackGPValue(m_inputVal)
            End If

            Dim outputRasterName As String = m_inputVal.GetAsText
            Dim outputname, errormessage, outputWorkspace As String
            Dim promptForDelete As Boolean
            outputname = String.Empty : outputWorkspace = String.Empty : errormessage = String.Empty : promptForDelete = False
            Dim outputRaster As IRasterDataset
            ' Uses the same helper and status strings as Validate, but here the statuses also
            ' decide whether clipping may go ahead.
            Dim validResult As String = RasterFileUtils.ETG_IsValidRasterName(outputRasterName, outputWorkspace, outputname, errormessage, promptForDelete, True)
            Select Case validResult

                Case StringTable.GetString(30084)


                ' For this status the dataset already at workspace and name is opened and deleted.
                ' Success rewrites validResult to the accepted status, so the check below lets the
                ' run continue.
                Case StringTable.GetString(30089)
                    outputRaster = RasterHelpers.ETG_OpenRasterDataset(outputWorkspace, outputname)
                    If outputRaster Is Nothing Then
                        validResult = StringTable.GetString(30255) & outputRasterName
                        message.AddError(2, validResult)
                    Else
                        passed = RasterFileUtils.ETG_DeleteTempRaster(outputRaster)
                        If passed Then
                            validResult = StringTable.GetString(30084)
                        Else
                            validResult = StringTable.GetString(30255) & outputRasterName
                            message.AddError(2, validResult)
                        End If
                    End If
                Case Else
                    message.AddError(2, validResult)
            End Select
            ' Any status other than the accepted one ends the run without clipping. The reason was
            ' already added to message in the cases above.
            If validResult <> StringTable.GetString(30084) Then Exit Sub


            'grab extent
            parameter = m_paramInfoArray.Element(3)
            m_inputVal = parameter.Value
            'this code will ensure it is a true type
            If TypeOf m_inputVal Is IGPVariable Then
                m_inputVal = m_gpUtils.UnpackGPValue(m_inputVal)
            End If
            Dim theGPEnv As ESRI.ArcGIS.Geoprocessing.IGPEnvelope
            ' An empty envelope leaves theClipEnvelope Nothing, and Nothing is what the engine
            ' then receives.
            If Not m_inputVal.IsEmpty Then
                theGPEnv = m_inputVal
                theClipEnvelope = theGPEnv.Extent
            End If

            Dim messagelevel As String = String.Empty
            Dim tempCacheDirectory, tempRasterName As String

            'Write entry log
            passed = LogFile.ET_WriteLogEntry(StringTable.GetString(29319), DisplayName, True)

            Dim NewRasterDataset As IRasterDataset2 = Nothing

            Dim ChangeDatatype As IRasterDataset2 = Nothing

            Dim pyramidsExts As ESRI.ArcGIS.DataSourcesRaster.IRasterPyramid2
            Dim pyramids As ESRI.ArcGIS.DataSourcesRaster.IRasterPyramid

            'Process: If not integer then change raster 
            If GridUtilities.ETG_NeedToChangeType(inputRaster) Then
                tempCacheDirectory = LicenseChecks.cc()
                tempRasterName = RasterFileUtils.ETG_GetTempRasterName("tempiblue", "")
                If GridUtilities.ETG_CanChangeType(inputRaster, 0, StringTable.GetString(30923), 0, 0) Then
                    ChangeDatatype = GridUtilities.ETG_ChangeDataType(inputRaster, tempCacheDirectory, tempRasterName, "tempiblue", StringTable.GetString(30923), False, False, DisplayName, "Int")
                    ' redefine inputs.
                    inputRaster = Nothing
                    ' The full raster is taken from the converted dataset, and the temporary
                    ' dataset is deleted after the clip.
                    inputRaster = ChangeDatatype.CreateFullRaster
                End If
            End If

            ' process:find clip area
            NewRasterDataset = WindowInterop.CoreEngine.ClipRasterWithEnvelope(inputRaster, theClipEnvelope, outputWorkspace, outputname, errormessage, messagelevel)
            ' The temporary converted dataset is deleted right after the clip, whether or not the
            ' clip produced a dataset.
            If ChangeDatatype IsNot Nothing Then passed = RasterFileUtils.ETG_DeleteTempRaster(ChangeDatatype)

            ' A missing result adds an error that includes the engine's message text, writes the
            ' exit log entries and stops before pyramids are built.
            If NewRasterDataset Is Nothing Then
                message.AddError(2, "Could not add output Raster from tool. " & DisplayName & messagelevel)
                LogFile.ET_WriteLogEntry("Exiting with Errors", DisplayName, True)
                LogFile.ET_WriteLogEntry(StringTable.GetString(29376), StringTable.GetString(29445), False)
                Return
            End If

            ' The leading two characters of the ArcGIS version select which pyramid interface is
            ' used. Either way, pyramids are created only when not already present.
            If Left(SpatialFunctions.ET_GetArcGISVersion, 2) = StringTable.GetString(30290) Then
                pyramidsExts = NewRasterDataset
                If pyramidsExts.Present = False Then
                    pyramidsExts.Create()
                End If
            Else
                pyramids = NewRasterDataset
                If pyramids.Present = False Then
                    pyramids.Create()
                End If
            End If

            ' Completion is logged only after the output exists and its pyramids have been
            ' handled.
            passed = LogFile.ET_WriteLogEntry("Completed", DisplayName, True)
            LogFile.ET_WriteLogEntry(StringTable.GetString(29376), StringTable.GetString(29445), False)

        Catch
            ' Any failure is reported as one error combining the tool name, a string-table message
            ' and the exception description.
            message.AddError(2, DisplayName & StringTable.GetString(29463) & Err.Description)

        End Try
    End Sub

End Class
