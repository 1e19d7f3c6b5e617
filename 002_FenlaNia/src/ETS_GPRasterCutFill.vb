' Defines a geoprocessing tool that builds a cut/fill raster from a polygon feature layer and a
' surface raster, and hands the actual computation to the core engine's CutFillRaster.
' ParameterInfo defines four parameters in a fixed order: polygon layer, surface raster, output
' raster and padding field. Validate and Execute both read the parameters by those indices.
' Validate converts paths picked from the map, checks the surface pixel type and the output name,
' and gives the output parameter the surface's extent and spatial reference. Execute unpacks the
' same values, deletes an existing output raster, may convert the surface into a temporary dataset
' of another data type, runs the cut/fill and then builds pyramids. The fields InputPtValue and
' m_paramvalues are shared across calls: Validate builds m_paramvalues from ParameterInfo when it
' is empty, and Execute replaces it with the runtime array.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports System.Runtime.InteropServices
Imports ETS30_100
Imports App

''' <summary>
''' Implements IGPFunction, so the geoprocessing framework obtains the tool's names, help,
''' parameters, validation and execution through the members below.
''' </summary>
Public Class ETS_GPRasterCutFill
    Implements IGPFunction

    ''' <summary>
    ''' Holds the most recently unpacked parameter value; Validate and Execute overwrite it for
    ''' every parameter, so its content only matters until the next assignment.
    ''' </summary>
    Dim InputPtValue As IGPValue
    ''' <summary>
    ''' In Validate this holds the definitions from ParameterInfo; Execute replaces it with the
    ''' runtime values, and in both cases index 0 to 3 must match the order ParameterInfo builds.
    ''' </summary>
    Dim m_paramvalues As IArray
    ''' <summary>
    ''' Created once in the constructor, so the unpack, pack, existence, open and decode helpers are
    ''' ready before Validate or Execute is called.
    ''' </summary>
    Dim m_gpUtilities As GPUtilities

    Public Sub New()
        ' Create a new gputility object
        m_gpUtilities = New GPUtilities
    End Sub

#Region "IGPFunction Members"

    ''' <summary>
    ''' Besides being shown to the user, this text labels the log entries and error messages written
    ''' by Execute.
    ''' </summary>
    ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Dim strName As String

            strName = "Cut / Fill"
            Return strName
        End Get
    End Property

    'Returns the function's tool name...note that this NAME is what is used in the 
    'Drag and Drop collaboration with CModelBuilder and should not be localized
    ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' CType throws InvalidCastException if the object from NameFactory.bd does not support
            ' IName, so this property fails rather than returning Nothing.
            Return CType(NameFactory.bd(54), IName)
        End Get
    End Property

    ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            ' Context number looked up inside the file returned by HelpFile.
            Return 5030
        End Get
    End Property

    ''' <summary>
    ''' The path is built from the application's directory, so the .chm file must sit in that folder
    ''' to be found.
    ''' </summary>
    ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            'Return help file path
            Return My.Application.Info.DirectoryPath & "\SelnoZaTools.chm"
        End Get
    End Property

    ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            ' A bare file name with no directory part.
            Return "GPCutFill.xml"
        End Get
    End Property

    ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            ' Identifier used to call the tool, distinct from the user-facing DisplayName.
            Return "ETS_RasterCutFill"
        End Get
    End Property

    ''' <summary>
    ''' Even with the generic dialog, the padding parameter still gets its own control through
    ''' ControlCLSID in ParameterInfo.
    ''' </summary>
    ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            'Return Nothing to use the generic dialog
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' No parameter is given a custom renderer.
    ''' </summary>
    Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

    ''' <summary>
    ''' Creates the shared generator form on first use and asks it for licence status; the info and
    ''' message strings it fills by reference are discarded, and only the Boolean is returned.
    ''' </summary>
    Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' The form is stored on WindowInterop, so later calls, including from other tools that use
        ' the same holder, reuse this instance.
        If WindowInterop.GeneratorForm Is Nothing Then
            WindowInterop.GeneratorForm = New STE_GenFR
        End If

        'Check if ETS is licensed
        Dim strLicenseMessage As String
        Dim strLicenseInfo As String = String.Empty
        strLicenseMessage = String.Empty
        Dim bFlag As Boolean = WindowInterop.GeneratorForm.IsLicensed(strLicenseInfo, strLicenseMessage)
        If bFlag = True Then Return True

        Return bFlag
    End Function

    ''' <summary>
    ''' Builds a fresh array on every read, and the position of each parameter is the contract that
    ''' Validate and Execute rely on; any exception while building makes the property return
    ''' Nothing.
    ''' </summary>
    ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Dim [paramarray] As IArray
            Dim featureClassDomain As IGPFeatureClassDomain
            Dim optionalparam As IGPParameterEdit
            ' This UID is attached only to the padding value parameter at index 3.
            Dim cutFillUID As UID = New UIDClass()

            Try
                cutFillUID.Value = "esriGeoprocessingUIEditors.ETS_GPRasterCutFillUIControl"

                'Set up interface
                [paramarray] = New ESRI.ArcGIS.esriSystem.Array

                '0 Input feature layer (Polygon)
                optionalparam = New GPParameter()
                ' The domain limits parameter 0 to polygon feature classes, so line or point
                ' layers are rejected by the framework's own validation.
                featureClassDomain = New GPFeatureClassDomain()
                featureClassDomain.AddType(esriGeometryType.esriGeometryPolygon)
                With optionalparam
                    .DataType = New GPFeatureLayerType()
                    .Domain = featureClassDomain

                    .Value = New GPFeatureLayer
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = "Tie Line Shapefile"
                    .Name = "inFeature"
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                ' Index 0 is read by Validate and by Execute as the feature layer.
                [paramarray].Add(optionalparam)

                '1 Input Tie Surface
                optionalparam = New GPParameter()
                optionalparam.DataType = New DERasterDatasetType()
                optionalparam.DataType = New GPRasterLayerType()
                optionalparam.Value = New DERasterDataset()
                optionalparam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                optionalparam.DisplayName = "Tie Surface or Image Raster"
                optionalparam.Enabled = True
                optionalparam.Name = "inSurface"
                optionalparam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Index 1 is opened in Validate and Execute either as a raster layer or as a
                ' raster dataset, depending on the value's data type name.
                [paramarray].Add(optionalparam)

                '2 Output Cut/Fill Raster
                optionalparam = New GPParameter()
                ' Index 2 is an output; Validate later overwrites its value with a clone that
                ' carries the surface's extent and spatial reference.
                optionalparam.DataType = New DERasterDatasetType()
                optionalparam.Value = New DERasterDataset()
                optionalparam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                optionalparam.DisplayName = "Output Cut/Fill Raster"
                optionalparam.Enabled = True
                optionalparam.Name = "outCutFill"
                optionalparam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramarray].Add(optionalparam)

                '3-Padding value - as a field
                optionalparam = New GPParameter()
                optionalparam.DataType = New FieldType()
                ' The field domain accepts only numeric fields: short integer, long integer, float
                ' and double.
                Dim fldDomain As IGPFieldDomain = New GPFieldDomain
                fldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                fldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                fldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                fldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                optionalparam.Domain = fldDomain
                optionalparam.Value = New Field
                optionalparam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                optionalparam.DisplayName = "Padding Value"
                optionalparam.Enabled = True
                ' The field list is taken from the parameter named "inFeature", so this string
                ' must match the Name set on parameter 0.
                optionalparam.AddDependency("inFeature")
                optionalparam.Name = "paddingValue"
                optionalparam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                optionalparam.ControlCLSID = cutFillUID
                ' Index 3 is read in Execute as text and passed unchanged to CutFillRaster.
                [paramarray].Add(optionalparam)

                Return [paramarray]
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the framework's internal checks and then walks the parameters by index. Messages in
    ''' gpMessages are aligned with parameter indices, so ReplaceError(intParameterCount, 2, ...)
    ''' replaces that parameter's message with an error of severity 2. Any exception appends a
    ''' general error and returns the messages collected so far.
    ''' </summary>
    Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim iPixFlag As Short
        Dim inDEGeoDataset As IDEGeoDataset
        Dim rasterSurfaceDataset As IDataset
        Dim pEnv As IEnvelope
        Dim inputFeatureClass As IFeatureClass = Nothing
        Dim inGeoDataset As IGeoDataset
        Dim pSpatRef As ISpatialReference
        Dim gpMessages As IGPMessages = New GPMessages
        Dim gpParam, paramvar As IGPParameter
        Dim inputSurfRaster As IRaster
        Dim rastDataset As IRasterDataset2
        Dim pRastLayer As IRasterLayer
        Dim strRasterFile As String = ""

        'Initialize 
        rastDataset = Nothing
        pRastLayer = Nothing
        inputSurfRaster = Nothing
        rasterSurfaceDataset = Nothing
        pEnv = Nothing
        pSpatRef = Nothing

        'Internal Validate
        Try
            Dim strPixType As String

            'this method will update messages based on parameter type requirements
            If m_paramvalues Is Nothing Then m_paramvalues = Me.ParameterInfo
            ' InternalValidate compares the runtime values with the definitions and returns one
            ' message per parameter, which the loop below may replace.
            gpMessages = m_gpUtilities.InternalValidate(m_paramvalues, paramvalues, updateValues, True, envMgr)

            ' For each parameter that a value has been set for, ensure that it is correct type and valid
            Dim intParameterCount As Integer
            ' The loop bound comes from the definitions, so it visits four parameters in index
            ' order. That order ensures the surface at index 1 sets pEnv and pSpatRef before the
            ' output at index 2 reads them.
            For intParameterCount = 0 To m_paramvalues.Count - 1
                gpParam = m_paramvalues.Element(intParameterCount)
                paramvar = paramvalues.Element(intParameterCount)
                InputPtValue = m_gpUtilities.UnpackGPValue(paramvar)
                Dim gpMessage As IGPMessage = gpMessages.GetMessage(intParameterCount)

                ' Empty values are skipped here because the framework already reports missing
                ' required values.
                If InputPtValue.IsEmpty Then
                    'ignore empty values(if this is a required value gp will generate an error message for you)
                ElseIf intParameterCount = 0 Then
                    Dim strInputFile As String
                    If m_gpUtilities.Exists(InputPtValue) Then
                        strInputFile = InputPtValue.GetAsText
                        If strInputFile.Contains("<") Then     'selected from map
                            ' The converted path is written back into the value, so later reads of
                            ' the same parameter see the new form.
                            strInputFile = FileTypeResolver.ETG_ConvertPathToETSFormat(strInputFile)
                            InputPtValue.SetAsText(strInputFile)
                        End If
                        ' Fills inputFeatureClass by reference from the layer value.
                        m_gpUtilities.DecodeFeatureLayer(InputPtValue, inputFeatureClass, Nothing)
                    End If
                ElseIf intParameterCount = 1 Then
                    ' [1] Input Surface Raster
                    Dim inRasterName As String = InputPtValue.GetAsText
                    If m_gpUtilities.Exists(InputPtValue) Then
                        If inRasterName.Contains("<") Then     'selected from map
                            inRasterName = FileTypeResolver.ETG_ConvertPathToETSFormat(inRasterName)
                            gpMessage = InputPtValue.SetAsText(inRasterName)
                        End If
                        ' A raster layer is opened through its layer, while a dataset produces a
                        ' full raster; any other type name leaves inputSurfRaster unchanged.
                        If InputPtValue.DataType.Name = "GPRasterLayer" Then
                            pRastLayer = m_gpUtilities.OpenDataset(InputPtValue)
                            'Open up raster from raster layer
                            inputSurfRaster = RasterHelpers.ETG_OpenRasterFromLayer(pRastLayer)
                        ElseIf InputPtValue.DataType.Name = "DERasterDataset" Then
                            rastDataset = m_gpUtilities.OpenDataset(InputPtValue)
                            ' This works for Computed Raster Datasets as well
                            inputSurfRaster = rastDataset.CreateFullRaster
                        End If

                        'Get input surface characteristics
                        inGeoDataset = inputSurfRaster
                        ' Extent and spatial reference are kept in locals so that parameter 2 can
                        ' copy them onto the output description.
                        pEnv = inGeoDataset.Extent
                        pSpatRef = inGeoDataset.SpatialReference

                        strPixType = RasterHelpers.ETG_GetPixelType(inputSurfRaster, iPixFlag)
                        ' ETG_GetPixelType returns a flag by reference, and flags of 9 or lower,
                        ' or exactly 99, mark the surface as invalid. For example, flag 9 is
                        ' rejected, while flag 10 passes.
                        If (iPixFlag <= 9) Or (iPixFlag = 99) Then gpMessages.ReplaceError(intParameterCount, 2, gpParam.Name & " invalid input data type")
                    Else
                        ' When the surface does not exist yet, its extent and spatial reference
                        ' are read from the value itself as a data element description.
                        inDEGeoDataset = InputPtValue
                        pEnv = inDEGeoDataset.Extent
                        pSpatRef = inDEGeoDataset.SpatialReference
                    End If
                ElseIf intParameterCount = 2 Then
                    ' Output Cut/Fill raster
                    Dim strRasterOut, strPathOut, strNameOut, strFileOut, strOut As String
                    Dim bCheckOut As Boolean
                    strNameOut = "" : strPathOut = "" : strFileOut = ""
                    bCheckOut = False
                    strRasterOut = InputPtValue.GetAsText
                    If strRasterOut.Contains("<") Then     'selected from map
                        strRasterOut = FileTypeResolver.ETG_ConvertPathToETSFormat(strRasterOut)
                        gpMessage = InputPtValue.SetAsText(strRasterOut)
                    End If

                    'Check if the input is a valid raster name
                    strOut = RasterFileUtils.ETG_IsValidRasterName(strRasterOut, strPathOut, strNameOut, strFileOut, bCheckOut, True)
                    ' The success text of the name check adds no message.
                    Select Case strOut
                        Case StringTable.sw(30084)
                        ' This status, which Execute treats as an existing raster to delete, is
                        ' reported here as an error on parameter 2.
                        Case StringTable.sw(30089)
                            gpMessages.ReplaceError(intParameterCount, 2, "Bad raster dataset name")
                        Case Else
                            ' Any other status text is appended to the path error, so the user
                            ' sees the helper's own reason.
                            gpMessages.ReplaceError(intParameterCount, 2, gpParam.Name & " invalid file path" & strOut)
                    End Select

                    'Set the output parameter
                    Dim inputval As ESRI.ArcGIS.esriSystem.IClone
                    ' A clone is edited rather than the unpacked value itself.
                    inputval = CType(InputPtValue, IClone)
                    inDEGeoDataset = CType(inputval.Clone, IDEGeoDataset)

                    ' If parameter 1 was empty, pEnv and pSpatRef are still Nothing when assigned
                    ' here.
                    inDEGeoDataset.Extent = pEnv
                    inDEGeoDataset.SpatialReference = pSpatRef

                    Dim pRasterDataset As IDERasterDataset
                    pRasterDataset = inDEGeoDataset
                    ' The output is described as a single band raster.
                    pRasterDataset.BandCount = 1

                    Dim pDataset As IDataElement
                    pDataset = pRasterDataset

                    Dim pEditValue As IGPValue
                    pEditValue = pDataset
                    ' Packing the edited description back into the runtime parameter lets the
                    ' framework see the output's extent, spatial reference and band count before
                    ' execution.
                    m_gpUtilities.PackGPValue(pEditValue, paramvar)
                End If
            Next intParameterCount

            Validate = gpMessages

        Catch ex As Exception
            ' Err.Description carries the text of the caught exception, and the error has severity
            ' 2.
            gpMessages.AddError(2, "Error in ETS validate" & Err.Description & " - Line 149")
            Validate = gpMessages
        End Try
    End Function

    ''' <summary>
    ''' Reads the four parameters in index order, unpacking any that are model variables. If the
    ''' output name check does not end in the success status, the tool stops before the padding
    ''' value is read. It then converts the surface type if needed, calls CutFillRaster, deletes the
    ''' temporary surface, builds pyramids and writes log entries. Errors are reported through
    ''' message rather than thrown.
    ''' </summary>
    Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim bFlag As Boolean

        Dim inputFeatureClass As IFeatureClass = Nothing
        Dim outRaster As IRasterDataset2
        Dim gpParam As IGPParameter
        Dim surfRaster As IRaster = Nothing
        Dim pFunFL As IRasterLayer = Nothing
        Dim surfRasterDataset As IRasterDataset2 = Nothing

        Try
            ' The core engine is created on first use and then shared through WindowInterop.
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS_Core
            m_paramvalues = paramvalues

            ' Input Feature Class 0
            gpParam = m_paramvalues.Element(0)
            InputPtValue = gpParam.Value

            'if a variable, get the actual value
            If TypeOf InputPtValue Is IGPVariable Then
                InputPtValue = m_gpUtilities.UnpackGPValue(InputPtValue)
            End If

            ' The feature class decoded here is the one passed to CutFillRaster.
            m_gpUtilities.DecodeFeatureLayer(InputPtValue, inputFeatureClass, Nothing)

            ' Input Surface Raster 1
            gpParam = m_paramvalues.Element(1)
            InputPtValue = gpParam.Value
            If TypeOf InputPtValue Is IGPVariable Then
                InputPtValue = m_gpUtilities.UnpackGPValue(InputPtValue)
            End If
            If InputPtValue.DataType.Name = "GPRasterLayer" Then
                'Open up a raster layer
                pFunFL = m_gpUtilities.OpenDataset(InputPtValue)

                'Open up raster from raster layer
                surfRaster = RasterHelpers.ETG_OpenRasterFromLayer(pFunFL)

            ElseIf InputPtValue.DataType.Name = "DERasterDataset" Then
                surfRasterDataset = m_gpUtilities.OpenDataset(InputPtValue)

                ' This works for Computed Raster Datasets as well
                surfRaster = surfRasterDataset.CreateFullRaster
            Else
                ' For other data types an error is added and surfRaster stays Nothing.
                message.AddError(2, gpParam.Name & " invalid datatype")
            End If

            ' Output Cut/Fill Raster 2
            gpParam = m_paramvalues.Element(2)
            InputPtValue = gpParam.Value
            'if a variable, get the actual value
            If TypeOf InputPtValue Is IGPVariable Then
                InputPtValue = m_gpUtilities.UnpackGPValue(InputPtValue)
            End If

            Dim strRasterName As String
            strRasterName = InputPtValue.GetAsText

            Dim strRasterPath, strRasterFile, strName, strcheck As String
            Dim bDeleteFlag As Boolean

            strRasterPath = "" : strRasterFile = "" : strName = "" : bDeleteFlag = False
            ' The path, file and name parts filled here by reference are later passed to
            ' CutFillRaster, so the output goes where this check resolved it.
            strcheck = RasterFileUtils.ETG_IsValidRasterName(strRasterName, strRasterPath, strRasterFile, strName, bDeleteFlag, True)

            ' Success means the name is usable with nothing to remove. "Exists" means an existing
            ' raster is opened and deleted, and strcheck is reset to success on success. Any other
            ' result is itself the error text.
            Select Case strcheck
                Case StringTable.sw(30084) ' all null so nothing to delete
                Case StringTable.sw(30089)
                    Dim pRD As IRasterDataset
                    ' The existing raster is opened from the path and file parts, so that it can
                    ' be deleted before the new one is written.
                    pRD = RasterHelpers.ETG_OpenRasterDataset(strRasterPath, strRasterFile)
                    If pRD Is Nothing Then
                        strcheck = "Could not open raster dataset - " & strRasterName
                        message.AddError(2, strcheck)
                    Else
                        bFlag = RasterFileUtils.ETG_DeleteTempRaster(pRD)
                        If bFlag = False Then
                            strcheck = "Could not open raster dataset - " & strRasterName
                            message.AddError(2, strcheck)
                        Else
                            strcheck = StringTable.sw(30084)
                        End If
                    End If
                Case Else
                    message.AddError(2, strcheck)
            End Select
            ' Any outcome other than success, including a failed open or delete, ends the tool
            ' after its error has been added.
            If strcheck <> StringTable.sw(30084) Then Exit Sub

            ' Padding value 3
            gpParam = m_paramvalues.Element(3)
            InputPtValue = gpParam.Value
            'if a variable, get the actual value
            If TypeOf InputPtValue Is IGPVariable Then
                InputPtValue = m_gpUtilities.UnpackGPValue(InputPtValue)
            End If
            ' The padding value travels as the text of the selected field.
            Dim strPaddingValue As String = InputPtValue.GetAsText

            'Testing for outputs
            Dim strOutMessage As String = ""

            'Show session has started
            Call LogFile.ET_WriteLogEntry("Start", DisplayName, True)

            Dim tempOutRaster As IRasterDataset2 = Nothing

            ' The surface is converted only when GridUtilities reports that this is needed and
            ' that a conversion to the StringTable.GetString(35737) type is possible; otherwise
            ' the original surface is used.
            If GridUtilities.ETG_NeedToChangeType(surfRaster) Then
                ' Get a GDB to write data to
                Dim strReturn As String
                ' The text returned by LicenseChecks.cc is passed to ETG_ChangeDataType together
                ' with the generated name.
                strReturn = LicenseChecks.cc()
                ' A unique temporary name with the "cut_Temp" prefix keeps repeated runs from
                ' colliding.
                Dim gdbName As String = RasterFileUtils.ETG_GetTempRasterName("cut_Temp", "")
                If GridUtilities.ETG_CanChangeType(surfRaster, 0, StringTable.GetString(35737), 0, 0) Then
                    tempOutRaster = GridUtilities.ETG_ChangeDataType(surfRaster, strReturn, gdbName, "cut_Temp", StringTable.GetString(35737), False, False, Me.DisplayName, StringTable.GetString(30932))
                    ' The reference to the original surface is dropped before the converted raster
                    ' replaces it.
                    surfRaster = Nothing
                    ' The full raster is taken from the temporary dataset, which is deleted once
                    ' the cut/fill raster has been built.
                    surfRaster = tempOutRaster.CreateFullRaster
                End If
            End If

            ' Retrieve the raster
            outRaster = WindowInterop.CoreEngine.CutFillRaster(inputFeatureClass, surfRaster, strRasterPath, strRasterFile, strName, strPaddingValue, strOutMessage)
            ' The temporary dataset is deleted whether or not CutFillRaster succeeded, and the
            ' result of the delete only overwrites bFlag.
            If tempOutRaster IsNot Nothing Then bFlag = RasterFileUtils.ETG_DeleteTempRaster(tempOutRaster)
            ' A Nothing result is the only failure signal used here; strOutMessage, filled by the
            ' engine, is appended to the error text.
            If outRaster Is Nothing Then
                ' if tool does not show success, tell the user, otherwise this is all done in the dll
                message.AddError(2, CStr("Error creating cut/fill raster " & Me.DisplayName & strOutMessage))
                Call LogFile.ET_WriteLogEntry("Error in tool execution", Me.DisplayName, True)
                Call LogFile.ET_WriteLogEntry("End", StringTable.GetString(29445), False)
                Exit Sub
            Else
                ' Attempt to build pyramids
                If Left(SpatialFunctions.ET_GetArcGISVersion(), 2) = "10" Then
                    Dim pPyramids As IRasterPyramid2
                    pPyramids = CType(outRaster, IRasterPyramid2)
                    ' Pyramids are built only when absent, so an existing set is left as is.
                    If pPyramids.Present = False Then
                        pPyramids.Create()
                    End If
                Else
                    Dim pPyramids As IRasterPyramid
                    pPyramids = CType(outRaster, IRasterPyramid)
                    If pPyramids.Present = False Then
                        pPyramids.Create()
                    End If
                End If
            End If

            ' Log entries for success and for the end of the session are written only on this path
            ' and on the failure branch above.
            Call LogFile.ET_WriteLogEntry("Successful exit", Me.DisplayName, True)

            'Show Session was stopped
            Call LogFile.ET_WriteLogEntry("End", StringTable.GetString(29445), False)

        Catch ex As Exception
            ' An exception adds an error of severity 2 with the VB error text, and no end entry is
            ' written to the log.
            message.AddError(2, Me.DisplayName & " error " & Err.Description)
        End Try
    End Sub

#End Region

End Class
