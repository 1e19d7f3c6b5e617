' Defines a geoprocessing tool that turns a point or polyline feature layer into a density raster
' by passing its inputs to the Density method of the shared ETS_Core engine. The framework reads
' ParameterInfo to learn six positional parameters, calls Validate as the user edits them, and
' calls Execute to run the tool. Validate and Execute both read parameters by position, so the
' order built in ParameterInfo must stay fixed. Validate carries the input layer's extent and
' spatial reference into the output raster description. Execute removes an existing output when
' allowed, turns the unit choice into an area factor, runs Density, builds pyramids and writes log
' entries. Option Strict Off lets several Object values go into interface variables without casts,
' so a wrong type surfaces only at run time.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ETS30_100
Imports App

Public Class ETS_GPDensity
    Implements IGPFunction

    'GP value and message related
    Private pInputParamValue As IGPValue
    ''' <summary>
    ''' Validate fills this field from ParameterInfo only when it is Nothing, while Execute
    ''' overwrites it with the values it receives; after a run, Validate therefore reads those
    ''' values in place of fresh definitions. pInputParamValue is likewise shared as a scratch slot
    ''' that every method reassigns for each parameter it reads.
    ''' </summary>
    Private pParameterArray As IArray
    ''' <summary>
    ''' One GPUtilities instance per tool object serves for standard validation, for unpacking and
    ''' packing values and for decoding feature layers.
    ''' </summary>
    Private pUtils As GPUtilities = New GPUtilitiesClass

    'GPTool name, help, display and metadata
    Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
        Get
            ' Name, display name, metadata file and the other texts are all looked up in
            ' StringTable by numeric key, so each key must match an entry in that table.
            IGPFunction_Name = StringTable.GetString(5472)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements IGPFunction.DisplayName
        Get
            IGPFunction_DisplayName = StringTable.GetString(26595)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            IGPFunction_MetadataFile = StringTable.GetString(31792)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            ' A fixed topic number that the framework uses together with the help file below.
            IGPFunction_HelpContext = 2080
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            ' Returning Nothing supplies no custom dialog class, so the framework shows its own
            ' default dialog.
            IGPFunction_DialogCLSID = Nothing
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The string is appended directly to the application directory path and no separator
            ' is inserted, so the table entry must supply any separator itself.
            IGPFunction_HelpFile = My.Application.Info.DirectoryPath & StringTable.GetString(28457)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As IName Implements IGPFunction.FullName
        Get
            IGPFunction_FullName = CType(NameFactory.bd(65), IName)
        End Get
    End Property

    'Parameter definitions of the tool
    Private ReadOnly Property IGPFunction_ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            ' A new array of six parameters is built on every call. Index 0 is the input layer, 1
            ' the output raster, 2 a field, 3 and 4 doubles, and 5 a unit string. Any exception
            ' during construction returns Nothing rather than a partial array.
            Dim ESRI_UID As UID = New UIDClass
            Try
                ' This UID is attached only to the field parameter, as its control class.
                ESRI_UID.Value = StringTable.GetString(31016)
                Dim parameterArray As IArray = New ESRI.ArcGIS.esriSystem.ArrayClass
                Dim parameterEdit As IGPParameterEdit = New GPParameterClass
                Dim featureClassDomain As IGPFeatureClassDomain = New GPFeatureClassDomainClass
                ' Only polyline and point feature classes satisfy the domain of the input layer.
                featureClassDomain.AddType(esriGeometryType.esriGeometryPolyline)
                featureClassDomain.AddType(esriGeometryType.esriGeometryPoint)
                parameterEdit.DataType = New GPFeatureLayerTypeClass
                parameterEdit.Domain = featureClassDomain
                parameterEdit.Value = New GPFeatureLayerClass
                parameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameterEdit.DisplayName = StringTable.GetString(29521)
                parameterEdit.Name = StringTable.GetString(29548)
                parameterEdit.Enabled = True
                parameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(parameterEdit)
                parameterEdit = New GPParameterClass
                ' The output raster parameter has the output direction; Validate later replaces
                ' its value with a copy that carries extent, spatial reference and band count.
                parameterEdit.DataType = New DERasterDatasetType
                parameterEdit.Value = New DERasterDatasetClass
                parameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                parameterEdit.DisplayName = StringTable.GetString(29998)
                parameterEdit.Enabled = True
                parameterEdit.Name = StringTable.GetString(30025)
                parameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(parameterEdit)
                parameterEdit = New GPParameterClass
                parameterEdit.DataType = New FieldType
                Dim fieldDomain As IGPFieldDomain = New GPFieldDomainClass
                ' Only small integer, integer and double fields satisfy this domain.
                fieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                fieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                fieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                parameterEdit.Domain = fieldDomain
                parameterEdit.Value = New FieldClass
                parameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameterEdit.DisplayName = StringTable.GetString(31093)
                parameterEdit.Enabled = True
                ' The dependency names the parameter at index 0, so the field choices are taken
                ' from the chosen input layer; this key must equal the one used for that
                ' parameter's Name.
                parameterEdit.AddDependency(StringTable.GetString(29548))
                parameterEdit.Name = StringTable.GetString(31116)
                parameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterEdit.ControlCLSID = ESRI_UID
                parameterArray.Add(parameterEdit)
                parameterEdit = New GPParameterClass
                ' Index 3 is the value Execute reads as the search radius; Validate accepts only a
                ' positive number here.
                parameterEdit.DataType = New GPDoubleType
                parameterEdit.Value = New GPDoubleClass
                parameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameterEdit.DisplayName = StringTable.GetString(30046)
                parameterEdit.Enabled = True
                parameterEdit.Name = StringTable.GetString(30065)
                parameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(parameterEdit)
                parameterEdit = New GPParameterClass
                ' Index 4 is the value Execute reads as the area multiplier, and it must also be a
                ' positive number.
                parameterEdit.DataType = New GPDoubleType
                parameterEdit.Value = New GPDoubleClass
                parameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameterEdit.DisplayName = StringTable.GetString(31827)
                parameterEdit.Enabled = True
                parameterEdit.Name = StringTable.GetString(31864)
                parameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(parameterEdit)
                parameterEdit = New GPParameterClass
                parameterEdit.DataType = New GPStringType
                parameterEdit.Value = New GPStringClass
                parameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameterEdit.DisplayName = StringTable.GetString(31901)
                parameterEdit.Enabled = True
                parameterEdit.Name = StringTable.GetString(31922)
                parameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Each of the ten codes uses the same string as both code and label, so GetAsText
                ' in Execute returns exactly the string that is passed on for unit conversion.
                Dim unitsDomain As IGPCodedValueDomain = New GPCodedValueDomainClass
                unitsDomain.AddStringCode(StringTable.GetString(31943), StringTable.GetString(31943))
                unitsDomain.AddStringCode(StringTable.GetString(31980), StringTable.GetString(31980))
                unitsDomain.AddStringCode(StringTable.GetString(32005), StringTable.GetString(32005))
                unitsDomain.AddStringCode(StringTable.GetString(28072), StringTable.GetString(28072))
                unitsDomain.AddStringCode(StringTable.GetString(32038), StringTable.GetString(32038))
                unitsDomain.AddStringCode(StringTable.GetString(32059), StringTable.GetString(32059))
                unitsDomain.AddStringCode(StringTable.GetString(27926), StringTable.GetString(27926))
                unitsDomain.AddStringCode(StringTable.GetString(32082), StringTable.GetString(32082))
                unitsDomain.AddStringCode(StringTable.GetString(32105), StringTable.GetString(32105))
                unitsDomain.AddStringCode(StringTable.GetString(32120), StringTable.GetString(32120))
                parameterEdit.Domain = unitsDomain
                parameterArray.Add(parameterEdit)
                IGPFunction_ParameterInfo = (parameterArray)
            Catch
                IGPFunction_ParameterInfo = Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The framework's standard checks run first. Each parameter position is then visited in turn
    ''' and empty values are skipped. When a custom check fails, the message at that position is
    ''' replaced, so the result keeps one message per parameter.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim paramCount As Integer
        Dim outputDataset As IDEGeoDataset
        Dim outputDQElement As IDataset = Nothing
        Dim outputExtent As IEnvelope = Nothing
        Dim outputDescription As String = String.Empty
        Dim IGP_Messages As IGPMessages = New GPMessagesClass
        Dim outputRasterDataset As IRasterDataset2 = Nothing
        Dim outputRasterLayer As IRasterLayer = Nothing
        Dim outputRaster As IRaster = Nothing
        Dim inputFeatureClass As IFeatureClass = Nothing
        Dim inputSpatialReference As ISpatialReference = Nothing
        Dim IGP_Message As IGPMessage
        Dim input_FeatureClass_Extent As IGeoDataset
        Dim inputGPParameter, outputGPParameter As IGPParameter

        Try

            'Make sure the parameter definitions are loaded
            If pParameterArray Is Nothing Then
                ' Validate can be called before any run has set the field, so the definitions are
                ' loaded on demand here.
                pParameterArray = IGPFunction_ParameterInfo()
            End If

            ' InternalValidate returns one message per parameter. The custom checks below call
            ' ReplaceError at the same index, so a custom error takes the place of whatever
            ' standard message was there.
            IGP_Messages = pUtils.InternalValidate(pParameterArray, paramvalues, updateValues, True, envMgr)

            ' Validate output schema
            For paramCount = 0 To pParameterArray.Count - 1
                outputGPParameter = CType(pParameterArray.Element(paramCount), IGPParameter)
                ' The loop is bounded by the definitions' count and reads paramvalues at the same
                ' index, so both arrays are expected to share the same positions.
                inputGPParameter = CType(paramvalues.Element(paramCount), IGPParameter)
                pInputParamValue = pUtils.UnpackGPValue(inputGPParameter)
                IGP_Message = IGP_Messages.GetMessage(paramCount)
                ' An empty input at index 0 skips Case 0, which leaves outputExtent and
                ' inputSpatialReference as Nothing when Case 1 describes the output.
                If pInputParamValue.IsEmpty() Then
                    Continue For
                End If
                Select Case paramCount
                    Case 0
                        If pUtils.Exists(pInputParamValue) Then
                            Dim inputFeatureClassName As String = pInputParamValue.GetAsText()
                            'FC Layer option doesn't handle OLE path names. Convert if necessary.
                            If inputFeatureClassName.Contains(StringTable.GetString(28454)) Then
                                ' The converted path is written back into the unpacked value
                                ' before the layer is decoded from it.
                                inputFeatureClassName = FileTypeResolver.ETG_ConvertPathToETSFormat(inputFeatureClassName)
                                pInputParamValue.SetAsText(inputFeatureClassName)
                            End If
                            ' DecodeFeatureLayer fills inputFeatureClass through its argument. The
                            ' extent and spatial reference taken from it feed Case 1, which relies
                            ' on index 0 being visited first in this loop.
                            pUtils.DecodeFeatureLayer(pInputParamValue, inputFeatureClass, Nothing)
                            input_FeatureClass_Extent = CType(inputFeatureClass, IGeoDataset)
                            outputExtent = input_FeatureClass_Extent.Extent
                            inputSpatialReference = input_FeatureClass_Extent.SpatialReference
                        Else
                            ' When the value does not exist as data, the extent and spatial
                            ' reference are read from the value's own description instead.
                            outputDataset = CType(pInputParamValue, IDEGeoDataset)
                            outputExtent = outputDataset.Extent
                            inputSpatialReference = outputDataset.SpatialReference
                        End If
                    Case 1
                        ' Check output raster name
                        Dim outputTheRasterWorkspaceName, outputTheRasterDatasetName, outputTheRasterLayerName As String
                        outputTheRasterWorkspaceName = String.Empty
                        outputTheRasterDatasetName = String.Empty
                        outputTheRasterLayerName = String.Empty
                        Dim validOutputRasterName As Boolean = False
                        Dim outputRasterName As String = pInputParamValue.GetAsText()
                        'Test if output string contains OLE
                        If outputRasterName.Contains(StringTable.GetString(28454)) Then
                            outputRasterName = FileTypeResolver.ETG_ConvertPathToETSFormat(outputRasterName)
                            pInputParamValue.SetAsText(outputRasterName)
                        End If
                        ' ETG_IsValidRasterName splits the name into workspace, dataset and layer
                        ' parts through its reference arguments and returns a status string, which
                        ' is compared with table entries below.
                        Dim nameResult As String = RasterFileUtils.ETG_IsValidRasterName(outputRasterName, outputTheRasterWorkspaceName, outputTheRasterDatasetName, _
                                                                                       outputTheRasterLayerName, validOutputRasterName, True)
                        ' The 30084 status passes with no message. The 30089 status gets a fixed
                        ' error text here, whereas Execute handles that status by deleting the
                        ' existing dataset. Any other status is reported after the parameter name.
                        Select Case nameResult
                            Case StringTable.GetString(30084)
                                'This is okay!
                            Case StringTable.GetString(30089)
                                IGP_Messages.ReplaceError(paramCount, 2, StringTable.GetString(30102))
                            Case Else
                                IGP_Messages.ReplaceError(paramCount, 2, outputGPParameter.Name & StringTable.GetString(30201) & nameResult)
                        End Select

                        'Set extent
                        Dim outputClone As IClone = CType(pInputParamValue, IClone)
                        outputDataset = CType(outputClone.Clone, IDEGeoDataset)
                        outputDataset.Extent = outputExtent
                        outputDataset.SpatialReference = inputSpatialReference

                        'Band count
                        Dim outputRasterSize As IDERasterDataset = CType(outputDataset, IDERasterDataset)
                        outputRasterSize.BandCount = 1

                        Dim outputRasterName1 As IDataElement = CType(outputRasterSize, IDataElement)
                        Dim outputRasterValue As IGPValue = CType(outputRasterName1, IGPValue)
                        ' PackGPValue stores the edited copy in the parameter, so the framework
                        ' sees the described extent, spatial reference and single band.
                        pUtils.PackGPValue(outputRasterValue, inputGPParameter)

                    Case 2
                        'Nothing to do here
                    Case 3
                        ' Two checks apply in order, and the first failure ends the case. Text
                        ' such as "abc" fails the numeric test, "0" or "-2.5" fails the positive
                        ' test, and "0.5" passes both.
                        If Not IsNumeric(pInputParamValue.GetAsText()) Then
                            IGP_Messages.ReplaceError(paramCount, 2, outputGPParameter.Name & StringTable.GetString(30206))
                            Exit Select
                        End If
                        If CDbl(pInputParamValue.GetAsText()) <= 0 Then
                            IGP_Messages.ReplaceError(paramCount, 2, outputGPParameter.Name & StringTable.GetString(32129))
                            Exit Select
                        End If
                    ' Index 4 gets the same two checks as index 3; the unit string at index 5 has
                    ' no custom check.
                    Case 4
                        If Not IsNumeric(pInputParamValue.GetAsText()) Then
                            IGP_Messages.ReplaceError(paramCount, 2, outputGPParameter.Name & StringTable.GetString(30206))
                            Exit Select
                        End If
                        If CDbl(pInputParamValue.GetAsText()) <= 0 Then
                            IGP_Messages.ReplaceError(paramCount, 2, outputGPParameter.Name & StringTable.GetString(32129))
                            Exit Select
                        End If
                End Select
            Next

            Return IGP_Messages
        Catch
            ' Any exception is reported as one general error carrying Err.Description, added after
            ' the messages built so far.
            IGP_Messages.AddError(2, StringTable.GetString(28942) & Err.Description & StringTable.GetString(28949))
            Return IGP_Messages
        End Try
    End Function

    ''' <summary>
    ''' The six parameters are read by position, the way is cleared for the output raster, Density
    ''' runs on the shared core engine, and the output is finished with pyramids and log entries.
    ''' Failures are added to message and the method returns without rethrowing.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        'variables for retrieving parameters
        Dim testDeleteRasterDS As Boolean
        Dim inFeatureClass As IFeatureClass = Nothing
        Dim outputRasterDataset As IRasterDataset2 = Nothing
        Dim inputParameter As IGPParameter
        Dim inputFeatureClass As IFeatureClass = Nothing

        Try

            ' The core engine is created once and kept in WindowInterop, so later runs reuse the
            ' same instance.
            If WindowInterop.CoreEngine Is Nothing Then
                WindowInterop.CoreEngine = New ETS_Core
            End If

            ' From this point the field holds the runtime values rather than the definitions.
            pParameterArray = paramvalues

            'Input Feature class - decode feature class layer (feature class)
            inputParameter = pParameterArray.Element(0)
            pInputParamValue = inputParameter.Value
            ' A value may arrive wrapped as a variable. Every parameter read below unwraps it the
            ' same way before calling GetAsText.
            If TypeOf pInputParamValue Is IGPVariable Then
                pInputParamValue = pUtils.UnpackGPValue(pInputParamValue)
            End If
            ' DecodeFeatureLayer fills inFeatureClass through its argument; that class becomes the
            ' input to Density.
            pUtils.DecodeFeatureLayer(pInputParamValue, inFeatureClass, Nothing)

            'Get output raster - Unpack parameter
            inputParameter = pParameterArray.Element(1)
            pInputParamValue = inputParameter.Value
            If TypeOf pInputParamValue Is IGPVariable Then
                pInputParamValue = pUtils.UnpackGPValue(pInputParamValue)
            End If
            Dim outputRasterName As String = pInputParamValue.GetAsText

            Dim outputRasterPath As String = String.Empty
            Dim outputRasterName_NoPath As String = String.Empty
            Dim outputRaster As String = String.Empty
            Dim outputRaster_CanOverWrite As Boolean = False
            Dim outputRasterStatus As String

            'Make sure the file is valid
            outputRasterStatus = RasterFileUtils.ETG_IsValidRasterName(outputRasterName, outputRasterPath, outputRasterName_NoPath, outputRaster, outputRaster_CanOverWrite, True)

            ' For the 30084 status the run continues. For the 30089 status the existing dataset is
            ' opened from the split path and name, then deleted, and the status becomes 30084 only
            ' when the deletion succeeds. Any other status is added as an error. The check after
            ' this block stops the run unless the status ends as 30084.
            Select Case outputRasterStatus
                Case StringTable.GetString(30084)
                Case StringTable.GetString(30089)
                    Dim outputRasterDS As IRasterDataset = RasterHelpers.ETG_OpenRasterDataset(outputRasterPath, outputRasterName_NoPath)

                    ' Errors added in this block are recorded in the messages and the run stops
                    ' before Density is called.
                    If outputRasterDS Is Nothing Then
                        outputRasterStatus = StringTable.GetString(30255) & outputRasterName
                        message.AddError(2, outputRasterStatus)
                    Else
                        testDeleteRasterDS = RasterFileUtils.ETG_DeleteTempRaster(outputRasterDS)
                        If testDeleteRasterDS = False Then
                            outputRasterStatus = StringTable.GetString(30255) & outputRasterName
                            message.AddError(2, outputRasterStatus)
                        Else
                            outputRasterStatus = StringTable.GetString(30084)
                        End If
                    End If
                Case Else
                    message.AddError(2, outputRasterStatus)
            End Select
            If outputRasterStatus <> StringTable.GetString(30084) Then
                Exit Sub
            End If

            'Get the normalization field name
            inputParameter = pParameterArray.Element(2)
            pInputParamValue = inputParameter.Value
            If TypeOf pInputParamValue Is IGPVariable Then
                pInputParamValue = pUtils.UnpackGPValue(pInputParamValue)
            End If
            Dim zField As String = pInputParamValue.GetAsText

            'Get the search radius
            inputParameter = pParameterArray.Element(3)
            pInputParamValue = inputParameter.Value
            If TypeOf pInputParamValue Is IGPVariable Then
                pInputParamValue = pUtils.UnpackGPValue(pInputParamValue)
            End If
            ' CDbl relies on the text being numeric; text that is not numeric throws, and the
            ' Catch reports it.
            Dim pSearchRadius As Double = CDbl(pInputParamValue.GetAsText())

            'Get the Area units parameter
            inputParameter = pParameterArray.Element(4)
            pInputParamValue = inputParameter.Value
            If TypeOf pInputParamValue Is IGPVariable Then
                pInputParamValue = pUtils.UnpackGPValue(pInputParamValue)
            End If
            Dim pAreaMult As Double = CDbl(pInputParamValue.GetAsText())

            'Get the Input Layer units parameter
            inputParameter = pParameterArray.Element(5)
            pInputParamValue = inputParameter.Value
            If TypeOf pInputParamValue Is IGPVariable Then
                pInputParamValue = pUtils.UnpackGPValue(pInputParamValue)
            End If
            Dim pUnits_Text As String = pInputParamValue.GetAsText()

            Dim inputGeoDataset As IGeoDataset = inFeatureClass
            ' The input layer's spatial reference determines how the unit string is converted just
            ' below.
            Dim inputSpatialReference As ISpatialReference = inputGeoDataset.SpatialReference

            'Convert to an area units
            Dim pArea_Fix As Double = SpatialFunctions.ET_ConvertAreaUnits(inputSpatialReference, pUnits_Text)

            'If error then default to square meters
            If pArea_Fix = 0 Then
                pArea_Fix = 1
            Else
                ' Density receives the reciprocal of the conversion result. For example, a result
                ' of 4 gives a factor of 0.25, while a zero result was set to 1 above, so no
                ' division by zero occurs.
                pArea_Fix = 1 / pArea_Fix
            End If

            Dim ETLayerFile As String = String.Empty
            ' A start entry is logged under the tool's display name before Density runs.
            Dim stMessage As String = StringTable.GetString(29319)
            Dim stCategory As String = IGPFunction_DisplayName
            Dim inputResponse_Success As Boolean = True
            Dim addToLog As Boolean = LogFile.ET_WriteLogEntry(stMessage, stCategory, inputResponse_Success)
            ' Density receives the feature class, the output as path, bare name and full form, the
            ' field, the radius, the multiplier and the unit factor. ETLayerFile starts empty, and
            ' its text is appended to the error message when Density returns Nothing.
            outputRasterDataset = WindowInterop.CoreEngine.Density(inFeatureClass, outputRasterPath, outputRasterName_NoPath, outputRaster, zField, pSearchRadius, pAreaMult, pArea_Fix, ETLayerFile)

            ' A Nothing result counts as failure. An error is added, a failure entry and a closing
            ' entry are logged, and the run ends before any pyramids are built.
            If outputRasterDataset Is Nothing Then
                message.AddError(2, StringTable.GetString(29330) & IGPFunction_DisplayName & ETLayerFile)
                stMessage = StringTable.GetString(29365)
                stCategory = IGPFunction_DisplayName
                inputResponse_Success = True
                addToLog = LogFile.ET_WriteLogEntry(stMessage, stCategory, inputResponse_Success)
                stMessage = StringTable.GetString(29376)
                stCategory = StringTable.GetString(29445)
                inputResponse_Success = False
                addToLog = LogFile.ET_WriteLogEntry(stMessage, stCategory, inputResponse_Success)
                Exit Sub
            Else
                ' The first two characters of the version string decide between IRasterPyramid2
                ' and IRasterPyramid. On either path, pyramids are created only when none are
                ' present yet.
                If Left(SpatialFunctions.ET_GetArcGISVersion(), 2) = StringTable.GetString(30290) Then
                    Dim ET_Pyramid As IRasterPyramid2 = CType(outputRasterDataset, IRasterPyramid2)
                    If ET_Pyramid.Present = False Then
                        ET_Pyramid.Create()
                    End If
                Else
                    Dim ET_Pyramid As IRasterPyramid = CType(outputRasterDataset, IRasterPyramid)
                    If ET_Pyramid.Present = False Then
                        ET_Pyramid.Create()
                    End If
                End If
            End If

            ' A successful run logs its completion entry, then the same closing entry used on
            ' failure; that closing entry carries a False success flag on both paths.
            stMessage = StringTable.GetString(29448)
            stCategory = IGPFunction_DisplayName
            inputResponse_Success = True
            addToLog = LogFile.ET_WriteLogEntry(stMessage, stCategory, inputResponse_Success)
            stMessage = StringTable.GetString(29376)
            stCategory = StringTable.GetString(29445)
            inputResponse_Success = False
            addToLog = LogFile.ET_WriteLogEntry(stMessage, stCategory, inputResponse_Success)

            Exit Sub

        Catch
            ' Any exception is reported as a single error made of the display name, a table text
            ' and Err.Description.
            message.AddError(2, IGPFunction_DisplayName & StringTable.GetString(29463) & Err.Description)
            Exit Sub
        End Try
    End Sub

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        ' Returning Nothing supplies no custom renderer for the tool's outputs.
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ' Licensing is decided by the generator form, which is created once and kept in
        ' WindowInterop. The info and level strings it fills are discarded here.
        If WindowInterop.GeneratorForm Is Nothing Then
            WindowInterop.GeneratorForm = New STE_GenFR
        End If

        Dim pLicenseInfo As String = String.Empty
        Dim pLicenseLevel As String = String.Empty

        If CType(WindowInterop.GeneratorForm, _STE_GenFR).IsLicensed(pLicenseInfo, pLicenseLevel) Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
