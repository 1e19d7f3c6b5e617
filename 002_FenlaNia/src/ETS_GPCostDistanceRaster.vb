' Defines an ArcGIS geoprocessing tool that passes a point feature class, an input raster, an
' output raster location and an optional number to the shared core engine's CostDistanceRaster,
' then builds pyramids on the result. ParameterInfo fixes the four parameters in order, and
' Validate and Execute both address them by index 0 to 3, so that order must not change. Validate
' caches the parameter definitions in pParams, reads extent and spatial reference from whichever
' inputs are filled, and copies them onto the output parameter. Execute re-reads the values,
' deletes an existing output of the same name and then runs the engine.
' WindowInterop.GeneratorForm and WindowInterop.CoreEngine are shared objects that are created on
' first use and reused afterwards.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports App

''' <summary>
''' Every member is Private, so the geoprocessing framework reaches it only through the IGPFunction
''' interface it implements.
''' </summary>
Public Class ETS_GPCostDistanceRaster
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

    ''' <summary>
    ''' Holds the value unpacked on the current loop pass in Validate and is overwritten on each
    ''' pass; Execute does not read it.
    ''' </summary>
    Private gpinputparams As IGPValue
    ''' <summary>
    ''' Cached parameter definitions, filled from ParameterInfo on the first Validate call and
    ''' reused after that; Execute declares its own local of the same name instead.
    ''' </summary>
    Private pParams As IArray
    ''' <summary>
    ''' A single GPUtilities instance, cast to IGPUtilities at each use, that handles unpacking,
    ''' existence checks, decoding and packing of values.
    ''' </summary>
    Private gputils As GPUtilities = New GPUtilities

    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return StringTable.sw(25835)
        End Get
    End Property
    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(NameFactory.bd(63), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property
    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 2080
        End Get
    End Property
    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help path is the application's install directory with a fixed table string
            ' appended, so the help file is looked up beside the running assembly.
            Return My.Application.Info.DirectoryPath & StringTable.sw(28457)
        End Get
    End Property
    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return StringTable.sw(34329)
        End Get
    End Property
    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return StringTable.sw(5380)
        End Get
    End Property
    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No parameter gets a custom renderer.
        Return Nothing
    End Function

    ''' <summary>
    ''' Creates the shared generator form on first call and returns whatever its IsLicensed check
    ''' reports; later calls reuse the same form.
    ''' </summary>
    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        If WindowInterop.GeneratorForm Is Nothing Then
            WindowInterop.GeneratorForm = New ETS30_100.STE_GenFR
        End If

        Dim sKey As String
        Dim sLicensee As String

        sLicensee = String.Empty
        sKey = String.Empty

        If CType(WindowInterop.GeneratorForm, ETS30_100._STE_GenFR).IsLicensed(sLicensee, sKey) = True Then
            Return True
        Else
            Return False
        End If
    End Function

    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo

        Get
            ' Any exception while building the definitions makes the property return Nothing
            ' instead of a partial array.
            Try

                Dim pParamArr As ESRI.ArcGIS.esriSystem.IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim pGPParam As IGPParameterEdit
                Dim pGpFcDomain As ESRI.ArcGIS.Geoprocessing.IGPFeatureClassDomain


                'Add input point features
                pGPParam = New GPParameter
                ' The domain limits the first parameter to point geometry, so layers of other
                ' geometry types are rejected by the framework's validation.
                pGpFcDomain = New GPFeatureClassDomain
                pGpFcDomain.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint)

                pGPParam.DataType = New GPFeatureLayerType
                pGPParam.Domain = CType(pGpFcDomain, ESRI.ArcGIS.Geodatabase.IGPDomain)
                pGPParam.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer
                pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParam.DisplayName = StringTable.sw(29521)
                pGPParam.Name = StringTable.sw(29548)
                pGPParam.Enabled = True
                pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArr.Add(pGPParam)

                'Add input raster
                pGPParam = New GPParameter

                pGPParam.DataType = New ESRI.ArcGIS.Geodatabase.DERasterDatasetType
                pGPParam.DataType = New GPRasterLayerType
                pGPParam.Value = New ESRI.ArcGIS.Geodatabase.DERasterDataset
                pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParam.DisplayName = StringTable.sw(34041)
                pGPParam.Enabled = True
                pGPParam.Name = StringTable.sw(34064)
                pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArr.Add(pGPParam)

                'Add output raster
                pGPParam = New GPParameter
                ' The output starts as an empty raster dataset element; Validate later fills in
                ' its extent, spatial reference and band count.
                pGPParam.DataType = New ESRI.ArcGIS.Geodatabase.DERasterDatasetType
                pGPParam.Value = New ESRI.ArcGIS.Geodatabase.DERasterDataset
                pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pGPParam.DisplayName = StringTable.sw(29998)
                pGPParam.Enabled = True
                pGPParam.Name = StringTable.sw(30025)
                pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArr.Add(pGPParam)


                'Add value
                pGPParam = New GPParameter
                ' Optional double; Execute treats a blank or non-numeric value as 0.
                pGPParam.DataType = New GPDoubleType
                pGPParam.Value = New GPDouble
                pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParam.DisplayName = StringTable.sw(34121)
                pGPParam.Enabled = True
                pGPParam.Name = StringTable.sw(34144)
                pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParamArr.Add(pGPParam)

                ' The order of the Add calls sets the indices that Validate's Select Case and
                ' Execute's Element calls depend on: 0 is the points, 1 the raster, 2 the output
                ' and 3 the number.
                ParameterInfo = pParamArr
            Catch
                ParameterInfo = Nothing
            End Try
        End Get

    End Property

    ''' <summary>
    ''' Runs the framework's standard validation first and then adds tool-specific checks on top of
    ''' it. The output parameter inherits the extent and spatial reference of the last filled input,
    ''' so the raster at index 1 wins over the points at index 0 whenever both are set.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim pPixelType As Short
        Dim vMessages As IGPMessages = New GPMessages, vMessage As IGPMessage
        Dim pParam, pInputParam As IGPParameter

        Dim pEnvelope As IEnvelope, pSpatialRef As ISpatialReference

        Dim pFClass As IFeatureClass
        Dim pGeoDS As IGeoDataset
        Dim pDEGeoDS As IDEGeoDataset
        Dim pRaster As IRaster, pRLayer As IRasterLayer, pRasterDS As IRasterDataset2

        Dim vErrMsg As String = String.Empty
        Dim pValDataset As IDataset
        pRasterDS = Nothing
        pRLayer = Nothing
        pRaster = Nothing
        pValDataset = Nothing
        pEnvelope = Nothing
        pSpatialRef = Nothing
        pFClass = Nothing

        ' set pParams
        Try

            ' Set pParams equal to the param values so that we can use the Output parameter object for it's name
            If pParams Is Nothing Then pParams = ParameterInfo

            ' InternalValidate returns one message per parameter, indexed like the parameters; the
            ' ReplaceError calls below overwrite the message at index i.
            vMessages = CType(gputils, IGPUtilities).InternalValidate(pParams, paramvalues, updateValues, True, envMgr)

            ' Check the parameters in pParams to see if there are values
            For i As Integer = 0 To pParams.Count - 1
                pParam = CType(pParams.Element(i), IGPParameter)
                pInputParam = CType(paramvalues.Element(i), IGPParameter)

                gpinputparams = CType(gputils, IGPUtilities).UnpackGPValue(pInputParam)
                vMessage = vMessages.GetMessage(i)

                ' Empty values are skipped, so pEnvelope and pSpatialRef keep whatever an earlier
                ' index set, or stay Nothing.
                If Not gpinputparams.IsEmpty Then
                    Select Case i
                        Case 0
                            If CType(gputils, IGPUtilities).Exists(gpinputparams) Then
                                Dim shapefilename As String
                                shapefilename = gpinputparams.GetAsText
                                ' Names containing this marker go through FileTypeResolver.ETG_ConvertPathToETSFormat
                                ' and are written back into the value, so later steps read the
                                ' resolved text.
                                If shapefilename.Contains(StringTable.sw(28454)) Then
                                    shapefilename = FileTypeResolver.ETG_ConvertPathToETSFormat(shapefilename)
                                    gpinputparams.SetAsText(shapefilename)
                                End If

                                ' DecodeFeatureLayer fills pFClass by reference; its extent and
                                ' spatial reference become the candidates for the output.
                                CType(gputils, IGPUtilities).DecodeFeatureLayer(gpinputparams, pFClass, Nothing)
                                pGeoDS = CType(pFClass, IGeoDataset)
                                pEnvelope = pGeoDS.Extent
                                pSpatialRef = pGeoDS.SpatialReference

                            End If
                        ' Runs after index 0, so a raster found here replaces the envelope and
                        ' spatial reference taken from the points.
                        Case 1
                            Dim InputGridName As String
                            InputGridName = gpinputparams.GetAsText

                            If CType(gputils, IGPUtilities).Exists(gpinputparams) Then
                                If InputGridName.Contains(StringTable.sw(28454)) Then
                                    InputGridName = FileTypeResolver.ETG_ConvertPathToETSFormat(InputGridName)
                                    vMessage = gpinputparams.SetAsText(InputGridName)
                                End If

                                ' The value's data type name chooses the path: a layer is opened
                                ' and its raster read out, while a dataset produces a full raster
                                ' directly.
                                If gpinputparams.DataType.Name = StringTable.sw(30779) Then
                                    pRLayer = CType(gputils, IGPUtilities).OpenDataset(gpinputparams)
                                    pRaster = RasterHelpers.ETG_OpenRasterFromLayer(pRLayer)
                                ElseIf gpinputparams.DataType.Name = StringTable.sw(30806) Then
                                    pRasterDS = CType(gputils, IGPUtilities).OpenDataset(gpinputparams)
                                    pRaster = pRasterDS.CreateFullRaster
                                End If

                                pGeoDS = CType(pRaster, IGeoDataset)
                                pEnvelope = pGeoDS.Extent
                                pSpatialRef = pGeoDS.SpatialReference

                                Dim vPXType As String = RasterHelpers.ETG_GetPixelType(pRaster, pPixelType)
                                ' The pixel type code from ETG_GetPixelType decides the error: for
                                ' example, a code of 9 or 99 turns this parameter's message into
                                ' an error, while 10 leaves it as it was.
                                If pPixelType <= 9 Or pPixelType = 99 Then
                                    vMessages.ReplaceError(i, 2, pParam.Name & StringTable.sw(34167))
                                End If
                            Else
                                ' A value that does not exist yet is read directly as a dataset
                                ' element, so its own extent and spatial reference are used
                                ' instead.
                                pDEGeoDS = CType(gpinputparams, IDEGeoDataset)
                                pEnvelope = pDEGeoDS.Extent
                                pSpatialRef = pDEGeoDS.SpatialReference
                            End If
                        Case 2
                            Dim pClone As IClone
                            Dim pOuputGridName As String
                            Dim pWorkspacePath As String
                            Dim pDatasetname As String
                            Dim vErrMsg1 As String
                            Dim vstr As String

                            pWorkspacePath = String.Empty
                            pDatasetname = String.Empty
                            vErrMsg1 = String.Empty

                            Dim vReplace As Boolean = False

                            pOuputGridName = gpinputparams.GetAsText
                            If pOuputGridName.Contains(StringTable.sw(28454)) Then
                                pOuputGridName = FileTypeResolver.ETG_ConvertPathToETSFormat(pOuputGridName)
                                vMessage = gpinputparams.SetAsText(pOuputGridName)
                            End If

                            ' Splits the output text into workspace path and dataset name by
                            ' reference and returns a status string that is compared against two
                            ' table strings below.
                            vstr = RasterFileUtils.ETG_IsValidRasterName(pOuputGridName, pWorkspacePath, pDatasetname, vErrMsg1, vReplace, True)

                            ' The first status means the name can be used as is; the second is
                            ' replaced by a fixed error; any other status is appended to the
                            ' parameter name as the error text.
                            If vstr = StringTable.sw(30084) Then

                            ElseIf vstr = StringTable.sw(30089) Then
                                vMessages.ReplaceError(i, 2, StringTable.sw(30102))
                            Else
                                vMessages.ReplaceError(i, 2, pParam.Name & StringTable.sw(30201) & vstr)
                            End If

                            ' Works on a clone of the value, sets the clone's extent and spatial
                            ' reference from the inputs, sets its band count to 1, and then
                            ' PackGPValue writes it back into the output entry of paramvalues.
                            pClone = CType(gpinputparams, IClone)
                            pDEGeoDS = CType(pClone.Clone, IDEGeoDataset)
                            pDEGeoDS.Extent = pEnvelope
                            pDEGeoDS.SpatialReference = pSpatialRef
                            Dim pDERasterDS As IDERasterDataset = CType(pDEGeoDS, IDERasterDataset)
                            pDERasterDS.BandCount = 1
                            Dim pdEDataSet As IDataElement = CType(pDERasterDS, IDataElement)
                            Dim pGPValueOutput As IGPValue = CType(pdEDataSet, IGPValue)
                            CType(gputils, IGPUtilities).PackGPValue(pGPValueOutput, pInputParam)
                        Case 3
                        'Do Nothing
                        Case 4
                    End Select
                End If
            Next
            Validate = vMessages
        Catch
            ' Any exception in the checks becomes one error that wraps Err.Description, and the
            ' messages gathered so far are still returned.
            vMessages.AddError(2, StringTable.sw(28942) & Err.Description & StringTable.sw(28949))
            Validate = vMessages
        End Try

    End Function

    ''' <summary>
    ''' Runs the tool on the values the framework supplies. Every failure path adds an error message
    ''' and returns early, so the engine is only called after both inputs are opened and the output
    ''' name is free.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim param As IGPParameter
        Dim pParFCLayer As IGPValue, pParInputRasterLayer As IGPValue

        Dim pFc As IFeatureClass = Nothing
        Dim pOutputRasterDataset As IRasterDataset2 = Nothing
        Dim pInputRasterLayer As IRasterLayer = Nothing
        Dim pInputRasterDataset As IRasterDataset2 = Nothing
        Dim pRasterSource As IRaster = Nothing

        'set pParams
        Try

            ' Creates the shared engine on the first run; later runs reuse it.
            If WindowInterop.CoreEngine Is Nothing Then
                WindowInterop.CoreEngine = New ETS30_100.ETS_Core
            End If

            ' A local pParams holds the param values, so the definitions Validate uses stay in the field
            Dim pParams As IArray = paramvalues

            ' Check the parameters in pParams to see if there are values
            param = CType(pParams.Element(0), IGPParameter)
            pParFCLayer = param.Value
            Dim ipfcl As IGPVariable
            ipfcl = TryCast(pParFCLayer, IGPVariable)

            ' Values supplied as variables are unpacked to their underlying value; direct values
            ' are used as they are. The same pattern repeats for each parameter below.
            If ipfcl IsNot Nothing Then pParFCLayer = CType(gputils, IGPUtilities).UnpackGPValue(pParFCLayer)
            CType(gputils, IGPUtilities).DecodeFeatureLayer(pParFCLayer, pFc, Nothing)


            param = CType(pParams.Element(1), IGPParameter)
            pParInputRasterLayer = param.Value
            Dim ipiprcl As IGPVariable
            ipiprcl = TryCast(pParInputRasterLayer, IGPVariable)
            If ipiprcl IsNot Nothing Then pParInputRasterLayer = CType(gputils, IGPUtilities).UnpackGPValue(pParInputRasterLayer)

            ' Same layer-or-dataset dispatch as in Validate; any other data type stops the run
            ' with an error before the output location is touched.
            If pParInputRasterLayer.DataType.Name = StringTable.sw(30779) Then
                pInputRasterLayer = CType(gputils, IGPUtilities).OpenDataset(pParInputRasterLayer)
                pRasterSource = RasterHelpers.ETG_OpenRasterFromLayer(pInputRasterLayer)
            ElseIf pParInputRasterLayer.DataType.Name = StringTable.sw(30806) Then
                pInputRasterDataset = CType(gputils, IGPUtilities).OpenDataset(pParInputRasterLayer)
                pRasterSource = pInputRasterDataset.CreateFullRaster
            Else
                message.AddError(2, param.Name & StringTable.sw(29011))
                Exit Sub
            End If

            param = CType(pParams.Element(2), IGPParameter)
            Dim pOutputGridname As IGPValue
            Dim vDeleteOutputName As Boolean
            pOutputGridname = param.Value
            Dim ipogn As IGPVariable
            ipogn = TryCast(pOutputGridname, IGPVariable)
            If ipogn IsNot Nothing Then pOutputGridname = CType(gputils, IGPUtilities).UnpackGPValue(pOutputGridname)
            Dim sGridname As String = pOutputGridname.GetAsText
            Dim OutWorkspacePath As String = String.Empty
            Dim OutDatasetName As String = String.Empty
            Dim vErrstr As String = String.Empty
            Dim vReplace As Boolean = False
            ' Produces OutWorkspacePath and OutDatasetName by reference, and these are what the
            ' engine writes to; sGridname itself is only used in messages.
            Dim vstr1 As String = RasterFileUtils.ETG_IsValidRasterName(sGridname, OutWorkspacePath, OutDatasetName, vErrstr, vReplace, True)
            If vstr1 = StringTable.sw(30084) Then
                'No error can use output name as is
            ElseIf vstr1 = StringTable.sw(30089) Then
                'already exists
                Dim pOutRasterDS As IRasterDataset = RasterHelpers.ETG_OpenRasterDataset(OutWorkspacePath, OutDatasetName)
                ' If the name is reported as existing but the dataset cannot be opened, the run
                ' stops rather than risk writing over it.
                If pOutRasterDS Is Nothing Then
                    vstr1 = StringTable.sw(30255) & sGridname
                    message.AddError(2, vstr1)
                    Exit Sub
                Else
                    'Delete the grid
                    vDeleteOutputName = RasterFileUtils.ETG_DeleteTempRaster(pOutRasterDS)
                    ' A failed delete also stops the run, so the engine never writes over a
                    ' dataset that is still present.
                    If vDeleteOutputName = False Then
                        vstr1 = StringTable.sw(30255) & sGridname
                        message.AddError(2, vstr1)
                        Exit Sub
                    Else
                        ' Marks the name as usable after a successful delete, matching the
                        ' no-error case above.
                        vstr1 = StringTable.sw(30084)
                    End If
                End If
            Else
                message.AddError(2, vstr1)
                Exit Sub
            End If

            param = CType(pParams.Element(3), IGPParameter)
            Dim pReclassValueSet As IGPValue
            pReclassValueSet = param.Value
            Dim ipura As IGPVariable
            ipura = TryCast(pReclassValueSet, IGPVariable)
            If ipura IsNot Nothing Then pReclassValueSet = CType(gputils, IGPUtilities).UnpackGPValue(pReclassValueSet)
            Dim value As Double
            ' Reads the optional number from its text form: for example, "12.5" gives 12.5, while
            ' a blank or non-numeric text gives 0.
            If IsNumeric(pReclassValueSet.GetAsText) Then
                value = CDbl(pReclassValueSet.GetAsText)
            Else
                value = 0
            End If

            Dim sProgressText As String = String.Empty

            ' Logs the start of the run under the tool's display name.
            LogFile.ET_WriteLogEntry(StringTable.sw(29319), DisplayName, True)
            ' The engine returns the new dataset or Nothing, and fills sProgressText, which is
            ' added to the error message when it fails.
            pOutputRasterDataset = WindowInterop.CoreEngine.CostDistanceRaster(pRasterSource, pFc, OutWorkspacePath, OutDatasetName, vErrstr, value, sProgressText)

            If pOutputRasterDataset Is Nothing Then
                message.AddError(2, StringTable.sw(29330) & DisplayName & sProgressText)
                LogFile.ET_WriteLogEntry(StringTable.sw(29365), DisplayName, True)
                LogFile.ET_WriteLogEntry(StringTable.sw(29376), StringTable.sw(29445), False)
                Exit Sub
            Else
                'Build the raster Pyramid
                If Left(SpatialFunctions.ET_GetArcGISVersion, 2) = StringTable.sw(30290) Then
                    Dim pPy2 As IRasterPyramid2
                    pPy2 = pOutputRasterDataset
                    If Not pPy2.Present Then pPy2.Create()
                Else
                    Dim pPy As IRasterPyramid
                    pPy = pOutputRasterDataset
                    If Not pPy.Present Then pPy.Create()
                End If

                LogFile.ET_WriteLogEntry(StringTable.sw(29448), DisplayName, True)
                LogFile.ET_WriteLogEntry(StringTable.sw(29376), StringTable.sw(29445), False)
            End If

        Catch
            ' Any exception is reported as a single error that carries the tool's display name and
            ' Err.Description.
            message.AddError(2, DisplayName & StringTable.sw(29463) & Err.Description)
        End Try

    End Sub

End Class
