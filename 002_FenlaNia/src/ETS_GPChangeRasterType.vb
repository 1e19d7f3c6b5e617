' Implements a geoprocessing tool that writes a copy of an input raster with a different pixel
' type, chosen from a fixed list. ParameterInfo defines three parameters in a fixed order: input
' raster, output raster and pixel type. Validate and Execute both read values by those same
' indexes. Validate checks the input and the output name, then copies the input's extent and
' spatial reference onto the output data element so the output is described before the tool runs.
' Execute opens the input, passes any existing output of the same name to ETG_DeleteTempRaster,
' calls the conversion helper and builds pyramids on the result. License checking and the core
' engine rely on objects shared through WindowInterop, each created on first use.
Imports System
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports App

''' <summary>
''' The geoprocessing framework reaches this class only through the IGPFunction members below.
''' </summary>
Public Class ETS_GPChangeRasterType
    Implements IGPFunction
    ''' <summary>
    ''' Scratch holder for whichever parameter value is being processed. Validate and Execute both
    ''' overwrite it, so after a call it holds only the last parameter they touched.
    ''' </summary>
    Dim m_InputValue As IGPValue
    ''' <summary>
    ''' Parameter definitions cached on first Validate. They are kept separate from the runtime
    ''' values that arrive in paramvalues.
    ''' </summary>
    Dim m_Parameters As IArray
    ''' <summary>
    ''' Used for unpacking, existence checks, opening datasets and packing values back into the
    ''' parameter array.
    ''' </summary>
    Dim m_gpUtilities As GPUtilities

    ''' <summary>
    ''' The utilities object is created here so that Validate and Execute never see it as Nothing.
    ''' </summary>
    Public Sub New()
        m_gpUtilities = New GPUtilities
    End Sub

#Region "IGPFunction Impementation"


    ''' <summary>
    ''' Also used as the text of log entries and as the prefix of Execute's error messages.
    ''' </summary>
    Public ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            DisplayName = "Change Raster Type"

        End Get
    End Property

    Public ReadOnly Property FullName() As IName Implements IGPFunction.FullName
        Get
            FullName = CType(NameFactory.bd(7), IName)
        End Get
    End Property

    Public ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            HelpContext = 6140
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' Resolved against the running application's folder, so the help file must sit beside
            ' the installed binaries.
            HelpFile = My.Application.Info.DirectoryPath & "\etGeowizards.chm"

        End Get
    End Property

    Public ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            MetadataFile = "ChangeRasterType.xml"
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Name = "ChangeRasterType"

        End Get
    End Property

    Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the tool with the framework's default dialog.
            DialogCLSID = Nothing
        End Get
    End Property

    Public Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        ' No parameter gets a custom renderer.
        GetRenderer = Nothing
    End Function

    ''' <summary>
    ''' Delegates the check to the shared generator form, creating it only if no earlier call did.
    ''' The Do While loop runs at most once: a True result returns True at once, otherwise control
    ''' falls through to False.
    ''' </summary>
    Public Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        Dim SerNr As String
        Dim TestString As String
        Dim Crytest As Boolean

        If WindowInterop.GeneratorForm Is Nothing Then
            WindowInterop.GeneratorForm = New ETS30_100.STE_GenFR
        End If
        SerNr = String.Empty
        TestString = String.Empty
        Crytest = WindowInterop.GeneratorForm.IsLicensed(SerNr, TestString)

        Do While Crytest

            IsLicensed = True
            Exit Function
        Loop
        IsLicensed = False

    End Function

    ''' <summary>
    ''' Builds a fresh array of three definitions on every read. Their order is the index order that
    ''' Validate and Execute depend on. If anything throws while building, Nothing is returned
    ''' instead.
    ''' </summary>
    Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements IGPFunction.ParameterInfo
        Get
            Try
                Dim pParamarray As IArray
                pParamarray = New ESRI.ArcGIS.esriSystem.Array

                Dim pParam As IGPParameterEdit
                Dim pDomain As IGPCodedValueDomain

                'First parameter - Input raster layer 
                pParam = New GPParameter
                pParam.DataType = New DERasterDatasetType
                pParam.DataType = New GPRasterLayerType
                pParam.Value = New DERasterDataset 'Sets the class for the value of the parameter
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Input Raster"
                pParam.Enabled = True
                pParam.Name = "InputRaster" 
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                pParamarray.Add(pParam)

                'Second parameter - Output 
                pParam = New GPParameter
                pParam.DataType = New DERasterDatasetType
                pParam.Value = New DERasterDataset  'Sets the class for the value of the parameter
                ' Marked as output, and Validate later replaces this value with a clone that
                ' carries the input's extent and spatial reference.
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = "Output Raster"
                pParam.Enabled = True
                pParam.Name = "OutputRaster" 
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamarray.Add(pParam)

                'Third parameter - Input type
                pParam = New GPParameter
                pParam.DataType = New GPStringType
                pParam.Value = New GPString 'Sets the class for the value of the parameter
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Pixel Type"
                pParam.Enabled = True
                pParam.Name = "PixelType" 
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                Dim vdomain As IGPCodedValueDomain
                ' The coded value domain limits the pixel type to these five strings. Each code
                ' equals its display name, so the text Execute reads with GetAsText is the code
                ' itself.
                vdomain = New GPCodedValueDomain
                vdomain.AddStringCode("1_BIT", "1_BIT")
                vdomain.AddStringCode("2_BIT", "2_BIT")
                vdomain.AddStringCode("4_BIT", "4_BIT")
                vdomain.AddStringCode("8_BIT_UNSIGNED", "8_BIT_UNSIGNED")
                vdomain.AddStringCode("8_BIT_SIGNED", "8_BIT_SIGNED")
                pParam.Domain = vdomain
                pParamarray.Add(pParam)

                ParameterInfo = pParamarray
            Catch
                ParameterInfo = Nothing
            End Try
        End Get
    End Property

    Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements IGPFunction.Validate

        ' Created before the checks so the Catch has a message object to add to even if
        ' InternalValidate throws. On success it is replaced by InternalValidate's result.
        Dim msgs As IGPMessages = New ESRI.ArcGIS.Geodatabase.GPMessages
        Try
            Dim inParam, outParam As IGPParameter
            Dim t, inDEds As IDataElement
            Dim pGeoDataset, inGeoDataset As IGeoDataset
            Dim gpMsg As IGPMessage
            Dim Index As Integer
            Dim GpErrorSeverity As Short
            Dim PixelType As String
            Dim pDEGeoDataset, indeGeoDataset As IDEGeoDataset
            Dim val As String = String.Empty
            Dim InputRasterDE As IDERasterDataset
            Dim OutputValue As IGPValue
            Dim inputraster As IRaster
            Dim inputDataset As IRasterDataset2
            Dim inrasterlayer As IRasterLayer
            Dim pExtent As IEnvelope = Nothing
            Dim pSpatialreference As ISpatialReference = Nothing
            Dim pInputFC As IFeatureClass = Nothing

            inputDataset = Nothing
            inrasterlayer = Nothing
            inputraster = Nothing

            ' ParameterInfo builds a new array on every call, so it is cached here. Execute
            ' reads its runtime values from a local and leaves these definitions alone.
            If m_Parameters Is Nothing Then
                m_Parameters = Me.ParameterInfo
            End If

            '2. Check the type of the parameter variables
            msgs = m_gpUtilities.InternalValidate(m_Parameters, paramvalues, updateValues, True, envMgr)

            '4. Check the values of the parameter variables
            For Index = 0 To m_Parameters.Count - 1
                inParam = m_Parameters.Element(Index)
                ' paramvalues holds the values being edited, m_Parameters only the definitions;
                ' both use the same index positions.
                outParam = paramvalues.Element(Index)
                ' Unpacking resolves model variables to their underlying value, so the checks
                ' below see the actual raster or text.
                m_InputValue = m_gpUtilities.UnpackGPValue(outParam) ' unpack input value
                gpMsg = msgs.GetMessage(Index)
                ' Empty values skip these checks, leaving only InternalValidate's messages for
                ' them.
                If Not m_InputValue.IsEmpty Then
                    Select Case Index
                        Case 0 'input raster layer
                            val = m_InputValue.GetAsText()
                            ' When the input does not exist as a dataset, the Else branch reads
                            ' extent and spatial reference from the data element itself instead of
                            ' opening it.
                            If m_gpUtilities.Exists(m_InputValue) Then
                                If val.Contains("\") Then 'its not job
                                    ' The converted path is written back into the value, so the
                                    ' rewritten text is what gets packed and shown.
                                    val = FileTypeResolver.ETG_ConvertPathToETSFormat(val)
                                    m_InputValue.SetAsText(val)
                                End If
                                ' A layer is opened and its raster read through the helper, while
                                ' a dataset element yields a full raster directly. Any other type
                                ' leaves inputraster Nothing, and reading Extent then throws into
                                ' the Catch below.
                                If m_InputValue.DataType.Name = "GPRasterLayer" Then
                                    inrasterlayer = CType(m_gpUtilities.OpenDataset(m_InputValue), IRasterLayer)
                                    inputraster = RasterHelpers.ETG_OpenRasterFromLayer(inrasterlayer)
                                ElseIf m_InputValue.DataType.Name = "DERasterDataset" Then
                                    inputDataset = CType(m_gpUtilities.OpenDataset(m_InputValue), IRasterDataset2)
                                    inputraster = inputDataset.CreateFullRaster
                                End If
                                inGeoDataset = CType(inputraster, IGeoDataset)
                                pExtent = inGeoDataset.Extent
                                pSpatialreference = inGeoDataset.SpatialReference

                                ' PixelType is not used further here. Only a GpErrorSeverity of 99
                                ' after this call puts an error on the input parameter.
                                PixelType = RasterHelpers.ETG_GetPixelType(inputraster, GpErrorSeverity)
                                If GpErrorSeverity = 99 Then
                                    msgs.ReplaceError(Index, 2, inParam.Name & " - only Integer Rasters (32_BIT_SIGNED) are valid for this Parameter!")
                                End If
                            Else
                                ' put input value into a pGeoDataset object to access members
                                pDEGeoDataset = CType(m_InputValue, IDEGeoDataset)
                                pExtent = pDEGeoDataset.Extent
                                pSpatialreference = pDEGeoDataset.SpatialReference
                            End If

                        Case 1 'output raster
                            Dim outputName, outputLocation, outputFormat, outputstring As String
                            outputName = String.Empty
                            outputLocation = String.Empty
                            outputFormat = String.Empty
                            Dim xx As Boolean = False
                            val = m_InputValue.GetAsText()

                            If val.Contains("\") Then 'its not job
                                val = FileTypeResolver.ETG_ConvertPathToETSFormat(val)
                                m_InputValue.SetAsText(val)
                            End If
                            ' This is the same name check Execute runs. Here an existing output
                            ' (the second case) is reported as invalid, whereas Execute accepts it
                            ' after removing the old raster.
                            outputstring = RasterFileUtils.ETG_IsValidRasterName(val, outputName, outputLocation, outputFormat, xx, True)

                            Select Case outputstring

                                ' A valid name leaves InternalValidate's message for this
                                ' parameter untouched.
                                Case StringTable.sw(30084)
                                Case StringTable.sw(30089)
                                    msgs.ReplaceError(Index, 2, "Invalid Output Raster!")
                                Case Else
                                    msgs.ReplaceError(Index, 2, inParam.Name & " - " & outputstring)
                            End Select
                            ' The output value is cloned rather than edited in place. The clone
                            ' gets the extent and spatial reference captured at index 0, which the
                            ' loop always handles before index 1; if the input was empty, both are
                            ' Nothing. It is then packed back into paramvalues.
                            Dim newOutputDE As IClone = m_InputValue
                            pDEGeoDataset = newOutputDE.Clone
                            pDEGeoDataset.Extent = pExtent
                            pDEGeoDataset.SpatialReference = pSpatialreference
                            InputRasterDE = pDEGeoDataset
                            ' Band count is set to 1 whatever the input's band count.
                            InputRasterDE.BandCount = 1
                            inDEds = InputRasterDE
                            OutputValue = inDEds
                            m_gpUtilities.PackGPValue(OutputValue, outParam) ' save updated parameter in argument array  
                    End Select
                End If
            Next Index

            Return msgs

        Catch ex As Exception
            ' The error is appended to the messages gathered so far and returned instead of
            ' rethrown.
            msgs.AddError(2, "Error in internal validation method: " & Err.Description & "!")
            Return msgs
        End Try
    End Function

    ''' <summary>
    ''' Reads the three parameters in index order, stopping with an error message at the first one
    ''' that cannot be used, then converts the raster and builds pyramids. Success or failure is
    ''' visible only through message and the log entries.
    ''' </summary>
    Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements IGPFunction.Execute
   
        Dim OptionBool As Boolean
        Dim esubll As IFeatureClass = Nothing
        Dim esub As IFeatureClass = Nothing
        Dim trin As ITin = Nothing
        Dim trin2 As ITin
        Dim rasterDs As IRasterDataset2 
        Dim Param As IGPParameter
        Dim OutRaster As IRaster
        Dim myRasterDs As IRasterDataset2
        Dim inrasterlayer As IRasterLayer = Nothing
        Dim inputraster As IRaster = Nothing
        Dim inputDataset As IRasterDataset2 = Nothing
        Dim TopString As String = "Change Raster Type"
        Try
            ' The core engine is shared through WindowInterop and created only if no earlier call
            ' did so.
            If WindowInterop.CoreEngine Is Nothing Then
                WindowInterop.CoreEngine = New ETS30_100.ETS_Core
            End If

            Dim m_Parameters As IArray = paramvalues
            Param = m_Parameters.Element(0)
            m_InputValue = Param.Value
            ' In a model the value can arrive as a variable; unpacking gives the actual dataset or
            ' text.
            If TypeOf m_InputValue Is IGPVariable Then
                m_InputValue = m_gpUtilities.UnpackGPValue(m_InputValue)
            End If
            'Get the geodataset
          
            If m_InputValue.DataType.Name = "GPRasterLayer" Then
                inrasterlayer = CType(m_gpUtilities.OpenDataset(m_InputValue), IRasterLayer)
                inputraster = RasterHelpers.ETG_OpenRasterFromLayer(inrasterlayer)
            ElseIf m_InputValue.DataType.Name = "DERasterDataset" Then
                inputDataset = CType(m_gpUtilities.OpenDataset(m_InputValue), IRasterDataset2)
                inputraster = inputDataset.CreateFullRaster()
            Else
                ' Unlike Validate, an input of any other type stops the tool here.
                message.AddError(2, Param.Name & " - no valid raster layer !")
                Exit Sub
            End If

            Param = m_Parameters.Element(1)
            m_InputValue = Param.Value
            If TypeOf m_InputValue Is IGPVariable Then
                m_InputValue = m_gpUtilities.UnpackGPValue(m_InputValue)
            End If
            'Get the Name
            Dim val As String = m_InputValue.GetAsText
            Dim outputName, outputLocation, outputFormat, outputstring As String
            outputName = String.Empty
            outputLocation = String.Empty
            outputFormat = String.Empty
            Dim xx As Boolean = False
            ' outputName, outputLocation and outputFormat are filled by reference. The return is
            ' sw(30084) (valid), sw(30089) (exists) or an error text that is passed on as the message.
            outputstring = RasterFileUtils.ETG_IsValidRasterName(val, outputName, outputLocation, outputFormat, xx, True)

            Select Case outputstring
                Case StringTable.sw(30084)
                Case StringTable.sw(30089)
                    Dim TempRaster As IRasterDataset
                    ' An existing output is opened and passed to ETG_DeleteTempRaster. Only when
                    ' that returns True is outputstring reset to the valid value, so that
                    ' execution continues.
                    TempRaster = RasterHelpers.ETG_OpenRasterDataset(outputName, outputLocation)
                    If TempRaster Is Nothing Then
                        outputstring = "Could not open Raster " & val
                        message.AddError(2, outputstring)
                        ' Exit Select keeps the error text in outputstring, so the check below
                        ' ends the tool.
                        Exit Select
                    End If
                    OptionBool = RasterFileUtils.ETG_DeleteTempRaster(TempRaster)
                    If OptionBool Then
                        outputstring = StringTable.sw(30084)
                    Else
                        outputstring = "Could not open Raster " & val
                        message.AddError(2, outputstring)
                    End If
                Case Else
                    message.AddError(2, outputstring)
            End Select
            ' Every path except a valid name or a successfully removed old raster ends here, and
            ' each of those paths has already added its error to message.
            If outputstring <> StringTable.sw(30084) Then
                Exit Sub
            End If

            Param = m_Parameters.Element(2)
            m_InputValue = Param.Value
            If TypeOf m_InputValue Is IGPVariable Then
                m_InputValue = m_gpUtilities.UnpackGPValue(m_InputValue)
            End If
            ' The domain code text is passed unchanged to the conversion as the target pixel type.
            Dim PixelType As String = m_InputValue.GetAsText

            'Execute it
            Dim pPyramid2 As IRasterPyramid2
            Dim pPyramid As IRasterPyramid
            Dim arcmapvers As String = String.Empty
            Dim outObject As IRasterDataset2
            ' This start entry pairs with the "fnsh" entries written on both the failure path and
            ' the success path below.
            LogFile.ET_WriteLogEntry("msg", DisplayName, True)
            ' outputName, outputLocation and outputFormat come from the name check above. A
            ' Nothing result is the only failure signal checked.
            outObject = GridUtilities.ETG_ChangeDataType(inputraster, outputName, outputLocation, outputFormat, PixelType, True, False, "Start changing the Type of the Raster...", "Changing the Type of the Raster")
            If outObject Is Nothing Then
                message.AddError(2, "Error while post-processing " & DisplayName)
                LogFile.ET_WriteLogEntry("errs", DisplayName, True)
                LogFile.ET_WriteLogEntry("fnsh", "Finished", False)
                Exit Sub
                
            End If

            ' The version text picks the pyramid interface. For example, "10.1" gives "10" and
            ' uses IRasterPyramid2, while "9.3" gives "9." and falls to IRasterPyramid. In both
            ' branches pyramids are created only when not already present.
            If Left(SpatialFunctions.ET_GetArcGISVersion(), 2) = "10" Then
                pPyramid2 = outObject
                If Not pPyramid2.Present Then
                    pPyramid2.Create()
                End If
            Else
                pPyramid = outObject
                If pPyramid.Present = False Then
                    pPyramid.Create()
                End If
            End If
            LogFile.ET_WriteLogEntry("msg", DisplayName, True)
            LogFile.ET_WriteLogEntry("fnsh", "Finished", False)
        Catch ex As Exception
            ' An exception on any path after the start entry leaves no "fnsh" log entry; the
            ' reported text comes from Err.Description.
            message.AddError(2, DisplayName & " - Unknown error occured - " & Err.Description)

        End Try
    End Sub
#End Region

End Class
