' Implements an ArcGIS geoprocessing tool that evaluates a text expression over up to four input
' rasters (A to D) and writes the result to one output raster. The geoprocessing framework reads
' ParameterInfo to learn the six parameters, calls Validate while the user edits them, and calls
' Execute to run the tool. Validate opens each input to read its extent and spatial reference,
' checks the output name, and test-parses the expression for the inputs that are filled in.
' Execute opens the rasters again, removes an existing output when the name check asks for it,
' calls ETG_CalcRastersA, and builds pyramids on the result. The parser field is set only in
' IsLicensed, so the expression check in Validate depends on IsLicensed having run first.
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ETS30_100
Imports System.IO
Imports System.Security.AccessControl
Imports Microsoft.Win32
Imports System.Globalization.CultureInfo
Imports System.Globalization.NumberFormatInfo

Imports muWrapper
Imports muWrapper.Parser
Imports App

''' <summary>
''' The parameter order fixed in ParameterInfo is relied on by index in Validate and Execute: 0 to 3
''' are inputs A to D, 4 is the output raster and 5 is the expression.
''' </summary>
Public Class ETS_GPRasterCalculator
    Implements IGPFunction


#Region "Class level variables"
    ''' <summary>
    ''' Scratch value shared by Validate and Execute, and overwritten for each parameter they read,
    ''' so it carries no meaning between calls.
    ''' </summary>
    Private pGPVal As IGPValue
    ''' <summary>
    ''' Holds the parameter definitions built by ParameterInfo; Validate fills it on first use and
    ''' then reuses it.
    ''' </summary>
    Private pParameterInfo As IArray
    ''' <summary>
    ''' Geoprocessing helper used for internal validation, for unpacking and packing parameter
    ''' values, and for opening datasets.
    ''' </summary>
    Private pHelper As GPUtilities = New GPUtilitiesClass
    ''' <summary>
    ''' Expression parser created in IsLicensed with the current decimal sign and handed to
    ''' ETG_CalcValStringCalculate during validation.
    ''' </summary>
    Private myParser As muWrapper.Parser

#End Region

    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return GetTranslation(1030)
        End Get
    End Property

    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Dim ID As Integer = 66
            Return CType(NameFactory.bd(ID), esriSystem.IName)
        End Get
    End Property

    Private ReadOnly Property FunctionHelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 6140
        End Get
    End Property

    Private ReadOnly Property FunctionHelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file path is the application directory with the text from
            ' GetTranslation(28457) appended directly, so that text must begin with its own
            ' separator.
            Return My.Application.Info.DirectoryPath & GetTranslation(28457)
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return GetTranslation(34617)
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return GetTranslation(5499)
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    ''' <summary>
    ''' Besides answering the licence question, this method prepares the parser and the shared
    ''' GeneratorForm that other code uses.
    ''' </summary>
    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed

        Dim GeoDecimalsCharacter As String = ET_GetDecimalSign()
        ' The decimal sign is passed in so the parser reads numbers in the expression the same way
        ' the rest of the program formats them.
        myParser = App.ExpressionEvaluator.ETG_InitParser(GeoDecimalsCharacter)

        ' GeneratorForm is shared state; it is created only when absent, so an existing instance
        ' is reused.
        If GeneratorForm Is Nothing Then
            GeneratorForm = New STE_GenFR
        End If

        Dim strTicket As String = String.Empty
        Dim strErrorMessage As String = String.Empty
        Dim blnIsLicensed As Boolean
        ' The ticket and error text returned by GeneratorForm.IsLicensed are not used; only the
        ' Boolean result is returned.
        blnIsLicensed = GeneratorForm.IsLicensed(strTicket, strErrorMessage)
        If blnIsLicensed Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Builds the six parameter definitions in the fixed order the other methods index by. Any
    ''' exception while building them returns Nothing instead of a partial list.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                Dim pArray As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim pParam As IGPParameterEdit

                'in_band_A
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParam.DataType = New ESRI.ArcGIS.Geodatabase.DERasterDatasetType
                ' Only the last DataType assignment takes effect, so the parameter's type is
                ' GPRasterLayerType, while its value starts as an empty DERasterDataset.
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPRasterLayerType
                pParam.Value = New ESRI.ArcGIS.Geodatabase.DERasterDataset
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = GetTranslation(34670)
                pParam.Enabled = True
                pParam.Name = GetTranslation(34687)
                ' Input A is the only required input; the tool cannot run without it, and the
                ' output's extent and spatial reference are copied from it in Validate.
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pParam)

                'in_band_B
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParam.DataType = New ESRI.ArcGIS.Geodatabase.DERasterDatasetType
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPRasterLayerType
                pParam.Value = New ESRI.ArcGIS.Geodatabase.DERasterDataset
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = GetTranslation(34704)
                pParam.Enabled = True
                pParam.Name = GetTranslation(34721)
                ' Inputs B, C and D are optional; when they are empty, Validate reports them as
                ' absent to the expression check and Execute passes Nothing for them.
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                pArray.Add(pParam)

                'in_band_C
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParam.DataType = New ESRI.ArcGIS.Geodatabase.DERasterDatasetType
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPRasterLayerType
                pParam.Value = New ESRI.ArcGIS.Geodatabase.DERasterDataset
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = GetTranslation(34738)
                pParam.Enabled = True
                pParam.Name = GetTranslation(34755)
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                pArray.Add(pParam)

                'in_band_D
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pParam.DataType = New ESRI.ArcGIS.Geodatabase.DERasterDatasetType
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPRasterLayerType
                pParam.Value = New ESRI.ArcGIS.Geodatabase.DERasterDataset
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = GetTranslation(34772)
                pParam.Enabled = True
                pParam.Name = GetTranslation(34789)
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                pArray.Add(pParam)

                'out_band
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                ' The output is typed as a raster dataset only, not as a layer, because it names a
                ' dataset to be created.
                pParam.DataType = New ESRI.ArcGIS.Geodatabase.DERasterDatasetType
                pParam.Value = New ESRI.ArcGIS.Geodatabase.DERasterDataset
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = GetTranslation(29998)
                pParam.Enabled = True
                pParam.Name = GetTranslation(30025)
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pParam)

                'Calculation
                pParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                ' The expression is kept as plain text and parsed only in Validate and in
                ' ETG_CalcRastersA.
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPStringType
                pParam.Value = New ESRI.ArcGIS.Geoprocessing.GPString
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = GetTranslation(34806)
                pParam.Enabled = True
                pParam.Name = GetTranslation(34883)
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pParam)

                Return pArray

            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Starts from the framework's internal validation and then adds checks for each parameter,
    ''' replacing the message at that parameter's index when a check fails. The inputs are visited
    ''' before indexes 4 and 5, so the extent, spatial reference and presence flags they set are
    ''' ready when the output and expression are checked.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim i As Integer
        Dim pGPMessage1 As IGPMessage
        Dim pGPParam As IGPParameter
        Dim pActualParam As IGPParameter
        Dim pDERasterDataset1 As IRasterDataset2 = Nothing
        Dim pRasterLayer As IRasterLayer = Nothing
        Dim pInputRaster As IRaster = Nothing
        Dim pDEDataset As IDEGeoDataset = Nothing
        Dim pEnvA As IEnvelope = Nothing
        Dim pEnvB As IEnvelope = Nothing
        Dim pEnvC As IEnvelope = Nothing
        Dim pEnvD As IEnvelope = Nothing
        Dim pRasProA As ISpatialReference = Nothing
        Dim pRasProB As ISpatialReference = Nothing
        Dim pRasProC As ISpatialReference = Nothing
        Dim pRasProD As ISpatialReference = Nothing
        Dim bInA As Boolean = False
        Dim bInB As Boolean = False
        Dim bInC As Boolean = False
        Dim bInD As Boolean = False
        Dim pMessages As IGPMessages = New GPMessages
        Dim strPixType As String
        Dim pGPGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim snumbands As Short

        Dim strBaseName As String = String.Empty
        Dim strfullname As String = String.Empty
        Dim strName As String = String.Empty
        Dim strpath As String = String.Empty
        Dim strExt As String = String.Empty
        Dim strlocation As String = String.Empty
        Dim IsMulti As Boolean = False

        Try
            ' The definitions are built once and cached in the field, so later validations skip
            ' rebuilding them.
            If pParameterInfo Is Nothing Then pParameterInfo = ParameterInfo
            ' InternalValidate returns one message per parameter, and GetMessage(i) and
            ' ReplaceError(i, ...) below depend on that alignment.
            pMessages = pHelper.InternalValidate(pParameterInfo, paramvalues, updateValues, True, envMgr)

            ' The definitions and the values are walked in step, so paramvalues must hold the
            ' parameters in the same order as ParameterInfo.
            For i = 0 To pParameterInfo.Count - 1
                pGPParam = pParameterInfo.Element(i)
                pActualParam = paramvalues.Element(i)

                pGPVal = pHelper.UnpackGPValue(pActualParam)
                pGPMessage1 = pMessages.GetMessage(i)
                ' Empty parameters are skipped. An empty input leaves its flag False and its
                ' envelope Nothing; for example, an empty input A leaves pEnvA as Nothing when the
                ' output is filled in.
                If pGPVal.IsEmpty Then
                    Continue For
                End If

                Select Case i
                    Case 0
                        Dim Testname As String = pGPVal.GetAsText
                        ' An existing dataset is opened to read its properties from the raster
                        ' itself; otherwise the Else branch reads them from the data element.
                        If pHelper.Exists(pGPVal) Then
                            ' Paths containing the GetTranslation(28454) text are converted with
                            ' FileTypeResolver and written back into the value, so the open below
                            ' and the dialog both use the converted path.
                            If Testname.Contains(GetTranslation(28454)) Then
                                Testname = FileTypeResolver.ETG_ConvertPathToETSFormat(Testname)
                                pGPVal.SetAsText(Testname)
                            End If

                            ' A layer is opened as a layer and then turned into a raster; a raster
                            ' dataset is opened directly and turned into a full raster. Both paths
                            ' leave pInputRaster set.
                            If pGPVal.DataType.Name = GetTranslation(30779) Then
                                pRasterLayer = pHelper.OpenDataset(pGPVal)
                                pInputRaster = ETG_OpenRasterFromLayer(pRasterLayer)

                            ElseIf pGPVal.DataType.Name = GetTranslation(30806) Then ' RasterDataset

                                pDERasterDataset1 = pHelper.OpenDataset(pGPVal)
                                pInputRaster = pDERasterDataset1.CreateFullRaster
                            End If
                            ' The raster is read through IGeoDataset to get the extent and spatial
                            ' reference used later for the output.
                            pGPGeoDataset = pInputRaster
                            pEnvA = pGPGeoDataset.Extent
                            pRasProA = pGPGeoDataset.SpatialReference

                            ' Only the band count set by ETG_GetPixelType is checked here; a count
                            ' of 99 replaces this parameter's message with an error, and the pixel
                            ' type string is not used further.
                            strPixType = ETG_GetPixelType(pInputRaster, snumbands)

                            Select Case snumbands
                                Case 99
                                    pMessages.ReplaceError(i, 2, pGPParam.Name & GetTranslation(34904))
                            End Select

                        Else
                            ' When the dataset does not exist yet, the value is read as a
                            ' geodataset data element, and its declared extent and spatial
                            ' reference are used instead.
                            pDEDataset = pGPVal

                            pEnvA = pDEDataset.Extent
                            pRasProA = pDEDataset.SpatialReference
                        End If
                        ' The flag is set whether or not the dataset exists, so the expression
                        ' check treats A as available as soon as any value is given.
                        bInA = True

                    ' Cases 1 to 3 repeat case 0 for inputs B, C and D, each filling its own
                    ' envelope, spatial reference and presence flag.
                    Case 1 'Raster

                        Dim Testname As String = pGPVal.GetAsText
                        If pHelper.Exists(pGPVal) Then

                            If Testname.Contains(GetTranslation(28454)) Then
                                Testname = FileTypeResolver.ETG_ConvertPathToETSFormat(Testname)
                                pGPVal.SetAsText(Testname)
                            End If

                            If pGPVal.DataType.Name = GetTranslation(30779) Then
                                pRasterLayer = pHelper.OpenDataset(pGPVal)
                                pInputRaster = ETG_OpenRasterFromLayer(pRasterLayer)
                            ElseIf pGPVal.DataType.Name = GetTranslation(30806) Then ' RasterDataset
                                pDERasterDataset1 = pHelper.OpenDataset(pGPVal)
                                pInputRaster = pDERasterDataset1.CreateFullRaster
                            End If
                            pGPGeoDataset = pInputRaster
                            pEnvB = pGPGeoDataset.Extent
                            pRasProB = pGPGeoDataset.SpatialReference

                            strPixType = ETG_GetPixelType(pInputRaster, snumbands)

                            Select Case snumbands
                                Case 99
                                    pMessages.ReplaceError(i, 2, pGPParam.Name & GetTranslation(34904))
                            End Select

                        Else
                            pDEDataset = pGPVal

                            pEnvB = pDEDataset.Extent
                            pRasProB = pDEDataset.SpatialReference
                        End If

                        bInB = True

                    Case 2 'Raster

                        Dim Testname As String = pGPVal.GetAsText
                        If pHelper.Exists(pGPVal) Then
                            If Testname.Contains(GetTranslation(28454)) Then
                                Testname = FileTypeResolver.ETG_ConvertPathToETSFormat(Testname)
                                pGPVal.SetAsText(Testname)
                            End If

                            If pGPVal.DataType.Name = GetTranslation(30779) Then
                                pRasterLayer = pHelper.OpenDataset(pGPVal)
                                pInputRaster = ETG_OpenRasterFromLayer(pRasterLayer)

                            ElseIf pGPVal.DataType.Name = GetTranslation(30806) Then
                                pDERasterDataset1 = pHelper.OpenDataset(pGPVal)
                                pInputRaster = pDERasterDataset1.CreateFullRaster
                            End If
                            pGPGeoDataset = pInputRaster
                            pEnvC = pGPGeoDataset.Extent
                            pRasProC = pGPGeoDataset.SpatialReference

                            strPixType = ETG_GetPixelType(pInputRaster, snumbands)

                            Select Case snumbands
                                Case 99
                                    pMessages.ReplaceError(i, 2, pGPParam.Name & GetTranslation(34904))
                            End Select

                        Else
                            pDEDataset = pGPVal

                            pEnvC = pDEDataset.Extent
                            pRasProC = pDEDataset.SpatialReference
                        End If
                        bInC = True

                    Case 3 'Raster

                        Dim Testname As String = pGPVal.GetAsText
                        If pHelper.Exists(pGPVal) Then
                            If Testname.Contains(GetTranslation(28454)) Then
                                Testname = FileTypeResolver.ETG_ConvertPathToETSFormat(Testname)
                                pGPVal.SetAsText(Testname)
                            End If

                            If pGPVal.DataType.Name = GetTranslation(30779) Then
                                pRasterLayer = pHelper.OpenDataset(pGPVal)
                                pInputRaster = ETG_OpenRasterFromLayer(pRasterLayer)
                            ElseIf pGPVal.DataType.Name = GetTranslation(30806) Then
                                pDERasterDataset1 = pHelper.OpenDataset(pGPVal)
                                pInputRaster = pDERasterDataset1.CreateFullRaster
                            End If
                            pGPGeoDataset = pInputRaster
                            pEnvD = pGPGeoDataset.Extent
                            pRasProD = pGPGeoDataset.SpatialReference

                            strPixType = ETG_GetPixelType(pInputRaster, snumbands)

                            Select Case snumbands
                                Case 99
                                    pMessages.ReplaceError(i, 2, pGPParam.Name & GetTranslation(34904))
                            End Select

                        Else
                            pDEDataset = pGPVal

                            pEnvD = pDEDataset.Extent
                            pRasProD = pDEDataset.SpatialReference
                        End If
                        bInD = True

                    ' Checks the output name and writes the output's expected schema back into the
                    ' parameter, so the framework knows the raster's extent, spatial reference and
                    ' band count before Execute runs.
                    Case 4 'OutputRaster
                        strBaseName = String.Empty
                        strfullname = String.Empty
                        strpath = String.Empty
                        IsMulti = False

                        strName = pGPVal.GetAsText

                        If strName.Contains(GetTranslation(28454)) Then
                            strName = FileTypeResolver.ETG_ConvertPathToETSFormat(strName)
                            pGPVal.SetAsText(strName)
                        End If

                        ' ETG_IsValidRasterName splits the name into base name, full name and
                        ' path; its return value is the GetTranslation(30084) text when the name
                        ' is accepted.
                        strExt = ETG_IsValidRasterName(strName, strBaseName, strfullname, strpath, IsMulti, True)

                        ' The GetTranslation(30089) result gets its own fixed message; any other
                        ' result is appended to the parameter name in the message.
                        If strExt <> GetTranslation(30084) Then
                            If strExt = GetTranslation(30089) Then
                                pMessages.ReplaceError(i, 2, GetTranslation(30102))
                            Else
                                pMessages.ReplaceError(i, 2, pGPParam.Name & GetTranslation(30201) & strExt)
                            End If
                        End If

                        ' The value is cloned, and the clone is changed and packed back, so the
                        ' unpacked value itself is not edited.
                        pDEDataset = CType(pGPVal, IClone).Clone
                        pDEDataset.Extent = pEnvA
                        pDEDataset.SpatialReference = pRasProA
                        Dim pOutputDERaster As IDERasterDataset = pDEDataset
                        ' The output is always declared with one band and takes input A's extent
                        ' and spatial reference, whatever B, C and D hold.
                        pOutputDERaster.BandCount = 1

                        Dim pDEDE As IDataElement = pOutputDERaster
                        Dim pGPValOut As IGPValue = pDEDE

                        ' Packing the changed data element into the actual parameter is what makes
                        ' the schema visible to the framework.
                        pHelper.PackGPValue(pGPValOut, pActualParam)

                    ' Test-parses the expression with the shared parser; the four flags tell it
                    ' which of A to D are available. For example, with only A and C filled in, it
                    ' gets True, False, True, False.
                    Case 5 'GP Calculation
                        Dim strReturn As String
                        Dim strBand As String = pGPVal.GetAsText
                        Dim myStr As String = ""
                        Dim myOutBand As String = ""
                        Dim strErr As String = ""
                        Dim strInfo As String = ""
                        ' strReturn is read as the result code; myOutBand is appended to the
                        ' message when that result is not numeric.
                        strReturn = ETG_CalcValStringCalculate(myParser, bInA, bInB, bInC, bInD, strBand, myStr, myOutBand, strErr, strInfo)

                        ' A non-numeric result is an error and skips the remaining checks for this
                        ' parameter.
                        If Not IsNumeric(strReturn) Then
                            pMessages.ReplaceError(i, 2, pGPParam.Name & GetTranslation(34953) & myOutBand)
                            Continue For
                        End If

                        ' The two numeric codes checked here each give their own message; any
                        ' other numeric result leaves the message from InternalValidate in place.
                        Select Case strReturn
                            Case GetTranslation(34956)
                                pMessages.ReplaceError(i, 2, pGPParam.Name & GetTranslation(34963))
                                Continue For
                        End Select

                        Select Case strReturn
                            Case GetTranslation(34996)
                                pMessages.ReplaceError(i, 2, pGPParam.Name & GetTranslation(35013))
                                Continue For
                        End Select

                End Select
            Next i

            Return pMessages

        Catch
            ' i still holds the index of the parameter that was being checked, so the error from
            ' the exception is attached to that parameter.
            pMessages.ReplaceError(i, 2, GetTranslation(28942) & Err.Description & GetTranslation(28949))
            Return pMessages
        End Try

    End Function

    ''' <summary>
    ''' Opens inputs A to D in parameter order, checks the output name again, calls
    ''' ETG_CalcRastersA, then builds pyramids. Errors are recorded with AddError without leaving
    ''' the method; only a Nothing result from ETG_CalcRastersA or an exception ends the run early.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim PRasterLayer As IRasterLayer = Nothing
        Dim pRasterA As ESRI.ArcGIS.Geodatabase.IRaster = Nothing
        Dim pRasterB As ESRI.ArcGIS.Geodatabase.IRaster = Nothing
        Dim pRasterC As ESRI.ArcGIS.Geodatabase.IRaster = Nothing
        Dim pRasterD As ESRI.ArcGIS.Geodatabase.IRaster = Nothing
        Dim pDERasterDataset1 As IRasterDataset2 = Nothing
        Dim pOutRasterDataset As IRasterDataset2
        Dim pGPParam As IGPParameter
        Dim pGPVar As IGPVariable

        Try

            ' CoreEngine is shared and created only when absent, so it is ready before any ETG_
            ' routine runs.
            If CoreEngine Is Nothing Then
                CoreEngine = New ETS_Core
            End If

            ' From here the local pParameterInfo holds the run's values. The definitions the
            ' next Validate call reuses stay in the field.
            Dim pParameterInfo As IArray = paramvalues
            pGPParam = pParameterInfo.Element(0)
            pGPVal = pGPParam.Value
            ' Values coming from model variables are unpacked so that DataType.Name below gives
            ' the data's type and not the variable's.
            pGPVar = TryCast(pGPVal, IGPVariable)
            If pGPVar IsNot Nothing Then
                pGPVal = pHelper.UnpackGPValue(pGPVal)
            End If

            ' A type other than a raster layer or raster dataset adds an error and leaves pRasterA
            ' as Nothing.
            Select Case pGPVal.DataType.Name
                Case GetTranslation(30779) 'Raster Layer

                    PRasterLayer = pHelper.OpenDataset(pGPVal)
                    pRasterA = ETG_OpenRasterFromLayer(PRasterLayer)

                Case GetTranslation(30806) 'Raster Dataset
                    pDERasterDataset1 = pHelper.OpenDataset(pGPVal)
                    pRasterA = pDERasterDataset1.CreateFullRaster
                Case Else
                    message.AddError(2, pGPParam.Name & GetTranslation(29011))
            End Select

            pGPParam = pParameterInfo.Element(1)
            pGPVal = pGPParam.Value

            ' Optional inputs that are empty are skipped, so their raster stays Nothing when
            ' passed to ETG_CalcRastersA.
            If Not pGPVal.IsEmpty Then
                If TypeOf pGPVal Is IGPVariable Then
                    pGPVal = pHelper.UnpackGPValue(pGPVal)
                End If

                Select Case pGPVal.DataType.Name
                    Case GetTranslation(30779) 'Raster Layer

                        PRasterLayer = pHelper.OpenDataset(pGPVal)
                        pRasterB = ETG_OpenRasterFromLayer(PRasterLayer)

                    Case GetTranslation(30806) 'Raster Dataset
                        pDERasterDataset1 = pHelper.OpenDataset(pGPVal)
                        pRasterB = pDERasterDataset1.CreateFullRaster
                    Case Else
                        message.AddError(2, pGPParam.Name & GetTranslation(29011))
                End Select
            End If

            pGPParam = pParameterInfo.Element(2)
            pGPVal = pGPParam.Value
            If Not pGPVal.IsEmpty Then
                If TypeOf pGPVal Is IGPVariable Then
                    pGPVal = pHelper.UnpackGPValue(pGPVal)
                End If
                Select Case pGPVal.DataType.Name
                    Case GetTranslation(30779) 'Raster Layer

                        PRasterLayer = pHelper.OpenDataset(pGPVal)
                        pRasterC = ETG_OpenRasterFromLayer(PRasterLayer)

                    Case GetTranslation(30806) 'Raster Dataset
                        pDERasterDataset1 = pHelper.OpenDataset(pGPVal)
                        pRasterC = pDERasterDataset1.CreateFullRaster
                    Case Else
                        message.AddError(2, pGPParam.Name & GetTranslation(29011))
                End Select
            End If

            pGPParam = pParameterInfo.Element(3)
            pGPVal = pGPParam.Value
            If Not pGPVal.IsEmpty Then
                If TypeOf pGPVal Is IGPVariable Then
                    pGPVal = pHelper.UnpackGPValue(pGPVal)
                End If

                Select Case pGPVal.DataType.Name
                    Case GetTranslation(30779) 'Raster Layer

                        PRasterLayer = pHelper.OpenDataset(pGPVal)
                        pRasterD = ETG_OpenRasterFromLayer(PRasterLayer)

                    Case GetTranslation(30806) 'Raster Dataset
                        pDERasterDataset1 = pHelper.OpenDataset(pGPVal)
                        pRasterD = pDERasterDataset1.CreateFullRaster
                    Case Else
                        message.AddError(2, pGPParam.Name & GetTranslation(29011))
                End Select
            End If

            Dim strBandC As String
            pGPParam = pParameterInfo.Element(4)

            ' The output parameter is unpacked in the same way, and its text is read as the
            ' requested raster name.
            pGPVal = pGPParam.Value
            If TypeOf pGPVal Is IGPVariable Then
                pGPVal = pHelper.UnpackGPValue(pGPVal)
            End If
            strBandC = pGPVal.GetAsText

            Dim strBaseName As String = String.Empty
            Dim strfullname As String = String.Empty
            Dim strpath As String = String.Empty

            Dim IsMulti As Boolean = False
            ' The name is split again into base name, full name and path here, because those are
            ' the values ETG_CalcRastersA uses to create the output.
            Dim strExt As String = ETG_IsValidRasterName(strBandC, strBaseName, strfullname, strpath, IsMulti, True)

            Dim pTempRasterDataset As IRasterDataset
            ' Only a name result other than GetTranslation(30084) needs handling; the
            ' GetTranslation(30089) result means an existing raster must be removed first.
            If strExt <> GetTranslation(30084) Then

                If strExt = GetTranslation(30089) Then
                    ' The existing raster is opened by its base and full name; if it cannot be
                    ' opened, an error is added naming the requested output.
                    pTempRasterDataset = ETG_OpenRasterDataset(strBaseName, strfullname)
                    If pTempRasterDataset Is Nothing Then
                        strExt = GetTranslation(30255) & strBandC
                        message.AddError(2, strExt)
                    Else

                        ' A failed delete adds the same error; a successful one resets strExt to
                        ' the accepted value.
                        Dim blnRet As Boolean = ETG_DeleteTempRaster(pTempRasterDataset)
                        If Not blnRet Then
                            strExt = GetTranslation(30255) & strBandC
                            message.AddError(2, strExt)
                        Else
                            strExt = GetTranslation(30084)
                        End If
                    End If
                Else
                    message.AddError(2, strExt)
                End If
            End If

            ' The expression is read as text without unpacking, unlike the raster parameters.
            pGPParam = pParameterInfo.Element(5) 'Band Statistic

            pGPVal = pGPParam.Value
            Dim strBand As String
            strBand = pGPVal.GetAsText

            ' The start is logged before the calculation so the log shows that the run began, even
            ' if the calculation fails.
            Call ET_WriteLogEntry(GetTranslation(29319), DisplayName, True)
            ' The inputs go in A to D order, matching the letters the expression was checked
            ' against in Validate.
            pOutRasterDataset = ETG_CalcRastersA(strBaseName, strfullname, strpath, pRasterA, pRasterB, pRasterC, pRasterD, strBand, True, False, False)
            ' A Nothing result is the only failure signal from ETG_CalcRastersA; it adds an error,
            ' writes the failure log entries and stops before pyramids are built.
            If pOutRasterDataset Is Nothing Then
                message.AddError(2, GetTranslation(29330) & DisplayName & GetTranslation(35036))
                Call ET_WriteLogEntry(GetTranslation(29365), DisplayName, True)
                Call ET_WriteLogEntry(GetTranslation(29376), GetTranslation(29445), False)
                Exit Sub
            End If

            ' The first two characters of the ArcGIS version pick the pyramid interface:
            ' IRasterPyramid2 when they match the GetTranslation(30290) text, IRasterPyramid
            ' otherwise.
            If Left(ET_GetArcGISVersion, 2) = GetTranslation(30290) Then
                Dim pRastPyr As IRasterPyramid2 = pOutRasterDataset
                ' Pyramids are built only when they are not already there.
                If pRastPyr.Present = False Then
                    pRastPyr.Create()
                End If
            Else
                Dim pRastPyr As IRasterPyramid = pOutRasterDataset
                If pRastPyr.Present = False Then
                    pRastPyr.Create()
                End If
            End If
            Call ET_WriteLogEntry(GetTranslation(29448), DisplayName, True)
            Call ET_WriteLogEntry(GetTranslation(29376), GetTranslation(29445), False)

        Catch
            ' Any exception during the run becomes a single error carrying the tool's display name
            ' and the exception text.
            message.AddError(2, DisplayName & GetTranslation(29463) & Err.Description)
        End Try
    End Sub

End Class
