' Wraps a slope calculation as an ArcGIS geoprocessing tool with three parameters, read by index:
' an input raster dataset or layer, an output raster, and a slope unit chosen from two coded
' strings. The framework reads ParameterInfo to build the dialog, calls Validate while the user
' edits values, and calls Execute to run the tool. Validate and Execute share the pParams and
' pParam fields. Validate fills pParams from ParameterInfo only while it is Nothing, and Execute
' overwrites it with the runtime values. Execute opens the input and, when needed, converts its
' data type through a temporary raster. It passes the raster to the core engine's SlopeRaster,
' deletes the temporary raster, builds pyramids on the result, and writes start and end entries to
' the log.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports App
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Carto

''' <summary>
''' Implements IGPFunction so the geoprocessing framework can describe, validate and run the tool
''' through the members below.
''' </summary>
Public Class ETS_GPRasterSlope
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
    ''' <summary>
    ''' Holds parameter definitions when Validate fills it, or the runtime values after Execute
    ''' assigns it. Once it is set, later Validate calls reuse it instead of rebuilding it from
    ''' ParameterInfo.
    ''' </summary>
    Private pParams As IArray = Nothing
    ''' <summary>
    ''' Scratch slot for the value currently being examined. Each parameter step in Validate and
    ''' Execute overwrites it.
    ''' </summary>
    Private pParam As IGPValue = Nothing

    ''' <summary>
    ''' Shared helper for the internal validation, unpacking, packing, existence checks and dataset
    ''' opening used by Validate and Execute.
    ''' </summary>
    Private pGPUtils As GPUtilities = New GPUtilities


    Sub New()

    End Sub
    ''' <summary>
    ''' IGPFunction.DisplayName implementation
    ''' </summary>
    Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ET_GPRasterSlope_DisplayName
        End Get
    End Property
    ''' <summary>
    ''' IGPFunction.FullName implementation
    ''' </summary>
    Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(NameFactory.bd(49), IName)
        End Get
    End Property
    ''' <summary>
    ''' IGPFunction.HelpContext implementation
    ''' </summary>
    Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            ' Fixed topic number passed to the framework together with the help file path below.
            HelpContext = 5030
        End Get
    End Property
    ''' <summary>
    ''' IGPFunction.HelpFile implementation
    ''' </summary>
    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The subfolder constant is joined directly to the application directory with no
            ' separator added, so it has to carry its own leading separator for the path to
            ' resolve.
            HelpFile = My.Application.Info.DirectoryPath & ET_Geoprocessing_SubDir & "\" & ET_GPRasterSlope_Help
        End Get
    End Property
    ''' <summary>
    ''' IGPFunction.MetadataFile implementation
    ''' </summary>
    Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            MetadataFile = ET_GPRasterSlope_Metadata
        End Get
    End Property
    ''' <summary>
    ''' IGPFunction.Name implementation
    ''' </summary>
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Name = ET_GPRasterSlope_Name
        End Get
    End Property
    ''' <summary>
    ''' IGPFunction.DialogCLSID implementation
    ''' </summary>
    Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the framework to show its standard parameter dialog.
            DialogCLSID = Nothing
        End Get
    End Property
    ''' <summary>
    ''' IGPFunction.GetRenderer implementation
    ''' </summary>
    Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No custom renderer is supplied for any parameter.
        GetRenderer = Nothing
    End Function
    ''' <summary>
    ''' IGPFunction.IsLicensed implementation
    ''' </summary>
    Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        Dim strMsg As String
        Dim strSupplier As String

        ' The generator form is shared through WindowInterop and created only on the first call.
        ' Later calls reuse the same instance.
        If (WindowInterop.GeneratorForm Is Nothing) Then
            WindowInterop.GeneratorForm = New ETS30_100.STE_GenFRClass
        End If

        strMsg = String.Empty
        strSupplier = String.Empty

        ' The tool counts as licensed only when the generator form's IsLicensed returns True. The
        ' two strings are not read after the call.
        If WindowInterop.GeneratorForm.IsLicensed(strMsg, strSupplier) = True Then
            Return True
        End If

        Return False
    End Function
    ''' <summary>
    ''' IGPFunction.ParameterInfo implementation
    ''' </summary>
    Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' The array is rebuilt on every read. Any exception makes the property return Nothing.
            Try
                Dim pArray As IArray
                Dim pGPParamEdit As IGPParameterEdit
                Dim pGPCodedDomain As IGPCodedValueDomain

                pArray = New ESRI.ArcGIS.esriSystem.Array

                '0 - input raster
                pGPParamEdit = New GPParameter
                ' Only the last DataType assignment stays in effect, so the declared type is
                ' GPRasterLayerType, while the value starts as an empty DERasterDataset.
                pGPParamEdit.DataType = New DERasterDatasetType
                pGPParamEdit.DataType = New GPRasterLayerType
                pGPParamEdit.Value = New DERasterDataset
                pGPParamEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParamEdit.DisplayName = ET_GRID_2SameValues_TRUE_InGrid
                pGPParamEdit.Enabled = True
                ' Validate and Execute address parameters by position, so these three must stay in
                ' the order 0 input, 1 output, 2 unit.
                pGPParamEdit.Name = "InRaster"
                pGPParamEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pGPParamEdit)

                '1 - output raster
                pGPParamEdit = New GPParameter
                pGPParamEdit.DataType = New DERasterDatasetType()
                pGPParamEdit.Value = New DERasterDataset
                pGPParamEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pGPParamEdit.DisplayName = ET_Main_Slope_Slope_Title_Grid
                pGPParamEdit.Enabled = True
                pGPParamEdit.Name = "OutRaster"
                pGPParamEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pGPParamEdit)

                '2 - Slope unit
                pGPParamEdit = New GPParameter
                pGPParamEdit.DataType = New GPStringType
                pGPParamEdit.Value = New GPString
                pGPParamEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParamEdit.DisplayName = ET_Main_Slope_Slope_Unit_Label
                pGPParamEdit.Enabled = True
                pGPParamEdit.Name = "SlopeUnit"
                pGPParamEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Each code uses the same constant as both value and label. GetAsText in Execute
                ' therefore returns exactly the constant it compares against.
                pGPCodedDomain = New GPCodedValueDomain
                pGPCodedDomain.AddStringCode(ET_Main_Slope_Slope_Unit_Degree, ET_Main_Slope_Slope_Unit_Degree)
                pGPCodedDomain.AddStringCode(ET_Main_Slope_Slope_Unit_Ratio, ET_Main_Slope_Slope_Unit_Ratio)
                pGPParamEdit.Domain = pGPCodedDomain
                pArray.Add(pGPParamEdit)

                ParameterInfo = pArray
            Catch
                ParameterInfo = Nothing
            End Try

        End Get
    End Property
    ''' <summary>
    ''' IGPFunction.Validate implementation
    ''' </summary>
    Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        ' Runs the framework's own checks first, then walks the parameters by index. Index 0 opens
        ' the input to read its extent and spatial reference and to check its pixel type. Index 1
        ' checks the output name and writes back an output description. That description carries
        ' the extent and spatial reference captured at index 0 in the same pass, so the loop order
        ' matters. If the input is empty, both stay Nothing.
        Dim iCount As Integer
        Dim pInGPParam As IGPParameter, pOutGPParam As IGPParameter, pSpatRef As ISpatialReference, pEnv As IEnvelope, pGeoDS As IGeoDataset
        Dim pDERaster As IDERasterDataset
        Dim strErrorMessage, strTempName, strTempPathName, strTempLayerName, strValueIs As String
        Dim pGPMessage As IGPMessage
        Dim bIsSpatialJoin As Boolean
        Dim pInRasterDS As IRasterDataset2, pInRasterLayer As IRasterLayer, pInRaster As IRaster
        Dim nPixelType As Short, pDEGeoDS As IDEGeoDataset
        Dim pClone As IClone, pDataElement As IDataElement, pOutValue As IGPValue

        Dim pGPFC As IFeatureClass = Nothing
        'create a new messages container.
        Dim pGPMessages As IGPMessages = New GPMessages
        Dim strMessage As String = String.Empty

        'reset local variables
        pInRasterDS = Nothing
        pInRasterLayer = Nothing
        pInRaster = Nothing
        pGeoDS = Nothing
        pEnv = Nothing
        pSpatRef = Nothing

        Try
            If pParams Is Nothing Then
                pParams = ParameterInfo()
            End If

            '***validate the input and output parameters.
            'pass pParams into the utility function that will call each parameter's internal validate.
            pGPMessages = pGPUtils.InternalValidate(pParams, paramvalues, updateValues, True, envMgr)

            ' Assumes paramvalues has at least as many elements as the definitions in pParams.
            For iCount = 0 To pParams.Count - 1
                pInGPParam = CType(pParams.Element(iCount), IGPParameter)

                'get the value that was passed through the user interface.
                pOutGPParam = CType(paramvalues.Element(iCount), IGPParameter)


                '########## get the corresponding geodatasets ##########

                'unpack the values to get to the specific values assigned by the user.
                pParam = pGPUtils.UnpackGPValue(pOutGPParam)

                'get the corresponding GPMessage for processing.
                pGPMessage = pGPMessages.GetMessage(iCount)

                ' Empty values get no checks and produce no output description.
                If Not pParam.IsEmpty() Then
                    Select Case iCount
                        Case 0 'Need to check pixel type
                            strValueIs = pParam.GetAsText
                            ' An input that already exists is opened for real. Otherwise its
                            ' extent and spatial reference are taken from the data element
                            ' description in the else branch.
                            If pGPUtils.Exists(pParam) = True Then

                                ' A path carrying the temporary indicator is rewritten into the
                                ' tool's own format and stored back into the value. The message
                                ' returned by SetAsText is not used.
                                If strValueIs.Contains(ET_TempIndicator) = True Then
                                    strValueIs = FileTypeResolver.ETG_ConvertPathToETSFormat(strValueIs)
                                    Dim pTextMessage As IGPMessage = pParam.SetAsText(strValueIs)
                                End If

                                ' The type name picks the opening route. If it matches neither
                                ' name, pInRaster stays Nothing, the Extent read below throws, and
                                ' the catch block reports it as a validation error.
                                If pParam.DataType.Name = ESRI_RasterLayerName Then
                                    pInRasterLayer = CType(pGPUtils.OpenDataset(pParam), IRasterLayer)
                                    pInRaster = RasterHelpers.ETG_OpenRasterFromLayer(pInRasterLayer)
                                ElseIf pParam.DataType.Name = ESRI_RasterDatasetName Then
                                    pInRasterDS = CType(pGPUtils.OpenDataset(pParam), IRasterDataset2)
                                    pInRaster = pInRasterDS.CreateFullRaster
                                End If

                                pGeoDS = CType(pInRaster, IGeoDataset)
                                pEnv = pGeoDS.Extent
                                pSpatRef = pGeoDS.SpatialReference

                                '**** Check raster pixel type ***
                                strMessage = RasterHelpers.ETG_GetPixelType(pInRaster, nPixelType)

                                ' Codes of 9 or lower and the code 99 are rejected. For example, 9
                                ' raises the error and 10 passes.
                                If nPixelType <= 9 Or nPixelType = 99 Then  'need to convert
                                    'Error Channel
                                    pGPMessages.ReplaceError(iCount, 2, pInGPParam.Name & ET_GRID_MUST_BE_FLOAT_OR_INTEGER)
                                Else
                                    'Nothing to do, already a supported type
                                End If


                            Else
                                pDEGeoDS = CType(pParam, IDEGeoDataset)
                                pEnv = pDEGeoDS.Extent
                                pSpatRef = pDEGeoDS.SpatialReference
                            End If
                        Case 1 'Slope
                            strTempLayerName = String.Empty
                            strTempName = String.Empty
                            strTempPathName = String.Empty
                            bIsSpatialJoin = False
                            strErrorMessage = pParam.GetAsText

                            'The layer/dataset name is coming from a ArcCatalog connection
                            If strErrorMessage.Contains(ET_TempIndicator) = True Then
                                strErrorMessage = FileTypeResolver.ETG_ConvertPathToETSFormat(strErrorMessage)
                                pParam.SetAsText(strErrorMessage)
                            End If

                            ' Returns a status string and splits the name into path, short name
                            ' and full name. Only the plain valid grid status passes without an
                            ' error.
                            strValueIs = RasterFileUtils.ETG_IsValidRasterName(strErrorMessage, strTempPathName, strTempLayerName, strTempName, bIsSpatialJoin, True)

                            Select Case strValueIs 'The file name is not empty and contains no illegal characters
                                Case ET_MSG_VALID_RASTER_GRID
                                    'Nothing to do
                                Case ET_MSG_VALID_RASTER_TEMP_GRID
                                    ' A name reported as an existing temporary grid is flagged
                                    ' here. Execute deletes that dataset before writing.
                                    pGPMessages.ReplaceError(iCount, 2, ET_ERROR_RASTER_TEMP_NAME)
                                Case Else
                                    pGPMessages.ReplaceError(iCount, 2, pInGPParam.Name & ET_ERROR_RASTER_NAME & strValueIs)
                            End Select

                            ' The output value is cloned before editing, so the description
                            ' written back is a new object rather than the one just read.
                            pClone = CType(pParam, IClone)
                            pDEGeoDS = CType(pClone.Clone, IDEGeoDataset)
                            pDEGeoDS.Extent = pEnv
                            pDEGeoDS.SpatialReference = pSpatRef

                            pDERaster = CType(pDEGeoDS, IDERasterDataset)
                            ' The output is described as a single-band raster with the input's
                            ' extent and spatial reference.
                            pDERaster.BandCount = 1

                            pDataElement = CType(pDERaster, IDataElement)
                            pOutValue = CType(pDataElement, IGPValue)
                            ' Packing the edited clone back into the output parameter lets the
                            ' framework show the expected output schema.
                            pGPUtils.PackGPValue(pOutValue, pOutGPParam)

                        ' The unit needs no extra check because its coded domain already limits
                        ' the choice.
                        Case 2 'OK

                    End Select

                End If
            Next iCount

            'validate the GPMessages prior to returning them to the values.
            Validate = pGPMessages

        Catch ex As Exception
            ' Any exception becomes one error appended to the messages collected so far.
            ' Err.Description carries the exception's text.
            pGPMessages.AddError(2, _strMsg_GP_ValidateError1 & Err.Description & _strMsg_GP_ValidateError2)
            Validate = pGPMessages
        End Try
    End Function
    ''' <summary>
    ''' IGPFunction.Execute implementation
    ''' </summary>
    Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        ' Reads the three values by index, checks and prepares the output name, and maps the unit
        ' to a percent flag. It converts the input type if needed, runs SlopeRaster, removes any
        ' temporary raster, and builds pyramids. Problems are reported as severity 2 errors on the
        ' message object.
        Dim gpParam As IGPParameter
        Dim strMessage As String
        Dim pInRasterDS As IRasterDataset2, pInRasterLayer As IRasterLayer, pInRaster As IRaster, pOutRasterDS As IRasterDataset2

        'reset local variables
        pInRasterLayer = Nothing
        pInRaster = Nothing
        pInRasterDS = Nothing

        Try
            ' The core engine is shared through WindowInterop and created only once.
            If (WindowInterop.CoreEngine Is Nothing) Then
                WindowInterop.CoreEngine = New ETS30_100.ETS_Core
            End If

            ' From here, pParams holds runtime values, and the Validate calls that follow reuse
            ' them.
            pParams = paramvalues

            '0 - 'input raster
            gpParam = pParams.Element(0)
            pParam = gpParam.Value
            ' Values bound to model variables are unpacked first. Direct values are used as they
            ' are.
            If TryCast(pParam, IGPVariable) Is Nothing Then
                'Do nothing
            Else
                pParam = pGPUtils.UnpackGPValue(pParam)
            End If

            If pParam.DataType.Name = ESRI_RasterLayerName Then
                pInRasterLayer = CType(pGPUtils.OpenDataset(pParam), IRasterLayer)

                pInRaster = RasterHelpers.ETG_OpenRasterFromLayer(pInRasterLayer)
            ElseIf pParam.DataType.Name = ESRI_RasterDatasetName Then
                pInRasterDS = CType(pGPUtils.OpenDataset(pParam), IRasterDataset2)
                pInRaster = pInRasterDS.CreateFullRaster
            Else
                message.AddError(2, gpParam.Name & _strMsg_Generic_NotBoundToDataObject)
            End If

            '1 - output raster
            gpParam = pParams.Element(1)
            pParam = gpParam.Value
            If TypeOf pParam Is IGPVariable Then
                pParam = pGPUtils.UnpackGPValue(pParam)
            End If

            'Slope
            Dim strFileNameSlope As String = pParam.GetAsText

            Dim strFileNameSlopePath, strFileNameSlopeName, strFileNameSlopeNameShort, strSlopeUnits As String

            strFileNameSlopePath = String.Empty
            strFileNameSlopeNameShort = String.Empty
            strFileNameSlopeName = String.Empty

            Dim bIsSpatialJoin As Boolean = False

            ' Repeats the name check from Validate, because Execute can run without a fresh
            ' validation.
            strMessage = RasterFileUtils.ETG_IsValidRasterName(strFileNameSlope, strFileNameSlopePath, strFileNameSlopeNameShort, strFileNameSlopeName, bIsSpatialJoin, True)

            Dim pOutRaster As IRasterDataset
            ' A valid grid name goes straight on. A temporary grid is opened and deleted so that
            ' SlopeRaster can write under that name. Any other status string is itself the error
            ' text.
            If strMessage = ET_MSG_VALID_RASTER_GRID Then
                'Do nothing
            ElseIf strMessage = ET_MSG_VALID_RASTER_TEMP_GRID Then
                pOutRaster = RasterHelpers.ETG_OpenRasterDataset(strFileNameSlopePath, strFileNameSlopeNameShort)

                If pOutRaster Is Nothing Then
                    strMessage = _strMsg_Generic_UnableToOpenDataset & strFileNameSlope
                    message.AddError(2, strMessage)
                Else
                    ' The flag variable is reused to hold whether the deletion succeeded.
                    bIsSpatialJoin = RasterFileUtils.ETG_DeleteTempRaster(pOutRaster)
                    If bIsSpatialJoin = False Then
                        strMessage = _strMsg_Generic_UnableToOpenDataset & strFileNameSlope
                        message.AddError(2, strMessage)
                    Else
                        'Restore to normal
                        strMessage = ET_MSG_VALID_RASTER_GRID
                    End If
                End If
            Else
                message.AddError(2, strMessage)
            End If

            '2 - Slope unit
            gpParam = pParams.Element(2)
            pParam = gpParam.Value
            If TryCast(pParam, IGPVariable) Is Nothing Then
                'Do nothing
            Else
                pParam = pGPUtils.UnpackGPValue(pParam)
            End If

            strSlopeUnits = pParam.GetAsText
            Dim bAsPercent As Boolean

            ' Only the degree constant gives degrees. Any other text, including the ratio choice,
            ' sets bAsPercent to True.
            If strSlopeUnits = ET_Main_Slope_Slope_Unit_Degree Then
                bAsPercent = False
            Else
                bAsPercent = True
            End If

            'Output raster
            Dim strSuffix As String
            ' Passed to SlopeRaster and used in the error text if no output comes back.
            strSuffix = String.Empty

            '******************************

            Dim bLogEntry As Boolean = LogFile.ET_WriteLogEntry(_strMsg_Generic_Started, DisplayName, True)

            pOutRasterDS = Nothing
            Dim pTempRasterDS As IRasterDataset2 = Nothing

            'Make sure in raster is in correct type
            If GridUtilities.ETG_NeedToChangeType(pInRaster) Then
                '2. Out file path details
                Dim strPath, strName As String
                strPath = LicenseChecks.cc()
                strName = RasterFileUtils.ETG_GetTempRasterName(ET_Raster_Conversion_IntegerPrefix, "")

                If GridUtilities.ETG_CanChangeType(pInRaster, 0, ET_Raster_Conversion_IntegerDescr, 0, 0) Then
                    pOutRasterDS = GridUtilities.ETG_ChangeDataType(pInRaster, strPath, strName, ET_Raster_Conversion_IntegerPrefix, ET_Raster_Conversion_IntegerDescr, False, False, DisplayName, ET_Raster_Conversion_IntegerLog)
                    ' The old raster reference is released before it is replaced by the full
                    ' raster of the converted copy.
                    pInRaster = Nothing
                    pInRaster = pOutRasterDS.CreateFullRaster

                    'the temp file is cleaned up after the slope step
                    pTempRasterDS = pOutRasterDS
                End If
            End If


            pOutRasterDS = WindowInterop.CoreEngine.SlopeRaster(pInRaster, strFileNameSlopePath, strFileNameSlopeNameShort, strFileNameSlopeName, bAsPercent, strSuffix)

            'clean up the temp file
            If pTempRasterDS IsNot Nothing Then
                ' The input reference is dropped before the temporary dataset it was made from is
                ' deleted.
                pInRaster = Nothing
                bIsSpatialJoin = RasterFileUtils.ETG_DeleteTempRaster(pTempRasterDS)
            End If

            ' A missing result ends the run with an error and closing log entries, and pyramids
            ' are skipped.
            If pOutRasterDS Is Nothing Then
                message.AddError(2, _strMsg_Generic_Output_NotCreated2 & DisplayName & strSuffix)
                bLogEntry = LogFile.ET_WriteLogEntry(_strMsg_Generic_NoOutput, DisplayName, True)
                bLogEntry = LogFile.ET_WriteLogEntry(General.LogSeparator, _strMsg_Generic_LogEnd, False)
                Exit Sub
            End If

            ' Calculate all the pyramids
            Dim pPyramid As IRasterPyramid2, pPyramidOld As IRasterPyramid
            ' The first two characters of the version string choose between IRasterPyramid2 and
            ' IRasterPyramid. Either way, pyramids are created only when none are present.
            If Left(SpatialFunctions.ET_GetArcGISVersion(), 2) = ET_ArcGISVersion93 Then
                pPyramid = CType(pOutRasterDS, IRasterPyramid2)
                If pPyramid.Present = False Then
                    pPyramid.Create()
                End If
            Else
                pPyramidOld = CType(pOutRasterDS, IRasterPyramid)
                If pPyramidOld.Present = False Then
                    pPyramidOld.Create()
                End If
            End If

            ' A success entry is followed by the separator that closes this run's block in the
            ' log.
            bLogEntry = LogFile.ET_WriteLogEntry(_strMsg_Generic_Success & vbCrLf, DisplayName, True)
            bLogEntry = LogFile.ET_WriteLogEntry(General.LogSeparator, _strMsg_Generic_LogEnd, False)

        Catch ex As Exception
            ' Any exception is reported as one error prefixed with the tool's display name.
            message.AddError(2, DisplayName & _strMsg_GP_ExecuteError1 & Err.Description)
        End Try
    End Sub

End Class
