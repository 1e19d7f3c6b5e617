' Builds a single-band raster in which every cell holds one constant value, as an ArcGIS
' geoprocessing tool. ParameterInfo fixes seven parameters by position, and Validate and Execute
' both address them by that index. Validate checks the output name, strips quotes from it, and
' copies the reference raster's extent into the extent parameter. It then writes the extent and
' spatial reference back into the output parameter's dataset description. Execute re-reads the
' values, handles an output name that already exists, and hands the inputs to
' WindowInterop.CoreEngine.CreateConstantRaster. It then builds pyramids on the result.
#Region "Imports"
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports App
#End Region

''' <summary>
''' Geoprocessing function class; the hosting framework calls ParameterInfo, Validate and Execute
''' through the IGPFunction interface, and the parameter indices 0 to 6 are shared by all three.
''' </summary>
Public Class ETS_GPConstantRaster : Implements IGPFunction

#Region "QI"
  ''' <summary>
  ''' Scratch holder for the parameter value currently being examined; Validate and Execute
  ''' overwrite it for each index in turn, so its content is only meaningful right after assignment.
  ''' </summary>
  Private m_value As IGPValue
  ''' <summary>
  ''' Parameter schema compared against in Validate; it is built from ParameterInfo only while
  ''' Nothing, and Execute assigns the runtime paramvalues to it, after which later Validate calls
  ''' use that array as the schema.
  ''' </summary>
  Private m_FuncTLB As IArray
  Private m_gpUtilities As GPUtilities = New GPUtilities
  Private m_DEUtilities As IDEUtilities = New DEUtilities
  ''' <summary>
  ''' Last reference raster value whose extent was copied into the extent parameter; compared by
  ''' object reference so that repeated validations of the same value do not recompute or overwrite
  ''' the extent.
  ''' </summary>
  Private m_extvalue As IGPValue = Nothing

#End Region


#Region "General GPFunction stuff"
    Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            ' The same text also labels the log entries and error messages written by Execute.
            Return "Build Constant Raster"
        End Get
    End Property


    Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(NameFactory.bd(10), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 5070
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' Resolved against the application's install folder at each call, so the help file
            ' must sit in the ArcToolbox\Help subfolder there.
            Return My.Application.Info.DirectoryPath + "\ArcToolbox\Help\GPFunctions.chm"
        End Get
    End Property

    Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "BuildConstantRaster.xml"
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "Build Constant Raster"
        End Get
    End Property

    Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Public Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No custom renderer is supplied for any parameter.
        Return Nothing
    End Function

#End Region

#Region "IsLicensed"
    Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ' The generator form is created once and kept on WindowInterop, so later calls and other
        ' tools reuse the same instance.
        If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New ETS30_100.STE_GenFRClass
        Dim l_FRCode As Boolean
        Dim l_ETCode1 As String = String.Empty
        Dim l_ETCode2 As String = String.Empty
        ' Both code strings are passed empty and are not inspected afterwards; only the Boolean
        ' result decides the licence.
        l_FRCode = CType(WindowInterop.GeneratorForm, ETS30_100._STE_GenFR).IsLicensed(l_ETCode1, l_ETCode2)

        If l_FRCode = True Then Return True

        Return False

    End Function
#End Region

#Region "ParameterInfo"
    Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try


                ' The order of Add calls defines the indices used everywhere else: 0 output
                ' raster, 1 spatial reference, 2 data type, 3 reference raster, 4 extent, 5 cell
                ' size, 6 constant value.
                Dim pParameters As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim pParam As IGPParameterEdit

                'Output constant Raster
                pParam = New GPParameter
                ' Output raster dataset; Validate later fills its extent, spatial reference and
                ' band count so the output's description is known before Execute runs.
                pParam.DataType = New DERasterDatasetType
                pParam.Value = New DERasterDataset
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = "Output Constant Raster"
                pParam.Enabled = True
                pParam.Name = "Output_Constant_Raster"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParameters.Add(pParam)

                'Output Spatial Reference System
                pParam = New GPParameter
                ' Optional; when left empty Execute falls back to an unknown coordinate system.
                pParam.DataType = New GPSpatialReferenceType
                pParam.Value = New GPSpatialReference
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Output Spatial Reference System"
                pParam.Enabled = True
                pParam.Name = "Output_Spatial_Reference_System"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParameters.Add(pParam)

                'Data Type
                pParam = New GPParameter
                pParam.DataType = New GPStringType
                pParam.Value = New GPString
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Data Type"
                pParam.Enabled = True
                pParam.Name = "Data_Type"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                ' Restricts the data type to the two listed codes; Execute upper-cases the chosen
                ' one before passing it on.
                Dim pCodeDomain As IGPCodedValueDomain = New GPCodedValueDomain
                pCodeDomain.AddStringCode("Integer", "Integer")
                pCodeDomain.AddStringCode("Float", "Float")
                pParam.Domain = pCodeDomain
                pParameters.Add(pParam)

                'Reference Raster
                pParam = New GPParameter
                ' Optional and only used during validation to fill the extent; Execute never reads
                ' index 3.
                pParam.DataType = New DEGeoDatasetType
                pParam.Value = New DELayer
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Reference Raster"
                pParam.Enabled = True
                pParam.Name = "Reference_Raster"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParameters.Add(pParam)

                'Output Extent
                pParam = New GPParameter
                pParam.DataType = New GPEnvelopeType
                pParam.Value = New GPEnvelope
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Output_Extent"
                pParam.Enabled = True
                pParam.Name = "Output_Extent"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Ties the extent parameter to the reference raster, so the framework revalidates
                ' it when the reference raster changes.
                pParam.AddDependency("Reference_Raster")
                pParameters.Add(pParam)

                'Cell Size
                pParam = New GPParameter
                ' Read as a Double in Execute and passed to CreateConstantRaster as the cell size.
                pParam.DataType = New GPDoubleType
                pParam.Value = New GPDouble
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Cell Size"
                pParam.Enabled = True
                pParam.Name = "Cell_Size"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParameters.Add(pParam)

                'Constant Value
                pParam = New GPParameter
                ' Also a Double here, but Execute narrows it to Single before use.
                pParam.DataType = New GPDoubleType
                pParam.Value = New GPDouble
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Constant Value"
                pParam.Enabled = True
                pParam.Name = "Constant_Value"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParameters.Add(pParam)
                Return pParameters

            Catch ex As Exception
                ' Any failure while building the list yields Nothing instead of a partial
                ' parameter list.
                Return Nothing
            End Try

        End Get
    End Property
#End Region

#Region "Validate"
    Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, _
   ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim messages As IGPMessages = New GPMessages
        Dim sref As ISpatialReference = Nothing
        Dim pOutDef As IDEGeoDataset = Nothing
        Dim pTOC As IGPParameter = Nothing

        Try


            'Call internal validate to check the schema and the type of the parameters and to check 
            'each parameter's internally contained value by calling the parameter's Validate method.
            If m_FuncTLB Is Nothing Then m_FuncTLB = ParameterInfo
            ' Framework-level check of types and each parameter's own Validate; the loop below
            ' only replaces or adds messages on top of this result.
            messages = m_gpUtilities.InternalValidate(m_FuncTLB, paramvalues, updateValues, True, envMgr)

            Dim sPath As String = String.Empty
            Dim sFilename As String = String.Empty
            Dim sExtension As String = String.Empty
            Dim bMRF As Boolean = False
            Dim sCreateMRF As String = String.Empty
            Dim pRasterDef As IDERasterDataset
            Dim i As Integer

            ' Indices are visited in ascending order on purpose: index 0 sets pOutDef and pTOC,
            ' and index 1 sets sref, which indices 3 and 4 rely on later in the same pass.
            For i = 0 To m_FuncTLB.Count - 1
                Dim pFuncParam As IGPParameter = m_FuncTLB.Element(i)
                Dim pParam As IGPParameter = paramvalues.Element(i)

                ' Unpacks variables so the checks below see the underlying value rather than a
                ' model variable wrapper.
                m_value = m_gpUtilities.UnpackGPValue(pParam)

                Dim msg As IGPMessage = messages.GetMessage(i)

                ' Empty parameters get no custom checks at all; if index 0 is empty, pOutDef stays
                ' Nothing and index 4 skips its work, and if index 1 is empty, sref stays Nothing.
                If Not m_value.IsEmpty Then
                    Select Case i
                        Case 0
                            ' Kept so that index 4 can write the completed dataset description
                            ' back into the output parameter.
                            pTOC = paramvalues.Element(0)

                            sPath = String.Empty
                            sFilename = String.Empty
                            sExtension = String.Empty
                            bMRF = False

                            Dim sVal As String = m_value.GetAsText
                            ' If the string value contains quotes "", then we kill them!

                            If sVal.Contains("""") Then
                                ' The unquoted name is written back into the value, so later steps
                                ' and Execute see the name without quotes.
                                sVal = FileTypeResolver.ETG_FileNameWithoutQuotes(sVal)
                                msg = m_value.SetAsText(sVal)
                            End If

                            ' The returned text is a status: the first StringTable code means the
                            ' name is usable, the second produces the write-protection message,
                            ' and any other text is shown as the error itself.
                            sCreateMRF = RasterFileUtils.ETG_IsValidRasterName(sVal, sPath, sFilename, sExtension, bMRF, True)
                            Select Case sCreateMRF
                                Case StringTable.sw(30084)
                                Case StringTable.sw(30089)
                                    messages.ReplaceError(i, 2, "Filename is write protected or the working folder does not exists.")
                                Case Else
                                    messages.ReplaceError(i, 2, pFuncParam.Name & ": " & sCreateMRF)
                            End Select

                            Dim pTest As IClone
                            pTest = CType(m_value, IClone)
                            ' Works on a clone of the output description so that setting extent
                            ' and spatial reference at index 4 does not alter m_value while it is
                            ' still being examined.
                            pOutDef = CType(pTest.Clone, ESRI.ArcGIS.Geodatabase.IDEGeoDataset)

                        Case 1
                            If m_value.IsEmpty Then
                                sref = New UnknownCoordinateSystem
                            Else
                                Dim pGPsref As IGPSpatialReference
                                ' The spatial reference is kept in sref for the extent comparison
                                ' at index 3 and for the output description at index 4.
                                pGPsref = CType(m_value, IGPSpatialReference)
                                sref = pGPsref.SpatialReference
                            End If

                        Case 2

                        Case 3
                            Dim sVal As String = m_value.GetAsText

                            ' Existing data on disk is opened to read its extent; otherwise the
                            ' branch below reads the extent from the value's dataset description.
                            If m_gpUtilities.Exists(m_value) Then
                                ' If the string value contains quotes "", then we kill them!
                                If sVal.Contains("""") Then
                                    sVal = FileTypeResolver.ETG_FileNameWithoutQuotes(sVal)
                                    msg = m_value.SetAsText(sVal)
                                End If

                                Dim pGDs As IGeoDataset
                                Dim pEnv As IGPEnvelope
                                Dim pGPValue As IGPValue
                                ' Stops here when this same value object was already handled,
                                ' which avoids overwriting the extent on every validation pass.
                                If m_extvalue Is m_value Then Exit Select
                                m_extvalue = m_value
                                Dim pParam2 As IGPParameter = paramvalues.Element(4)
                                ' An extent the user edited by hand is never replaced by the
                                ' reference raster's extent; m_extvalue is still updated first, so
                                ' that value is not revisited later.
                                If pParam2.Altered Then Exit Select

                                ' Only geodatasets have an extent to copy; other inputs get an
                                ' error on this parameter.
                                If m_gpUtilities.IsDatasetType(m_value) Then
                                    pGDs = CType(m_gpUtilities.OpenDataset(m_value), IGeoDataset)
                                    pEnv = New GPEnvelope
                                    pEnv.Extent = pGDs.Extent
                                    pGPValue = pEnv
                                    ' Writes the reference extent into parameter 4 so the user
                                    ' sees it and Execute can read it from there.
                                    m_gpUtilities.PackGPValue(pGPValue, pParam2)
                                    ' Validation is rerun because parameter 4 changed; the
                                    ' returned messages replace the whole collection built so far.
                                    messages = m_gpUtilities.InternalValidate(m_FuncTLB, paramvalues, updateValues, True, envMgr)
                                    ' A mismatch between the chosen spatial reference and the
                                    ' reference raster's is reported as a warning only, and the
                                    ' tool can still run.
                                    If SpatialFunctions.ET_CompareSrefs(sref, pGDs.SpatialReference) = True Then
                                        ' Do nothing
                                    Else
                                        messages.ReplaceWarning(i, "Output spatial reference and " & _
                                                                "output extent spatial reference do not match")
                                    End If
                                Else
                                    messages.ReplaceError(i, 2, pFuncParam.Name & " is not a dataset")
                                End If
                            Else
                                ' set the output_extent parameter to the input_extent
                                ' value and update the message assuming geographic 
                                ' coordinates
                                If m_extvalue Is m_value Then Exit Select
                                m_extvalue = m_value
                                Dim pParam2 As IGPParameter = paramvalues.Element(4)
                                If pParam2.Altered Then Exit Select
                                ' Unpacks the value into a dataset description to read its Extent
                                ' without opening data.
                                Dim pGDs As IDEGeoDataset = m_gpUtilities.UnpackGPValue(m_value)

                                Dim pEnv As IGPEnvelope = New GPEnvelope
                                pEnv.Extent = pGDs.Extent
                                Dim pGPValue As IGPValue = pEnv
                                m_gpUtilities.PackGPValue(pGPValue, pParam2)
                                ' Same rerun as in the dataset branch, for the same reason.
                                messages = m_gpUtilities.InternalValidate(m_FuncTLB, paramvalues, updateValues, True, envMgr)

                                If SpatialFunctions.ET_CompareSrefs(sref, pGDs.SpatialReference) = True Then
                                    ' Do nothing
                                Else
                                    messages.ReplaceWarning(i, "Output spatial reference and " & _
                                                           "output extent spatial reference do not match")
                                End If

                            End If
                        Case 4
                            If Not pOutDef Is Nothing Then

                                ' Assigning the value to IGPEnvelope relies on index 4 holding the
                                ' envelope type declared in ParameterInfo.
                                Dim pEnv As IGPEnvelope = m_value
                                If Not pEnv Is Nothing Then
                                    ' An empty extent leaves the output description as it was.
                                    If pEnv.Extent.IsEmpty Then
                                        Exit Select
                                    Else
                                        ' The output description receives the extent, the spatial
                                        ' reference from index 1, and a band count of one; it is
                                        ' then packed back into parameter 0.
                                        pOutDef.Extent = pEnv.Extent
                                        pOutDef.SpatialReference = sref
                                        pRasterDef = CType(pOutDef, IDERasterDataset)
                                        pRasterDef.BandCount = 1
                                        Dim pDataElement As IDataElement = pRasterDef
                                        Dim pVal As IGPValue = pDataElement
                                        m_gpUtilities.PackGPValue(pVal, pTOC)
                                    End If
                                End If
                            End If
                        Case 5
                            ' Cell size must parse as a number; for example "30" passes while
                            ' "30m" is rejected with an error on this parameter.
                            If Not IsNumeric(m_value.GetAsText) Then
                                messages.ReplaceError(i, 2, pFuncParam.Name & " is only to be Numerical")
                            End If

                        Case 6
                            ' Same numeric check for the constant; "-9.5" passes, but an empty
                            ' entry never reaches here because empty values are skipped.
                            If Not IsNumeric(m_value.GetAsText) Then
                                messages.ReplaceError(i, 2, pFuncParam.Name & " is only to be Numerical")
                            End If

                        Case Else
                            If CDbl(m_value.GetAsText) < 0 Then messages.ReplaceError(i, 2, pFuncParam.DisplayName & " must be equal to or greater than zero.")

                    End Select
                End If

            Next i

            Return messages

        Catch ex As Exception
            MsgBox(Err.Description)
            messages.AddError(2, "Error in Validate Routine: " & Err.Description & Chr(13) & _
                            "Please contact Northwind Geoservices to resolve this issue.")
            Return messages
        End Try

    End Function


#End Region

    ''' <summary>
    ''' Reads the validated parameters by index, checks the output name again, creates the constant
    ''' raster through the core engine, and builds pyramids on the result; failures are added to
    ''' message instead of raised.
    ''' </summary>
    Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim bOK As Boolean
        '====================================================================================================================
        ' Declare Variables
        Dim Cellsize As Double
        ' Holds the constant cell value taken from index 6, and is passed as such to
        ' CreateConstantRaster.
        Dim Nodata As Single
        Dim sref As ISpatialReference = Nothing
        Dim ext As IEnvelope = Nothing
        Dim pParam As IGPParameter

        '====================================================================================================================
        '====================================================================================================================
        ' Assign Variables
        '====================================================================================================================

        Dim pRaster As IRaster = Nothing
        Dim pRasterOutput As IRasterDataset2 = Nothing
        Dim pRlayer As IRasterLayer = Nothing

        Try

            ' Check to see if the Core plugin is enabled
            '===================================================
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass

            ' From here on m_FuncTLB holds the runtime values, and every Element call below reads
            ' a user-supplied parameter.
            m_FuncTLB = paramvalues
            pParam = m_FuncTLB.Element(0)
            m_value = pParam.Value
            Dim pVariable As IGPVariable
            pVariable = TryCast(m_value, IGPVariable)
            ' Parameters may arrive as model variables, so each one is unpacked before GetAsText
            ' or a cast is used.
            If Not pVariable Is Nothing Then m_value = m_gpUtilities.UnpackGPValue(m_value)
            Dim sVal As String = m_value.GetAsText
            Dim sPath As String = String.Empty
            Dim sFilename As String = String.Empty
            Dim sExtension As String = String.Empty
            Dim bMRF As Boolean = False
            ' The same name check as Validate; sPath, sFilename and sExtension passed to it are
            ' later handed to CreateConstantRaster.
            Dim sCreateMRF As String = RasterFileUtils.ETG_IsValidRasterName(sVal, sPath, sFilename, sExtension, bMRF, True)
            ' The first status code needs no action; the second opens the dataset at sPath and
            ' sFilename and passes it to ETG_DeleteTempRaster before creating the raster.
            If sCreateMRF = StringTable.sw(30084) Then
            ElseIf sCreateMRF = StringTable.sw(30089) Then
                Dim pRasterDataset As IRasterDataset
                pRasterDataset = RasterHelpers.ETG_OpenRasterDataset(sPath, sFilename)
                ' If the dataset cannot be opened or ETG_DeleteTempRaster returns False, an error
                ' is added, but execution continues to the creation step.
                If pRasterDataset Is Nothing Then
                    sCreateMRF = "Input dataset is invalid: " & sVal
                    message.AddError(2, sCreateMRF)
                Else
                    bOK = RasterFileUtils.ETG_DeleteTempRaster(pRasterDataset)
                    If bOK = False Then
                        sCreateMRF = "Input dataset is invalid: " & sVal
                        message.AddError(2, sCreateMRF)
                    Else
                        ' After a successful ETG_DeleteTempRaster call, the status is set to the
                        ' first code, the same value as an accepted name.
                        sCreateMRF = StringTable.sw(30084)
                    End If
                End If
            Else
                ' Any other status text becomes the error message itself.
                message.AddError(2, sCreateMRF)
            End If
            pParam = m_FuncTLB.Element(1)
            m_value = pParam.Value
            pVariable = TryCast(m_value, IGPVariable)
            If Not pVariable Is Nothing Then m_value = m_gpUtilities.UnpackGPValue(m_value)
            If m_value.IsEmpty Then
                ' An empty spatial reference gives an unknown coordinate system, not Nothing,
                ' which differs from Validate, where sref stays Nothing in that case.
                sref = New UnknownCoordinateSystemClass
            Else
                Dim pgpRef As IGPSpatialReference = CType(m_value, IGPSpatialReference)
                sref = pgpRef.SpatialReference
            End If
            pParam = m_FuncTLB.Element(2)
            m_value = pParam.Value
            If TypeOf m_value Is IGPVariable Then
                m_value = m_gpUtilities.UnpackGPValue(m_value)
            End If
            ' Upper-cased so the core engine receives a fixed spelling; "Integer" becomes
            ' "INTEGER" and "Float" becomes "FLOAT".
            Dim sDataType As String = UCase(CStr(m_value.GetAsText))
            ' Index 3 is skipped; the reference raster only matters through the extent Validate
            ' copied into index 4.
            pParam = m_FuncTLB.Element(4)
            m_value = pParam.Value
            pVariable = TryCast(m_value, IGPVariable)
            If Not pVariable Is Nothing Then m_value = m_gpUtilities.UnpackGPValue(m_value)
            ' With an empty extent, ext stays Nothing when passed to CreateConstantRaster.
            If Not m_value.IsEmpty Then
                Dim pEnv As IGPEnvelope = m_value
                ext = pEnv.Extent

            End If

            pParam = m_FuncTLB.Element(5)
            m_value = pParam.Value

            pVariable = TryCast(m_value, IGPVariable)
            If Not pVariable Is Nothing Then m_value = m_gpUtilities.UnpackGPValue(m_value)

            ' The value at index 5, the cell size, is passed to
            ' CreateConstantRaster in the Cellsize position.
            Cellsize = CDbl(m_value.GetAsText)

            pParam = m_FuncTLB.Element(6)
            m_value = pParam.Value

            pVariable = TryCast(m_value, IGPVariable)
            If Not pVariable Is Nothing Then m_value = m_gpUtilities.UnpackGPValue(m_value)
            ' The constant (index 6) is converted to Single, so 0.1 becomes 0.100000001490116.
            Nodata = CSng(m_value.GetAsText)

            Dim sCommand As String = String.Empty

            Dim sMsg As String = "Creating Constant Raster - Please be patient"
            ' The final True argument is passed to the first entries for each outcome, and the
            ' closing "Finished in Execute" entries pass False with a tab instead of the tool
            ' name.
            LogFile.ET_WriteLogEntry(sMsg, DisplayName, True)


            ' sCommand goes in empty and is appended to the error text if no dataset is returned.
            pRasterOutput = WindowInterop.CoreEngine.CreateConstantRaster(sPath, sFilename, sExtension, ext, _
            sref, sDataType, Cellsize, Nodata, sCommand)

            ' A Nothing result is the only failure signal checked here; it adds an error, logs it,
            ' and leaves before any pyramid work.
            If pRasterOutput Is Nothing Then
                message.AddError(2, String.Concat("Error in processing Tool: ", DisplayName, sCommand))
                sMsg = "Error in processing Tool: "
                LogFile.ET_WriteLogEntry(sMsg, DisplayName, True)
                sMsg = "Finished in Execute"
                bOK = LogFile.ET_WriteLogEntry(sMsg, vbTab, False)
                Exit Sub
            Else
                ' Picks the pyramid interface by the first two characters of the reported ArcGIS
                ' version, using IRasterPyramid2 when they are "10" and IRasterPyramid otherwise.
                If Left(SpatialFunctions.ET_GetArcGISVersion(), 2) = "10" Then
                    Dim pRasterPyramid As IRasterPyramid2
                    pRasterPyramid = pRasterOutput
                    ' Pyramids are created only when not already present, so an output that
                    ' already has them is left unchanged.
                    If pRasterPyramid.Present Then
                    Else
                        pRasterPyramid.Create()
                    End If

                Else
                    Dim pRasterPyramid As IRasterPyramid
                    pRasterPyramid = pRasterOutput
                    If pRasterPyramid.Present Then
                    Else
                        pRasterPyramid.Create()
                    End If
                End If

                ' Success is logged with the tool name, followed by the same closing entry as the
                ' failure path.
                sMsg = "Finished processing of: "
                bOK = LogFile.ET_WriteLogEntry(sMsg, DisplayName, True)

                sMsg = "Finished in Execute"
                bOK = LogFile.ET_WriteLogEntry(sMsg, vbTab, False)
            End If
        Catch ex As Exception
            ' Exceptions anywhere in Execute, including failed casts of parameter values, end up
            ' as a single error message naming the tool.
            message.AddError(2, DisplayName & " error when processing: " & Err.Description)

        End Try

    End Sub

End Class
