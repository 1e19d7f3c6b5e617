' Defines a geoprocessing tool that builds a raster of random hills. The framework reads
' ParameterInfo to learn seven parameters, calls Validate each time the user edits them, and then
' calls Execute with the final values. Validate checks the output name, copies the reference
' dataset's extent into the extent parameter unless the user has already changed it, and pushes
' that extent and the coordinate system into the output parameter. Execute unpacks the same
' positions, replaces an existing output, and passes the values to the core engine's
' CreateRandomRaster, then builds pyramids. Both methods find parameters only by index (0 output,
' 1 coordinate system, 2 reference, 3 extent, 4 cell size, 5 hill count, 6 height), so the order
' in ParameterInfo must not change.
Imports System.Runtime.InteropServices.Marshal

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.GeoAnalyst
Imports System.Windows.Forms
Imports App

'*****************************************************************************************
'*****************************************************************************************
Public Class ETS_GPRandomRaster
    Implements IGPFunction

#Region "class variables"
    ''' <summary>
    ''' Value of the parameter being handled at the moment. Validate and Execute both reuse it for
    ''' each index in turn, so it only holds the current parameter's unpacked value.
    ''' </summary>
    Dim m_pGpValue As ESRI.ArcGIS.Geodatabase.IGPValue
    ''' <summary>
    ''' Validate fills this lazily from ParameterInfo and walks it alongside the incoming values as
    ''' the definition list. Execute assigns the incoming run values to it instead.
    ''' </summary>
    Dim m_pParamsArr As IArray
    ''' <summary>
    ''' Used to unpack and pack parameter values, run the framework's own validation, and test for
    ''' and open datasets.
    ''' </summary>
    Dim m_pGPUti As GPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilitiesClass
    Dim m_pDeUti As ESRI.ArcGIS.Geoprocessing.IDEUtilities = New ESRI.ArcGIS.Geoprocessing.DEUtilitiesClass
    ''' <summary>
    ''' Last reference-dataset value whose extent was copied. Validate compares it by object
    ''' identity with Is, so the extent is copied once for each new value object and not again on
    ''' later validations that return the same object.
    ''' </summary>
    Dim m_pPrevGpValue As ESRI.ArcGIS.Geodatabase.IGPValue = Nothing

#End Region

#Region "IGPFunction Members"

    ''' <summary>
    ''' Also used as the script name in log entries and as the prefix of error messages in Execute.
    ''' </summary>
    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "Create Random Raster"
        End Get
    End Property

    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(NameFactory.bd(11), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 5070
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' Help path is the application's install directory joined to a string-table entry.
            Return My.Application.Info.DirectoryPath + StringTable.GetString(28457)
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "ETS_GPRandomRaster.xml"
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "ETS_GPRandomRaster"
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    ''' <summary>
    ''' Creates the shared generator form on the first call if no other code has created it, then
    ''' returns its licence answer. The version and name strings start empty and are not read
    ''' afterwards.
    ''' </summary>
    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New ETS30_100.STE_GenFRClass
        Dim Pname As String
        Dim PVersion As String = String.Empty
        Pname = String.Empty
        If WindowInterop.GeneratorForm.IsLicensed(PVersion, Pname) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Builds a new array on every call. The order of Add calls sets the indexes that Validate and
    ''' Execute rely on. Any exception while building returns Nothing.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                Dim [paramArray] As IArray = New ESRI.ArcGIS.esriSystem.Array
                'OutDem
                Dim pParamEdit As IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParamEdit.DataType = New DERasterDatasetTypeClass
                ' An empty raster data element, so Validate has something to clone and fill with
                ' extent, spatial reference and band count.
                pParamEdit.Value = New ESRI.ArcGIS.Geodatabase.DERasterDataset
                pParamEdit.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                pParamEdit.DisplayName = "Output Dataset"
                pParamEdit.Enabled = True
                pParamEdit.Name = "OutDem"
                pParamEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(pParamEdit)

                'OutCS
                pParamEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParamEdit.DataType = New ESRI.ArcGIS.Geoprocessing.GPSpatialReferenceTypeClass
                pParamEdit.Value = New ESRI.ArcGIS.Geoprocessing.GPSpatialReferenceClass
                pParamEdit.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParamEdit.DisplayName = "Output Coordinate System"
                pParamEdit.Enabled = True
                pParamEdit.Name = "OutCS"
                ' Optional. When it is left empty, both Validate and Execute use an unknown
                ' coordinate system.
                pParamEdit.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                [paramArray].Add(pParamEdit)

                'Reference Data
                pParamEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParamEdit.DataType = New ESRI.ArcGIS.Geoprocessing.DEGeoDatasetTypeClass
                ' Accepts any geodataset. Its only role is to supply a default extent and a
                ' coordinate system to compare against.
                pParamEdit.Value = New ESRI.ArcGIS.DataSourcesFile.DELayerClass
                pParamEdit.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParamEdit.DisplayName = "Reference Dataset"
                pParamEdit.Enabled = True
                pParamEdit.Name = "ReferenceDataset"
                pParamEdit.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                [paramArray].Add(pParamEdit)

                'OutExtent
                pParamEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParamEdit.DataType = New ESRI.ArcGIS.Geoprocessing.GPEnvelopeTypeClass
                pParamEdit.Value = New ESRI.ArcGIS.Geoprocessing.GPEnvelopeClass
                pParamEdit.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParamEdit.DisplayName = "Output Extent"
                pParamEdit.Enabled = True
                pParamEdit.Name = "Output Extent"
                pParamEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Ties the extent to the reference parameter by name, matching the Validate logic
                ' that fills the extent from that dataset.
                pParamEdit.AddDependency("ReferenceDataset")
                [paramArray].Add(pParamEdit)

                'CellSize
                pParamEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParamEdit.DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleTypeClass
                pParamEdit.Value = New ESRI.ArcGIS.Geoprocessing.GPDoubleClass
                pParamEdit.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParamEdit.DisplayName = "Cell Size"
                pParamEdit.Enabled = True
                pParamEdit.Name = "CellSize"
                pParamEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(pParamEdit)

                'NumberFeatures
                pParamEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParamEdit.DataType = New ESRI.ArcGIS.Geoprocessing.GPLongTypeClass
                pParamEdit.Value = New ESRI.ArcGIS.Geoprocessing.GPLongClass
                pParamEdit.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                ' Validate requires a value above zero. Execute converts it with CInt before
                ' passing it to the engine.
                pParamEdit.DisplayName = "Maximum number of Hills (greater than 0)"
                pParamEdit.Enabled = True
                pParamEdit.Name = "NumberFeatures"
                pParamEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(pParamEdit)

                'Num Classes
                pParamEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParamEdit.DataType = New ESRI.ArcGIS.Geoprocessing.GPLongTypeClass
                pParamEdit.Value = New ESRI.ArcGIS.Geoprocessing.GPLongClass
                pParamEdit.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParamEdit.DisplayName = "Maximum Height (greater than 0)"
                pParamEdit.Enabled = True
                ' Internal name differs from the display name. Execute reads it by index 6 and
                ' passes it as the engine's class-count argument.
                pParamEdit.Name = "NumClasses"
                pParamEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(pParamEdit)

                Return [paramArray]
            Catch
                Return Nothing
            End Try
        End Get

    End Property

    ''' <summary>
    ''' The framework's validation runs first and gives one message per parameter index. The tool's
    ''' own checks then overwrite the message at index i with ReplaceError or ReplaceWarning, where
    ''' 2 is the error code used throughout.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, _
                                          ByVal updateValues As Boolean, _
                                          ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate


        Dim i As Integer
        Dim pSpatRef As ISpatialReference = Nothing
        Dim pTmpDEGeoDataset As ESRI.ArcGIS.Geodatabase.IDEGeoDataset = Nothing
        Dim pGeoDs As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim pEnv As ESRI.ArcGIS.Geoprocessing.IGPEnvelope
        Dim pGpSr As ESRI.ArcGIS.Geoprocessing.IGPSpatialReference
        Dim pGpValue As ESRI.ArcGIS.Geodatabase.IGPValue
        Dim pGpMsg As ESRI.ArcGIS.Geodatabase.IGPMessage
        Dim pExtentParam As IGPParameter
        Dim pOutParam As IGPParameter = Nothing

        Dim msgs As ESRI.ArcGIS.Geodatabase.IGPMessages = _
           New ESRI.ArcGIS.Geodatabase.GPMessagesClass
        Try

            ' Definitions are built on the first validation only and kept in the field after that.
            If (m_pParamsArr Is Nothing) Then
                m_pParamsArr = Me.ParameterInfo
            End If
            msgs = m_pGPUti.InternalValidate(m_pParamsArr, paramvalues, _
                                             updateValues, True, envMgr)

            Dim param As IGPParameter
            Dim gpParam As IGPParameter
            Dim pRasterName As String
            Dim Folder As String
            Dim RasterDatasetName As String
            Dim Extension As String
            Dim sValidName As String
            Dim UnCompressed As Boolean

            ' Walks definitions and values in parallel by index. Order matters: index 0 saves the
            ' output parameter and its clone, and index 1 sets pSpatRef. Indexes 2 and 3 then use
            ' both within the same pass.
            For i = 0 To m_pParamsArr.Count - 1
                param = m_pParamsArr.Element(i)
                gpParam = paramvalues.Element(i)
                ' Unpacking turns a variable, such as a model variable, into the underlying value
                ' before any check reads it.
                m_pGpValue = CType(m_pGPUti.UnpackGPValue(gpParam), IGPValue)
                pGpMsg = msgs.GetMessage(i)

                ' Empty parameters skip every check below, including the numeric checks. An empty
                ' coordinate system still gives an unknown coordinate system.
                If m_pGpValue.IsEmpty Then
                    If i = 1 Then pSpatRef = New ESRI.ArcGIS.Geometry.UnknownCoordinateSystemClass
                Else
                    Select Case i
                        Case 0

                            ' Kept so that index 3 can pack the updated data element back into the
                            ' output parameter.
                            pOutParam = paramvalues.Element(i)
                            Folder = String.Empty
                            RasterDatasetName = String.Empty
                            Extension = String.Empty
                            UnCompressed = False

                            pRasterName = m_pGpValue.GetAsText

                            ' Paths under Database Connections are rewritten and set back into the
                            ' value, so the value and the name being checked use the same form.
                            If pRasterName.Contains("\Database Connections\") Then
                                pRasterName = FileTypeResolver.ETG_ConvertPathToETSFormat(pRasterName)
                                Dim pGPMsgQ As ESRI.ArcGIS.Geodatabase.IGPMessage
                                pGPMsgQ = m_pGpValue.SetAsText(pRasterName)
                            End If

                            sValidName = RasterFileUtils.ETG_IsValidRasterName(pRasterName, Folder, RasterDatasetName, Extension, UnCompressed, True)
                            ' sw(30084) means the name is usable and sw(30089) that the dataset
                            ' already exists. Any other return is an error text that is appended
                            ' to the parameter name.
                            Select Case sValidName
                                Case StringTable.sw(30084)
                                Case StringTable.sw(30089)
                                    msgs.ReplaceError(i, 2, "Dataset already exists")
                                Case Else
                                    msgs.ReplaceError(i, 2, param.Name + StringTable.GetString(30201) + sValidName)
                            End Select

                            ' Works on a clone of the output value, so the extent and spatial
                            ' reference are set on a copy that is only written back by the pack in
                            ' index 3.
                            Dim Ipo As IClone = m_pGpValue
                            pTmpDEGeoDataset = CType(Ipo.Clone, IDEGeoDataset)

                        ' A non-empty coordinate system supplies pSpatRef, which index 2 compares
                        ' with the reference data and index 3 stamps on the output.
                        Case 1
                            If m_pGpValue.IsEmpty Then
                                pSpatRef = New ESRI.ArcGIS.Geometry.UnknownCoordinateSystemClass
                            Else
                                pGpSr = CType(m_pGpValue, ESRI.ArcGIS.Geoprocessing.IGPSpatialReference)
                                pSpatRef = pGpSr.SpatialReference
                            End If

                        ' Reference dataset. A value that the utilities report as existing is
                        ' opened as a dataset. Otherwise its extent is read from the data element
                        ' itself.
                        Case 2
                            Dim pRefData As String

                            pRefData = m_pGpValue.GetAsText


                            If m_pGPUti.Exists(m_pGpValue) Then

                                If pRefData.Contains("\Database Connections\") Then
                                    pRefData = FileTypeResolver.ETG_ConvertPathToETSFormat(pRefData)
                                    pGPMsg = m_pGpValue.SetAsText(pRefData)
                                End If

                                ' Both early exits leave the extent alone. The first applies when
                                ' this same value object was handled before, and the second when
                                ' the user has edited the extent, so a hand-entered extent is
                                ' never overwritten.
                                If m_pPrevGpValue Is m_pGpValue Then Exit Select
                                m_pPrevGpValue = m_pGpValue

                                pExtentParam = paramvalues.Element(3)
                                If pExtentParam.Altered Then Exit Select

                                If m_pGPUti.IsDatasetType(m_pGpValue) Then
                                    pGeoDs = m_pGPUti.OpenDataset(m_pGpValue)
                                    pEnv = New ESRI.ArcGIS.Geoprocessing.GPEnvelopeClass
                                    ' The dataset's extent is wrapped in a GP envelope so it can
                                    ' be packed into the extent parameter at index 3.
                                    pEnv.Extent = pGeoDs.Extent
                                    pGpValue = CType(pEnv, ESRI.ArcGIS.Geodatabase.IGPValue)
                                    m_pGPUti.PackGPValue(pGpValue, pExtentParam)

                                    'update CS
                                    Dim pOutMsg As ESRI.ArcGIS.Geodatabase.IGPMessage = msgs.GetMessage(0)
                                    msgs = m_pGPUti.InternalValidate(m_pParamsArr, paramvalues, _
                                                   updateValues, True, envMgr)
                                    If pOutMsg.IsError Then msgs.ReplaceError(0, pOutMsg.ErrorCode, pOutMsg.Description)
                                    ' The chosen output coordinate system is compared with the
                                    ' reference data's. If the comparison fails, the reference
                                    ' parameter gets a warning, not an error, so the tool can
                                    ' still run.
                                    If (SpatialFunctions.ET_CompareSrefs(pSpatRef, pGeoDs.SpatialReference)) Then
                                    Else
                                        msgs.ReplaceWarning(i, "Output coordinate system may reference data incorrectly.")
                                    End If

                                Else
                                    ' An existing value that is not a dataset type cannot supply
                                    ' an extent, so it is reported as an error on the reference
                                    ' parameter.
                                    msgs.ReplaceError(i, 2, (param.Name + " not a valid dataset"))
                                End If

                            Else 'server data (not a path to a dataset)

                                If m_pPrevGpValue Is m_pGpValue Then Exit Select
                                m_pPrevGpValue = m_pGpValue

                                pExtentParam = paramvalues.Element(3)
                                If pExtentParam.Altered Then Exit Select

                                Dim pTmpDeGeoDs As ESRI.ArcGIS.Geodatabase.IDEGeoDataset

                                ' The unpacked data element carries its own extent and spatial
                                ' reference, so no dataset is opened on this path.
                                pTmpDeGeoDs = CType(m_pGPUti.UnpackGPValue(m_pGpValue), ESRI.ArcGIS.Geodatabase.IDEGeoDataset)
                                pEnv = New ESRI.ArcGIS.Geoprocessing.GPEnvelopeClass
                                pEnv.Extent = pTmpDeGeoDs.Extent
                                pGpValue = CType(pEnv, ESRI.ArcGIS.Geodatabase.IGPValue)
                                m_pGPUti.PackGPValue(pGpValue, pExtentParam)

                                'update CS
                                Dim pOutMsg As ESRI.ArcGIS.Geodatabase.IGPMessage = msgs.GetMessage(0)
                                ' As in the dataset branch, validation is rerun after packing the
                                ' extent, and the saved output error is put back at index 0.
                                msgs = m_pGPUti.InternalValidate(m_pParamsArr, paramvalues, _
                                               updateValues, True, envMgr)
                                If pOutMsg.IsError Then msgs.ReplaceError(0, pOutMsg.ErrorCode, pOutMsg.Description)
                                If (SpatialFunctions.ET_CompareSrefs(pSpatRef, pTmpDeGeoDs.SpatialReference)) Then
                                Else
                                    msgs.ReplaceWarning(i, "Output coordinate system may reference data incorrectly.")
                                End If

                            End If

                        Case 3
                            ' pTmpDEGeoDataset is set only when the output parameter at index 0
                            ' had a value in this pass, so an empty output skips this step.
                            If pTmpDEGeoDataset Is Nothing Then Exit Select

                            pEnv = CType(m_pGpValue, ESRI.ArcGIS.Geoprocessing.IGPEnvelope)
                            ' Only a non-empty extent is applied. The clone gets the extent, the
                            ' coordinate system from index 1 and a single band, and is packed into
                            ' the output parameter so the output describes the raster that will be
                            ' created.
                            If Not pEnv Is Nothing AndAlso Not pEnv.Extent.IsEmpty Then
                                pTmpDEGeoDataset.Extent = pEnv.Extent
                                pTmpDEGeoDataset.SpatialReference = pSpatRef

                                Dim pTmpDERast As ESRI.ArcGIS.Geodatabase.IDERasterDataset
                                Dim pTmpDataElem As ESRI.ArcGIS.Geodatabase.IDataElement
                                pTmpDERast = pTmpDEGeoDataset
                                pTmpDERast.BandCount = 1

                                pTmpDataElem = pTmpDERast
                                pGpValue = CType(pTmpDataElem, ESRI.ArcGIS.Geodatabase.IGPValue)
                                m_pGPUti.PackGPValue(pGpValue, pOutParam)
                            Else
                            End If

                        ' Example: text "0" is numeric but 0 <= 0, so the error reads "Cell Size
                        ' must be greater than 0" using the display name. Text "abc" fails
                        ' IsNumeric and reads "CellSize must be numeric" using the internal name.
                        Case 4 'cell size
                            ' Cell size, hill count and height must be numeric and greater than 0.
                            If IsNumeric(m_pGpValue.GetAsText) = True Then
                                If CDbl(m_pGpValue.GetAsText) <= 0 Then msgs.ReplaceError(i, 2, param.DisplayName + " must be greater than 0")

                            Else
                                msgs.ReplaceError(i, 2, (param.Name + " must be numeric"))
                            End If

                        ' Checked on the text as a Double. Execute later converts the same text
                        ' with CInt.
                        Case 5 'number features
                            If IsNumeric(m_pGpValue.GetAsText) = True Then
                                If CDbl(m_pGpValue.GetAsText) <= 0 Then msgs.ReplaceError(i, 2, param.DisplayName + " must be greater than 0")

                            Else
                                msgs.ReplaceError(i, 2, (param.Name + " must be numeric"))
                            End If

                        Case 6 'number of classes
                            If IsNumeric(m_pGpValue.GetAsText) = True Then
                                If CDbl(m_pGpValue.GetAsText) <= 0 Then msgs.ReplaceError(i, 2, param.DisplayName + " must be greater than 0")

                            Else
                                msgs.ReplaceError(i, 2, (param.Name + " must be numeric"))
                            End If

                        Case Else
                            If CDbl(m_pGpValue.GetAsText) < 0 Then
                                msgs.ReplaceError(i, 2, param.DisplayName + " (> 0) count cannot be negative")
                            End If

                    End Select
                End If
            Next i

            Return msgs
        Catch ex As Exception
            MsgBox(Err.Description)
            msgs.AddError(2, "An error occurred while validating the toolparameters ( " & Err.Description & " )")
            Return msgs
        End Try
    End Function

    ''' <summary>
    ''' Reads each parameter by its fixed index and unpacks variables into plain values. It stops
    ''' early when the output name cannot be used, and passes everything to the core engine.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray _
                                    , ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel _
                                    , ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager _
                                    , ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim bSuccess As Boolean


        Dim pSpatRef As ISpatialReference = Nothing
        Dim pEnv As IGPEnvelope = Nothing
        Dim pGpSr As ESRI.ArcGIS.Geoprocessing.IGPSpatialReference

        Dim pGpParam As IGPParameter
        Dim outRaster As ESRI.ArcGIS.Geodatabase.IRaster = Nothing
        Dim pOutRasterDS As ESRI.ArcGIS.Geodatabase.IRasterDataset2 = Nothing
        Dim pRasterLayer As ESRI.ArcGIS.Carto.IRasterLayer = Nothing
        Try
            ' Creates the shared core engine on the first run if no other code has created it.
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass
            m_pParamsArr = paramvalues
            '*********************************
            'OUTPUT RASTER DATASETS
            '*********************************
            pGpParam = m_pParamsArr.Element(0)
            m_pGpValue = pGpParam.Value
            If TypeOf (m_pGpValue) Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                m_pGpValue = CType(m_pGPUti.UnpackGPValue(m_pGpValue), ESRI.ArcGIS.Geodatabase.IGPValue)
            End If
            Dim OutputRaster As String
            OutputRaster = m_pGpValue.GetAsText

            Dim Folder As String
            Dim RasterName As String
            Dim Extension As String
            Dim UnCompressed As Boolean

            Folder = String.Empty
            RasterName = String.Empty
            Extension = String.Empty
            UnCompressed = False

            Dim pRasterName As String

            ' The name is checked again at run time, and the results differ from Validate. Folder,
            ' RasterName and Extension passed here are the values later handed to
            ' CreateRandomRaster.
            pRasterName = RasterFileUtils.ETG_IsValidRasterName(OutputRaster, Folder, RasterName, Extension, UnCompressed, True)
            Select Case pRasterName
                Case StringTable.sw(30084)
                ' sw(30089) means the dataset already exists. It is opened and deleted so the new
                ' raster can take its place, and a failure to open or delete becomes an error
                ' message.
                Case StringTable.sw(30089)
                    Dim pRasterDS As ESRI.ArcGIS.Geodatabase.IRasterDataset
                    pRasterDS = RasterHelpers.ETG_OpenRasterDataset(Folder, RasterName)
                    If pRasterDS Is Nothing Then
                        pRasterName = "An error occured valdiating the location of " + OutputRaster
                        message.AddError(2, pRasterName)
                    Else
                        ' If the existing dataset is deleted, pRasterName is reset to the
                        ' usable-name result so the check below lets the run continue. Any failure
                        ' instead leaves the error text in it.
                        bSuccess = RasterFileUtils.ETG_DeleteTempRaster(pRasterDS)
                        If bSuccess = False Then
                            pRasterName = "An error occured valdiating the location of " + OutputRaster
                            message.AddError(2, pRasterName)
                        Else
                            pRasterName = StringTable.sw(30084)
                        End If
                    End If
                Case Else
                    message.AddError(2, pRasterName)
            End Select
            ' Every result other than a usable name has already added an error, so nothing is
            ' created.
            If pRasterName <> StringTable.sw(30084) Then Exit Sub

            '*********************************
            'SPATIAL REFERENCE
            '*********************************
            pGpParam = m_pParamsArr.Element(1)
            m_pGpValue = pGpParam.Value

            Dim pGpVar As ESRI.ArcGIS.Geodatabase.IGPVariable = TryCast(m_pGpValue, ESRI.ArcGIS.Geodatabase.IGPVariable)
            If Not pGpVar Is Nothing Then
                m_pGpValue = CType(m_pGPUti.UnpackGPValue(m_pGpValue), ESRI.ArcGIS.Geodatabase.IGPValue)
            End If

            ' An empty coordinate system becomes an unknown coordinate system, the same rule
            ' Validate applies.
            If m_pGpValue.IsEmpty Then
                pSpatRef = New ESRI.ArcGIS.Geometry.UnknownCoordinateSystemClass
            Else
                pGpSr = CType(m_pGpValue, ESRI.ArcGIS.Geoprocessing.IGPSpatialReference)
                pSpatRef = pGpSr.SpatialReference
            End If

            '*********************************
            'OUTPUT EXTENT
            '*********************************
            pGpParam = m_pParamsArr.Element(3)
            m_pGpValue = pGpParam.Value
            pGpVar = TryCast(m_pGpValue, ESRI.ArcGIS.Geodatabase.IGPVariable)
            If Not pGpVar Is Nothing Then
                m_pGpValue = CType(m_pGPUti.UnpackGPValue(m_pGpValue), ESRI.ArcGIS.Geodatabase.IGPValue)
            End If

            ' An empty extent leaves pEnv as Nothing, and it is passed to the engine that way.
            If m_pGpValue.IsEmpty Then
            Else
                Dim pGPEnv As ESRI.ArcGIS.Geoprocessing.IGPEnvelope
                pGPEnv = CType(m_pGpValue, IGPEnvelope)
                pEnv = pGPEnv
            End If

            '*********************************
            'CELL SIZE
            '*********************************
            pGpParam = m_pParamsArr.Element(4)
            m_pGpValue = pGpParam.Value
            pGpVar = TryCast(m_pGpValue, ESRI.ArcGIS.Geodatabase.IGPVariable)
            If Not pGpVar Is Nothing Then
                m_pGpValue = CType(m_pGPUti.UnpackGPValue(m_pGpValue), ESRI.ArcGIS.Geodatabase.IGPValue)
            End If

            Dim lngCellSize As Double
            ' CDbl on the parameter text, which Validate has already required to be numeric and
            ' above zero.
            lngCellSize = CDbl(m_pGpValue.GetAsText)

            '*********************************
            'NUMBER OF FEATURES
            '*********************************
            pGpParam = m_pParamsArr.Element(5)
            m_pGpValue = pGpParam.Value
            pGpVar = TryCast(m_pGpValue, ESRI.ArcGIS.Geodatabase.IGPVariable)
            If Not pGpVar Is Nothing Then
                m_pGpValue = CType(m_pGPUti.UnpackGPValue(m_pGpValue), ESRI.ArcGIS.Geodatabase.IGPValue)
            End If

            Dim lngNumFeat As Integer
            ' CInt rounds to the nearest whole number, with halves going to the even neighbour, so
            ' text "2.5" would become 2.
            lngNumFeat = CInt(m_pGpValue.GetAsText)

            '*********************************
            'NUM CLASSES
            '*********************************
            pGpParam = m_pParamsArr.Element(6)
            m_pGpValue = pGpParam.Value
            If TypeOf (m_pGpValue) Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                m_pGpValue = CType(m_pGPUti.UnpackGPValue(m_pGpValue), ESRI.ArcGIS.Geodatabase.IGPValue)
            End If
            Dim NumClass As Integer
            NumClass = CInt(m_pGpValue.GetAsText)
            Dim UVPict As String
            ' Starts empty. After the engine call it is appended to the failure message.
            UVPict = String.Empty

            Dim sLogEntry As String
            Dim dScriptName As String
            Dim bLogparam As Boolean

            sLogEntry = "Started"
            dScriptName = Me.DisplayName
            bLogparam = True

            ' Logs the start under the tool's display name before the engine does the work.
            bSuccess = LogFile.ET_WriteLogEntry(sLogEntry, dScriptName, bLogparam)
            pOutRasterDS = WindowInterop.CoreEngine.CreateRandomRaster(Folder, RasterName, Extension, pEnv, pSpatRef, lngCellSize, lngNumFeat, NumClass, UVPict)

            ' A Nothing result means the engine did not create the raster. The run adds an error,
            ' writes the Failed and Aborting log entries, and stops without building pyramids.
            If pOutRasterDS Is Nothing Then
                message.AddError(2, "Failed to create Random Raster " + Me.DisplayName + UVPict)
                sLogEntry = "Failed"
                dScriptName = Me.DisplayName
                bLogparam = True
                bSuccess = LogFile.ET_WriteLogEntry(sLogEntry, dScriptName, bLogparam)
                'Raise exception or leave function
                sLogEntry = "Aborting"
                dScriptName = "Execute"
                bLogparam = False
                bSuccess = LogFile.ET_WriteLogEntry(sLogEntry, dScriptName, bLogparam)
                Exit Sub

            Else
                'Build Pyramids
                If Left(SpatialFunctions.ET_GetArcGISVersion(), 2) = "10" Then 'ArcGIS10 pyramid support
                    Dim pRasPyr2 As ESRI.ArcGIS.DataSourcesRaster.IRasterPyramid2
                    pRasPyr2 = pOutRasterDS
                    If pRasPyr2.Present = False Then
                        pRasPyr2.Create()
                    End If
                Else
                    Dim pRasPyr As ESRI.ArcGIS.DataSourcesRaster.IRasterPyramid
                    pRasPyr = pOutRasterDS
                    If pRasPyr.Present = False Then
                        pRasPyr.Create()
                    End If
                End If
                ' After pyramids are built, a Finished entry is logged under the display name.
                sLogEntry = "Finished"
                dScriptName = Me.DisplayName
                bLogparam = True
                bSuccess = LogFile.ET_WriteLogEntry(sLogEntry, dScriptName, bLogparam)
                sLogEntry = "Aborting"
                dScriptName = "Execute"
                bLogparam = False
                bSuccess = LogFile.ET_WriteLogEntry(sLogEntry, dScriptName, bLogparam)
            End If


        Catch
            ' Any exception becomes a single error message prefixed with the display name. The run
            ' writes no log entry on this path.
            message.AddError(2, Me.DisplayName + " - " + Err.Description)
        End Try
    End Sub


#End Region

End Class
