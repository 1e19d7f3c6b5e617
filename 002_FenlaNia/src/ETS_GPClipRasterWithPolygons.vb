' Implements a geoprocessing tool that clips a raster with polygon features and writes the result
' as a new raster dataset. ParameterInfo defines three parameters in a fixed order: input raster,
' polygon layer, output raster. Validate and Execute both read the parameters by those same
' indexes. Validate checks the pixel type and the output name, then passes the input extent and
' spatial reference on to the output value. Execute opens both inputs and clears a reusable output
' name. If needed it converts the raster's pixel type, then hands the clip to the shared core
' engine and builds pyramids on the result.
Imports System.Runtime.InteropServices.Marshal
Imports System.IO
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ETS30_100
Imports App
Imports FenlaNia.ETS_Global
''' <summary>
''' The fields are shared by Validate and Execute: pIGPValue holds whichever parameter value is
''' being handled at the moment, and pActualParameters keeps the array passed to the last Execute
''' call.
''' </summary>
Public Class ETS_GPClipRasterWithPolygons
    Implements IGPFunction

    Private pIGPValue As IGPValue
    Private pActualParameters As IArray
    Private pGPUtilities As New GPUtilities

#Region "IGPFunction Implementations"
    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "Clip Raster With Polygons"
        End Get
    End Property

    ''' <summary>
    ''' The returned name object comes from a factory lookup and is cast to IName; a failed cast
    ''' would raise here rather than return Nothing.
    ''' </summary>
    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(NameFactory.bd(8), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 6140
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help path depends on the folder the application was started from, so the help
            ' file must sit in a Help subfolder beside the executable.
            Return My.Application.Info.DirectoryPath & "\Help\FenlaNiaUserGuide.chm"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "ETS_GPClipRasterWithPt.xml"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "ETS_ClipRasterWithPolygons"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' No dialog class is supplied, so the caller gets Nothing instead of a custom dialog
            ' identifier.
            Dim pUID As UID = Nothing
            Return pUID
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As Geoprocessing.IGPParameter) As Object Implements Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function
    ''' <summary>
    ''' The generator form is created on first use and stored on WindowInterop, so later calls from
    ''' any tool reuse the same instance. The result simply mirrors its IsLicensed answer, called
    ''' with two empty strings.
    ''' </summary>
    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New STE_GenFR
        Dim pSysLibWiz As _STE_GenFR = WindowInterop.GeneratorForm
        Dim sFeature As String = String.Empty, sFeatureNme As String = String.Empty

        If pSysLibWiz.IsLicensed(sFeature, sFeatureNme) = True Then
            IGPFunction_IsLicensed = True
        Else
            IGPFunction_IsLicensed = False
        End If
    End Function

    ''' <summary>
    ''' Builds a fresh array on every read. The order of Add calls fixes the indexes 0, 1 and 2 that
    ''' Validate and Execute use with Element(i). Any exception makes the property return Nothing.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                Dim pArray As IArray = New ESRI.ArcGIS.esriSystem.Array

                '0-Input raster layer or dataset
                Dim pFeatureClassDomain As IGPFeatureClassDomain
                Dim pGPParameter As IGPParameterEdit = New GPParameter

                pGPParameter.DataType = New DERasterDatasetType
                pGPParameter.DataType = New GPRasterLayerType

                pGPParameter.Value = New DERasterDataset
                pGPParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParameter.DisplayName = "ETS: Input raster layer or dataset"
                pGPParameter.Enabled = True
                pGPParameter.Name = ETS_PcstInputOutputString.InputRasterDS
                pGPParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                pArray.Add(pGPParameter)

                '1-Input feature class
                pGPParameter = New GPParameter
                pFeatureClassDomain = New GPFeatureClassDomain
                ' Restricting the domain to polygon geometry means only polygon feature classes or
                ' layers are accepted for the clip parameter.
                pFeatureClassDomain.AddType(esriGeometryType.esriGeometryPolygon)
                pGPParameter.DataType = New GPFeatureLayerType
                pGPParameter.Domain = pFeatureClassDomain
                pGPParameter.Value = New GPFeatureLayer
                pGPParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParameter.DisplayName = "ETS: Clip feature class or feature layer with polygons"
                pGPParameter.Name = ETS_PcstInputOutputString.clipFC
                pGPParameter.Enabled = True
                pGPParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                pArray.Add(pGPParameter)

                '2- Output raster
                pGPParameter = New GPParameter
                pGPParameter.DataType = New DERasterDatasetType
                pGPParameter.Value = New DERasterDataset
                pGPParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pGPParameter.DisplayName = "ETS: Output raster"
                pGPParameter.Enabled = True
                pGPParameter.Name = ETS_PcstInputOutputString.OutputRasterDS
                pGPParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pGPParameter)

                ' Assigning to the property name sets the return value; the Get then ends
                ' normally, with no explicit Return.
                ParameterInfo = pArray
            Catch
                Return Nothing
            End Try

        End Get
    End Property
    ''' <summary>
    ''' Runs the standard checks through InternalValidate first, then walks the parameters in index
    ''' order. The loop depends on that order because pEnv and pSpRef carry over from one index to
    ''' the next: a raster at index 0 that does not exist yet, or an existing feature class at index
    ''' 1, sets them. They are then written into the output value at index 2, and index 1 overwrites
    ''' what index 0 set.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, _
            ByVal envMgr As Geoprocessing.IGPEnvironmentManager) As Geodatabase.IGPMessages Implements Geoprocessing.IGPFunction.Validate
        '***************************************************************************
        'Name: Validate
        'Description: This routine validates the parameters and values supplied by the
        '             user. If a bad condition is found this routine will send an error 
        '             message back to the client.
        '***************************************************************************
        Dim iIndx As Integer
        Dim pInParameterTypeArray As IArray
        Dim pGPMessages As IGPMessages = New GPMessages
        Dim pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter, pActualParam As ESRI.ArcGIS.Geoprocessing.IGPParameter, pDEDataSet As IDEGeoDataset
        Dim pDataSet As IDataset, oRasterLayer As ESRI.ArcGIS.Carto.IRasterLayer, pRasterDataset As IRasterDataset2, pEnv As IEnvelope
        Dim pFeatureClass As IFeatureClass = Nothing, pGeoDS As IGeoDataset
        Dim pSpRef As ISpatialReference, pGPMessage As IGPMessage, pRaster As IRaster
        Dim sOutputRaster As String = String.Empty, sTempName As String
        Dim sFN As String = String.Empty, sWS As String = String.Empty, bDelFlag As Boolean
        Dim sType As String = String.Empty, nPixelType As Short
        Dim pQueryFilter As IQueryFilter = Nothing
        Dim pClone As IClone, pDERasterDataset As IDERasterDataset, pDataElement As IDataElement, pOutValue As IGPValue

        Try
            pParam = Nothing
            pActualParam = Nothing
            pDataSet = Nothing
            oRasterLayer = Nothing : pRasterDataset = Nothing : pRaster = Nothing
            pInParameterTypeArray = Nothing
            pDEDataSet = Nothing : pSpRef = Nothing
            pGeoDS = Nothing : pSpRef = Nothing : pDataSet = Nothing

            'Make sure the input array is assigned. 
            If pInParameterTypeArray Is Nothing Then pInParameterTypeArray = CType(ParameterInfo, IArray)
            ' Call the GP utility function to check if the input parameters are valid
            pGPMessages = CType(pGPUtilities, IGPUtilities).InternalValidate(pInParameterTypeArray, _
                                    paramvalues, True, True, envMgr)

            ' GetMessage(iIndx) assumes InternalValidate returned one message per parameter, in
            ' the same order as the definitions.
            For iIndx = 0 To pInParameterTypeArray.Count - 1

                pParam = CType(pInParameterTypeArray.Element(iIndx), ESRI.ArcGIS.Geoprocessing.IGPParameter)
                pActualParam = CType(paramvalues.Element(iIndx), ESRI.ArcGIS.Geoprocessing.IGPParameter)
                pIGPValue = pGPUtilities.UnpackGPValue(pActualParam)
                pGPMessage = pGPMessages.GetMessage(iIndx)

                ' An empty value is skipped entirely and keeps whatever message InternalValidate
                ' gave it. If the output value is empty, nothing is packed back.
                If pIGPValue.IsEmpty = False Then

                    If iIndx = 0 Then
                        'Input Raster Layer or Dataset
                        ' Get the string path of the input parameter. 
                        sFN = pIGPValue.GetAsText
                        ' A raster that does not exist yet, such as an output from an earlier
                        ' model step, cannot be opened. Its extent and spatial reference are read
                        ' from the data element instead, and the pixel check is skipped.
                        If pGPUtilities.Exists(pIGPValue) = False Then
                            pDEDataSet = CType(pIGPValue, IDEGeoDataset)
                            pEnv = pDEDataSet.Extent
                            pSpRef = pDEDataSet.SpatialReference
                        Else
                            ' A path containing the in-memory marker is converted to the ETS
                            ' format and written back into the value, so the OpenDataset call
                            ' below receives the converted path.
                            If sFN.Contains(ETS_Const.cInOutMemory) Then
                                'Decode VB String which contain characters that are not valid in an URL
                                sFN = FileTypeResolver.ETG_ConvertPathToETSFormat(sFN)
                                pIGPValue.SetAsText(sFN)
                            End If

                            If pIGPValue.DataType.Name = "GPRasterLayer" Then
                                oRasterLayer = pGPUtilities.OpenDataset(pIGPValue)
                                pRaster = RasterHelpers.ETG_OpenRasterFromLayer(oRasterLayer)
                            ElseIf pIGPValue.DataType.Name = "DERasterDataset" Then
                                pRasterDataset = CType(pGPUtilities.OpenDataset(pIGPValue), IRasterDataset2)
                                pRaster = pRasterDataset.CreateFullRaster
                            End If

                            sType = RasterHelpers.ETG_GetPixelType(pRaster, nPixelType)
                            ' Pixel type values 1, 4, 9 and 13 are accepted with no change. Any
                            ' other value, including the value left after an unrecognised data
                            ' type name where pRaster stays Nothing, replaces this parameter's
                            ' message with an error.
                            Select Case nPixelType
                                Case 1, 4
                                Case 9, 13
                                Case Else
                                    pGPMessages.ReplaceError(iIndx, 2, _
                                            pParam.Name & ": Data type " & sType & " not supported")
                            End Select
                        End If

                    ElseIf iIndx = 1 Then

                        'Input Feature Class
                        If pGPUtilities.Exists(pIGPValue) = True Then

                            sFN = pIGPValue.GetAsText
                            If sFN.Contains(ETS_Const.cInOutMemory) Then
                                'Decode VB String which contain characters that are not valid in an URL
                                sFN = FileTypeResolver.ETG_ConvertPathToETSFormat(sFN)
                                Dim pMsg2 As IGPMessage = pIGPValue.SetAsText(sFN)
                            End If

                            ' DecodeFeatureLayer fills pFeatureClass and pQueryFilter through its
                            ' ByRef arguments. Only the feature class is used afterwards.
                            pGPUtilities.DecodeFeatureLayer(pIGPValue, pFeatureClass, pQueryFilter)

                            pGeoDS = CType(pFeatureClass, IGeoDataset)
                            pEnv = pGeoDS.Extent
                            pSpRef = pGeoDS.SpatialReference
                        End If
                    ElseIf iIndx = 2 Then
                        'Check output rasters
                        sTempName = String.Empty
                        bDelFlag = False
                        sFN = pIGPValue.GetAsText
                        If sFN.Contains(ETS_Const.cInOutMemory) Then
                            sFN = FileTypeResolver.ETG_ConvertPathToETSFormat(sFN)
                            pIGPValue.SetAsText(sFN)
                        End If

                        ' The returned status decides the message: the OK constant leaves the
                        ' parameter as it is, the invalid-object constant gets a fixed table
                        ' message, and any other text is shown as an error prefixed with the
                        ' parameter name.
                        Dim sMsg = RasterFileUtils.ETG_IsValidRasterName(sFN, sWS, sFN, sTempName, bDelFlag)

                        Select Case sMsg
                            Case ETS_Const.cDatObj_Ok
                            Case ETS_Const.cDatObj_Inv
                                pGPMessages.ReplaceError(iIndx, 2, _
                                        StringTable.sw(511))
                            Case Else
                                pGPMessages.ReplaceError(iIndx, 2, _
                                        pParam.Name & ": " & sMsg)
                        End Select

                        ' The output value is cloned before its extent, spatial reference and band
                        ' count are set. The copy is then packed back into the actual parameter,
                        ' so later tools see a single-band raster with the input's extent and
                        ' coordinate system.
                        pClone = CType(pIGPValue, IClone)
                        pDEDataSet = CType(pClone.Clone, IDEGeoDataset)
                        pDEDataSet.Extent = pEnv
                        pDEDataSet.SpatialReference = pSpRef
                        pDERasterDataset = CType(pDEDataSet, IDERasterDataset)
                        pDERasterDataset.BandCount = 1
                        pDataElement = CType(pDERasterDataset, IDataElement)
                        pOutValue = CType(pDataElement, IGPValue)
                        pGPUtilities.PackGPValue(pOutValue, pActualParam)

                    End If

                End If
            Next iIndx

            IGPFunction_Validate = pGPMessages

        Catch
            ' Any exception in the loop is turned into one added error that includes
            ' Err.Description, and the messages gathered so far are still returned.
            pGPMessages.AddError(2, StringTable.sw(462) & Err.Description & StringTable.sw(455))
            IGPFunction_Validate = pGPMessages
        End Try

    End Function

    ''' <summary>
    ''' Reads the three parameters by index, unpacking any model variable into its underlying value.
    ''' It opens the raster and polygon inputs and resolves the output location, clearing an
    ''' existing raster of the same name if needed. It then clips through the shared ETS core
    ''' object. Errors end the run early by adding a message and leaving the Sub, and only the clip
    ''' step itself writes log entries.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, _
                    ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        '***************************************************************************
        'Name: Execute
        'Description: This routing is the routine where the actual work is done
        '***************************************************************************
        Dim bOK As Boolean
        Dim sFunctionName = "clipRasterWithPolygons"
        Dim pFeatureClass As IFeatureClass = Nothing
        Dim pQueryFilter As IQueryFilter = Nothing

        Dim pParameter As IGPParameter, pRaster As IRaster, pDataset As IDataset, pRasterPyr As IRasterPyramid2
        Dim oRasterLayer As ESRI.ArcGIS.Carto.IRasterLayer = Nothing, pRasterDataset As IRasterDataset2
        Dim pOutRasterDataset As IRasterDataset2

        pRaster = Nothing : pRasterDataset = Nothing : pOutRasterDataset = Nothing

        Try
            ' The core engine is created lazily and kept on WindowInterop, so repeated runs share
            ' one instance.
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS_Core
            Dim pETSSys As _ETS_Core = WindowInterop.CoreEngine

            pActualParameters = paramvalues

            'First Parameter is the input raster
            pParameter = CType(pActualParameters.Element(0), ESRI.ArcGIS.Geoprocessing.IGPParameter)
            pIGPValue = pParameter.Value
            Dim oIGPVariable = TryCast(pIGPValue, IGPVariable)
            If oIGPVariable Is Nothing = False Then
                ' A value supplied as a model variable wraps the real data value. It has to be
                ' unpacked before its DataType name can be tested below.
                pIGPValue = pGPUtilities.UnpackGPValue(pIGPValue)
            End If

            ' Only the "Raster Layer" and "Raster Dataset" type names are opened. Any other type
            ' adds an error and the tool stops.
            If pIGPValue.DataType.Name = "GPRasterLayer" Then
                oRasterLayer = CType(pGPUtilities.OpenDataset(pIGPValue), ESRI.ArcGIS.Carto.IRasterLayer)
                pRaster = RasterHelpers.ETG_OpenRasterFromLayer(oRasterLayer)
            ElseIf pIGPValue.DataType.Name = "DERasterDataset" Then
                pRasterDataset = CType(pGPUtilities.OpenDataset(pIGPValue), IRasterDataset2)
                pRaster = pRasterDataset.CreateFullRaster
            Else
                message.AddError(2, pParameter.Name & ": unknown Data type")
                Exit Sub
            End If

            '2- Input Polygon feature class
            pParameter = CType(pActualParameters.Element(1), ESRI.ArcGIS.Geoprocessing.IGPParameter)
            pIGPValue = pParameter.Value
            Dim oIGPVariable2 = TryCast(pIGPValue, IGPVariable)
            If oIGPVariable2 Is Nothing = False Then
                pIGPValue = pGPUtilities.UnpackGPValue(pIGPValue)
            End If
            ' Only the decoded feature class is passed to the clip. The query filter returned
            ' alongside it is not applied.
            pGPUtilities.DecodeFeatureLayer(pIGPValue, pFeatureClass, pQueryFilter)

            '3- Output raster
            pParameter = CType(pActualParameters.Element(2), ESRI.ArcGIS.Geoprocessing.IGPParameter)
            pIGPValue = pParameter.Value
            If TypeOf pIGPValue Is IGPVariable Then pIGPValue = pGPUtilities.UnpackGPValue(pIGPValue)
            Dim sOutputRaster = pIGPValue.GetAsText
            Dim sOutWorkspace = String.Empty, sOutRasterName = String.Empty, sMsg As String = String.Empty, bDelete As Boolean

            ' The assignment replaces sMsg with the returned status; that status alone decides the
            ' Select Case below.
            sMsg = RasterFileUtils.ETG_IsValidRasterName(sOutputRaster, sOutWorkspace, sOutRasterName, sMsg, bDelete)
            Select Case sMsg
                Case ETS_Const.cDatObj_Ok
                Case ETS_Const.cDatObj_Inv
                    ' An invalid-object status leads to opening the existing raster at that
                    ' location and deleting it. Only a successful delete resets sMsg to the OK
                    ' constant. A failed open or failed delete leaves the error text in sMsg.
                    Dim pDEDaset = RasterHelpers.ETG_OpenRasterDataset(sOutWorkspace, sOutRasterName)
                    If pDEDaset Is Nothing Then
                        sMsg = StringTable.sw(510) & sOutputRaster : message.AddError(2, sMsg) : Exit Select
                    Else
                        bDelete = RasterFileUtils.ETG_DeleteTempRaster(pDEDaset)
                        If bDelete = False Then
                            sMsg = StringTable.sw(510) & sOutputRaster : message.AddError(2, sMsg)
                        Else
                            sMsg = ETS_Const.cDatObj_Ok
                        End If
                    End If
                Case Else
                    message.AddError(2, sMsg)
            End Select
            ' Every status other than OK has already added an error above, so the tool stops
            ' without clipping.
            If sMsg <> ETS_Const.cDatObj_Ok Then Exit Sub

            '4- Output workspace
            pParameter = CType(pActualParameters.Element(2), ESRI.ArcGIS.Geoprocessing.IGPParameter)
            pIGPValue = pParameter.Value
            Dim oIGPVariable4 = TryCast(pIGPValue, IGPVariable)
            If oIGPVariable4 Is Nothing = False Then
                pIGPValue = pGPUtilities.UnpackGPValue(pIGPValue)
            End If
            Dim sOutWS = pIGPValue.GetAsText
            Dim sOurRaster = String.Empty

            'Log File
            LogFile.ET_WriteLogEntry(StringTable.sw(468), DisplayName, True)

            Dim pTmpDataset = CType(Nothing, IRasterDataset2)

            'See if you need to change pixel depth of input raster to 32 bit
            Dim bNeedToChangeType = GridUtilities.ETG_NeedToChangeType(pRaster)
            If bNeedToChangeType = True Then
                Dim sTmpRasterFile = LicenseChecks.cc(), sTmpRasterName = RasterFileUtils.ETG_GetTempRasterName(ETS_PcstInputOutputString.TempETGrid, "")
                If GridUtilities.ETG_CanChangeType(pRaster, 0, StringTable.sw(527), 0, 0) = True Then
                    '32_BIT_FLOAT
                    pTmpDataset = GridUtilities.ETG_ChangeDataType(pRaster, sTmpRasterFile, sTmpRasterName, ETS_PcstInputOutputString.TempETGrid, _
                                            StringTable.sw(527), False, False, DisplayName)
                    ' From here on pRaster points at the converted temporary dataset, so the clip
                    ' reads the converted cells and not the original input.
                    pRaster = Nothing : pRaster = pTmpDataset.CreateFullRaster
                End If
            End If

            ' The output workspace and name come from the name check above, not from the raw
            ' parameter text.
            pRasterDataset = pETSSys.ClipRasterWithFeatures(pRaster, pFeatureClass, sOutWorkspace, sOutRasterName, _
                        ETS_PcstInputOutputString.csNone, sOurRaster)
            ' The temporary converted dataset is deleted right after the clip, whether or not the
            ' clip produced a result.
            If Not pTmpDataset Is Nothing Then bOK = RasterFileUtils.ETG_DeleteTempRaster(pTmpDataset)

            ' A Nothing result counts as failure: an error is added and two log entries are
            ' written. No exception is raised.
            If pRasterDataset Is Nothing Then
                message.AddError(2, StringTable.sw(466) & DisplayName)
                bOK = LogFile.ET_WriteLogEntry(StringTable.sw(469), DisplayName, True)
                bOK = LogFile.ET_WriteLogEntry(StringTable.sw(470), StringTable.sw(471), False)
            Else
                ' The first two characters of the ArcGIS version string select either the
                ' IRasterPyramid2 or the IRasterPyramid interface. In both branches pyramids are
                ' built only when they are not already present.
                If Left(SpatialFunctions.ET_GetArcGISVersion, 2) = StringTable.sw(388) Then
                    pRasterPyr = CType(pRasterDataset, IRasterPyramid2)
                    If pRasterPyr.Present = False Then pRasterPyr.Create()
                Else
                    Dim pRasterPyr1 As IRasterPyramid = CType(pRasterDataset, IRasterPyramid)
                    If pRasterPyr1.Present = False Then pRasterPyr1.Create()
                End If

                'Log File
                bOK = LogFile.ET_WriteLogEntry(StringTable.sw(472), DisplayName, True)
                bOK = LogFile.ET_WriteLogEntry(StringTable.sw(470), StringTable.sw(471), False)
            End If

        Catch
            ' Any exception, including a failed cast or a failed pyramid build, ends up here as
            ' one error made of the display name, fixed text and Err.Description. No failure log
            ' entry is written on this path.
            message.AddError(2, DisplayName & StringTable.sw(473) & Err.Description)
        End Try
    End Sub
#End Region


End Class
