' Implements a geoprocessing tool that reads a feature layer, an output raster path and a cell
' size, and hands them to the core engine's EUCDirection call to write a direction raster, then
' builds pyramids on the result. Validate checks the three parameters in index order. It carries
' the input features' extent and spatial reference into the output raster descriptor. Execute
' repeats the raster-name check, removes an existing output when the check reports one, and calls
' the engine. Both methods share the scratch fields m_pInValue and m_pInParamsArr and rely on the
' fixed parameter order: 0 features, 1 output raster, 2 cell size.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesRaster
Imports App

Public Class ETS_GPEUCDirection
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

    ''' <summary>
    ''' One utilities object serves every call: internal validation, unpacking and packing of
    ''' values, existence tests and feature-layer decoding.
    ''' </summary>
    Private m_gpUtils As IGPUtilities = New GPUtilitiesClass
    ''' <summary>
    ''' Scratch holder for the value currently being handled; each parameter step overwrites it, so
    ''' it never outlives one step.
    ''' </summary>
    Private m_pInValue As IGPValue
    ''' <summary>
    ''' In Validate this holds the parameter definitions from ParameterInfo; Execute replaces it
    ''' with the runtime values, and Validate does not reload it afterwards because it only fills
    ''' the field when it is Nothing.
    ''' </summary>
    Private m_pInParamsArr As IArray

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "Calculate Euclidean allocation direction"
        End Get
    End Property
    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(NameFactory.bd(57), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 2080
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' Plain concatenation with no separator added, so any path separators must come from
            ' pETHlpSubDir.
            Return My.Application.Info.DirectoryPath & ET_Constants.pETHlpSubDir & "hs_d_direction.htm"
        End Get
    End Property
    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "et_directiona" & ".xml"
        End Get
    End Property
    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "ETG_direction_usgs"
        End Get
    End Property
    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property
    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function
    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' The shared generator form is created on first use, so the licence check works even if no
        ' other code has created it yet.
        If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New ETS30_100.STE_GenFRClass
        Dim bIsLicensed As Boolean
        Dim lExpDays As String = String.Empty
        Dim sMsg As String = String.Empty
        ' The message and expiry text filled here are discarded; only the returned Boolean decides
        ' the result.
        bIsLicensed = CType(WindowInterop.GeneratorForm, ETS30_100._STE_GenFR).IsLicensed(sMsg, lExpDays)
        If bIsLicensed Then Return True
        Return False
    End Function
    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Dim pUIDCls As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
            Dim pParamArr As IArray
            Dim pParam As IGPParameterEdit

            Try
                pUIDCls.Value = "{3F5B0FD0-23CC-4742-8F53-CA4E04665D35}" 'RasterDistanceObject
                pParamArr = New ESRI.ArcGIS.esriSystem.ArrayClass

                ' The order of the Add calls fixes the indices that Validate and Execute read: 0
                ' input features, 1 output raster, 2 cell size.
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerTypeClass
                pParam.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerClass ':  GPFeatureLayer
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ET_LocalizableStrings.GPFUNCTION_PARAM_DISPLAYNAME_INPUTFEATURECLASS
                pParam.Name = "in_target_features"
                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArr.Add(pParam)

                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParam.DataType = New ESRI.ArcGIS.Geodatabase.DERasterDatasetTypeClass
                pParam.Value = New ESRI.ArcGIS.Geodatabase.DERasterDatasetClass
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = "Output direction raster"
                pParam.Enabled = True
                pParam.Name = "out_direction_raster"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArr.Add(pParam)

                ' Cell size is a double parameter; Validate separately rejects any text that is
                ' not numeric.
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleTypeClass
                pParam.Value = New ESRI.ArcGIS.Geoprocessing.GPDoubleClass
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Input output cell size (optional)"
                pParam.Enabled = True
                pParam.Name = "in_out_cell_size__optional_"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArr.Add(pParam)

                IGPFunction_ParameterInfo = pParamArr
            Catch ex As Exception
                ' Any failure while building the list yields Nothing rather than a partly filled
                ' array.
                IGPFunction_ParameterInfo = Nothing
            End Try

        End Get
    End Property
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pMsgs As IGPMessages = New GPMessagesClass
        Dim pParam, pParamExist As IGPParameter
        Dim pValue As IGPValue
        Dim pClone As IClone
        Dim pDEGeoDSet As IDEGeoDataset
        Dim pDs As IDataset
        Dim pDERstDSet As IDERasterDataset
        Dim pDataEl As IDataElement

        Dim sErrMsg As String = String.Empty
        Dim pRstDSet As IRasterDataset2
        Dim pRstLayer As IRasterLayer
        Dim pRst As IRaster
        Dim pEnv As IEnvelope
        Dim pSpRef As ISpatialReference
        Dim pFeatClass As IFeatureClass
        Dim pMsg As IGPMessage
        Dim i As Integer
        Dim pGeoDSet As IGeoDataset
        Dim sTmpPath As String

        pRstDSet = Nothing
        pRstLayer = Nothing
        pRst = Nothing
        pDs = Nothing
        pEnv = Nothing
        pSpRef = Nothing
        pFeatClass = Nothing

        Try
            If m_pInParamsArr Is Nothing Then m_pInParamsArr = IGPFunction_ParameterInfo
            ' InternalValidate does the standard checks and returns one message per parameter,
            ' which the loop below reads by the same index i.
            pMsgs = m_gpUtils.InternalValidate(m_pInParamsArr, paramvalues, updateValues, True, envMgr)

            ' Definitions and values are walked in parallel, so both arrays must have the same
            ' count and order.
            For i = 0 To m_pInParamsArr.Count - 1
                pParamExist = m_pInParamsArr.Element(i)
                pParam = paramvalues.Element(i)

                m_pInValue = m_gpUtils.UnpackGPValue(pParam)
                pMsg = pMsgs.GetMessage(i)

                ' Empty values are skipped. If parameter 0 is empty, pEnv and pSpRef stay Nothing
                ' when parameter 1 copies them below.
                If Not m_pInValue.IsEmpty() Then
                    If i = 0 Then 'FeatureClass
                        If m_gpUtils.Exists(m_pInValue) = True Then
                            sTmpPath = m_pInValue.GetAsText
                            ' Paths containing pETGDBName are converted and written back into the
                            ' value, so later code sees the converted text.
                            If sTmpPath.Contains(pETGDBName) Then
                                sTmpPath = FileTypeResolver.ETG_ConvertPathToETSFormat(sTmpPath)
                                pMsg = m_pInValue.SetAsText(sTmpPath)
                            End If
                            ' An existing input is decoded to its feature class to read the extent
                            ' and spatial reference; a value that does not exist yet is read as a
                            ' dataset descriptor instead.
                            m_gpUtils.DecodeFeatureLayer(m_pInValue, pFeatClass, Nothing)
                            pGeoDSet = pFeatClass
                            pEnv = pGeoDSet.Extent
                            pSpRef = pGeoDSet.SpatialReference
                        Else
                            pDEGeoDSet = m_pInValue
                            pEnv = pDEGeoDSet.Extent
                            pSpRef = pDEGeoDSet.SpatialReference
                        End If
                    ElseIf i = 1 Then
                        Dim pURL As String
                        Dim pWorkspaceName As String = String.Empty
                        Dim pRasterName As String = String.Empty
                        Dim sRasterFormat As String = String.Empty
                        Dim bIsFree As Boolean = False
                        Dim sError As String

                        pURL = m_pInValue.GetAsText

                        If pURL.Contains(pETGDBName) Then
                            pURL = FileTypeResolver.ETG_ConvertPathToETSFormat(pURL)
                            pMsg = m_pInValue.SetAsText(pURL)
                        End If

                        ' The call splits the path into workspace, raster name and format.
                        ' pETSuccess passes, pETEmpty reports the bare pError text, and any other
                        ' code is reported with the parameter name in front.
                        sError = RasterFileUtils.ETG_IsValidRasterName(pURL, pWorkspaceName, pRasterName, sRasterFormat, bIsFree, True)
                        Select Case sError
                            Case ET_Constants.pETSuccess
                            Case ET_Constants.pETEmpty
                                pMsgs.ReplaceError(i, esriGPMessageType.esriGPMessageTypeError, pError)
                            Case Else
                                pMsgs.ReplaceError(i, esriGPMessageType.esriGPMessageTypeError, pParamExist.Name & pError & sError)
                        End Select

                        ' The output value is cloned and the clone is given the input's extent,
                        ' its spatial reference and one band. Packing it back into pParam makes
                        ' the output descriptor reflect the input features.
                        pClone = m_pInValue
                        pDEGeoDSet = pClone.Clone
                        pDEGeoDSet.Extent = pEnv
                        pDEGeoDSet.SpatialReference = pSpRef

                        pDERstDSet = pDEGeoDSet
                        pDERstDSet.BandCount = 1

                        pDataEl = pDERstDSet
                        pValue = pDataEl
                        m_gpUtils.PackGPValue(pValue, pParam)

                    ElseIf i = 2 Then
                        '<<<<<<<<< in_cell_size >>>>>>>>>><<<<<<<<<<<<<
                        If Not IsNumeric(m_pInValue.GetAsText) Then
                            ' For example "30" passes, while "abc" replaces the parameter's
                            ' message with pErrMsg8.
                            pMsgs.ReplaceError(i, esriGPMessageType.esriGPMessageTypeError, pParamExist.Name & pErrMsg8)
                        End If
                    End If
                End If
            Next
            Return pMsgs
        Catch
            ' An exception anywhere in the loop adds a single general error instead of a
            ' per-parameter message, and the messages gathered so far are still returned.
            pMsgs.AddError(CInt(esriGPMessageType.esriGPMessageTypeError), pErrMsg1 & Err.Description & pErrMsg2)
            Return pMsgs
        End Try

    End Function
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim bIsRaster As Boolean
        Dim pFeatClass As IFeatureClass = Nothing
        Dim pRasterDSet As IRasterDataset2 = Nothing
        Dim pInGPParam As IGPParameter
        Dim pInGPValVar As IGPVariable

        Dim sPath As String
        Dim sTmpPath As String

        Dim pInRstDset As IRasterDataset
        Dim dCell_size As Double
        Dim sError As String
        Dim sWorkspaceName As String
        Dim sRasterName As String
        Dim sRasterFormat As String
        Dim bIsFree As Boolean

        Dim pRasPyr2 As IRasterPyramid2
        Dim pPyramid As IRasterPyramid

        Try

            'Initialize some base settings
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass

            ' Later indices read the runtime values passed in, not the definitions.
            m_pInParamsArr = paramvalues

            'Prepare input data

            '<<<<<<<<< in_target_features >>>>>>>>>><<<<<<<<<<<<<
            pInGPParam = m_pInParamsArr.Element(0)
            ' A value wrapped in an IGPVariable is unpacked to the value it holds before use; the
            ' same check follows each parameter read.
            m_pInValue = pInGPParam.Value

            If TypeOf m_pInValue Is IGPVariable Then m_pInValue = m_gpUtils.UnpackGPValue(m_pInValue)

            ' DecodeFeatureLayer fills pFeatClass, which the engine call below takes as its input.
            m_gpUtils.DecodeFeatureLayer(m_pInValue, pFeatClass, Nothing)

            'Prepare output data

            '<<<<<<<<<<<out_direction_raster<<<<<<<<<<<<<<<<<
            pInGPParam = m_pInParamsArr.Element(1)
            m_pInValue = pInGPParam.Value

            pInGPValVar = TryCast(m_pInValue, IGPVariable)

            If pInGPValVar IsNot Nothing Then
                m_pInValue = m_gpUtils.UnpackGPValue(m_pInValue)
            End If

            sTmpPath = m_pInValue.GetAsText
            sWorkspaceName = String.Empty
            sRasterName = String.Empty
            sRasterFormat = String.Empty
            bIsFree = False

            ' This repeats the Validate check here and fills the workspace, name and format
            ' strings that the engine call uses.
            sError = RasterFileUtils.ETG_IsValidRasterName(sTmpPath, sWorkspaceName, sRasterName, sRasterFormat, bIsFree, True)

            Select Case sError
                Case ET_Constants.pETSuccess
                Case ET_Constants.pETEmpty
                    ' In the pETEmpty case the named raster is opened and deleted. If either step
                    ' fails, pErrMsg12 and the path are reported and sError keeps a non-success
                    ' value.
                    pInRstDset = RasterHelpers.ETG_OpenRasterDataset(sWorkspaceName, sRasterName)
                    If pInRstDset Is Nothing Then
                        sError = pErrMsg12 & sTmpPath
                        message.AddError(CInt(esriGPMessageType.esriGPMessageTypeError), sError)
                        Exit Select
                    End If
                    bIsRaster = RasterFileUtils.ETG_DeleteTempRaster(pInRstDset)
                    If bIsRaster = False Then
                        sError = pErrMsg12 & sTmpPath
                        message.AddError(CInt(esriGPMessageType.esriGPMessageTypeError), sError)
                        Exit Select
                    End If
                    ' Reaching here means the deletion succeeded, so sError is reset to let the
                    ' tool continue.
                    sError = pETSuccess
                Case Else
                    message.AddError(CInt(esriGPMessageType.esriGPMessageTypeError), sError)
            End Select
            ' Any outcome other than success stops the run here; the matching error has already
            ' been added, except when sError was a non-success code that skipped reporting.
            If sError <> pETSuccess Then Exit Sub

            '<<<<<<<<<<<<in_out_cell_size<<<<<<<<<<<<<
            pInGPParam = m_pInParamsArr.Element(2)
            m_pInValue = pInGPParam.Value

            If TypeOf m_pInValue Is IGPVariable Then m_pInValue = m_gpUtils.UnpackGPValue(m_pInValue)

            ' The text is converted to Double implicitly; Validate's numeric check is what makes
            ' this conversion expected to succeed.
            dCell_size = m_pInValue.GetAsText

            sPath = String.Empty
            ' The start entry is written before the engine call, and both exits below write the
            ' end entry and the table footer.
            LogFile.ET_WriteLogEntry(pLogStartTool, IGPFunction_DisplayName, True)
            'Call the Toolbox interface
            pRasterDSet = WindowInterop.CoreEngine.EUCDirection(pFeatClass, sWorkspaceName, sRasterName, sRasterFormat, dCell_size, sPath)
            ' A Nothing result is treated as failure, and whatever sPath holds is appended to the
            ' error text.
            If pRasterDSet Is Nothing Then
                message.AddError(CInt(esriGPMessageType.esriGPMessageTypeError), pErrMsg10 & IGPFunction_DisplayName & sPath)
                LogFile.ET_WriteLogEntry(pLogEndTool, IGPFunction_DisplayName, True)
                LogFile.ET_WriteLogEntry(pLogTableFoot1, pLogTableCol1, False)
                Exit Sub
            Else
                ' The first two characters of the version string pick the pyramid interface: for
                ' example "10.1" gives "10" and uses IRasterPyramid2, while any other prefix uses
                ' IRasterPyramid. Pyramids are created only when none are present.
                If Left(SpatialFunctions.ET_GetArcGISVersion, 2) = "10" Then
                    pRasPyr2 = pRasterDSet
                    If pRasPyr2.Present = False Then pRasPyr2.Create()
                Else
                    pPyramid = pRasterDSet
                    If pPyramid.Present = False Then pPyramid.Create()
                End If
            End If

            'Finally some concluding work
            LogFile.ET_WriteLogEntry(pLogEndTool, IGPFunction_DisplayName, True)
            ' This path runs only on success; the exception handler below adds an error but writes
            ' no end or footer log entries.
            LogFile.ET_WriteLogEntry(pLogTableFoot1, pLogTableCol1, False)

        Catch
            'Returns the exception to arctoolbox
            message.AddError(CInt(esriGPMessageType.esriGPMessageTypeError), IGPFunction_DisplayName & pErrMsg5 & Err.Description)

        End Try

    End Sub

End Class
