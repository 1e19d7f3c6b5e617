' Builds a viewshed raster from an observer point layer and a surface raster as a geoprocessing
' tool. The tool framework reads ParameterInfo for the parameter list, calls Validate as values
' change, and then calls Execute. Validate checks the inputs and gives the output raster the input
' surface's extent and spatial reference. Execute unpacks the inputs, may convert the surface to a
' temporary integer raster, passes everything to the shared core engine's ViewshedRaster, then
' builds pyramids and logs the outcome. Validate and Execute both read parameters by position, so
' their indexes must follow the order ParameterInfo adds them in.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Carto
Imports App

''' <summary>
''' Geoprocessing function for the viewshed tool; the interface members are private and are reached
''' only through IGPFunction.
''' </summary>
Public Class ETS_GPViewshed
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
    ''' <summary>
    ''' Shared by Validate and Execute and overwritten for every parameter they read, so it holds
    ''' only the most recently read value.
    ''' </summary>
    Private m_value As IGPValue 'This variable is a temp GP Value
    ''' <summary>
    ''' Validate fills this lazily from ParameterInfo when it is Nothing, and Execute replaces it
    ''' with the array it is given, so its contents depend on which method ran last.
    ''' </summary>
    Private m_paramvalues As IArray
    ''' <summary>
    ''' One utilities instance, reused for unpacking, packing, existence checks, opening datasets
    ''' and internal validation.
    ''' </summary>
    Private m_gpUtilities As IGPUtilities = New GPUtilitiesClass

#Region "IGPFunction Members"

    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return c_GPFunction.Toolbox_ImageAnalyst
        End Get
    End Property

    Private ReadOnly Property FullName() As IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Dim name As IName = CType(NameFactory.bd(55), IName)
            Return name
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 5030
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The application's install directory and the guide file constant are joined directly,
            ' with no path separator added between them.
            Return My.Application.Info.DirectoryPath & FILE_GUIDE_IMAGE_ANALYST
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return c_Help.GUIDE_MAKE_VIEWSHED_ANALYST_ASSETS_FROM_RASTER
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            'Name needs to be set so that the function can be used by name in Scripting
            Return c_GPFunction.Viewshed_Analyst
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the framework to use its standard tool dialog.
            Return Nothing
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        ' No custom renderer is supplied for any parameter.
        Return Nothing
    End Function

    ''' <summary>
    ''' Creates the shared generator form on first use and returns whatever its license check
    ''' reports; the two text outputs of that check are discarded.
    ''' </summary>
    Private Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        'Add checks for custom licenses to ensure the function is available for use
        If WindowInterop.GeneratorForm Is Nothing Then
            WindowInterop.GeneratorForm = New ETS30_100.STE_GenFR
        End If
        Dim outstring As String = String.Empty
        Dim outstring2 As String = ""
        If WindowInterop.GeneratorForm.IsLicensed(outstring, outstring2) = True Then Return True
        Return False
    End Function

    Private ReadOnly Property ParameterInfo() As IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' Any exception while building the list makes the property return Nothing instead of a
            ' partial array.
            Try
                Dim paramClassID As IUID = New UIDClass
                ' This UID is used only as the ControlCLSID of the height field parameter further
                ' down.
                paramClassID.Value = c_GPFunction.Browse_Button
                Dim parameterarray As IArray = New ESRI.ArcGIS.esriSystem.Array 'Ouput Array that will be returned with the parameters
                Dim param As IGPParameterEdit3 = New GPParameter
                Dim layerDomain As IGPFeatureClassDomain = New GPFeatureClassDomain
                ' Only point feature classes are accepted for the observer layer.
                layerDomain.AddType(esriGeometryType.esriGeometryPoint)
                param.DataType = New GPFeatureLayerType
                param.Domain = CType(layerDomain, IGPDomain)
                param.Value = New GPFeatureLayer
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = "Observer point layer"
                ' Index 0; Validate and Execute read the observer layer from this position.
                param.Name = c_GPParamName.PNT_LAYER_IN
                param.Enabled = True
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterarray.Add(CType(param, IGPParameterEdit3))

                'Input DEM Surface raster
                param = New GPParameter
                param.DataType = New DERasterDatasetType
                param.DataType = New GPRasterLayerType
                param.Value = New DERasterDataset
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = "Enter surface raster"
                param.Enabled = True
                ' Index 1, the surface; Validate takes the output's extent and spatial reference
                ' from the value at this position.
                param.Name = c_GPParamName.SRF_RASTER_IN
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterarray.Add(CType(param, IGPParameterEdit3))


                'Output surface raster
                param = New GPParameter
                param.DataType = New DERasterDatasetType
                param.Value = New DERasterDataset
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                param.DisplayName = "Output raster"
                param.Enabled = True
                ' Index 2; Validate rewrites this value's extent, spatial reference and band
                ' count.
                param.Name = c_GPParamName.SRF_RASTER_OUT
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterarray.Add(CType(param, IGPParameterEdit3))

                'Height field
                Dim pParamEdit3 As IGPParameterEdit3 = New GPParameter
                pParamEdit3.DataType = New FieldType
                Dim pFldDom As IGPFieldDomain = New GPFieldDomain
                ' The field domain is limited to the four numeric field types, so Execute can pass
                ' the chosen field on as an observer height.
                pFldDom.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pFldDom.AddType(esriFieldType.esriFieldTypeInteger)
                pFldDom.AddType(esriFieldType.esriFieldTypeSingle)
                pFldDom.AddType(esriFieldType.esriFieldTypeDouble)
                pParamEdit3.Domain = CType(pFldDom, IGPDomain)
                pParamEdit3.Value = New Field
                pParamEdit3.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParamEdit3.DisplayName = "Observer attribute"
                pParamEdit3.Enabled = True
                ' Makes the field list come from the observer point layer, so the layer parameter
                ' has to stay in the array ahead of this one.
                pParamEdit3.AddDependency(c_GPParamName.PNT_LAYER_IN)
                pParamEdit3.Name = c_GPParamName.FLD_HEIGHT_IN
                pParamEdit3.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Sets the field picker's control to the UID built at the start of this property.
                pParamEdit3.ControlCLSID = paramClassID
                parameterarray.Add(CType(pParamEdit3, IGPParameterEdit3))

                'Min or Max result
                param = New GPParameter
                param.DataType = New GPDoubleType
                param.Value = New GPDouble
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = "Min/Max"
                param.Enabled = True
                param.Name = c_GPParamName.CONST_HGT_RSLT
                ' Required, so Execute converts its text to Double without checking for an empty
                ' value.
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterarray.Add(CType(param, IGPParameterEdit3))

                'boolean specifing radius or angle
                param = New GPParameter
                param.DataType = New GPBooleanType
                param.Value = New GPBoolean
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = "Analysis type"
                param.Enabled = True
                param.Name = c_GPParamName.BOOL_RAD_INPUT
                ' The remaining parameters are optional; Execute supplies a default for each when
                ' it is left empty or is not numeric.
                param.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameterarray.Add(CType(param, IGPParameterEdit3))

                'Min radius
                param = New GPParameter
                param.DataType = New GPDoubleType
                param.Value = New GPDouble
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = "Min radius"
                param.Enabled = True
                param.Name = c_GPParamName.MIN_RAD_INPUT
                param.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameterarray.Add(CType(param, IGPParameterEdit3))

                'Max radius
                param = New GPParameter
                param.DataType = New GPDoubleType
                param.Value = New GPDouble
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = "Max radius"
                param.Enabled = True
                param.Name = c_GPParamName.MAX_RAD_INPUT
                param.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameterarray.Add(CType(param, IGPParameterEdit3))

                'Refract coef
                param = New GPParameter
                param.DataType = New GPDoubleType
                param.Value = New GPDouble
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = "Refract coef"
                param.Enabled = True
                param.Name = c_GPParamName.REFRACT_COEF_INPUT
                param.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                parameterarray.Add(CType(param, IGPParameterEdit3))

                ' Nine parameters in the order 0 layer, 1 surface, 2 output, 3 field, 4 min/max, 5
                ' analysis type, 6 min radius, 7 max radius, 8 refraction.
                Return parameterarray

            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        'Get the array of passed in parameters, validate them and return the messages that should be displayed.
        Dim messages As IGPMessages = New GPMessages
        Try
            Dim featureclass As IFeatureClass = Nothing
            Dim geodata As IGeoDataset
            Dim extent As IEnvelope = Nothing
            Dim pSpatRef As ISpatialReference = Nothing
            Dim pRaster As IRaster = Nothing
            Dim pRasterDS2 As IRasterDataset2 = Nothing
            Dim pRLay As IRasterLayer = Nothing
            Dim pixelType As Short
            ' On the first call the parameter definitions are built here; the loop below indexes
            ' both arrays with the same i, so they must be the same length.
            If m_paramvalues Is Nothing Then m_paramvalues = ParameterInfo
            'The default validate does some basic error checking (typechecking of values, required fields etc)
            messages = m_gpUtilities.InternalValidate(m_paramvalues, paramvalues, updateValues, True, envMgr)
            ' The loop runs in index order, so the surface (1) is always handled before the output
            ' (2) and its extent and spatial reference are ready when the output is stamped.
            For i As Integer = 0 To m_paramvalues.Count - 1 'Get the values of the parameters passed
                Dim param As IGPParameter = CType(m_paramvalues.Element(i), IGPParameter)
                Dim paramvar As IGPParameter = CType(paramvalues.Element(i), IGPParameter)
                m_value = m_gpUtilities.UnpackGPValue(paramvar)
                ' Message i belongs to parameter i, which is why ReplaceError below uses the loop
                ' index.
                Dim envUpdateMessage As IGPMessage = messages.GetMessage(i)
                ' Empty values produce no extra checks; if the surface is empty, extent and
                ' pSpatRef remain Nothing when the output is handled.
                If m_value.IsEmpty = True Then Continue For
                Select Case i
                    Case 0 'Layer
                        If m_gpUtilities.Exists(m_value) = False Then Continue For
                        Dim lyrPath As String = m_value.GetAsText
                        ' Paths with the group layer token are converted to the application's path
                        ' format and written back into the value before the layer is decoded.
                        If lyrPath.Contains(c_General.GROUP_LAYER_TOKEN) Then
                            lyrPath = FileTypeResolver.ETG_ConvertPathToETSFormat(lyrPath)
                            Dim mymsg As IGPMessage = m_value.SetAsText(lyrPath)
                        End If

                        ' Decoding opens the feature class behind the layer; this call fails for
                        ' inputs it cannot decode, and the Catch block then reports the error.
                        m_gpUtilities.DecodeFeatureLayer(m_value, featureclass, Nothing)
                        Continue For
                    Case 1 'Raster
                        Dim rsPath As String = m_value.GetAsText
                        ' A surface that does not exist yet still carries an extent and spatial
                        ' reference on its data element, and those are passed on to the output.
                        If m_gpUtilities.Exists(m_value) = False Then
                            Dim geoDS As IDEGeoDataset = CType(m_value, IDEGeoDataset)
                            extent = geoDS.Extent
                            pSpatRef = geoDS.SpatialReference
                            Continue For
                        End If
                        If rsPath.Contains(c_General.GROUP_LAYER_TOKEN) Then
                            rsPath = FileTypeResolver.ETG_ConvertPathToETSFormat(rsPath)
                            Dim mymsg As IGPMessage = m_value.SetAsText(rsPath)
                        End If

                        ' A raster layer is opened through its layer and a raster dataset through
                        ' a full raster, so both input kinds end up as one IRaster.
                        If m_value.DataType.Name = c_GPGeoDatasetName.RASTER_LAYER_TYPE Then
                            pRLay = CType(m_gpUtilities.OpenDataset(m_value), IRasterLayer)
                            pRaster = RasterHelpers.ETG_OpenRasterFromLayer(pRLay)
                        ElseIf m_value.DataType.Name = c_GPGeoDatasetName.RASTER_DATASET_TYPE Then
                            pRasterDS2 = CType(m_gpUtilities.OpenDataset(m_value), IRasterDataset2)
                            pRaster = pRasterDS2.CreateFullRaster
                        End If

                        geodata = CType(pRaster, IGeoDataset)
                        extent = geodata.Extent
                        pSpatRef = geodata.SpatialReference
                        Dim pixType As String = RasterHelpers.ETG_GetPixelType(pRaster, pixelType)
                        ' A pixel type code of 9 or below, or exactly 99, replaces this
                        ' parameter's message with the invalid pixel type error; for example, 10
                        ' passes.
                        If pixelType <= 9 Or pixelType = 99 Then
                            messages.ReplaceError(i, 2, param.Name & c_Message.ERR_INVALID_PIXEL_TYPE)
                        End If
                        Continue For
                    Case 2 'Output raster
                        Dim rsName As String = String.Empty
                        Dim rsPath As String = String.Empty
                        Dim rsLayerName As String = String.Empty
                        Dim IsAllValid As Boolean = False

                        Dim rsRasterPth As String = m_value.GetAsText
                        If rsRasterPth.Contains(c_General.GROUP_LAYER_TOKEN) Then
                            rsRasterPth = FileTypeResolver.ETG_ConvertPathToETSFormat(rsRasterPth)
                            m_value.SetAsText(rsRasterPth)
                        End If

                        ' The name check also splits the output text into name, folder and layer
                        ' name, and its return code decides which message is shown.
                        Dim rsReturn As String = RasterFileUtils.ETG_IsValidRasterName(rsRasterPth, rsName, rsPath, rsLayerName, IsAllValid, True)

                        Select Case rsReturn

                            ' A valid new name leaves the default validation message untouched.
                            Case ET_OK

                            Case ERR_RASTER_EXISTS
                                ' An existing output is reported here only; Execute deletes that
                                ' raster before it runs.
                                messages.ReplaceError(i, 2, c_Message.VERIFY_OVERWRITE_OUTPUT)

                            Case Else
                                messages.ReplaceError(i, 2, param.Name & c_Message.ERR_INVALID_RASTER_NAME & rsReturn)
                        End Select

                        'Give the output raster the extent and spatial reference of the input raster
                        Dim pClone As IClone = CType(m_value, IClone)
                        ' A clone of the output value is edited and packed back, so the value held
                        ' by the framework is replaced rather than changed in place.
                        Dim outGeoDS As IDEGeoDataset = CType(pClone.Clone, IDEGeoDataset)
                        outGeoDS.Extent = extent
                        outGeoDS.SpatialReference = pSpatRef
                        Dim outRasterDS As IDERasterDataset = CType(outGeoDS, IDERasterDataset)
                        ' The viewshed output is always described as a single-band raster.
                        outRasterDS.BandCount = 1
                        Dim outElement As IDataElement = CType(outRasterDS, IDataElement)
                        Dim outValue As IGPValue = CType(outElement, IGPValue)
                        ' Packing writes the edited description into the caller's parameter, which
                        ' is how the dialog receives the derived extent and spatial reference.
                        m_gpUtilities.PackGPValue(outValue, paramvar)

                    Case Else
                        Continue For
                        'Contines as GP utilities should check to make sure the value is the right type
                End Select
            Next
            Return messages
        Catch ex As Exception
            ' Any exception adds one general validation error to the messages collected so far,
            ' using the current Err description, and those messages are still returned.
            messages.AddError(2, c_Message.ERR_VALIDATE_TOOL & Err.Description & TERMINATE_PERIOD)

            Return messages
        End Try


    End Function

    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim featureclass As IFeatureClass = Nothing
        Dim pRasterDS As IRasterDataset
        Dim param As IGPParameter
        Dim pRaster As IRaster = Nothing
        Dim pRasterDS2 As IRasterDataset2 = Nothing
        Dim pRLay As IRasterLayer = Nothing
        Dim heightValue As String
        Dim minmaxRes As Double
        Dim setRadius As Boolean

        Try
            ' The core engine is created on first use and kept in shared state for later runs.
            If WindowInterop.CoreEngine Is Nothing Then
                WindowInterop.CoreEngine = New ETS30_100.ETS_Core
            End If
            ' From here on the shared array holds the run's values, replacing the definitions
            ' Validate may have stored.
            m_paramvalues = paramvalues
            param = CType(m_paramvalues.Element(0), IGPParameter)
            m_value = param.Value
            ' Values bound to model variables are unpacked to their underlying value before use;
            ' the same pattern repeats for every parameter below.
            If TypeOf m_value Is IGPVariable Then
                m_value = m_gpUtilities.UnpackGPValue(m_value)
            End If
            m_gpUtilities.DecodeFeatureLayer(m_value, featureclass, Nothing)

            param = CType(m_paramvalues.Element(1), IGPParameter)
            m_value = param.Value
            If TypeOf m_value Is IGPVariable Then
                m_value = m_gpUtilities.UnpackGPValue(m_value)
            End If
            ' The same two input kinds as in Validate are accepted; any other type adds an error,
            ' and execution continues with pRaster still Nothing.
            If m_value.DataType.Name = c_GPGeoDatasetName.RASTER_LAYER_TYPE Then
                pRLay = CType(m_gpUtilities.OpenDataset(m_value), IRasterLayer)
                pRaster = RasterHelpers.ETG_OpenRasterFromLayer(pRLay)

            ElseIf m_value.DataType.Name = c_GPGeoDatasetName.RASTER_DATASET_TYPE Then
                pRasterDS2 = CType(m_gpUtilities.OpenDataset(m_value), IRasterDataset2)
                pRaster = CType(pRasterDS2.CreateFullRaster, IRaster)
            Else
                message.AddError(2, param.Name & c_Message.ERR_INVALID_GP_PARAMETER)
            End If

            'output raster
            param = CType(m_paramvalues.Element(2), IGPParameter)
            m_value = param.Value
            If TypeOf m_value Is IGPVariable Then
                m_value = m_gpUtilities.UnpackGPValue(m_value)
            End If
            Dim strOutputRaster As String = m_value.GetAsText()

            Dim rsName As String = String.Empty
            Dim rsPath As String = String.Empty
            Dim rsLayerName As String = String.Empty
            Dim IsAllValid As Boolean = False

            ' The output text is checked and split into name, folder and layer name, which are
            ' passed on to ViewshedRaster.
            Dim rsReturn As String = RasterFileUtils.ETG_IsValidRasterName(strOutputRaster, rsName, rsPath, rsLayerName, IsAllValid, True)

            Select Case rsReturn

                Case ET_OK

                Case ERR_RASTER_EXISTS
                    'Delete existing raster of the same name
                    pRasterDS = RasterHelpers.ETG_OpenRasterDataset(rsName, rsPath)
                    If pRasterDS Is Nothing Then
                        rsReturn = c_Message.ERR_RASTER_OPEN & strOutputRaster
                        message.AddError(2, rsReturn)

                    Else
                        Dim deleteok As Boolean = RasterFileUtils.ETG_DeleteTempRaster(pRasterDS)
                        If deleteok = False Then
                            ' A failed delete is reported with the same open-failure message used
                            ' when the raster cannot be opened.
                            rsReturn = c_Message.ERR_RASTER_OPEN & strOutputRaster
                            message.AddError(2, rsReturn)
                        Else
                            rsReturn = ET_OK
                        End If
                    End If

                Case Else
                    message.AddError(2, rsReturn)
            End Select
            ' Stops before any processing if the output name could not be made usable; errors were
            ' already added above.
            If rsReturn <> ET_OK Then Return

            'Get the input parameters: height field, const hgt result, bool radius, min, max rad
            'and refract coef
            'Height field
            param = CType(m_paramvalues.Element(3), IGPParameter)
            m_value = param.Value
            Dim pVar2 As IGPValue = param.Value
            If TypeOf pVar2 Is IGPVariable Then
                m_value = m_gpUtilities.UnpackGPValue(pVar2)
            End If
            ' The height field is passed on by its text, as the field name.
            heightValue = m_value.GetAsText
            'MinMax result
            param = CType(m_paramvalues.Element(4), IGPParameter)
            Dim pVar4 As IGPValue = param.Value
            If TypeOf pVar4 Is IGPVariable Then
                pVar4 = m_gpUtilities.UnpackGPValue(pVar4)
            End If

            ' CDbl throws on text it cannot convert, and the Catch block then turns that into the
            ' function-failed error.
            minmaxRes = CDbl(pVar4.GetAsText)
            'Boolean option
            param = CType(m_paramvalues.Element(5), IGPParameter)
            Dim pVar5 As IGPValue = param.Value
            If TypeOf pVar5 Is IGPVariable Then
                pVar5 = m_gpUtilities.UnpackGPValue(pVar5)
            End If
            ' Index 5 must hold a GP boolean after unpacking, or this cast throws.
            Dim bool As IGPBoolean = CType(pVar5, IGPBoolean)

            setRadius = bool.Value
            'Min radius
            param = CType(m_paramvalues.Element(6), IGPParameter)
            Dim pVar6 As IGPValue = param.Value
            If TypeOf pVar6 Is IGPVariable Then
                pVar6 = m_gpUtilities.UnpackGPValue(pVar6)
            End If
            Dim minRadius As Double
            If pVar6.IsEmpty = True Then
                ' An empty min radius defaults to 0.13.
                minRadius = 0.13
            Else
                minRadius = CDbl(pVar6.GetAsText)
            End If
            'Max radius
            param = CType(m_paramvalues.Element(7), IGPParameter)
            Dim pVar7 As IGPValue = param.Value
            If TypeOf pVar7 Is IGPVariable Then
                pVar7 = m_gpUtilities.UnpackGPValue(pVar7)
            End If
            Dim maxRadius As Double
            If pVar7.IsEmpty = True Then
                ' An empty max radius defaults to 1.333333.
                maxRadius = 1.333333
            Else
                maxRadius = CDbl(pVar7.GetAsText)
            End If
            'Refract coef
            param = CType(m_paramvalues.Element(8), IGPParameter)
            Dim pVar8 As IGPValue = param.Value
            If TypeOf pVar8 Is IGPVariable Then
                pVar8 = m_gpUtilities.UnpackGPValue(pVar8)
            End If
            Dim refractCoef As Double
            ' Refraction uses IsNumeric instead of an empty check, so any non-numeric text, such
            ' as a word, falls back to 0.
            If IsNumeric(pVar8.GetAsText) = True Then
                refractCoef = CDbl(pVar8.GetAsText)
            Else : refractCoef = 0
            End If
            Dim errMsg As String = String.Empty

            Dim toolName As String = c_Tool.SURF_TOOLS_VIEWSHED
            Dim funcName As String = DisplayName
            ' A start entry for the tool is logged before any raster work begins.
            LogFile.ET_WriteLogEntry(toolName, funcName, True)


            Dim tmpRaster As IRasterDataset2 = Nothing
            ' When the surface's data type needs changing, it is copied into a temporary integer
            ' raster; if the conversion is not allowed, the original surface is used unchanged.
            If GridUtilities.ETG_NeedToChangeType(pRaster) = True Then
                Dim tmpPath As String = LicenseChecks.cc()
                Dim tmpName As String = RasterFileUtils.ETG_GetTempRasterName(c_GPFile.HOLD_RASTER_NAME, "")
                ' The conversion goes to the folder returned by LicenseChecks.cc, under a
                ' temporary name made from the hold raster name.
                If GridUtilities.ETG_CanChangeType(pRaster, 0, c_GPFunction.IntDataType, 0, 0) = True Then
                    tmpRaster = GridUtilities.ETG_ChangeDataType(pRaster, tmpPath, tmpName, c_GPFile.HOLD_RASTER_NAME, c_GPFunction.IntDataType, False, False, DisplayName, c_General.FUNCTION_CHANGE_TYPE)
                    pRaster = Nothing
                    ' The full raster is taken from the temporary dataset, which is deleted
                    ' after the viewshed run.
                    pRaster = tmpRaster.CreateFullRaster
                End If
            End If


            ' The core engine writes the viewshed to the checked output name and folder and
            ' returns its dataset; errMsg is appended to the error text when the result is
            ' Nothing.
            pRasterDS = WindowInterop.CoreEngine.ViewshedRaster(featureclass, pRaster, rsName, rsPath, rsLayerName, heightValue, _
                                                        minmaxRes, setRadius, minRadius, maxRadius, refractCoef, errMsg)
            ' The temporary converted raster is deleted right after the run, whether the run
            ' succeeded or failed; the delete result is not checked.
            If tmpRaster IsNot Nothing Then
                Dim deleteOk As Boolean = RasterFileUtils.ETG_DeleteTempRaster(tmpRaster)
            End If
            ' A Nothing result means the run failed, so an error is added, two failure log entries
            ' are written, and the method returns before pyramids are built.
            If pRasterDS Is Nothing Then
                message.AddError(2, c_Message.ERR_EXECUTING_FUNCTION & DisplayName & errMsg)
                toolName = c_Message.LOG_TOOL_FAILED
                funcName = DisplayName
                LogFile.ET_WriteLogEntry(toolName, funcName, True)
                toolName = c_Message.LOG_FUNCTION_FAILED
                funcName = c_General.FUNCTION_INTERNAL_NAME
                LogFile.ET_WriteLogEntry(toolName, funcName, False)
                Return
            End If

            ' The first two characters of the ArcGIS version string choose the pyramid interface;
            ' both branches build pyramids only when none are present.
            If Left(SpatialFunctions.ET_GetArcGISVersion, 2) = c_MinVersion.TENPOINT_TWO Then
                Dim rastervpords As IRasterPyramid2 = CType(pRasterDS, IRasterPyramid2)
                If rastervpords.Present = False Then
                    rastervpords.Create()
                End If
            Else
                Dim rastervpords As IRasterPyramid = CType(pRasterDS, IRasterPyramid)
                If rastervpords.Present = False Then
                    rastervpords.Create()
                End If
            End If

            ' On success a tool-succeeded entry is logged, followed by a second entry under the
            ' internal function name.
            toolName = c_Message.LOG_TOOL_SUCCEEDED
            funcName = DisplayName
            LogFile.ET_WriteLogEntry(toolName, funcName, True)
            toolName = c_Message.LOG_FUNCTION_FAILED
            funcName = c_General.FUNCTION_INTERNAL_NAME
            Dim ok As Boolean = LogFile.ET_WriteLogEntry(toolName, funcName, False)

        Catch ex As Exception
            ' Any exception in the run, including a failed cast or number conversion, ends as one
            ' error that holds the tool's display name and the Err description.
            message.AddError(2, DisplayName & c_Message.ERR_FUNCTION_FAILED & Err.Description)
        End Try
    End Sub


#End Region

End Class
