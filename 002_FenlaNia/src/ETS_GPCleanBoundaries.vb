' Runs a raster geoprocessing tool that takes one floating-point raster, given as a layer or a
' dataset, and has the core engine's CleanBoundaries call write a single-band output raster.
' ParameterInfo defines the input at index 0 and the output at index 1, and both Validate and
' Execute rely on that order. Validate checks the input's pixel type and the output name, then
' stamps the input's extent and spatial reference onto the output value. Execute repeats those
' checks, deletes an existing output, converts the input type when needed, calls the engine,
' builds pyramids and writes log entries. m_value and m_gpParams are shared by both methods and
' overwritten as they run.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesFile
Imports System.Windows.Forms
Imports System.Runtime.InteropServices.Marshal
Imports System.Drawing.Color
Imports ETS30_100
Imports App

Public Class ETS_GPCleanBoundaries
    Implements IGPFunction

    ''' <summary>
    ''' Holds whichever parameter value was unpacked last, so it is only meaningful right after it
    ''' is assigned.
    ''' </summary>
    Private m_value As IGPValue
    ''' <summary>
    ''' In Validate this is built from ParameterInfo on first use; Execute replaces it with the
    ''' runtime values, and a later Validate on the same instance then iterates those instead.
    ''' </summary>
    Private m_gpParams As IArray
    Dim m_gpUtilities As IGPUtilities
    Public Sub New()
        ' One utilities object per instance is used for unpacking, opening, existence checks and
        ' packing values.
        m_gpUtilities = New GPUtilitiesClass
    End Sub

    ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return "Clean Edges"
        End Get
    End Property

    ReadOnly Property IGPFunction_FullName() As IName Implements IGPFunction.FullName
        Get
            Return CType(NameFactory.bd(5), IName)
        End Get
    End Property

    ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 6140
        End Get
    End Property

    ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
        Get
            Return My.Application.Info.DirectoryPath & "\Help\ETS_HELP.chm"
        End Get
    End Property

    ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return "GPCleanBoundaries.xml"
        End Get
    End Property

    ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
        Get
            Return "GPCleanBoundaries"
        End Get
    End Property

    ReadOnly Property IGPFunction_DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

    Function IGPFunction_IsLicensed() As Boolean Implements IGPFunction.IsLicensed

        ' The shared generator form is created on first use, so later license checks reuse the
        ' same instance.
        If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New STE_GenFRClass

        Dim licensed As Boolean
        Dim dll_ver As String = String.Empty
        Dim dll_build As String = String.Empty

        licensed = WindowInterop.GeneratorForm.IsLicensed(dll_ver, dll_build)
        If licensed = True Then
            Return True
        Else
            Return False
        End If

    End Function

    ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            Try
                ' A new array is built on every read, so callers never share parameter objects
                ' through this property.
                Dim ParameterArray As IArray = New ArrayClass

                Dim parameter0 As IGPParameterEdit = New GPParameterClass
                parameter0.DataType = New DERasterDatasetTypeClass
                parameter0.DataType = New GPRasterLayerTypeClass
                parameter0.Value = New DERasterDatasetClass
                parameter0.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                parameter0.DisplayName = "Input Raster"
                parameter0.Enabled = True
                parameter0.Name = "inputRaster"
                parameter0.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ParameterArray.Add(parameter0)

                Dim parameter1 As IGPParameterEdit = New GPParameterClass
                parameter1.DataType = New DERasterDatasetTypeClass
                parameter1.Value = New DERasterDatasetClass
                parameter1.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                parameter1.DisplayName = "Output Raster"
                parameter1.Enabled = True
                parameter1.Name = "outRaster"
                parameter1.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ParameterArray.Add(parameter1)

                Return ParameterArray
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' InternalValidate runs first, and its message for a parameter is replaced only when a custom
    ''' rule fails. The input (index 0) is handled before the output (index 1), so pEnv and pdsSr
    ''' are already set when the output is configured. If the input is empty, they stay Nothing.
    ''' </summary>
    Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim gpMessages As IGPMessages = New GPMessagesClass()
        Dim msg As String = String.Empty
        Dim inrst As IRaster = Nothing
        Dim inras As IRasterDataset2 = Nothing
        Dim inrLayer As IRasterLayer = Nothing

        Dim pFC As IFeatureClass = Nothing
        Dim pGeoData As IGeoDataset

        Dim pEnv As IEnvelope = Nothing
        Dim pdsSr As ISpatialReference = Nothing

        Dim workSpaceStr As String = String.Empty

        Try
            ' The definitions are built only once and reused on later validation passes.
            If m_gpParams Is Nothing Then m_gpParams = ParameterInfo

            'Calling internal validation code
            gpMessages = m_gpUtilities.InternalValidate(m_gpParams, paramvalues, updateValues, True, envMgr)

            Dim i As Integer
            For i = 0 To m_gpParams.Count - 1 Step 1

                Dim inParam As IGPParameter = CType(m_gpParams.Element(i), IGPParameter)
                Dim gpParameter As IGPParameter = CType(paramvalues.Element(i), IGPParameter)
                ' UnpackGPValue resolves a variable to its underlying value before any checks read
                ' it.
                m_value = m_gpUtilities.UnpackGPValue(gpParameter)

                'Get any validation errors for this parameter
                Dim errors As IGPMessage = gpMessages.GetMessage(i)
                ' An empty value skips all custom checks and keeps whatever InternalValidate
                ' reported.
                If m_value.IsEmpty Then
                    GoTo Continue_i
                End If

                Select Case i
                    Case 0  'Input surface, must be raster
                        Dim path As String = m_value.GetAsText
                        ' An existing input is opened to read its extent, spatial reference and
                        ' pixel type. A value that does not exist yet is read as a dataset element
                        ' in the Else branch, which skips the pixel check.
                        If m_gpUtilities.Exists(m_value) Then
                            ' A path containing "@" is rewritten and written back into the value,
                            ' so later steps and the dialog see the converted form.
                            If path.Contains("@") Then path = FileTypeResolver.ETG_ConvertPathToETSFormat(path)
                            Dim gpMessage As IGPMessage = m_value.SetAsText(path)
                            ' How the raster is opened depends on the value's data type name: a
                            ' layer is resolved through its layer, and a dataset is opened as a
                            ' full raster.
                            If m_value.DataType.Name = "GPRasterLayer" Then
                                inrLayer = CType(m_gpUtilities.OpenDataset(m_value), IRasterLayer)
                                inrst = RasterHelpers.ETG_OpenRasterFromLayer(inrLayer)
                            ElseIf m_value.DataType.Name = "DERasterDataset" Then
                                inras = CType(m_gpUtilities.OpenDataset(m_value), IRasterDataset2)
                                inrst = inras.CreateFullRaster()
                            End If

                            ' Extent and spatial reference are kept in locals so the output case
                            ' later in the same loop can copy them.
                            pGeoData = CType(inrst, IGeoDataset)
                            pEnv = pGeoData.Extent
                            pdsSr = pGeoData.SpatialReference

                            'Check for Raster depth
                            Dim pixelType As String
                            Dim rasType As Short
                            pixelType = RasterHelpers.ETG_GetPixelType(inrst, rasType)
                            ' Pixel type codes of 9 or lower (whole numbers), or 99, are rejected as not
                            ' floating point.
                            If (rasType <= 9) Or (rasType = 99) Then gpMessages.ReplaceError(i, 2, inParam.Name + "must be floating point")

                        Else
                            ' Here the value is cast directly to a dataset element, so the extent
                            ' comes from the element itself and not from opened data.
                            Dim pFDS As IDEGeoDataset = CType(m_value, IDEGeoDataset)
                            pEnv = pFDS.Extent
                            pdsSr = pFDS.SpatialReference
                        End If


                    Case 1  'Output Surface
                        Dim efDir = String.Empty
                        Dim efFileName = String.Empty
                        Dim OutArcMap As String = String.Empty
                        Dim isArcMap As Boolean = False

                        ' The output path goes through the same "@" rewrite as the input before
                        ' its name is checked.
                        Dim tempPath As String = m_value.GetAsText

                        If tempPath.Contains("@") Then
                            tempPath = FileTypeResolver.ETG_ConvertPathToETSFormat(tempPath)
                            Dim gpMessage As IGPMessage = m_value.SetAsText(tempPath)
                        End If

                        ' The returned string decides the outcome. The path is also split into
                        ' directory, file name and related outputs, which this validation does not
                        ' use.
                        Dim eflEr As String = RasterFileUtils.ETG_IsValidRasterName(tempPath, efDir, efFileName, OutArcMap, isArcMap, True)

                        ' The first code falls through to configure the output. The second is
                        ' reported as an existing output. Any other text is shown as a problem.
                        ' Both error cases jump past the configuration.
                        Select Case eflEr
                            Case StringTable.sw(30084)
                            Case StringTable.sw(30089)
                                gpMessages.ReplaceError(i, 2, inParam.Name + " Already Exists")
                                GoTo Continue_i
                            Case Else
                                'Something Wrong
                                gpMessages.ReplaceError(i, 2, inParam.Name + " Problem: " + eflEr)
                                GoTo Continue_i
                        End Select

                        ' The value is cloned and edited, then packed back, so the output carries
                        ' the input's extent, spatial reference and exactly one band.
                        Dim pFDSName As IDEGeoDataset = CType(CType(m_value, IClone).Clone, IDEGeoDataset)
                        pFDSName.Extent = pEnv
                        pFDSName.SpatialReference = pdsSr
                        Dim pRDSName As IDERasterDataset = CType(pFDSName, IDERasterDataset)
                        pRDSName.BandCount = 1

                        m_value = DirectCast(pRDSName, IGPValue)
                        ' Packing writes the edited value into the caller's paramvalues element,
                        ' which is how the change becomes visible outside Validate.
                        m_gpUtilities.PackGPValue(m_value, gpParameter)

                End Select

' This label acts as a loop continue for the GoTo statements above.
Continue_i:
            Next i
            Return gpMessages

        Catch ex As Exception
            ' The error is shown in a message box and also returned as a validation error.
            MsgBox(Err.Description)
            gpMessages.AddError(2, "Error in Validate function: " + Err.Description)
            Return gpMessages
        End Try
    End Function


    ''' <summary>
    ''' Reads the input raster, checks the output name, rejects integer pixel types, optionally
    ''' converts the input, and calls the core engine. It then builds pyramids on the result and
    ''' logs the run. Each failure adds an error message and returns early.
    ''' </summary>
    Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As _
ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim pixelType As Short
        Dim Success As Boolean
        Dim pLayer As IFeatureClass = Nothing
        Dim outras As ITin = Nothing
        Dim inras As IRasterDataset2
        Dim inParam As IGPParameter
        Dim inrst As IRaster = Nothing
        Dim outras2 As IRasterDataset2
        Dim templayer As IFeatureClass = Nothing
        Dim inrLayer As IRasterLayer = Nothing
        Dim runStr As String = "Clean Edges"
        Try

            'Initialize DLL core
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS_CoreClass

            ' From here on the runtime values replace the definitions stored by Validate.
            m_gpParams = paramvalues
            'Get inputsurface
            inParam = CType(m_gpParams.Element(0), IGPParameter)
            m_value = inParam.Value
            ' Values passed as variables are unpacked before their data type name is read.
            If TypeOf m_value Is IGPVariable Then
                m_value = m_gpUtilities.UnpackGPValue(m_value)
            End If

            ' Only a raster layer or a raster dataset is accepted; any other type ends the run
            ' with an error.
            Select Case m_value.DataType.Name
                Case "GPRasterLayer"
                    inrLayer = CType(m_gpUtilities.OpenDataset(m_value), IRasterLayer)
                    inrst = RasterHelpers.ETG_OpenRasterFromLayer(inrLayer)
                Case "DERasterDataset"
                    inras = CType(m_gpUtilities.OpenDataset(m_value), IRasterDataset2)
                    inrst = inras.CreateFullRaster()
                Case Else
                    message.AddError(2, inParam.Name & ": Must be a Raster")
                    Exit Sub
            End Select

            'Get Output Surface
            Dim outName As String
            inParam = CType(m_gpParams.Element(1), IGPParameter)
            m_value = inParam.Value
            If TypeOf m_value Is IGPVariable Then
                m_value = m_gpUtilities.UnpackGPValue(m_value)
            End If
            outName = (m_value.GetAsText)

            'Check Output Names
            Dim eFol As String = String.Empty
            Dim ieFC As String = String.Empty
            Dim pNameRas As String = String.Empty
            Dim inMem As Boolean = False
            ' eFol, ieFC and pNameRas are filled from the output path and later passed to the
            ' engine to place and name the result.
            Dim _err As String = RasterFileUtils.ETG_IsValidRasterName(outName, eFol, ieFC, pNameRas, inMem, True)

            Select Case _err
                Case StringTable.sw(30084)
                Case StringTable.sw(30089)
                    ' An existing output is opened and deleted before the run. Failing to open it
                    ' gives error 1, and failing to delete it gives error 2.
                    Dim iRas As IRasterDataset = RasterHelpers.ETG_OpenRasterDataset(eFol, ieFC)
                    If iRas Is Nothing Then
                        _err = "---ERROR--- 1"
                        message.AddError(2, _err & " " & outName)
                        Exit Sub
                    Else
                        Dim pSuccess As Boolean = RasterFileUtils.ETG_DeleteTempRaster(iRas)
                        If Not pSuccess Then
                            _err = "---ERROR--- 2"
                            message.AddError(2, _err & " " & outName)
                            Exit Sub
                        Else
                            ' After a successful delete, the run continues to the pixel-type
                            ' check.
                            Exit Select
                        End If
                    End If
                Case Else
                    'Something Wrong
                    message.AddError(2, _err)
                    Exit Sub
            End Select

            Dim outname2 As String = String.Empty
            'Check for Raster depth
            Dim pixelText As String
            pixelText = RasterHelpers.ETG_GetPixelType(inrst, pixelType)
            ' This is the same rule Validate applies: whole-number codes of 9 or below, and code
            ' 99, stop the run.
            If (pixelType <= 9) Or (pixelType = 99) Then

                message.AddError(2, "Input surface must be a floating point grid")
                Exit Sub

            End If

            Dim tempname As String = DisplayName
            Success = LogFile.ET_WriteLogEntry("Starting", tempname, True)
            outras = Nothing

            ' Conversion happens only when it is both needed and possible. Otherwise the original
            ' raster goes to the engine unchanged. A converted copy is deleted after the engine call.
            Dim outTemp As IRasterDataset2 = Nothing
            ' When the input needs a type change and the change is possible, a temporary
            ' floating-point copy replaces inrst. Otherwise the original raster goes to the engine
            ' unchanged.
            If GridUtilities.ETG_NeedToChangeType(inrst) Then

                Dim inG As String = LicenseChecks.cc()
                Dim iName As String = RasterFileUtils.ETG_GetTempRasterName(My.Resources.Text_Type, "")

                If GridUtilities.ETG_CanChangeType(inrst, 0, My.Resources.Floating_Point_Decimal, 0, 0) Then
                    outTemp = GridUtilities.ETG_ChangeDataType(inrst, inG, iName, My.Resources.Text_Type, My.Resources.Floating_Point_Decimal, False, False, DisplayName, "C")
                    inrst = Nothing
                    ' The engine receives the full raster of the converted temporary dataset, not
                    ' the original input.
                    inrst = outTemp.CreateFullRaster

                End If

            End If


            ' The engine returns the output dataset, or Nothing on failure. outname2 starts empty
            ' and is appended to the failure message.
            outras2 = WindowInterop.CoreEngine.CleanBoundaries(inrst, eFol, ieFC, pNameRas, outname2)
            ' The temporary copy is deleted right after the engine call, before the result is
            ' checked, so it is removed on both success and failure.
            If Not outTemp Is Nothing Then Success = RasterFileUtils.ETG_DeleteTempRaster(outTemp)
            If outras2 Is Nothing Then
                message.AddError(2, "---ERROR--- " & DisplayName & outname2)
                Success = LogFile.ET_WriteLogEntry("Finishing", DisplayName, True)
                Success = LogFile.ET_WriteLogEntry("See Log File for Details", "Error Messages from Run", False)
                Exit Sub
            End If


            ' The first two characters of the ArcGIS version choose the pyramid interface. Either
            ' way, pyramids are created only when none are present.
            If Left(SpatialFunctions.ET_GetArcGISVersion, 2) = "10" Then
                'Build Pyramids
                Dim pRaster As IRasterPyramid2 = CType(outras2, IRasterPyramid2)
                If Not pRaster.Present Then
                    pRaster.Create()
                End If
            Else
                'Build Pyramids
                Dim pRaster As IRasterPyramid = outras2
                If Not pRaster.Present Then
                    pRaster.Create()
                End If
            End If


            ' A completed run ends with a "DONE" log entry instead of the "Finishing" entry
            ' written on engine failure.
            Success = LogFile.ET_WriteLogEntry("DONE", DisplayName, True)
            Success = LogFile.ET_WriteLogEntry("See Log File for Details", "Error Messages from Run", False)

        Catch
            ' An exception here adds a single error and writes no closing log entry.
            message.AddError(2, DisplayName + " : An error has occurred while running the function: " + Err.Description)
        End Try

    End Sub

End Class
