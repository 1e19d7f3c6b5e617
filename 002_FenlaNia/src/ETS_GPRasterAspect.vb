' Exposes a raster aspect operation as a geoprocessing tool with one input raster (layer or
' dataset) and one output raster. Validate runs the standard parameter checks, rewrites backslash
' paths, rejects unsuitable pixel types, and gives the output parameter the input's extent,
' spatial reference and a single band. Execute reopens the input, checks the output name and may
' delete a dataset already at that location, converts the input's data type when GridUtilities
' asks for it, and passes the raster to the shared core engine's AspectRaster. It then builds
' pyramids on the result and writes start, outcome and finish entries to the log.
Imports ESRI.ArcGIS.Geodatabase ' extended data access 
Imports ESRI.ArcGIS.Geometry ' shape objects, envelopes, etc 
Imports ESRI.ArcGIS.esriSystem ' basic system interfaces 
Imports ESRI.ArcGIS.DataSourcesFile ' raster formats 
Imports ESRI.ArcGIS.Geoprocessing ' geoprocessing objects
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Carto
Imports ETS30_100
Imports App

Public Class ETS_GPRasterAspect
    Implements IGPFunction
    ''' <summary>
    ''' Holds the last unpacked parameter value. Validate and Execute both overwrite it for each
    ''' parameter they read, so between calls it only reflects the most recent value.
    ''' </summary>
    Private m_pInDE As IGPValue
    ''' <summary>
    ''' Parameter definitions cached by Validate on first use. Execute declares a local of the same
    ''' name, so this field is not read there.
    ''' </summary>
    Private m_ParameterInfo As IArray
    Dim m_gpUtilities As GPUtilities = New GPUtilities

    ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "Raster Aspect"
        End Get
    End Property
    ReadOnly Property FullName() As IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Dim intAction As Integer = 50
            Return NameFactory.bd(intAction)
        End Get
    End Property
    ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 5030
        End Get
    End Property
    ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' Resolves to ETS.lep in the running application's directory.
            Return My.Application.Info.DirectoryPath & "\" & "ETS.lep"
        End Get
    End Property
    ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "esriGeoprocessing.chm"
        End Get
    End Property
    ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "RasterAspect"
        End Get
    End Property
    Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property
    Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    ''' <summary>
    ''' Creates the shared GeneratorForm on first use and returns whatever its IsLicensed reports.
    ''' The two strings are passed in empty and are not read afterwards.
    ''' </summary>
    Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New STE_GenFRClass
        Dim strAppName As String = String.Empty, strVal As String = String.Empty

        If WindowInterop.GeneratorForm.IsLicensed(strAppName, strVal) Then
            Return True
        End If

        Return False
    End Function

    Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try

                ' A new array is built on every read: element 0 is the input raster and element 1
                ' is the output. Validate and Execute address parameters by these positions, so
                ' reordering here changes which branch handles which value. Any exception yields
                ' Nothing.
                Dim pParamArr As IArray = New Array
                Dim pParam As IGPParameterEdit = New GPParameter
                With pParam
                    .DataType = New DERasterDatasetType
                    .DataType = New GPRasterLayerType
                    .Value = New DERasterDataset
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = "Input Raster"
                    .Enabled = True
                    .Name = "Input_Raster"
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                pParamArr.Add(pParam)
                ' The variable is reused for the output definition only after the input definition
                ' has already been added to the array.
                pParam = New GPParameter
                With pParam
                    .DataType = New DERasterDatasetType
                    .Value = New DERasterDataset
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    .DisplayName = "Output Aspect Raster"
                    .Enabled = True
                    .Name = "Output_Aspect_Raster"
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                pParamArr.Add(pParam)
                ParameterInfo = pParamArr
            Catch
                Return Nothing
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Returns the messages from InternalValidate with per-parameter edits applied. Any exception
    ''' becomes one added error instead of being thrown.
    ''' </summary>
    Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim gpMessages As IGPMessages = New GPMessages, pOutputParam As IGPParameter, pParam As IGPParameter
        Dim pOutRaster As IRaster, pRasterLayer As IRasterLayer = Nothing
        Dim intPixelType As Short

        Dim strMessage As String = String.Empty, pInputDS As IDEGeoDataset
        Dim pGeoDS As IGeoDataset, pExt As IEnvelope = Nothing, pSpatialRef As ISpatialReference = Nothing, pRasterDs As IRasterDataset2
        Dim j As Integer, pGPMessage As IGPMessage
        pRasterDs = Nothing : pRasterLayer = Nothing : pOutRaster = Nothing : pInputDS = Nothing : pExt = Nothing : pSpatialRef = Nothing

        Try

            ' The definitions are cached once, so the loop below compares the supplied values
            ' against a stable array of two.
            If m_ParameterInfo Is Nothing Then
                m_ParameterInfo = ParameterInfo
            End If

            ' The standard checks run first. The loop below only replaces messages at the same
            ' indexes, so errors from InternalValidate stay unless they are overwritten.
            gpMessages = m_gpUtilities.InternalValidate(m_ParameterInfo, paramvalues, updateValues, True, envMgr)

            ' Order matters: index 0 sets pExt and pSpatialRef, and index 1 copies them onto the
            ' output. If the input is empty, both stay Nothing and the output receives no extent.
            For j = 0 To m_ParameterInfo.Count - 1
                pOutputParam = m_ParameterInfo.Element(j)
                pParam = paramvalues.Element(j)
                m_pInDE = m_gpUtilities.UnpackGPValue(pParam)
                pGPMessage = gpMessages.GetMessage(j)
                If Not m_pInDE.IsEmpty Then
                    Select Case j
                        Case 0
                            strMessage = m_pInDE.GetAsText
                            ' Only inputs that exist get the path rewrite, are opened and have
                            ' their pixel type checked.
                            If m_gpUtilities.Exists(m_pInDE) Then
                                ' A path containing a backslash is rewritten by
                                ' FileTypeResolver.ETG_ConvertPathToETSFormat, and the result is written back into the
                                ' value so later steps and the dialog see the rewritten text.
                                If strMessage.Contains("\") Then
                                    strMessage = FileTypeResolver.ETG_ConvertPathToETSFormat(strMessage)
                                    Dim pGPMsg As IGPMessage = m_pInDE.SetAsText(strMessage)
                                End If
                                Select Case m_pInDE.DataType.Name
                                    Case "GPRasterLayer"
                                        pRasterLayer = m_gpUtilities.OpenDataset(m_pInDE)
                                        pOutRaster = RasterHelpers.ETG_OpenRasterFromLayer(pRasterLayer)
                                    Case "DERasterDataset"
                                        pRasterDs = m_gpUtilities.OpenDataset(m_pInDE)
                                        pOutRaster = pRasterDs.CreateFullRaster
                                End Select
                                ' If the data type name matches neither branch, pOutRaster stays
                                ' Nothing. Reading Extent then throws, and the Catch reports a
                                ' general error.
                                pGeoDS = pOutRaster
                                pExt = pGeoDS.Extent : pSpatialRef = pGeoDS.SpatialReference
                                Dim strPixelType As String = RasterHelpers.ETG_GetPixelType(pOutRaster, intPixelType)
                                ' ETG_GetPixelType fills intPixelType, and pixel type codes above 9 (floats),
                                ' and code 99, are rejected. Only the error message is
                                ' replaced, so validation continues with the extent already read.
                                If intPixelType > 9 Or intPixelType = 99 Then
                                    gpMessages.ReplaceError(j, 2, _
                                                                pOutputParam.Name & " input raster dataset must be byte, short or int pixel type")
                                End If
                            Else
                                ' An input that does not exist yet is read as an IDEGeoDataset for
                                ' its extent and spatial reference. A value of another kind fails
                                ' the cast and lands in the Catch.
                                pInputDS = m_pInDE
                                pExt = pInputDS.Extent
                                pSpatialRef = pInputDS.SpatialReference
                            End If
                        Case 1 ' Output raster
                            Dim strDrive, strPath, strRasterName As String
                            Dim pFileSystem As Boolean
                            strDrive = String.Empty : strPath = String.Empty : strRasterName = String.Empty : pFileSystem = False
                            strMessage = m_pInDE.GetAsText
                            ' Ensure no illegal path separator in string 
                            If strMessage.Contains("\") Then
                                strMessage = FileTypeResolver.ETG_ConvertPathToETSFormat(strMessage)
                                Dim pGPMsg As IGPMessage = m_pInDE.SetAsText(strMessage)
                            End If
                            ' The returned string selects the message. The StringTable.sw(30084)
                            ' result adds nothing, the StringTable.sw(30089) result gives a fixed
                            ' invalid-name error, and any other result is appended to the
                            ' parameter name as the error text.
                            Dim strName As String = RasterFileUtils.ETG_IsValidRasterName(strMessage, strDrive, strPath, strRasterName, pFileSystem, True)
                            Select Case (strName)
                                Case StringTable.sw(30084)
                                Case StringTable.sw(30089)
                                    gpMessages.ReplaceError(j, 2, "Invalid Raster Name")
                                Case Else
                                    gpMessages.ReplaceError(j, 2, _
                                                                pOutputParam.Name & StringTable.sw(30201) & strName)
                            End Select

                            ' The output value is cloned rather than edited in place. It is given
                            ' the input's extent, spatial reference and a band count of 1, then
                            ' packed back into the supplied parameter so that parameter carries
                            ' the described output.
                            Dim pClone As IClone = m_pInDE
                            pInputDS = pClone.Clone
                            pInputDS.Extent = pExt : pInputDS.SpatialReference = pSpatialRef
                            Dim pOutputDE As IDERasterDataset = CType(pInputDS, IDERasterDataset)
                            pOutputDE.BandCount = 1
                            Dim pDE As IDataElement = pOutputDE, pIGPValue As IGPValue = pDE
                            m_gpUtilities.PackGPValue(pIGPValue, pParam)
                    End Select
                End If
            Next j
            Return gpMessages
        Catch
            gpMessages.AddError(2, "Error in Validate function " & Err.Description & "error")
            Return gpMessages
        End Try
    End Function

    Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pOutputParam As IGPParameter, blnOK As Boolean
        Dim pOutputRasterDS As IRasterDataset2
        Dim pOutRasterLayer As IRasterLayer = Nothing, pInRaster As IRaster = Nothing
        Dim pInRasterDS As IRasterDataset2 = Nothing
        Try
            ' The core engine is shared through WindowInterop and created only on first use.
            ' AspectRaster below depends on it.
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS_CoreClass
            ' From here on the local m_ParameterInfo holds the runtime values. The definitions
            ' Validate built stay in the field.
            Dim m_ParameterInfo As IArray = paramvalues
            pOutputParam = m_ParameterInfo.Element(0)
            m_pInDE = pOutputParam.Value
            Dim pVarOutputDirectory As IGPVariable = TryCast(m_pInDE, IGPVariable)
            ' A model variable is unpacked to its underlying value before its data type name is
            ' checked.
            If Not pVarOutputDirectory Is Nothing Then m_pInDE = m_gpUtilities.UnpackGPValue(m_pInDE)
            Select Case m_pInDE.DataType.Name
                Case "GPRasterLayer"
                    pOutRasterLayer = m_gpUtilities.OpenDataset(m_pInDE)
                    pInRaster = RasterHelpers.ETG_OpenRasterFromLayer(pOutRasterLayer)
                Case "DERasterDataset"
                    pInRasterDS = CType(m_gpUtilities.OpenDataset(m_pInDE), IRasterDataset2)
                    pInRaster = pInRasterDS.CreateFullRaster
                ' Any other data type stops the run with an error before the output location is
                ' touched.
                Case Else
                    message.AddError(2, pOutputParam.Name & "Invalid Raster Dataset")
                    Exit Sub
            End Select

            ' The output text is checked again here, without the backslash rewrite that Validate
            ' applies.
            pOutputParam = m_ParameterInfo.Element(1)
            m_pInDE = pOutputParam.Value
            Dim pVarName As IGPVariable = TryCast(m_pInDE, IGPVariable) ' Is it a variable?
            If Not (pVarName Is Nothing) Then m_pInDE = m_gpUtilities.UnpackGPValue(m_pInDE)
            Dim strName As String = m_pInDE.GetAsText
            Dim strDrive, strPath, strRasterName As String
            Dim pFileSystem As Boolean
            strDrive = String.Empty : strPath = String.Empty : strRasterName = String.Empty : pFileSystem = False
            Dim strValid As String = RasterFileUtils.ETG_IsValidRasterName(strName, strDrive, strPath, strRasterName, pFileSystem, True)
            Select Case strValid
                Case StringTable.sw(30084)
                ' In this case strDrive and strPath from the name check are used to open a dataset
                ' already at that location, and that dataset is deleted. Only a successful delete
                ' turns strValid into the passing value so the run continues. A failed open or
                ' delete adds an error naming the output.
                Case StringTable.sw(30089)
                    Dim pRasterDS As IRasterDataset = RasterHelpers.ETG_OpenRasterDataset(strDrive, strPath)
                    If pRasterDS Is Nothing Then
                        strValid = StringTable.sw(30255) & strName
                        message.AddError(2, strValid)
                    Else
                        blnOK = RasterFileUtils.ETG_DeleteTempRaster(pRasterDS)
                        If Not blnOK Then
                            strValid = StringTable.sw(30255) & strName
                            message.AddError(2, strValid)
                        Else
                            strValid = StringTable.sw(30084)
                        End If
                    End If
                Case Else
                    message.AddError(2, strValid)
            End Select
            ' Every branch that adds an error leaves strValid different from the passing value, so
            ' the run exits here before any log entry is written.
            If strValid <> StringTable.sw(30084) Then Exit Sub

            ' Starts empty and is appended to the error message if AspectRaster returns Nothing.
            Dim strPath2 As String = String.Empty

            LogFile.ET_WriteLogEntry("Start", DisplayName, True)

            Dim pTempRaster As IRasterDataset2 = Nothing
            ' The input is converted only when it needs a type change and ETG_CanChangeType allows
            ' a 32-bit integer type. Otherwise the original raster is passed on unchanged.
            If GridUtilities.ETG_NeedToChangeType(pInRaster) = True Then
                Dim strTempWorkspace As String = LicenseChecks.cc()
                ' The temporary workspace and name are obtained before the conversion check, so
                ' they are fetched even when no conversion happens.
                Dim strTempRasterName As String = RasterFileUtils.ETG_GetTempRasterName(My.Resources.Text_Type, "")
                If GridUtilities.ETG_CanChangeType(pInRaster, 0, My.Resources.Floating_Point, 0, 0) Then
                    pTempRaster = GridUtilities.ETG_ChangeDataType(pInRaster, strTempWorkspace, strTempRasterName, My.Resources.Text_Type, My.Resources.Floating_Point, False, False, DisplayName, "")
                    pInRaster = Nothing
                    ' The full raster is taken from the converted dataset, which is handed to
                    ' ETG_DeleteTempRaster once the aspect has been computed. The result of the
                    ' delete is not checked.
                    pInRaster = pTempRaster.CreateFullRaster
                End If
            End If
            ' The aspect is written to the drive, path and name split out by the name check.
            ' pInRaster is either the original raster or the full raster of the converted copy.
            pOutputRasterDS = WindowInterop.CoreEngine.AspectRaster(pInRaster, strDrive, strPath, strRasterName, strPath2)
            ' The temporary dataset is removed whether or not AspectRaster succeeded.
            If Not pTempRaster Is Nothing Then blnOK = RasterFileUtils.ETG_DeleteTempRaster(pTempRaster)
            ' A Nothing result logs Failed and then Finish, and returns without building pyramids.
            If pOutputRasterDS Is Nothing Then
                message.AddError(2, "Error in " & DisplayName & strPath2)
                LogFile.ET_WriteLogEntry("Failed", DisplayName, True)
                LogFile.ET_WriteLogEntry("Finish", StringTable.sw(29445), False)
                Exit Sub
            End If

            ' Build pyramids for raster layer
            If Left(SpatialFunctions.ET_GetArcGISVersion, 2) = "10" Then
                ' Version strings starting with 10 use IRasterPyramid2, and all others use
                ' IRasterPyramid. In both cases pyramids are created only when absent, and
                ' existing ones are left as they are.
                Dim pRasPyramid2 As IRasterPyramid2 = pOutputRasterDS
                If pRasPyramid2.Present = False Then pRasPyramid2.Create()
            Else
                Dim pRasPyramid As IRasterPyramid = pOutputRasterDS
                If pRasPyramid.Present = False Then pRasPyramid.Create()
            End If

            LogFile.ET_WriteLogEntry("Completed", DisplayName, True)
            LogFile.ET_WriteLogEntry("Finish", StringTable.sw(29445), False)
        Catch
            message.AddError(2, DisplayName & " General Error " & Err.Description)
        End Try
    End Sub
End Class
