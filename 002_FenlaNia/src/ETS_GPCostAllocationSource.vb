' Exposes a cost allocation step as a geoprocessing tool. ParameterInfo declares six parameters:
' point features, an output raster, a value field, an accumulation field, a fixed Z and an
' optional no-data value. Validate checks them as they are edited, and Execute reads them back by
' the same positions and passes them to WindowInterop.CoreEngine.CostAllocationSource. Positions 0
' to 5 are a contract shared by ParameterInfo, the Select Case in Validate and every Element index
' in Execute, so reordering one means changing all three. Validate copies the input features'
' extent and spatial reference onto the output raster description. Execute deletes an existing
' raster of the same name, runs the core engine and then builds pyramids on the result.
#Region "Imports"


Imports System.IO
Imports System.Windows.Forms

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework

Imports App

#End Region


''' <summary>
''' The geoprocessing framework calls the properties, Validate and Execute through IGPFunction. The
''' fields below are shared between those calls on the same instance.
''' </summary>
Public Class ETS_GPCostAllocationSource : Implements IGPFunction

#Region "Class Member Variables"

    ''' <summary>
    ''' Holds whichever parameter value was unpacked last. Validate and Execute both overwrite it,
    ''' so its content only means something inside the call that just set it.
    ''' </summary>
    Private pGPValue As IGPValue = Nothing
    ''' <summary>
    ''' Parameter array used as the template for validation. Validate fills it from ParameterInfo
    ''' when it is Nothing, and Execute also assigns the incoming paramvalues to it.
    ''' </summary>
    Private v As IArray = Nothing
    ''' <summary>
    ''' One GPUtilities instance per tool object, used for internal validation and for packing,
    ''' unpacking, existence checks and layer decoding.
    ''' </summary>
    Private gpUtilities As IGPUtilities = New GPUtilitiesClass()

#End Region


#Region "IGPFunction Interface Implementations"

    ''' <summary>
    ''' Execute also uses DisplayName inside its log entries and error messages, so changing this
    ''' text changes those too.
    ''' </summary>
    ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "Cost Allocation Source"
        End Get
    End Property


    ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Dim pName As IName
            ' CType throws InvalidCastException if the returned object does not implement IName.
            pName = CType(NameFactory.bd(60), IName)
            Return pName
        End Get
    End Property


    ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 2080
        End Get
    End Property


    ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is expected in the application's own directory, so ET_Help.chm must be
            ' deployed next to it.
            Return My.Application.Info.DirectoryPath & "\ET_Help.chm"
        End Get
    End Property


    ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "ETCostAllocationSource.xml"
        End Get
    End Property


    ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            ' Name identifies the tool internally and differs from the DisplayName shown to the
            ' user.
            Return "ETCostAllocationSource"
        End Get
    End Property


    ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID

        Get
            ' Returning Nothing leaves the choice of dialog to the geoprocessing framework.
            Return Nothing
        End Get
    End Property


    Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No parameter gets a custom renderer.
        Return Nothing
    End Function


    Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed

        ' The generator object is created only on the first call and is then reused from
        ' WindowInterop by later calls.
        If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New ETS30_100.STE_GenFRClass

        Dim sInfo As String = String.Empty
        Dim slic As String = String.Empty

        ' sInfo and slic start empty, and whatever the call puts in them is discarded; only its
        ' Boolean result decides the licence state.
        If CType(WindowInterop.GeneratorForm, ETS30_100._STE_GenFR).IsLicensed(sInfo, slic) Then
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' A fresh array is built on every read, and Validate caches one copy in v. Any exception while
    ''' building it returns Nothing instead of a partial array.
    ''' </summary>
    ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo

        Get

            Dim pUID As UID = New UIDClass

            Try

                ' This one UID instance is later assigned as ControlCLSID to both field
                ' parameters.
                pUID.Value = "esriCatalogUI.GxBrowseRasterComboDataType"

                Dim pArray As IArray = New ESRI.ArcGIS.esriSystem.ArrayClass
                Dim pParam As IGPParameterEdit

                ' Input features
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                Dim ipFeatureClassDomain As IGPFeatureClassDomain = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomainClass
                ' The domain accepts only point geometry, so layers of lines or polygons fail
                ' internal validation.
                ipFeatureClassDomain.AddType(esriGeometryType.esriGeometryPoint)
                pParam.DataType = CType(New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerTypeClass, IGPDataType)

                pParam.Domain = CType(ipFeatureClassDomain, IGPDomain)
                pParam.Value = CType(New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerClass, IGPValue)
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Cost Allocation Source Features"
                pParam.Name = "costallocsource"
                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Position 0. Both field parameters depend on this parameter by its name
                ' "costallocsource", so renaming it breaks those dependencies.
                pArray.Add(pParam)

                ' Out raster
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParam.DataType = CType(New ESRI.ArcGIS.Geodatabase.DERasterDatasetTypeClass, IGPDataType)
                pParam.Value = CType(New ESRI.ArcGIS.Geodatabase.DERasterDatasetClass, IGPValue)
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = "Output Cost Allocation Raster"
                pParam.Enabled = True
                pParam.Name = "out_rast"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Position 1. Validate replaces this value with a clone that carries the input's
                ' extent, spatial reference and a single band.
                pArray.Add(pParam)

                ' Value Field
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParam.DataType = New ESRI.ArcGIS.Geodatabase.FieldTypeClass
                Dim ipFieldDomain As IGPFieldDomain = New ESRI.ArcGIS.Geoprocessing.GPFieldDomainClass
                ' The value field accepts short integer, long integer and double fields. The
                ' accumulation field below accepts only the two integer types.
                ipFieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger)
                ipFieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger)
                ipFieldDomain.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble)
                pParam.Domain = CType(ipFieldDomain, IGPDomain)
                pParam.Value = CType(New ESRI.ArcGIS.Geodatabase.FieldClass, IGPValue)
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Value Field"
                pParam.Enabled = True
                ' The dependency makes the selectable fields come from the features chosen at
                ' position 0.
                pParam.AddDependency("costallocsource")
                pParam.Name = "value_field"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParam.ControlCLSID = pUID
                pArray.Add(pParam)

                ' Accumulation Field
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParam.DataType = New ESRI.ArcGIS.Geodatabase.FieldTypeClass
                Dim ipFieldDomainA As IGPFieldDomain = New ESRI.ArcGIS.Geoprocessing.GPFieldDomainClass
                ipFieldDomainA.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger)
                ipFieldDomainA.AddType(ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger)
                pParam.Domain = CType(ipFieldDomainA, IGPDomain)
                pParam.Value = CType(New ESRI.ArcGIS.Geodatabase.FieldClass, IGPValue)
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Allocation Accumulation Field"
                pParam.Enabled = True
                pParam.AddDependency("costallocsource")
                pParam.Name = "accum_field"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParam.ControlCLSID = pUID
                ' Position 3 is required like the value field. Execute passes both field
                ' parameters to the core engine only as their text.
                pArray.Add(pParam)

                ' Fixed Z
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParam.DataType = CType(New ESRI.ArcGIS.Geoprocessing.GPDoubleTypeClass, IGPDataType)
                pParam.Value = CType(New ESRI.ArcGIS.Geoprocessing.GPDoubleClass, IGPValue)
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Fixed Z Value"
                pParam.Enabled = True
                pParam.Name = "value_z"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Position 4 is required. Validate rejects non-numeric text, and Execute converts
                ' it with CDbl.
                pArray.Add(pParam)

                ' Value for no data
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParam.DataType = CType(New ESRI.ArcGIS.Geoprocessing.GPDoubleTypeClass, IGPDataType)
                pParam.Value = CType(New ESRI.ArcGIS.Geoprocessing.GPDoubleClass, IGPValue)
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Variable off data (No data)"
                pParam.Enabled = True
                pParam.Name = "empty_for_variable"
                ' This is the only optional parameter. Execute falls back to 0.0 whenever its text
                ' is not numeric.
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pArray.Add(pParam)

                Return pArray

            Catch
                ' Returning Nothing here makes Validate fail on v.Count, and that failure is
                ' reported through Validate's Catch as one general error.
                Return Nothing
            End Try

        End Get

    End Property


    ''' <summary>
    ''' Runs the framework's internal validation first, then adds checks for each position. A
    ''' parameter with an empty value keeps whatever InternalValidate reported for it.
    ''' </summary>
    Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, _
                      ByVal updateValues As Boolean, _
                      ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim gpMessages As IGPMessages = New GPMessagesClass()

        Dim gpParameter As IGPParameter
        Dim inputParam As IGPParameter
        Dim pFilter As IQueryFilter
        Dim sOutputRasterDatasetName As String = String.Empty
        Dim gpMessage As IGPMessage
        Dim pRasterDataset As IRasterDataset2 = Nothing
        Dim pRasterLayer As IRasterLayer = Nothing
        Dim pRaster As IRaster = Nothing
        Dim sFolder As String
        Dim sFileName As String
        Dim sDataType As String
        Dim bMultiBand As Boolean
        Dim pExistInfo As String
        Dim pDEGeodataset As IDEGeoDataset
        Dim pFeatureClass As IFeatureClass = Nothing
        Dim pGeoDatasetInput As IGeoDataset = Nothing
        Dim pExtEnv As IEnvelope = Nothing
        Dim pSpatialReferenceEnvironment As ISpatialReference = Nothing

        Try
            ' The parameter template is built once per instance, not on every validation pass.
            If v Is Nothing Then
                v = Me.ParameterInfo
            End If

            ' InternalValidate yields one message per parameter, which is why GetMessage(i) and
            ' ReplaceError(i, ...) can use the loop index directly.
            gpMessages = gpUtilities.InternalValidate(v, paramvalues, updateValues, True, envMgr)

            '  Loop through the parameters
            For i As Integer = 0 To v.Count() - 1
                gpParameter = CType(v.Element(i), IGPParameter)
                inputParam = CType(paramvalues.Element(i), IGPParameter)
                ' Unpacking lets a model variable be checked by its underlying value.
                pGPValue = gpUtilities.UnpackGPValue(inputParam)
                gpMessage = gpMessages.GetMessage(i)

                If Not pGPValue.IsEmpty Then

                    ' Positions are visited in ascending order, so case 0 sets pExtEnv and
                    ' pSpatialReferenceEnvironment before case 1 reads them. If the input is
                    ' empty, both stay Nothing when case 1 runs.
                    Select Case i
                        Case 0 ' Input Cost allocation features


                            ' An existing value is decoded as a layer into its feature class.
                            ' Otherwise the value itself is treated as a dataset description that
                            ' carries an extent and a spatial reference.
                            If gpUtilities.Exists(pGPValue) Then
                                ' if it's a featureLayer...
                                Dim sLongInput As String = pGPValue.GetAsText

                                ' cut "'"
                                If sLongInput.Contains(ETG_STEXT3) Then
                                    ' The text is rewritten and stored back into the value before
                                    ' decoding, so the layer is decoded from the rewritten text.
                                    sLongInput = FileTypeResolver.ETG_FileNameWithoutQuotes(sLongInput)
                                    Dim qqv As IGPMessage = pGPValue.SetAsText(sLongInput)
                                End If
                                pFilter = Nothing
                                ' DecodeFeatureLayer fills pFeatureClass; only that class's extent
                                ' and spatial reference are used afterwards.
                                gpUtilities.DecodeFeatureLayer(pGPValue, pFeatureClass, pFilter)
                                ' if it's a pFEATURECLASS...
                                pGeoDatasetInput = CType(pFeatureClass, IGeoDataset)
                                pExtEnv = pGeoDatasetInput.Extent
                                pSpatialReferenceEnvironment = pGeoDatasetInput.SpatialReference
                            Else
                                ' If this cast fails, the exception goes to the Catch and is
                                ' reported as one general error.
                                pDEGeodataset = CType(pGPValue, IDEGeoDataset)
                                pExtEnv = pDEGeodataset.Extent
                                pSpatialReferenceEnvironment = pDEGeodataset.SpatialReference
                            End If

                        Case 1 '  Output raster
                            sFolder = String.Empty
                            sFileName = String.Empty
                            sDataType = String.Empty
                            bMultiBand = False

                            Dim sOIF As String
                            sOIF = pGPValue.GetAsText
                            ' cut "'"
                            If sOIF.Contains(ETG_STEXT3) Then
                                sOIF = FileTypeResolver.ETG_FileNameWithoutQuotes(sOIF)
                                Dim qqv As IGPMessage = pGPValue.SetAsText(sOIF)
                            End If
                            ' The returned status is matched against the ETG_RC_Info constants.
                            ' ETG_ISOK adds nothing, an existing name gets ETG_SAME_IMG, and any
                            ' other status is appended to the parameter name and
                            ' ETG_ERROR_OUT_RASTER.
                            pExistInfo = RasterFileUtils.ETG_IsValidRasterName(sOIF, sFolder, sFileName, sDataType, bMultiBand, True)
                            Select Case pExistInfo
                                Case ETG_RC_Info.ETG_ISOK
                                Case ETG_RC_Info.ETG_SAMENAME
                                    ' Validate only reports an existing name. The existing raster
                                    ' is deleted in Execute.
                                    gpMessages.ReplaceError(i, 2, ETG_RC_Info.ETG_SAME_IMG)

                                Case Else
                                    gpMessages.ReplaceError(i, 2, gpParameter.Name & ETG_ERROR_OUT_RASTER & pExistInfo)
                            End Select

                            ' The output description is cloned and edited, not changed in place,
                            ' and is then packed back into the parameter.
                            Dim pClone As IClone = CType(pGPValue, IClone)
                            pDEGeodataset = CType(pClone.Clone(), IDEGeoDataset)
                            pDEGeodataset.Extent = pExtEnv
                            pDEGeodataset.SpatialReference = pSpatialReferenceEnvironment

                            Dim bandCollection As IDERasterDataset = CType(pDEGeodataset, IDERasterDataset)
                            ' A band count of 1 marks the output as a single-band raster.
                            bandCollection.BandCount = 1

                            Dim deDataElement As IDataElement
                            deDataElement = CType(bandCollection, IDataElement)
                            Dim gpValue As IGPValue
                            gpValue = CType(deDataElement, IGPValue)

                            ' Packing writes the edited clone into inputParam, so the framework
                            ' sees the output with the input's extent and spatial reference after
                            ' validation.
                            gpUtilities.PackGPValue(gpValue, inputParam)

                        ' The field parameters get no checks beyond InternalValidate and the
                        ' field-type domains.
                        Case 2 ' Value Field
                        Case 3 ' Accum Field
                        Case 4 ' fixed Z
                            ' For example, "12.5" passes, while "abc" gets an error made of the
                            ' parameter name followed by ETG_ERROR_VALUENUM.
                            If Not IsNumeric(pGPValue.GetAsText()) Then
                                gpMessages.ReplaceError(i, 2, gpParameter.Name & ETG_ERROR_VALUENUM)
                            End If

                        Case 5 ' variable for no data
                            ' Same rule as the fixed Z value, but it is reached only when the
                            ' optional value is non-empty.
                            If Not IsNumeric(pGPValue.GetAsText()) Then
                                gpMessages.ReplaceError(i, 2, gpParameter.Name & ETG_ERROR_VALUENUM)
                            End If

                    End Select

                End If

            Next

            Return gpMessages
        Catch
            ' Any exception in the loop, such as a failed cast, becomes one error wrapped between
            ' ETG_STEXT1 and ETG_STEXT2. The messages gathered up to that point are still
            ' returned.
            gpMessages.AddError(2, ETG_STEXT1 & Err.Description & ETG_STEXT2)
            Return gpMessages
        End Try

    End Function


    ''' <summary>
    ''' Reads the parameters by position, prepares the output name, runs the core engine, builds
    ''' pyramids and writes log entries. Failures are added to message as errors and do not
    ''' propagate as exceptions.
    ''' </summary>
    Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, _
                ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, _
                ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, _
                ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim iSuccess As Boolean
        Dim pFeatureClass As IFeatureClass = Nothing
        Dim gpParameter As IGPParameter
        Dim pOutputRaster As IRasterDataset2 = Nothing
        Dim pFilter As IQueryFilter
        Dim fixedZ As Double
        Dim noDataV As Double
        Dim sRasterFile As String
        Dim pRasterPyramid2 As IRasterPyramid2
        Dim pRasterPyramid As IRasterPyramid
        Dim pExistInfo As String

        Try

            ' The core engine is created only on first use and is shared through WindowInterop,
            ' like the generator object.
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass

            ' Get the input parameters
            v = paramvalues

            ' Get first parameter and extract name
            gpParameter = CType(paramvalues.Element(0), IGPParameter)
            pGPValue = CType(gpParameter.Value, IGPValue)

            ' Each parameter is unpacked when it is a variable, so values coming from a model are
            ' read by their content.
            If TypeOf pGPValue Is IGPVariable Then
                pGPValue = gpUtilities.UnpackGPValue(pGPValue)
            End If

            ' Get the feature class
            pFilter = Nothing
            gpUtilities.DecodeFeatureLayer(pGPValue, pFeatureClass, pFilter)

            ' Out Raster
            gpParameter = CType(paramvalues.Element(1), IGPParameter)
            pGPValue = CType(gpParameter.Value, IGPValue)

            If TypeOf pGPValue Is IGPVariable Then
                pGPValue = gpUtilities.UnpackGPValue(pGPValue)
            End If

            ' Validate the output raster name
            Dim sOIF As String = pGPValue.GetAsText
            Dim sFolderName As String = String.Empty
            Dim sFileNameA As String = String.Empty
            Dim sDataTypeA As String = String.Empty
            Dim bMultiBandA As Boolean = False
            ' The same name check as in Validate, but here the folder, file name and data type it
            ' produces are passed to the core engine.
            pExistInfo = RasterFileUtils.ETG_IsValidRasterName(sOIF, sFolderName, sFileNameA, sDataTypeA, bMultiBandA, True)
            Select Case pExistInfo
                Case ETG_RC_Info.ETG_ISOK
                Case ETG_RC_Info.ETG_SAMENAME
                    ' For an existing name, the raster is opened and deleted. Only a successful
                    ' delete turns pExistInfo into ETG_ISOK, which lets the run continue.
                    Dim pRasterDS As IRasterDataset = RasterHelpers.ETG_OpenRasterDataset(sFolderName, sFileNameA)
                    If pRasterDS Is Nothing Then
                        Dim sError1 As String = ETG_MSGERROR_DELETE & sOIF
                        message.AddError(2, sError1)
                    Else
                        Dim bRet As Boolean
                        bRet = RasterFileUtils.ETG_DeleteTempRaster(pRasterDS)
                        If bRet Then
                            pExistInfo = ETG_RC_Info.ETG_ISOK
                        Else
                            Dim sError1 As String = ETG_MSGERROR_DELETE & sOIF
                            message.AddError(2, sError1)
                        End If
                    End If

                Case Else
                    message.AddError(2, pExistInfo)
            End Select
            ' For example, ETG_SAMENAME with a failed delete has already added an error, so the
            ' method stops before the core engine runs.
            If pExistInfo <> ETG_RC_Info.ETG_ISOK Then
                Exit Sub
            End If
            ' Value_Field
            gpParameter = CType(paramvalues.Element(2), IGPParameter)
            pGPValue = CType(gpParameter.Value, IGPValue)

            If TypeOf pGPValue Is IGPVariable Then
                pGPValue = gpUtilities.UnpackGPValue(pGPValue)
            End If

            Dim sValueField As String
            sValueField = pGPValue.GetAsText

            ' Accumulation Field
            gpParameter = CType(paramvalues.Element(3), IGPParameter)
            pGPValue = CType(gpParameter.Value, IGPValue)

            If TypeOf pGPValue Is IGPVariable Then
                pGPValue = gpUtilities.UnpackGPValue(pGPValue)
            End If

            Dim sAccField As String
            sAccField = pGPValue.GetAsText

            ' fixed Z
            gpParameter = CType(paramvalues.Element(4), IGPParameter)
            pGPValue = CType(gpParameter.Value, IGPValue)

            If TypeOf pGPValue Is IGPVariable Then
                pGPValue = gpUtilities.UnpackGPValue(pGPValue)
            End If
            ' CDbl throws on non-numeric text. That exception is caught at the end of the method
            ' and reported with ETG_MSGERROR.
            fixedZ = CDbl(pGPValue.GetAsText())

            ' sNoDataV
            gpParameter = CType(paramvalues.Element(5), IGPParameter)
            pGPValue = CType(gpParameter.Value, IGPValue)

            If TypeOf pGPValue Is IGPVariable Then
                pGPValue = gpUtilities.UnpackGPValue(pGPValue)
            End If

            ' For example, an empty optional value "" is not numeric and yields 0.0, while "-9999"
            ' yields -9999.
            If IsNumeric(pGPValue.GetAsText()) Then
                noDataV = CDbl(pGPValue.GetAsText())
            Else
                noDataV = 0.0
            End If

            sRasterFile = String.Empty

            ' A start entry is logged before the core engine runs.
            iSuccess = LogFile.ET_WriteLogEntry(ET_INWrite, DisplayName, True)

            ' sRasterFile starts empty, and its text is appended to the error message if no raster
            ' comes back.
            pOutputRaster = WindowInterop.CoreEngine.CostAllocationSource(pFeatureClass, sFolderName, sFileNameA, sDataTypeA, _
                                                         sValueField, sAccField, fixedZ, noDataV, sRasterFile)

            ' With no output raster, the method adds an error, logs the failure and the cleanup
            ' stop, and exits without building pyramids.
            If pOutputRaster Is Nothing Then
                message.AddError(2, ETG_MSGERROR_PROCESS & DisplayName & sRasterFile)
                iSuccess = LogFile.ET_WriteLogEntry(ETG_MSGERROR_PROCESSCLEANUP, DisplayName, True)
                iSuccess = LogFile.ET_WriteLogEntry(ETS_CleaningUp, ETS_STOP, False)
                Exit Sub
            End If

            ' Build pyramids if they are not present yet
            If Left(SpatialFunctions.ET_GetArcGISVersion(), 2) = ETG_ArcGIS_10 Then
                pRasterPyramid2 = CType(pOutputRaster, IRasterPyramid2)
                If pRasterPyramid2.Present = False Then
                    pRasterPyramid2.Create()
                End If
            Else
                pRasterPyramid = CType(pOutputRaster, IRasterPyramid)
                If pRasterPyramid.Present = False Then
                    pRasterPyramid.Create()
                End If
            End If
            iSuccess = LogFile.ET_WriteLogEntry(ETS_INBuild & ETS_TagPyr, DisplayName, True)

            ' This closing cleanup entry is written only on the success path. The failure path at
            ' 478 writes its own, and the Catch writes none.
            iSuccess = LogFile.ET_WriteLogEntry(ETS_CleaningUp, ETS_STOP, False)

        Catch ex As Exception
            ' The Catch covers the whole method, so any exception ends the run with a single error
            ' built from DisplayName, ETG_MSGERROR and Err.Description.
            message.AddError(2, DisplayName & ETG_MSGERROR & Err.Description)
        End Try

    End Sub

#End Region


End Class
