' Defines a geoprocessing tool that takes an input raster and a polygon feature layer and produces
' an output raster through a core engine's erase operation. ParameterInfo builds three parameters
' in a fixed order: input raster, polygons, output raster. Validate and Execute both address them
' by index 0, 1 and 2, so that order must be kept. Validate opens the input raster to read its
' extent and spatial reference, then stamps them onto a clone of the output value and packs it
' back into the parameter. Execute reopens the inputs and clears any existing output. It converts
' the raster's pixel type through a temporary raster when needed, runs the erase, removes the
' temporary raster and builds pyramids on the result.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ETS30_100
Imports App

''' <summary>
''' The geoprocessing framework drives the tool through its IGPFunction members, and the instance
''' state sits in the three fields below, which Validate and Execute overwrite on every call.
''' </summary>
Public Class ETS_GPEraseRasterWithPolygons
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

#Region "Class Level Members"

    ''' <summary>
    ''' Holds whichever parameter value is currently being handled, not only the input raster.
    ''' Validate and Execute reassign it in turn to the unpacked value of each parameter, so its
    ''' content depends on which step ran last.
    ''' </summary>
    Private m_InRasterDEObj As IGPValue
    ''' <summary>
    ''' Parameter definitions used by Validate, filled lazily from ParameterInfo while still
    ''' Nothing. Execute overwrites it with the runtime parameter values, so after Execute it holds
    ''' values rather than definitions.
    ''' </summary>
    Private m_ParamArray As IArray

    ''' <summary>
    ''' A single utilities instance is shared by the members for unpacking, opening, existence
    ''' checks, decoding and packing of parameter values.
    ''' </summary>
    Private m_GPUtils As GPUtilities = New GPUtilitiesClass

#End Region

#Region "GP Function Properties"

    Private ReadOnly Property IGPFunction_DisplayName() As String _
     Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            ' Execute also uses this name as the label in its log entries and error messages.
            Return StringTable.sw(8571)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName _
     Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(NameFactory.bd(9), IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer _
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 6140
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String _
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help path is built by appending a table string to the application's directory,
            ' so it follows wherever the application runs from.
            Return My.Application.Info.DirectoryPath & StringTable.sw(28457)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String _
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return StringTable.sw(36862)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String _
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return StringTable.sw(2860)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID _
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Public Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object _
     Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' The generator form is created lazily and kept in a shared slot. The first licence check
        ' creates it and later checks reuse it.
        If WindowInterop.GeneratorForm Is Nothing Then
            WindowInterop.GeneratorForm = New STE_GenFRClass
        End If

        Dim sAppString As String = String.Empty
        Dim sMyString As String = String.Empty
        ' The tool counts as licensed exactly when the form's check returns True. The two strings
        ' handed to that check are not read afterwards here.
        If WindowInterop.GeneratorForm.IsLicensed(sAppString, sMyString) = True Then
            Return True
        Else
            Return False
        End If
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray _
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get

            ' Any failure while building the definitions makes the property return Nothing instead
            ' of a partial array.
            Try
                ' Parameters are added in a fixed order, and Validate and Execute read them back
                ' by index 0, 1 and 2.
                Dim pParamArray As IArray = New ArrayClass

                '==========================================================================
                '==========================================================================
                ' Parameter Zero - Input Raster

                Dim pInRasterParam As IGPParameterEdit = New GPParameterClass()

                pInRasterParam.DataType = CType(New DERasterDatasetTypeClass(), IGPDataType)
                pInRasterParam.DataType = CType(New GPRasterLayerTypeClass, IGPDataType)
                pInRasterParam.Value = CType(New DERasterDatasetClass, IGPValue)
                pInRasterParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pInRasterParam.DisplayName = StringTable.sw(30667)
                pInRasterParam.Enabled = True
                pInRasterParam.Name = StringTable.sw(30692)
                pInRasterParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                pParamArray.Add(pInRasterParam)

                '==========================================================================
                '==========================================================================
                ' Parameter One - Input Polygon Feature class

                Dim pInPolyParam As IGPParameterEdit = New GPParameterClass()
                ' The domain restricts the accepted feature layers to polygon geometry.
                Dim pFCDomain2 As IGPFeatureClassDomain = New GPFeatureClassDomainClass

                pFCDomain2.AddType(esriGeometryType.esriGeometryPolygon)

                pInPolyParam.DataType = CType(New GPFeatureLayerTypeClass(), IGPDataType)
                pInPolyParam.Domain = CType(pFCDomain2, IGPDomain)
                pInPolyParam.Value = CType(New GPFeatureLayerClass(), IGPValue)

                pInPolyParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pInPolyParam.DisplayName = StringTable.sw(36929)
                pInPolyParam.Name = StringTable.sw(36956)
                pInPolyParam.Enabled = True
                pInPolyParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                pParamArray.Add(pInPolyParam)

                '==========================================================================
                '==========================================================================
                ' Parameter Two - Output Raster

                Dim pOutDEParam As IGPParameterEdit = New GPParameterClass()

                ' The output is described as a raster dataset element; Validate later fills in its
                ' extent, spatial reference and band count.
                pOutDEParam.DataType = CType(New DERasterDatasetTypeClass(), IGPDataType)

                pOutDEParam.Value = CType(New DERasterDatasetClass, IGPValue)
                pOutDEParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pOutDEParam.DisplayName = StringTable.sw(29998)
                pOutDEParam.Enabled = True
                pOutDEParam.Name = StringTable.sw(30025)
                pOutDEParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                pParamArray.Add(pOutDEParam)

                '==========================================================================

                IGPFunction_ParameterInfo = CType(pParamArray, IArray)
            Catch
                IGPFunction_ParameterInfo = Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate( _
                                        ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, _
                                        ByVal updateValues As Boolean, _
                                        ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) _
                                        As ESRI.ArcGIS.Geodatabase.IGPMessages _
                                        Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim pGPMessages As IGPMessages
        pGPMessages = New GPMessagesClass()

        Dim pGPParam As IGPParameter
        Dim pGPParamValue As IGPParameter
        Dim pInPolyDs As IFeatureClass = Nothing
        Dim pInRasterDs As IDEGeoDataset
        Dim pDs As IDataset = Nothing
        Dim pInEnvelope As IEnvelope = Nothing
        Dim pGeoDs As IGeoDataset
        Dim pSR As ISpatialReference = Nothing
        Dim pGPMessage As IGPMessage
        Dim pInRaster As IRaster = Nothing
        Dim pRasterDS2 As IRasterDataset2 = Nothing
        Dim sPixType As String
        Dim iPixType As Short
        Dim pRasterLayer As IRasterLayer = Nothing
        Dim sErrorMsg As String = String.Empty

        Try
            ' making sure the paramarray has been created
            If m_ParamArray Is Nothing Then m_ParamArray = IGPFunction_ParameterInfo

            ' Perform default GP validation
            pGPMessages = m_GPUtils.InternalValidate(m_ParamArray, paramvalues, updateValues, True, envMgr)


            ' Walks the definitions and the supplied values in parallel by index, so both arrays
            ' must share the same order, and paramvalues needs at least as many elements as the
            ' definitions.
            For i As Integer = 0 To m_ParamArray.Count - 1
                pGPParam = CType(m_ParamArray.Element(i), IGPParameter)
                pGPParamValue = CType(paramvalues.Element(i), IGPParameter)

                ' Make sure this IGPValue gets unpacked
                m_InRasterDEObj = m_GPUtils.UnpackGPValue(pGPParamValue)

                pGPMessage = pGPMessages.GetMessage(i)

                ' Empty parameters are skipped, leaving the message from the default validation
                ' unchanged.
                If m_InRasterDEObj.IsEmpty = True Then
                    Continue For

                Else

                    Select Case i

                        Case 0  ' Process a potential input raster

                            ' The raster value's text may be rewritten below before the dataset is
                            ' opened.
                            Dim sDsName As String = m_InRasterDEObj.GetAsText()

                            ' Only an existing dataset is opened. Otherwise the extent and spatial
                            ' reference are read from the data element itself.
                            If m_GPUtils.Exists(m_InRasterDEObj) = True Then

                                ' Text containing that marker is reduced by GetFirstName and
                                ' written back into the value, so the opens below work on the
                                ' parsed form.
                                If sDsName.Contains(StringTable.sw(28454)) = True Then
                                    sDsName = FileTypeResolver.GetFirstName(sDsName)
                                    Dim pSetTextMsg As IGPMessage = m_InRasterDEObj.SetAsText(sDsName)
                                End If


                                ' Raster layers are opened through a helper, while raster datasets
                                ' are opened directly and turned into a full raster. If the type
                                ' name matches neither, pInRaster stays Nothing, and the cast that
                                ' follows throws into the Catch.
                                If m_InRasterDEObj.DataType.Name = StringTable.sw(30779) Then

                                    pRasterLayer = CType(m_GPUtils.OpenDataset(m_InRasterDEObj), IRasterLayer)
                                    pInRaster = RasterHelpers.ETG_OpenRasterFromLayer(pRasterLayer)

                                ElseIf m_InRasterDEObj.DataType.Name = StringTable.sw(30806) Then

                                    pRasterDS2 = CType(m_GPUtils.OpenDataset(m_InRasterDEObj), IRasterDataset2)
                                    pInRaster = pRasterDS2.CreateFullRaster()

                                End If

                                ' next, extract the parameters from the raster dataset
                                pGeoDs = CType(pInRaster, IGeoDataset)
                                ' Extent and spatial reference are kept in locals that survive
                                ' into later loop iterations, where case 2 copies them onto the
                                ' output.
                                pInEnvelope = pGeoDs.Extent
                                pSR = pGeoDs.SpatialReference

                                ' validate the pixel type
                                sPixType = RasterHelpers.ETG_GetPixelType(pInRaster, iPixType)

                                ' A pixel-type code of 99 from the helper becomes an error on this
                                ' parameter, and the loop moves to the next parameter. The extent
                                ' and spatial reference have already been captured by then.
                                If iPixType = 99 Then
                                    pGPMessages.ReplaceError(i, 2, pGPParam.Name & StringTable.sw(30837))
                                    Continue For
                                End If

                            Else

                                ' For a value that does not exist yet, the data element's own
                                ' extent and spatial reference are used.
                                pInRasterDs = CType(m_InRasterDEObj, IDEGeoDataset)
                                pInEnvelope = pInRasterDs.Extent
                                pSR = pInRasterDs.SpatialReference

                            End If  '   if exists

                        Case 1  ' Process a potential input polygon feature
                            ' The polygon input is decoded only when it exists. Validate checks no
                            ' further properties of the decoded feature class.
                            If m_GPUtils.Exists(m_InRasterDEObj) Then
                                Dim sLayerName As String = m_InRasterDEObj.GetAsText()

                                If sLayerName.Contains(StringTable.sw(28454)) = True Then
                                    sLayerName = FileTypeResolver.GetFirstName(sLayerName)
                                    Dim pSetTextMsg As IGPMessage = m_InRasterDEObj.SetAsText(sLayerName)
                                End If
                                m_GPUtils.DecodeFeatureLayer(m_InRasterDEObj, pInPolyDs, Nothing)
                            End If

                        Case 2  ' Process a potential output raster

                            Dim pClone As IClone
                            Dim pDEOJBS As IDEGeoDataset
                            Dim pDataElement As IDataElement
                            Dim pDERaster As IDERasterDataset
                            Dim pOutputGPValue As IGPValue

                            Dim sDatasetName As String = String.Empty
                            Dim sFilePath As String = String.Empty
                            Dim sFileName As String = String.Empty
                            Dim bAddedFrmt As Boolean = False

                            ' The output text goes through the same marker handling as the inputs
                            ' before its name is checked.
                            Dim sRelPathPlusName As String = m_InRasterDEObj.GetAsText()

                            If sRelPathPlusName.Contains(StringTable.sw(28454)) = True Then
                                sRelPathPlusName = FileTypeResolver.GetFirstName(sRelPathPlusName)
                                m_InRasterDEObj.SetAsText(sRelPathPlusName)
                            End If

                            ' The helper returns a code string that selects the message written
                            ' below.
                            Dim sReturnedHit As String = _
                                    RasterFileUtils.ETG_IsValidRasterName(sRelPathPlusName, _
                                    sDatasetName, sFilePath, sFileName, bAddedFrmt, True)

                            ' The first code leaves the message untouched. The second code, which
                            ' Execute treats as an existing output to delete, replaces the message
                            ' with a fixed error. Any other returned text is appended to the
                            ' parameter name as the error.
                            Select Case sReturnedHit
                                Case StringTable.sw(30084)

                                Case StringTable.sw(30089)

                                    pGPMessages.ReplaceError(i, 2, StringTable.sw(30102))

                                Case Else

                                    pGPMessages.ReplaceError(i, 2, _
                                        pGPParam.Name & StringTable.sw(30201) & sReturnedHit)

                            End Select

                            ' set the spatial extent and SR on a copy of the output dataset
                            pClone = CType(m_InRasterDEObj, IClone)
                            ' A clone is edited rather than the live value. Its extent and spatial
                            ' reference come from case 0 in an earlier iteration, so they stay
                            ' Nothing when the input raster was empty.
                            pDEOJBS = CType(pClone.Clone(), IDEGeoDataset)
                            pDEOJBS.Extent = pInEnvelope
                            pDEOJBS.SpatialReference = pSR
                            pDERaster = CType(pDEOJBS, IDERasterDataset)
                            ' The output is declared with one band whatever the input's band
                            ' count.
                            pDERaster.BandCount = 1

                            ' repack this GPVariable back to the IGPParameter
                            pDataElement = CType(pDERaster, IDataElement)
                            pOutputGPValue = CType(pDataElement, IGPValue)
                            ' Packing writes the edited clone back into the supplied parameter, so
                            ' the framework sees the derived extent and spatial reference.
                            m_GPUtils.PackGPValue(pOutputGPValue, pGPParamValue)

                    End Select  '   End Select

                End If  ' End for param choices

            Next    ' Iterate over all parameters

            Return pGPMessages

        Catch ex As Exception
            ' Any exception ends validation with a single error wrapping Err.Description, and the
            ' messages gathered so far are returned with it.
            pGPMessages.AddError(2, StringTable.sw(28942) & Err.Description & StringTable.sw(28949))
            Return pGPMessages

        End Try

    End Function

    ''' <summary>
    ''' Runs after validation. It reads the parameters by position from paramvalues, reports
    ''' problems through message, and leaves early on a fatal condition.
    ''' </summary>
    Private Sub IGPFunction_Execute( _
        ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, _
        ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, _
        ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, _
        ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim bSuccess As Boolean
        Dim sErrorMsg As String

        Dim pPolyFC As IFeatureClass = Nothing
        Dim pErasedRasterDS As IRasterDataset2
        Dim pGPParam As IGPParameter
        Dim pInRaster As IRaster = Nothing
        Dim pInRasterDS As IRasterDataset2 = Nothing
        Dim pInRasterLayer As IRasterLayer = Nothing

        sErrorMsg = StringTable.sw(28968)

        Try
            ' The core engine that performs the erase is created lazily in a shared slot and
            ' reused across runs.
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS_CoreClass

            ' From here on the field holds runtime values rather than definitions.
            m_ParamArray = paramvalues

            ' open and decode the input raster dataset

            pGPParam = CType(m_ParamArray.Element(0), IGPParameter)
            m_InRasterDEObj = pGPParam.Value

            ' A value bound to a variable is unpacked to its underlying value before use; a direct
            ' value is used as it is.
            If TypeOf (m_InRasterDEObj) Is IGPVariable Then
                m_InRasterDEObj = m_GPUtils.UnpackGPValue(m_InRasterDEObj)
            End If

            ' Same opening logic as in Validate: a raster layer goes through the helper, and a
            ' raster dataset becomes a full raster.
            If m_InRasterDEObj.DataType.Name = StringTable.sw(30779) Then
                pInRasterLayer = CType(m_GPUtils.OpenDataset(m_InRasterDEObj), IRasterLayer)
                pInRaster = RasterHelpers.ETG_OpenRasterFromLayer(pInRasterLayer)

            ElseIf m_InRasterDEObj.DataType.Name = StringTable.sw(30806) Then
                pInRasterDS = CType(m_GPUtils.OpenDataset(m_InRasterDEObj), IRasterDataset2)
                pInRaster = pInRasterDS.CreateFullRaster()

            Else
                ' An unrecognised input type records an error, and execution continues with
                ' pInRaster still Nothing.
                message.AddError(2, pGPParam.Name & StringTable.sw(29011))

            End If

            ' open and decode the input polygon feature Layer

            pGPParam = CType(m_ParamArray.Element(1), IGPParameter)
            m_InRasterDEObj = pGPParam.Value

            If TypeOf (m_InRasterDEObj) Is IGPVariable Then
                m_InRasterDEObj = m_GPUtils.UnpackGPValue(m_InRasterDEObj)
            End If
            ' Decodes the polygon layer into its feature class, which is handed to the erase.
            m_GPUtils.DecodeFeatureLayer(m_InRasterDEObj, pPolyFC, Nothing)

            ' confirm/define the formatting of the output raster file name

            pGPParam = CType(m_ParamArray.Element(2), IGPParameter)
            m_InRasterDEObj = pGPParam.Value

            If TypeOf (m_InRasterDEObj) Is IGPVariable Then
                m_InRasterDEObj = m_GPUtils.UnpackGPValue(m_InRasterDEObj)
            End If

            Dim sTempOutRasterText As String = m_InRasterDEObj.GetAsText()
            Dim sOutRasterDatasetNameizedOnly As String = String.Empty
            Dim sOutRasterDatasetPath As String = String.Empty
            Dim sOutRasterDatasetNameOnly As String = String.Empty
            Dim bOutSuppressedAt As Boolean = False

            ' The helper returns a code and is also given the three name strings later passed to
            ' the erase.
            Dim sHit As String = RasterFileUtils.ETG_IsValidRasterName(sTempOutRasterText, _
                    sOutRasterDatasetNameizedOnly, sOutRasterDatasetPath, _
                    sOutRasterDatasetNameOnly, bOutSuppressedAt, True)

            ' When the helper returns the second code, the existing dataset is opened and deleted.
            ' On success, sHit is reset to the first code so the check after this Select lets
            ' processing continue. Failure to open or delete leaves sHit holding error text.
            Select Case sHit
                Case StringTable.sw(30084)

                Case StringTable.sw(30089)

                    ' remove the existing output raster
                    Dim pTempDsExists As IRasterDataset
                    pTempDsExists = RasterHelpers.ETG_OpenRasterDataset(sOutRasterDatasetNameizedOnly, sOutRasterDatasetPath)
                    If pTempDsExists Is Nothing Then
                        sHit = StringTable.sw(30255) & sTempOutRasterText
                        message.AddError(2, sHit)
                    Else
                        bSuccess = RasterFileUtils.ETG_DeleteTempRaster(pTempDsExists)
                        If bSuccess = True Then
                            sHit = StringTable.sw(30084)
                        Else
                            sHit = StringTable.sw(30255) & sTempOutRasterText
                            message.AddError(2, sHit)
                        End If
                    End If

                Case Else
                    message.AddError(2, sHit)

            End Select

            ' Only the first code continues; every other outcome has already recorded an error and
            ' leaves the sub here.
            If sHit <> StringTable.sw(30084) Then Exit Sub

            ' The output parameter is read again after the name check, and its text is kept in
            ' sOutRasterDatasetName.
            pGPParam = CType(m_ParamArray.Element(2), IGPParameter)
            m_InRasterDEObj = pGPParam.Value

            If TypeOf (m_InRasterDEObj) Is IGPVariable Then
                m_InRasterDEObj = m_GPUtils.UnpackGPValue(m_InRasterDEObj)
            End If

            Dim sOutRasterDatasetName As String = m_InRasterDEObj.GetAsText()
            Dim sOutExistingRaster As String = String.Empty

            ' Marks the start of the run in the log under the tool's display name.
            bSuccess = LogFile.ET_WriteLogEntry(StringTable.sw(29319), IGPFunction_DisplayName, True)

            Dim pTempRasDataset2 As IRasterDataset2 = Nothing

            ' make sure raster has double/float pixel type
            Dim needToChange As Boolean = GridUtilities.ETG_NeedToChangeType(pInRaster)
            Select Case needToChange
                Case True
                    Dim dbTempDirectory As String = LicenseChecks.cc()
                    Dim sTempRasName As String = RasterFileUtils.ETG_GetTempRasterName(StringTable.sw(30896), "")
                    Dim cellsize As Double, noData As Double
                    Dim canChange As Boolean = GridUtilities.ETG_CanChangeType(pInRaster, 0, StringTable.sw(30923), cellsize, noData)

                    If canChange = True Then
                        pTempRasDataset2 = GridUtilities.ETG_ChangeDataType(pInRaster, dbTempDirectory, _
                                    sTempRasName, StringTable.sw(30896), StringTable.sw(30923), False, _
                                    False, IGPFunction_DisplayName, StringTable.sw(30932))
                        ' The reference is replaced by a full raster over the temporary copy, so
                        ' the erase reads the converted pixels.
                        pInRaster = Nothing
                        pInRaster = pTempRasDataset2.CreateFullRaster()
                    End If
            End Select


            ' processing section
            pErasedRasterDS = WindowInterop.CoreEngine.EraseRasterWithFeatures(pInRaster, pPolyFC, _
                                               sOutRasterDatasetNameizedOnly, sOutRasterDatasetPath, _
                                               sOutRasterDatasetNameOnly, sOutExistingRaster)

            ' The temporary copy is removed after the erase, whether or not the erase returned a
            ' dataset.
            If pTempRasDataset2 IsNot Nothing Then
                bSuccess = RasterFileUtils.ETG_DeleteTempRaster(pTempRasDataset2)
            End If

            ' A Nothing result ends the run with an error and two log entries, and no pyramids are
            ' built.
            If pErasedRasterDS Is Nothing Then
                message.AddError(2, StringTable.sw(29330) & IGPFunction_DisplayName)
                bSuccess = LogFile.ET_WriteLogEntry(StringTable.sw(29365), IGPFunction_DisplayName, True)
                bSuccess = LogFile.ET_WriteLogEntry(StringTable.sw(29376), StringTable.sw(29445), False)
                Exit Sub
            End If

            ' Build pyramids for the output raster
            If Left(SpatialFunctions.ET_GetArcGISVersion(), 2) = StringTable.sw(30290) Then
                Dim pPyramid2 As IRasterPyramid2 = CType(pErasedRasterDS, IRasterPyramid2)
                If pPyramid2.Present = False Then
                    pPyramid2.Create()
                End If
            Else
                Dim pPyramid As IRasterPyramid = CType(pErasedRasterDS, IRasterPyramid)
                If pPyramid.Present = False Then
                    pPyramid.Create()
                End If
            End If

            ' Records completion in the log, with the same closing entry as the failure path
            ' above.
            bSuccess = LogFile.ET_WriteLogEntry(StringTable.sw(29448), IGPFunction_DisplayName, True)
            bSuccess = LogFile.ET_WriteLogEntry(StringTable.sw(29376), StringTable.sw(29445), False)

        Catch ex As Exception
            ' Any exception ends execution with one error combining the display name and
            ' Err.Description.
            message.AddError(2, IGPFunction_DisplayName & StringTable.sw(29463) & Err.Description)
            Exit Sub

        End Try

    End Sub

#End Region

End Class
