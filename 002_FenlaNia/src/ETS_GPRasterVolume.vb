' Defines a geoprocessing tool that builds a single-band output raster from an input raster, a
' numeric surface level and a comparison choice of greater, less or equal, with the raster work
' itself done by the shared core engine's VolumeOfRaster. ParameterInfo fixes four parameters
' whose positions, 0 to 3, are the indexes Validate and Execute read. Validate opens the input to
' check its pixel type and copies the input's extent and spatial reference onto the output
' description. Execute reads the same positions again, clears an existing output dataset, converts
' the input to float when required, runs the engine and builds pyramids on the result. Both
' methods reuse the pGpValue field as scratch space.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports App

Public Class ETS_GPRasterVolume
    Implements IGPFunction
    ''' <summary>
    ''' Scratch holder for the unpacked value of whichever parameter is being read. Validate and
    ''' Execute both overwrite it, so it carries no meaning from one call to the next.
    ''' </summary>
    Private pGpValue As IGPValue
    ''' <summary>
    ''' Parameter definitions cached on the first Validate call, so ParameterInfo is built once per
    ''' instance. Execute declares its own local of the same name and does not read this field.
    ''' </summary>
    Private pParamInfos As IArray
    Private GPUtil As GPUtilities

    Public Sub New()
        ' The utilities object is created once here and used for unpacking, packing, opening and
        ' existence checks on parameter values.
        GPUtil = New GPUtilities
    End Sub

#Region "IGPFunction Members"

    Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "ETS Raster Volume"
        End Get
    End Property

    Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(NameFactory.bd(53), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 5030
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is looked up in the application's directory, so it must sit beside the
            ' running assembly.
            Return My.Application.Info.DirectoryPath & "\VelriVan Help.chm"
        End Get
    End Property

    Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "metadata.xml"
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "VolumeOfRaster"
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

    Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' The shared generator form is created on first use and reused by later checks. The two
        ' empty strings are passed to its IsLicensed call, and its answer decides the result.
        If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New ETS30_100.STE_GenFRClass
        Dim strDummy1 As String = String.Empty
        Dim strDummy2 As String = String.Empty
        If WindowInterop.GeneratorForm.IsLicensed(strDummy1, strDummy2) = True Then Return True
        Return False
    End Function

    Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' Builds the four parameters in a fixed order. Each position is the index Validate and
            ' Execute use, so reordering here means changing both methods. Any exception during
            ' construction returns Nothing rather than a partial array.
            Try
                Dim [paramarray] As IArray = New ArrayClass
                Dim pParam As IGPParameterEdit

                'In Raster Layer
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pParam.DataType = New DERasterDatasetType
                pParam.DataType = New GPRasterLayerType
                pParam.Value = New DERasterDataset
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Input Raster Layer"
                pParam.Enabled = True
                pParam.Name = "in_raster_layer"
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                [paramarray].Add(pParam)

                'Output Raster Dataset
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pParam.DataType = New DERasterDatasetType
                pParam.Value = New DERasterDataset
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = "Output Raster"
                pParam.Enabled = True
                pParam.Name = "out_raster_dataset"
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                [paramarray].Add(pParam)

                'Surface Level
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                ' Surface level is a required double. Execute reads it back through its text form
                ' and CDbl.
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleType
                pParam.Value = New ESRI.ArcGIS.Geoprocessing.GPDouble
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Surface Level"
                pParam.Enabled = True
                pParam.Name = "Surface Level"
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                [paramarray].Add(pParam)

                'Compare type
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPStringType
                pParam.Value = New ESRI.ArcGIS.Geoprocessing.GPString
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Compare type"
                pParam.Enabled = True
                pParam.Name = "Compare_type"
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                ' Restricts the comparison to three codes. Execute lowercases the chosen text and
                ' maps "equal" to "=", so the engine receives "greater", "less" or "=".
                Dim aDomainCode As ESRI.ArcGIS.Geodatabase.IGPCodedValueDomain
                aDomainCode = New ESRI.ArcGIS.Geoprocessing.GPCodedValueDomain
                aDomainCode.AddStringCode("greater", "greater")
                aDomainCode.AddStringCode("less", "less")
                aDomainCode.AddStringCode("Equal", "Equal")
                pParam.Domain = aDomainCode
                [paramarray].Add(pParam)

                Return [paramarray]
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim in_raster_dataset As IGeoDataset
        Dim out_raster_dataset As IDEGeoDataset
        Dim inRasterFeatureDataset As IDEGeoDataset
        Dim inRasterDataset As IDataset = Nothing
        Dim inRasterFeatureExtent As IEnvelope = Nothing
        Dim inRasterFeatureSpatialRef As ISpatialReference = Nothing
        Dim messages As IGPMessages = New GPMessages
        Dim pRasterDS2 As IRasterDataset2 = Nothing
        Dim pRasterLayer As IRasterLayer = Nothing
        Dim pRaster As IRaster = Nothing
        Dim Name As String = String.Empty
        Dim pReplacementMsg As IGPMessage
        Dim PixelType As Short

        Try
            ' The definitions are needed to pair each value with its parameter. They are built
            ' lazily here and then kept for later calls.
            If pParamInfos Is Nothing Then
                pParamInfos = ParameterInfo
            End If

            ' Starts from the messages produced by the standard internal validation. The tool's
            ' own checks then replace the entry at a parameter's index, so each error stays
            ' attached to its parameter.
            messages = GPUtil.InternalValidate(pParamInfos, paramvalues, updateValues, True, envMgr)

            ' Index 0 is handled before index 1, and that order matters: the output description
            ' takes the extent and spatial reference gathered from the input in the same pass. If
            ' the input is empty, both stay Nothing and are copied as such.
            For i As Integer = 0 To pParamInfos.Count - 1
                Dim ThisParam As IGPParameter = pParamInfos.Element(i)
                Dim ValParam As IGPParameter = paramvalues.Element(i)
                pGpValue = GPUtil.UnpackGPValue(ValParam)
                pReplacementMsg = messages.GetMessage(i)
                ' Empty values are skipped and keep only the messages from internal validation.
                If pGpValue.IsEmpty = False Then
                    Select Case i
                        Case 0
                            Dim strDataPath As String = pGpValue.GetAsText
                            If GPUtil.Exists(pGpValue) Then
                                ' A quoted path is stripped of its quotes and written back into
                                ' the value, so later opening uses the plain path.
                                If strDataPath.Contains(Chr(34)) Then
                                    strDataPath = FileTypeResolver.ETG_FileNameWithoutQuotes(strDataPath)
                                    Dim pDummyMsg As ESRI.ArcGIS.Geodatabase.IGPMessage = pGpValue.SetAsText(strDataPath)
                                End If
                                ' A layer is opened through its layer object and a dataset through
                                ' a full raster. Both paths end with pRaster set for the checks
                                ' that follow.
                                Select Case pGpValue.DataType.Name
                                    Case "GPRasterLayer"
                                        pRasterLayer = CType(GPUtil.OpenDataset(pGpValue), IRasterLayer)
                                        pRaster = RasterHelpers.ETG_OpenRasterFromLayer(pRasterLayer)
                                    Case "DERasterDataset"
                                        pRasterDS2 = CType(GPUtil.OpenDataset(pGpValue), IRasterDataset2)
                                        pRaster = pRasterDS2.CreateFullRaster
                                End Select
                                in_raster_dataset = CType(pRaster, IGeoDataset)
                                inRasterFeatureExtent = in_raster_dataset.Extent
                                inRasterFeatureSpatialRef = in_raster_dataset.SpatialReference
                                ' The helper reports the raster's pixel type code through
                                ' PixelType. Codes of 9 or below and the code 99 are rejected as
                                ' unsupported; for example, 9 fails and 10 passes.
                                Dim strPixelType As String = RasterHelpers.ETG_GetPixelType(pRaster, PixelType)
                                If PixelType <= 9 Or PixelType = 99 Then
                                    messages.ReplaceError(i, 2, ThisParam.Name & ": Unsupported Raster Pixel Type.")
                                End If
                            Else
                                ' When the input does not exist, the value is read as a data
                                ' element description, and only its extent and spatial reference
                                ' are taken from it.
                                inRasterFeatureDataset = CType(pGpValue, IDEGeoDataset)
                                inRasterFeatureExtent = inRasterFeatureDataset.Extent
                                inRasterFeatureSpatialRef = inRasterFeatureDataset.SpatialReference
                            End If
                        Case 1
                            Dim RDSName As String = String.Empty
                            Dim RDSDir As String = String.Empty
                            Dim RasterExt As String = String.Empty
                            Dim exists As Boolean = False
                            Dim strVal As String = pGpValue.GetAsText
                            ' The output text gets the same quote stripping as the input before
                            ' its name is checked.
                            If strVal.Contains(Chr(34)) Then
                                strVal = FileTypeResolver.ETG_FileNameWithoutQuotes(strVal)
                                pGpValue.SetAsText(strVal)
                            End If

                            ' Only the success text is accepted. "Exists" gets a fixed path message, and any
                            ' other return value is itself error text added after the parameter
                            ' name.
                            Dim RasterValidate As String = RasterFileUtils.ETG_IsValidRasterName(strVal, RDSName, RDSDir, RasterExt, exists, True)
                            Select Case RasterValidate
                                Case StringTable.sw(30084)
                                Case StringTable.sw(30089)
                                    messages.ReplaceError(i, 2, "Out Raster NAME cannot contain path: ")
                                Case Else
                                    messages.ReplaceError(i, 2, ThisParam.Name & RasterValidate)
                            End Select

                            ' The output description is built on a clone of the value and given
                            ' the input's extent, the input's spatial reference and a band count
                            ' of one. It is then packed back into the parameter so the tool
                            ' reports what it will produce. This runs whatever the name check
                            ' returned.
                            Dim lClone = CType(pGpValue, IClone)
                            out_raster_dataset = CType(lClone.Clone, IDEGeoDataset)
                            out_raster_dataset.Extent = inRasterFeatureExtent
                            out_raster_dataset.SpatialReference = inRasterFeatureSpatialRef
                            Dim pRasterExt As IDERasterDataset = CType(out_raster_dataset, IDERasterDataset)
                            pRasterExt.BandCount = 1
                            Dim pDataElem As IDataElement = pRasterExt
                            Dim pGPVal As IGPValue = pDataElem
                            GPUtil.PackGPValue(pGPVal, ValParam)
                    End Select
                End If
            Next i
            Return messages
        Catch
            ' Any exception adds a general error carrying the runtime description instead of
            ' propagating to the framework.
            messages.AddError(2, "Error Validating Tool Controls: " & Err.Description)
            Return messages
        End Try
    End Function

    Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim out_RasterDSNew As IRasterDataset2
        Dim pParam As IGPParameter
        Dim pRasterDS As IRasterDataset2 = Nothing
        Dim pRasterLayer As IRasterLayer = Nothing
        Dim pRInRst As IRaster = Nothing
        Dim success As Boolean

        Try
            ' The shared core engine is created on first use and does the raster computation
            ' further down.
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass

            ' From here on the local pParamInfos holds the runtime values. The definitions
            ' Validate built stay in the field.
            Dim pParamInfos As IArray = paramvalues
            pParam = pParamInfos.Element(0)
            pGpValue = pParam.Value
            ' Each value may arrive as a variable, so it is unpacked before its data type or text
            ' is read. The same step repeats for every parameter.
            If TypeOf pGpValue Is IGPVariable Then
                pGpValue = GPUtil.UnpackGPValue(pGpValue)
            End If
            ' Only a raster layer or a raster dataset is accepted. Any other data type ends the
            ' run with an error before anything is written.
            Select Case pGpValue.DataType.Name
                Case "GPRasterLayer"
                    pRasterLayer = CType(GPUtil.OpenDataset(pGpValue), IRasterLayer)
                    pRInRst = RasterHelpers.ETG_OpenRasterFromLayer(pRasterLayer)
                Case "DERasterDataset"
                    pRasterDS = CType(GPUtil.OpenDataset(pGpValue), IRasterDataset2)
                    pRInRst = pRasterDS.CreateFullRaster
                Case Else
                    message.AddError(2, pParam.Name & " Parameter Is Not A Valid Raster Layer Or Raster Dataset Type.")
                    Exit Sub
            End Select

            pParam = pParamInfos.Element(1)
            pGpValue = pParam.Value
            If TypeOf pGpValue Is IGPVariable Then
                pGpValue = GPUtil.UnpackGPValue(pGpValue)
            End If
            Dim out_rstValue As String
            out_rstValue = pGpValue.GetAsText()

            Dim RDSName As String = String.Empty
            Dim RDSDir As String = String.Empty
            Dim RasterExt As String = String.Empty
            Dim exists As Boolean = False
            ' The helper splits the output text into name, directory and extension through its
            ' ByRef arguments. These three pieces are what the engine later receives.
            Dim RasterValidate As String = RasterFileUtils.ETG_IsValidRasterName(out_rstValue, RDSName, RDSDir, RasterExt, exists, True)
            Select Case RasterValidate
                Case StringTable.sw(30084)
                Case StringTable.sw(30089)
                    ' The "exists" result means a dataset with this name already exists. It is
                    ' deleted before the new one is written, and the result is then treated as
                    ' success.
                    Dim pOldRasterDS As IRasterDataset = RasterHelpers.ETG_OpenRasterDataset(RDSName, RDSDir)
                    If pOldRasterDS Is Nothing Then
                        RasterValidate = "Error setting new raster " & out_rstValue
                        message.AddError(2, RasterValidate)
                    Else
                        success = RasterFileUtils.ETG_DeleteTempRaster(pOldRasterDS)
                        If success = False Then
                            RasterValidate = "Error setting new raster " & out_rstValue
                            message.AddError(2, RasterValidate)
                        Else
                            RasterValidate = StringTable.sw(30084)
                        End If
                    End If
                Case Else
                    message.AddError(2, RasterValidate)
            End Select
            ' Only the sw(30084) result lets execution go on. Every other outcome has already
            ' added an error and stops here.
            If RasterValidate <> StringTable.sw(30084) Then Exit Sub

            pParam = pParamInfos.Element(2)
            pGpValue = pParam.Value
            If TypeOf pGpValue Is IGPVariable Then
                pGpValue = GPUtil.UnpackGPValue(pGpValue)
            End If
            Dim surface_level As Double
            ' CDbl parses the text with the current culture. Text that does not parse throws and
            ' is reported by the Catch at the end.
            surface_level = CDbl(pGpValue.GetAsText)

            pParam = pParamInfos.Element(3)
            pGpValue = pParam.Value
            If TypeOf pGpValue Is IGPVariable Then
                pGpValue = GPUtil.UnpackGPValue(pGpValue)
            End If
            Dim compare_type As String
            ' Example: the domain code "Equal" becomes "equal" and then "=", while "greater" and
            ' "less" pass through as lowercase words.
            compare_type = LCase(pGpValue.GetAsText())
            If compare_type = "equal" Then compare_type = "="

            Dim strProcMsg As String = String.Empty

            ' A run that reaches this point logs START. It later logs FINISH or ERROR followed by
            ' an "E" entry, unless an exception jumps to the Catch first.
            LogFile.ET_WriteLogEntry("START", DisplayName, True)

            Dim pTmpRasterDS As IRasterDataset2 = Nothing
            ' If the input's type needs changing and the conversion check passes, a temporary
            ' float copy is made with the MEAN option. If the check fails, the original raster is
            ' used unchanged.
            If GridUtilities.ETG_NeedToChangeType(pRInRst) Then
                Dim SysTmpFile As String = LicenseChecks.cc()
                Dim TempRasterName As String = RasterFileUtils.ETG_GetTempRasterName("PT_FLOAT", "")
                Dim minError As Double = 0.0
                Dim maxError As Double = 0.0
                If GridUtilities.ETG_CanChangeType(pRInRst, 0, "MEAN", minError, maxError) Then
                    pTmpRasterDS = GridUtilities.ETG_ChangeDataType(pRInRst, SysTmpFile, TempRasterName, "PT_FLOAT", "MEAN", False, False, DisplayName, "")
                    pRInRst = Nothing
                    ' The full raster is made from the temporary dataset, which is deleted once
                    ' the volume raster has been built.
                    pRInRst = pTmpRasterDS.CreateFullRaster
                End If
            End If

            ' The engine returns the new dataset, or Nothing together with a reason in strProcMsg
            ' that is appended to the error text.
            out_RasterDSNew = WindowInterop.CoreEngine.VolumeOfRaster(pRInRst, RDSName, RDSDir, RasterExt, compare_type, surface_level, strProcMsg)
            ' The temporary float dataset is deleted whether or not the engine succeeded, and the
            ' result of the delete is not used.
            If pTmpRasterDS IsNot Nothing Then success = RasterFileUtils.ETG_DeleteTempRaster(pTmpRasterDS)

            If out_RasterDSNew Is Nothing Then
                message.AddError(2, "Error Creating " & DisplayName & strProcMsg)
                LogFile.ET_WriteLogEntry(vbTab & "ERROR ", DisplayName, True)
                LogFile.ET_WriteLogEntry("E", "", False)
                Exit Sub
            Else
                ' The version text decides which pyramid interface is used: a string starting with
                ' "10", such as "10.1", uses IRasterPyramid2, and anything else uses
                ' IRasterPyramid. In either case pyramids are built only when none are present
                ' yet.
                If Left(SpatialFunctions.ET_GetArcGISVersion, 2) = "10" Then
                    Dim pPyramid10 As IRasterPyramid2 = CType(out_RasterDSNew, IRasterPyramid2)
                    If pPyramid10.Present = False Then
                        pPyramid10.Create()
                    End If
                Else
                    Dim pPyramid As IRasterPyramid = CType(out_RasterDSNew, IRasterPyramid)
                    If pPyramid.Present = False Then
                        pPyramid.Create()
                    End If
                End If

                LogFile.ET_WriteLogEntry(vbTab & "FINISH ", DisplayName, True)
                LogFile.ET_WriteLogEntry("E", "", False)
            End If

        Catch
            ' An exception at any step, including a failed cast or parse, becomes this single
            ' error message. No FINISH or ERROR log entry is written in that case.
            message.AddError(2, Me.DisplayName & " Error: " & Err.Description)
        End Try
    End Sub

#End Region
End Class
