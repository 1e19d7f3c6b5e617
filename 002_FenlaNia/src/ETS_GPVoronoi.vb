' Registers a geoprocessing tool that turns an input feature layer into a Voronoi raster. It
' answers the host's IGPFunction calls for the tool's name, help, licensing, parameters,
' validation and execution. ParameterInfo defines four parameters in a fixed order: input
' features, output raster, integer field and cell size. Validate and Execute both read the values
' by those positions. Validate caches the definitions in pArgArray, rewrites backslash paths, and
' gives the output raster the input's extent and spatial reference. Execute resolves each value
' again, clears an existing output where the name check calls for it, runs the shared core engine,
' and builds pyramids on the result.
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CatalogUI
Imports App

Public Class ETS_GPVoronoi
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
    '
    ' Global variables
    '
    Private pInv As IGPValue
    ''' <summary>
    ''' Parameter definitions from ParameterInfo, filled by the first Validate call and kept for
    ''' later ones. Execute declares its own local of the same name and does not use this field.
    ''' </summary>
    Private pArgArray As IArray
    ''' <summary>
    ''' One utilities instance shared by every call for unpacking, packing, decoding and internal
    ''' validation of values.
    ''' </summary>
    Private pGPUtil As ESRI.ArcGIS.Geoprocessing.GPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilities

    Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "Voronoi"
        End Get
    End Property

    Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' The host identifies the tool through this name object, which is only cast here.
            Return CType(NameFactory.bd(58), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            ' Topic number looked up in the help file returned by HelpFile.
            Return 2080
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is found in a Help folder under the directory of the running
            ' application, so it moves with the install location.
            Return (My.Application.Info.DirectoryPath & "\Help\ET_GeoWizards.chm")
        End Get
    End Property


    Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "ET_GPVoronoi_metadata.xml"
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "ET_GPVoronoi"
        End Get
    End Property

    Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the tool to the host's default dialog.
            Return Nothing
        End Get
    End Property
    Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No custom renderer is supplied for any parameter.
        Return Nothing
    End Function


    Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' The generator form is created once and kept in WindowInterop, so later calls reuse the
        ' same instance.
        If WindowInterop.GeneratorForm Is Nothing Then
            WindowInterop.GeneratorForm = New ETS30_100.STE_GenFRClass
        End If

        Dim bIsLicensed As Boolean
        Dim vJobList As String = String.Empty
        Dim vProduct As String = String.Empty
        ' Only the Boolean result decides licensing; the two strings are not read afterwards.
        bIsLicensed = WindowInterop.GeneratorForm.IsLicensed(vJobList, vProduct)
        If bIsLicensed Then Return True
        Return False
    End Function


    Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Dim clsidEditor As New ESRI.ArcGIS.esriSystem.UID
            Dim pGPParamArray As IArray
            Dim pGPParam As IGPParameterEdit

            Try
                ' Editor control assigned to the Field parameter below.
                clsidEditor.Value = "esriCatalogUI.DETypeNameEditDlg"

                ' The order of the Add calls fixes the indexes 0 to 3 that Validate's Select Case
                ' and Execute's Element calls depend on. Inserting a parameter would shift all of
                ' them.
                pGPParamArray = New ESRI.ArcGIS.esriSystem.Array
                ' 0 Input Features or point layer

                pGPParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pGPParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
                pGPParam.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer
                pGPParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParam.DisplayName = "Input Features"
                pGPParam.Name = "Input"
                pGPParam.Enabled = True
                pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pGPParamArray.Add(pGPParam)


                ' 1 Output Raster Layer
                pGPParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pGPParam.DataType = New ESRI.ArcGIS.Geodatabase.DERasterDatasetType
                pGPParam.Value = New ESRI.ArcGIS.Geodatabase.DERasterDataset
                pGPParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                pGPParam.DisplayName = "Output Raster Layer"
                pGPParam.Enabled = True
                pGPParam.Name = "Output_raster_layer"
                pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pGPParamArray.Add(pGPParam)

                ' 2 Field
                pGPParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pGPParam.DataType = New ESRI.ArcGIS.Geodatabase.FieldType

                ' Add an domain type where we accept only esriFieldTypeSmallInteger and esriFieldTypeInteger field types.
                Dim pFieldDomain As ESRI.ArcGIS.Geoprocessing.IGPFieldDomain = New ESRI.ArcGIS.Geoprocessing.GPFieldDomain
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                pGPParam.Domain = CType(pFieldDomain, IGPDomain)

                pGPParam.Value = New ESRI.ArcGIS.Geodatabase.Field
                pGPParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParam.DisplayName = "Field"
                pGPParam.Enabled = True
                ' The dependency on the parameter named Input makes the field choices come from
                ' the input layer, limited to the two integer types in the domain above.
                pGPParam.AddDependency("Input")
                pGPParam.Name = "Field"
                pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pGPParam.ControlCLSID = clsidEditor
                pGPParamArray.Add(pGPParam)

                ' 3 Cell Size
                pGPParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pGPParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleType
                pGPParam.Value = New ESRI.ArcGIS.Geoprocessing.GPDouble
                pGPParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParam.DisplayName = "Cell Size (optional)"
                pGPParam.Enabled = True
                pGPParam.Name = "Cell_size"
                pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pGPParamArray.Add(pGPParam)

                ' Assigning to the property name sets its return value. If any step above throws,
                ' the Catch returns Nothing instead of a partial array.
                ParameterInfo = pGPParamArray

            Catch
                Return Nothing
            End Try

        End Get
    End Property

    Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim pMessages As IGPMessages = New GPMessagesClass
        Dim pDEGDS As IDEGeoDataset
        Dim pEnv As IEnvelope = Nothing
        Dim pSR As ISpatialReference = Nothing
        Dim pFC As IFeatureClass = Nothing
        Try
            ' The definitions are built once and reused. They supply the names used in error
            ' messages and the count the loop walks.
            If (pArgArray Is Nothing) Then pArgArray = ParameterInfo
            ' Internal validation runs first and yields one message per parameter. The checks
            ' below only overwrite those messages, using ReplaceError at the same index.
            pMessages = pGPUtil.InternalValidate(pArgArray, paramvalues, updateValues, True, envMgr)

            ' First check null or empty on required fields
            Dim i As Integer
            Dim inParameters As IGPParameter
            Dim inParamvalues As IGPParameter
            ' Definitions and values are matched by position, so paramvalues must hold at least as
            ' many elements as pArgArray.
            For i = 0 To pArgArray.Count - 1
                inParameters = CType(pArgArray.Element(i), IGPParameter)
                inParamvalues = CType(paramvalues.Element(i), IGPParameter)
                pInv = pGPUtil.UnpackGPValue(inParamvalues)

                Dim pMsg As IGPMessage
                pMsg = pMessages.GetMessage(i)

                ' Empty values get no extra check and keep whatever message InternalValidate
                ' produced.
                If pInv.IsEmpty() Then 'Parameter is null or has no value
                Else
                    Select Case i
                        Case 0       '  Input layer  Get extend
                            Dim pName As String
                            Dim pGDS As IGeoDataset
                            Dim pQF As IQueryFilter = Nothing
                            ' An existing dataset is opened to read its actual extent and spatial
                            ' reference. Otherwise the value is taken as a data element, and its
                            ' stored extent and reference are used.
                            If pGPUtil.Exists(pInv) Then
                                pName = pInv.GetAsText
                                ' A value holding a backslash is treated as a path. It is passed
                                ' through FileTypeResolver.ETG_ConvertPathToETSFormat and written back into the value
                                ' before it is decoded.
                                If (pName.Contains("\")) Then

                                    pName = FileTypeResolver.ETG_ConvertPathToETSFormat(pName)
                                    pInv.SetAsText(pName)

                                End If

                                ' pFC is filled from the value, which may have been rewritten just
                                ' above; the query filter is not used further.
                                pGPUtil.DecodeFeatureLayer(pInv, pFC, pQF)
                                pGDS = CType(pFC, IGeoDataset)
                                ' pEnv and pSR carry over to case 1 later in the same loop. If the
                                ' input is empty, they are still Nothing when case 1 copies them.
                                pEnv = pGDS.Extent
                                pSR = pGDS.SpatialReference

                            Else
                                pDEGDS = CType(pInv, IDEGeoDataset)
                                pEnv = pDEGDS.Extent
                                pSR = pDEGDS.SpatialReference
                            End If

                        Case 1
                            Dim l_sWorkspace As String = String.Empty
                            Dim l_sName As String = String.Empty
                            Dim l_sResponse As String = String.Empty
                            Dim l_sStatus As String
                            Dim bIsArc9Grid As Boolean = False
                            Dim l_sGrid As String = pInv.GetAsText

                            ' The same path rewrite as for the input layer, so the name check
                            ' below sees the converted text.
                            If (l_sGrid.Contains("\")) Then
                                l_sGrid = FileTypeResolver.ETG_ConvertPathToETSFormat(l_sGrid)
                                Dim err = pInv.SetAsText(l_sGrid)
                            End If

                            ' The check splits the grid text into workspace and name and returns a
                            ' status string. Status StringTable.sw(30084) leaves the message
                            ' alone, StringTable.sw(30089) replaces it with a fixed text, and any
                            ' other status is reported after the parameter name.
                            l_sStatus = RasterFileUtils.ETG_IsValidRasterName(l_sGrid, l_sWorkspace, l_sName, l_sResponse, bIsArc9Grid, True)
                            Select Case l_sStatus
                                Case StringTable.sw(30084)

                                Case StringTable.sw(30089)
                                    ' ReplaceError with code 2 overwrites the message
                                    ' InternalValidate produced at index i.
                                    pMessages.ReplaceError(i, 2, StringTable.sw(30102))

                                Case Else
                                    pMessages.ReplaceError(i, 2, inParameters.Name & StringTable.sw(30201) & l_sStatus)

                            End Select

                            ' The output value is cloned rather than edited in place. The clone is
                            ' given the input's extent and spatial reference and one band, then
                            ' packed back into the parameter so the host sees the described
                            ' output.
                            Dim pGrid2 As IClone = CType(pInv, IClone)
                            pDEGDS = CType(pGrid2.Clone, IDEGeoDataset)
                            With pDEGDS
                                .Extent = pEnv
                                .SpatialReference = pSR
                                CType(pDEGDS, IDERasterDataset).BandCount = 1
                                Dim vOut As IDataElement
                                vOut = CType(pDEGDS, IDataElement)
                                Dim lOut As IGPValue
                                lOut = CType(vOut, IGPValue)
                                pGPUtil.PackGPValue(lOut, inParamvalues)

                            End With
                        Case 2

                        Case 3  ' Cell size
                            ' Only checks that the text parses as a number; zero or negative sizes
                            ' pass here.
                            If Not IsNumeric(pInv.GetAsText) Then
                                pMessages.ReplaceError(i, 2, inParameters.Name & StringTable.sw(30206))
                            End If

                    End Select
                End If
            Next i
            Return pMessages

        Catch ex As Exception
            ' Any exception appends one error and still returns the messages gathered so far, so
            ' the host gets a result instead of an exception.
            pMessages.AddError(2, "ET_GPVoronoi:Validate " & Err.Description & StringTable.sw(28949))

            'Return the message objects in which errors/warnings/informative messages may have been added
            Return pMessages
        End Try
    End Function


    Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pOut As IRasterDataset2 = Nothing
        Dim pFC As IFeatureClass = Nothing
        Try

            ' The core engine is created once and shared through WindowInterop, like the generator
            ' form in IsLicensed.
            If WindowInterop.CoreEngine Is Nothing Then
                WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass   ' Handle to core object
            End If


            ' The run values are held in a local, so the field Validate uses keeps the
            ' parameter definitions.
            Dim pArgArray As IArray = paramvalues

            Dim pParam As IGPParameter

            ' Access input feature class
            pParam = CType(pArgArray.Element(0), IGPParameter)
            pInv = pParam.Value
            ' A variable wraps its value, so each parameter is unpacked before it is read; the
            ' same pattern repeats for every index below.
            If TypeOf pInv Is IGPVariable Then
                pInv = pGPUtil.UnpackGPValue(pInv)
            End If

            Dim pQF As IQueryFilter = Nothing
            pGPUtil.DecodeFeatureLayer(pInv, pFC, pQF)

            ' Access internal variables
            Dim strVoronoiRaster As String
            Dim strVoronoiWork As String
            Dim strVoronoiNa As String
            Dim strResponse As String
            pParam = CType(pArgArray.Element(1), IGPParameter)
            pInv = pParam.Value

            If TypeOf pInv Is IGPVariable Then
                pInv = pGPUtil.UnpackGPValue(pInv)
            End If

            strVoronoiRaster = pInv.GetAsText

            strVoronoiWork = String.Empty : strVoronoiNa = String.Empty : strResponse = String.Empty
            Dim bIsArc9Grid As Boolean = False
            ' Running the name check again here also yields the workspace, name and response
            ' strings that the core engine call needs.
            Dim m_pResponse As String = RasterFileUtils.ETG_IsValidRasterName(strVoronoiRaster, strVoronoiWork, strVoronoiNa, strResponse, bIsArc9Grid, True)
            Select Case m_pResponse
                Case StringTable.sw(30084)

                Case StringTable.sw(30089)


                    ' For status StringTable.sw(30089), the existing raster is opened and deleted
                    ' before the run. If it cannot be opened or deleted, StringTable.sw(30255) is
                    ' reported with the raster path and the run stops.
                    Dim pRD As IRasterDataset = RasterHelpers.ETG_OpenRasterDataset(strVoronoiWork, strVoronoiNa)

                    If Not (pRD Is Nothing) Then
                        'Delete

                        If (RasterFileUtils.ETG_DeleteTempRaster(pRD) = False) Then
                            m_pResponse = StringTable.sw(30255) & strVoronoiRaster
                            message.AddError(2, m_pResponse)
                            Return
                        Else
                            m_pResponse = StringTable.sw(30084)
                        End If
                    Else
                        m_pResponse = StringTable.sw(30255) & strVoronoiRaster
                        message.AddError(2, m_pResponse)
                        Return
                    End If

                ' Any other status ends the run, with the status text itself as the error.
                Case Else
                    message.AddError(2, m_pResponse)
                    Return
            End Select


            pParam = CType(pArgArray.Element(2), IGPParameter)
            pInv = pParam.Value
            If TypeOf pInv Is IGPVariable Then
                pInv = pGPUtil.UnpackGPValue(pInv)
            End If

            ' Access interpolate field

            Dim strField As String
            ' The field parameter is passed on as its text.
            strField = pInv.GetAsText

            pParam = CType(pArgArray.Element(3), IGPParameter)
            pInv = pParam.Value
            If TypeOf pInv Is IGPVariable Then
                pInv = pGPUtil.UnpackGPValue(pInv)
            End If

            ' CDbl throws on text that is not numeric, and the Catch below turns that into an
            ' error message. Validate's IsNumeric check reports such text before a run.
            Dim dCell As Double = CDbl(pInv.GetAsText)
            Dim strTempName As String = String.Empty


            LogFile.ET_WriteLogEntry(StringTable.sw(29319), DisplayName, True)
            ' The engine builds the raster from the features, output workspace and name, response,
            ' field and cell size. It returns the dataset or Nothing; strTempName starts empty and
            ' is appended to the failure message.
            pOut = WindowInterop.CoreEngine.Voronoi(pFC, strVoronoiWork, strVoronoiNa, strResponse, strField, dCell, strTempName)

            'Display out and temp names

            If pOut Is Nothing Then
                ' A missing result writes the failure and closing log entries and returns before
                ' any pyramid work.
                message.AddError(2, StringTable.sw(29330) & DisplayName & strTempName)

                LogFile.ET_WriteLogEntry(StringTable.sw(29365), DisplayName, True)
                LogFile.ET_WriteLogEntry(StringTable.sw(29376), StringTable.sw(29445), False)
                Return
            End If
            ' The first two characters of the platform version choose between the IRasterPyramid2
            ' and IRasterPyramid interfaces. Either way, pyramids are built only when not already
            ' present.
            If (Left(SpatialFunctions.ET_GetArcGISVersion, 2) = StringTable.sw(30290)) Then
                Dim pPyr As ESRI.ArcGIS.DataSourcesRaster.IRasterPyramid2 = CType(pOut, ESRI.ArcGIS.DataSourcesRaster.IRasterPyramid2)
                If (Not pPyr.Present) Then pPyr.Create()

            Else
                Dim pPyr As ESRI.ArcGIS.DataSourcesRaster.IRasterPyramid = CType(pOut, ESRI.ArcGIS.DataSourcesRaster.IRasterPyramid)
                If (Not pPyr.Present) Then pPyr.Create()
            End If

            ' The success and closing log entries mirror the pair written on failure.
            LogFile.ET_WriteLogEntry(StringTable.sw(29448), DisplayName, True)

            LogFile.ET_WriteLogEntry(StringTable.sw(29376), StringTable.sw(29445), False)

        Catch ex As Exception
            ' Err.Description gives the text of the caught exception through the Visual Basic Err
            ' object.
            message.AddError(2, DisplayName & StringTable.sw(29463) & Err.Description)
        End Try
    End Sub

End Class
