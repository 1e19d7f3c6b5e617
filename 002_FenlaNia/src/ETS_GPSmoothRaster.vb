' Provides a geoprocessing tool that smooths a single raster through the shared core engine's
' SmoothRaster call, using one of two statistics methods. ParameterInfo fixes three parameters in
' a set order: input raster, output raster, then statistics method. Validate and Execute both read
' the parameters by that index. Validate carries the input raster's extent and spatial reference
' forward into the output parameter, so the input has to be handled before the output. Execute
' opens the input, checks the output name (deleting an existing raster when the name check calls
' for it), rejects some pixel types, runs the engine, builds pyramids and writes log entries. The
' two private fields are reused as scratch between calls, and the licence form and core engine are
' created on first use and kept in WindowInterop.
Imports System.Configuration.Install
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Carto
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesGDB
Imports App

''' <summary>
''' The framework calls every member through IGPFunction, which is why each one is a private
''' interface implementation rather than a public member.
''' </summary>
Public Class ETS_GPSmoothRaster
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
    ''' <summary>
    ''' Holds whichever parameter value is being worked on; both Validate and Execute reassign it
    ''' for every parameter, so it carries nothing meaningful from one call to the next.
    ''' </summary>
    Private pGPEnv As ESRI.ArcGIS.Geodatabase.IGPValue
    ''' <summary>
    ''' Validate fills this with the definitions from ParameterInfo only when it is Nothing, while
    ''' Execute replaces it with the runtime parameter values.
    ''' </summary>
    Private pGPParams As ESRI.ArcGIS.esriSystem.IArray
    ''' <summary>
    ''' A single utilities object serves every unpack, pack, open, existence check and internal
    ''' validation done by this tool instance.
    ''' </summary>
    Private pGPUtilities As ESRI.ArcGIS.Geoprocessing.GPUtilities
    Public Sub New()
        pGPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilitiesClass
    End Sub

#Region "ESRI Custom Tool Functions"
    '******************************************************************
    ' IGeoProcessorFunction interfaces
    '******************************************************************

    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ET_SurfaceString.serg42
        End Get
    End Property

    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Dim aName As Integer = 6
            Return NameFactory.bd(aName)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 6140
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file path is the running application's folder joined with a string
            ' constant, so the help file has to sit next to the assembly.
            Return My.Application.Info.DirectoryPath & ET_SurfaceString.serg43
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ET_SurfaceString.serg44
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ET_SurfaceString.serg45
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the framework to show its standard tool dialog.
            Return Nothing
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function
    ''' <summary>
    ''' The licence decision is delegated to the shared generator form, which is created here on
    ''' first use and reused by later calls; the two strings are handed to it but their returned
    ''' contents are not read.
    ''' </summary>
    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        'Make sure the product is licensed for the current user.

        If WindowInterop.GeneratorForm Is Nothing Then
            WindowInterop.GeneratorForm = New ETS30_100.STE_GenFRClass
        End If
        Dim sSmallString As String = String.Empty
        Dim sLongString As String = String.Empty
        If WindowInterop.GeneratorForm.IsLicensed(sSmallString, sLongString) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Builds a new array on each call, and any exception while building it yields Nothing. The
    ''' order of the Add calls defines the indices Validate and Execute rely on: 0 is the input
    ''' raster, 1 the output raster and 2 the statistics method.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                ' Data input / output
                Dim pGPParams As ESRI.ArcGIS.esriSystem.IArray = New ESRI.ArcGIS.esriSystem.ArrayClass()
                Dim pGPParam As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit

                'Input Raster
                pGPParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pGPParam.DataType = New ESRI.ArcGIS.Geodatabase.DERasterDatasetType
                ' This second DataType assignment replaces the first, so the input parameter keeps
                ' the raster layer type.
                pGPParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPRasterLayerType
                pGPParam.Value = New ESRI.ArcGIS.Geodatabase.DERasterDataset
                pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParam.DisplayName = ET_SurfaceString.serg48
                pGPParam.Enabled = True
                pGPParam.Name = ET_SurfaceString.serg49
                pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pGPParams.Add(pGPParam)

                'Output Raster
                pGPParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pGPParam.DataType = New ESRI.ArcGIS.Geodatabase.DERasterDatasetType
                pGPParam.Value = New ESRI.ArcGIS.Geodatabase.DERasterDataset
                pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pGPParam.DisplayName = ET_SurfaceString.serg50
                pGPParam.Enabled = True
                pGPParam.Name = ET_SurfaceString.serg51
                pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pGPParams.Add(pGPParam)

                'Statistics Method
                pGPParam = New ESRI.ArcGIS.Geoprocessing.GPParameter
                pGPParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPStringType
                pGPParam.Value = New ESRI.ArcGIS.Geoprocessing.GPString
                pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParam.DisplayName = ET_SurfaceString.serg52
                pGPParam.Enabled = True
                ' The statistics parameter uses the same string for its name and its display name.
                pGPParam.Name = ET_SurfaceString.serg52
                pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' The coded value domain restricts the method to the two string codes, each used
                ' as its own label; Execute passes the chosen text unchanged to SmoothRaster.
                Dim pGPSmoothDomain As ESRI.ArcGIS.Geodatabase.IGPCodedValueDomain = New ESRI.ArcGIS.Geoprocessing.GPCodedValueDomain
                pGPSmoothDomain.AddStringCode(ET_SurfaceString.serg53, ET_SurfaceString.serg53)
                pGPSmoothDomain.AddStringCode(ET_SurfaceString.serg54, ET_SurfaceString.serg54)
                pGPParam.Domain = pGPSmoothDomain
                pGPParams.Add(pGPParam)

                Return pGPParams
            Catch
                Return Nothing ' Error
            End Try
        End Get
    End Property

    ''' <summary>
    ''' First lets the framework's InternalValidate fill defaults and basic messages, then adds
    ''' tool-specific errors for the input and output parameters and updates the output value. It
    ''' returns the message set, with one error appended if anything throws.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pGPMessages As IGPMessages = New GPMessagesClass()
        Dim pFClass As IFeatureClass = Nothing
        Dim pFullRaster As IRaster = Nothing
        Dim pInputExtent As IEnvelope = Nothing
        Dim pInputSpatialRef As ISpatialReference = Nothing

        Try
            ' The definitions are built once and kept, because InternalValidate needs them
            ' alongside the values being checked.
            If pGPParams Is Nothing Then
                pGPParams = Me.ParameterInfo()
            End If

            ' Updates any Defaults and return the updated parameters
            pGPMessages = pGPUtilities.InternalValidate(pGPParams, paramvalues, updateValues, True, envMgr)

            ' Check each parameter
            Dim i As Integer
            Dim sTag As String = Nothing
            Dim sTypeName As String = Nothing
            ' Messages from InternalValidate are indexed like the parameters, so GetMessage(i) and
            ' ReplaceError(i, ...) both refer to parameter i.
            For i = 0 To pGPParams.Count - 1

                Dim pGPParamDef As ESRI.ArcGIS.Geoprocessing.IGPParameter = _
                  pGPParams.Element(i)
                Dim pGPParamValue As ESRI.ArcGIS.Geoprocessing.IGPParameter = _
                  paramvalues.Element(i)
                pGPEnv = pGPUtilities.UnpackGPValue(pGPParamValue)
                Dim pParameterMessage As ESRI.ArcGIS.Geodatabase.IGPMessage = _
                  pGPMessages.GetMessage(i)
                ' An empty value is skipped. When the input is empty, pInputExtent and
                ' pInputSpatialRef stay Nothing, and those Nothing values are what the output
                ' descriptor receives at i = 1.
                If (pGPEnv.IsEmpty()) Then
                    Continue For
                End If

                ' Input raster. When it exists, the raster itself supplies the extent and spatial
                ' reference. Otherwise they are read from the data element description. Either way
                ' they are kept for the output step that follows in the same loop.
                If i = 0 Then
                    sTag = pGPEnv.GetAsText

                    'make sure input raster is valid
                    If (pGPUtilities.Exists(pGPEnv)) Then
                        ' A path containing the com31 marker is rewritten by FileTypeResolver and
                        ' stored back in the value, so the later steps and the framework both see
                        ' the converted path.
                        If (sTag.Contains(ET_SurfaceString.com31)) Then
                            sTag = FileTypeResolver.ETG_ConvertPathToETSFormat(sTag)
                            pGPEnv.SetAsText(sTag)
                        End If
                        ' The data type name decides how the raster is opened: a layer goes
                        ' through RasterHelpers, and a dataset through CreateFullRaster.
                        If pGPEnv.DataType.Name = ET_SurfaceString.serg55 Then
                            Dim pRLayer As ESRI.ArcGIS.Carto.IRasterLayer
                            pRLayer = pGPUtilities.OpenDataset(pGPEnv)
                            pFullRaster = RasterHelpers.ETG_OpenRasterFromLayer(pRLayer)
                        ElseIf pGPEnv.DataType.Name = ET_SurfaceString.serg56 Then
                            Dim pRDS2 As ESRI.ArcGIS.Geodatabase.IRasterDataset2
                            pRDS2 = pGPUtilities.OpenDataset(pGPEnv)
                            pFullRaster = pRDS2.CreateFullRaster
                        End If
                        Dim pGeoDS As IGeoDataset = pFullRaster
                        pInputExtent = pGeoDS.Extent
                        pInputSpatialRef = pGeoDS.SpatialReference

                        Dim iPixelType As Short
                        Dim sPtype As String = RasterHelpers.ETG_GetPixelType(pFullRaster, iPixelType)
                        ' The pixel type code returned by ETG_GetPixelType turns this parameter
                        ' into an error when it is 9 or below, or exactly 99; for example, 9 and
                        ' 99 are rejected, while 10 passes.
                        If iPixelType <= 9 Or iPixelType = 99 Then
                            pGPMessages.ReplaceError(i, 2, pGPParamDef.Name & ET_SurfaceString.serg57)

                        End If
                    Else
                        'Check CoordinateSystem
                        Dim pGeoDEDataset As IDEGeoDataset = pGPEnv
                        'get the extents
                        pInputExtent = pGeoDEDataset.Extent
                        'get the spatial reference
                        pInputSpatialRef = pGeoDEDataset.SpatialReference
                    End If

                ElseIf i = 1 Then
                    'OUTPUT RASTER
                    'check that the name is valid
                    Dim sParentName As String = String.Empty
                    Dim sOutName As String = String.Empty
                    Dim sFolder As String = String.Empty
                    Dim bFolderEmpty As Boolean = False
                    ' Output raster. The text is converted in the same way as the input path
                    ' before the name is checked.
                    sTag = pGPEnv.GetAsText

                    If sTag.Contains(ET_SurfaceString.com31) Then
                        sTag = FileTypeResolver.ETG_ConvertPathToETSFormat(sTag)
                        pGPEnv.SetAsText(sTag)

                    End If
                    ' ETG_IsValidRasterName returns the parent, name and folder through its ByRef
                    ' arguments. A com23 result is accepted, com25 is reported with serg58, and
                    ' any other result is appended to the error text.
                    Dim sValidResult As String = RasterFileUtils.ETG_IsValidRasterName(sTag, sParentName, sOutName, sFolder, _
                                                                   bFolderEmpty, True)
                    Select Case sValidResult
                        Case ET_SurfaceString.com23
                            'this is valid
                        Case ET_SurfaceString.com25
                            pGPMessages.ReplaceError(i, 2, ET_SurfaceString.serg58)
                        Case Else
                            pGPMessages.ReplaceError(i, 2, pGPParamDef.Name & ET_SurfaceString.serg59 & sValidResult)
                    End Select

                    ' A clone of the value is edited and packed back into the parameter, so the
                    ' output carries the input's extent and spatial reference and is described as
                    ' having one band.
                    Dim pClone As ESRI.ArcGIS.esriSystem.IClone = pGPEnv
                    Dim pGeodataset As IDEGeoDataset = pClone.Clone
                    pGeodataset.Extent = pInputExtent
                    pGeodataset.SpatialReference = pInputSpatialRef
                    Dim pDERD As IDERasterDataset = pGeodataset
                    pDERD.BandCount = 1
                    Dim pDElm As IDataElement = pDERD
                    Dim pGPOut As IGPValue = pDElm
                    pGPUtilities.PackGPValue(pGPOut, pGPParamValue)

                End If

            Next

            Return pGPMessages

        Catch ex As Exception
            ' Any exception adds one general error containing Err.Description and returns the
            ' messages collected up to that point.
            pGPMessages.AddError(2, ET_SurfaceString.serg60 & Err.Description & ET_SurfaceString.com28)
            Return pGPMessages
        End Try
    End Function

    ''' <summary>
    ''' Runs the tool with the runtime parameter values. Each failure that stops the run adds a
    ''' severity-2 error to message and leaves the sub early.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim iInRasterPixelType As Short
        Dim pFullRaster As IRaster = Nothing
        Try

            ' The core engine is created on the first run and shared through WindowInterop for
            ' later runs.
            If WindowInterop.CoreEngine Is Nothing Then
                WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass
            End If

            ' From here the field holds runtime values rather than definitions, so Element(0),
            ' Element(1) and Element(2) follow the order set in ParameterInfo.
            pGPParams = paramvalues
            ' Get the input parameter
            Dim pGPParamValue As IGPParameter
            pGPParamValue = pGPParams.Element(0)
            pGPEnv = pGPParamValue.Value
            ' Values that come through model variables are unpacked first, so that DataType and
            ' GetAsText describe the underlying value.
            If TypeOf pGPEnv Is IGPVariable Then
                pGPEnv = pGPUtilities.UnpackGPValue(pGPEnv)
            End If
            ' Uses the same two data type names as Validate; any other type adds the serg61 error
            ' to message.
            If pGPEnv.DataType.Name = ET_SurfaceString.serg55 Then
                Dim pRLayer As IRasterLayer
                pRLayer = pGPUtilities.OpenDataset(pGPEnv)
                pFullRaster = RasterHelpers.ETG_OpenRasterFromLayer(pRLayer)
            ElseIf pGPEnv.DataType.Name = ET_SurfaceString.serg56 Then
                Dim pRDS2 As IRasterDataset2
                pRDS2 = pGPUtilities.OpenDataset(pGPEnv)
                pFullRaster = pRDS2.CreateFullRaster
            Else
                message.AddError(2, pGPParamValue.Name & ET_SurfaceString.serg61)
            End If

            'get output path and name string
            pGPParamValue = pGPParams.Element(1)
            pGPEnv = pGPParamValue.Value
            If TypeOf pGPEnv Is IGPVariable Then
                pGPEnv = pGPUtilities.UnpackGPValue(pGPEnv)
            End If
            Dim sTag As String = pGPEnv.GetAsText

            'check that the layername is valid
            Dim sParentName As String = String.Empty
            Dim sOutName As String = String.Empty
            Dim sFolder As String = String.Empty
            Dim bFolderEmpty As Boolean = False
            ' The name check is repeated here because the engine call needs the parent, name and
            ' folder parts it returns.
            Dim sValidResult As String = RasterFileUtils.ETG_IsValidRasterName(sTag, sParentName, sOutName, sFolder, _
                                                            bFolderEmpty, True)

            Dim pInRaster As IRasterDataset = Nothing
            Dim bSuccess As Boolean
            Select Case sValidResult
                Case ET_SurfaceString.com23
                    'this is valid
                Case ET_SurfaceString.com25
                    ' For a com25 result, the named raster is opened and deleted before
                    ' processing. If it cannot be opened or deleted, the run stops with serg62
                    ' followed by the path. After a successful delete the result is treated as
                    ' com23.
                    pInRaster = RasterHelpers.ETG_OpenRasterDataset(sParentName, sOutName)
                    If pInRaster Is Nothing Then
                        sValidResult = ET_SurfaceString.serg62 & sTag
                        message.AddError(2, sValidResult)
                        Exit Sub

                    Else
                        bSuccess = RasterFileUtils.ETG_DeleteTempRaster(pInRaster)
                        If bSuccess = False Then
                            sValidResult = ET_SurfaceString.serg62 & sTag
                            message.AddError(2, sValidResult)
                            Exit Sub
                        Else
                            sValidResult = ET_SurfaceString.com23

                        End If
                    End If

                Case Else
                    message.AddError(2, sValidResult)
                    Exit Sub

            End Select

            pGPParamValue = pGPParams.Element(2)
            pGPEnv = pGPParamValue.Value
            If TypeOf pGPEnv Is IGPVariable Then
                pGPEnv = pGPUtilities.UnpackGPValue(pGPEnv)
            End If

            ' The statistics method text goes to the engine exactly as chosen from the domain.
            Dim sOutStatsType As String = pGPEnv.GetAsText
            Dim sPixelDepth As String = String.Empty
            'get pixeltype of depth raster and the nodata value
            Dim sPixelType As String = RasterHelpers.ETG_GetPixelType(pFullRaster, iInRasterPixelType)
            ' Applies the same pixel type rule as Validate, this time to the raster that was
            ' actually opened; a code of 9 or below, or 99, stops the run before anything is
            ' logged.
            If iInRasterPixelType <= 9 Or iInRasterPixelType = 99 Then
                message.AddError(2, ET_SurfaceString.serg63)
                Exit Sub
            End If


            Dim strWho As String = ET_SurfaceString.serg64
            Dim strDoWhat As String = DisplayName
            ' write to log file
            Dim bAddDate As Boolean = True
            ' A dated log entry records the start of the run before the engine is called.
            Dim bNotify As Boolean = LogFile.ET_WriteLogEntry(strWho, strDoWhat, bAddDate)

            ' The engine writes the smoothed raster from the parent, name and folder parts.
            ' sPixelDepth starts empty and is appended to the failure message below.
            Dim pSmoothRaster As IRasterDataset2 = _
                  WindowInterop.CoreEngine.SmoothRaster(pFullRaster, _
                                       sParentName, sOutName, sFolder, sOutStatsType, sPixelDepth)
            ' A Nothing result counts as failure: an error is added, then a dated serg66 entry is
            ' logged and the entry is closed with the undated com21/serg67 pair, the same pair
            ' used on success.
            If pSmoothRaster Is Nothing Then
                message.AddError(2, ET_SurfaceString.serg65 & DisplayName & sPixelDepth)
                'write to log file
                strWho = ET_SurfaceString.serg66
                strDoWhat = DisplayName
                bAddDate = True
                Dim bWriteLog As Boolean = LogFile.ET_WriteLogEntry(strWho, strDoWhat, bAddDate)
                'End the logfile entry
                strWho = ET_SurfaceString.com21
                strDoWhat = ET_SurfaceString.serg67
                bAddDate = False
                bNotify = LogFile.ET_WriteLogEntry(strWho, strDoWhat, bAddDate)
                Exit Sub
            Else
                ' The first two characters of the ArcGIS version string are compared with com27 to
                ' choose between IRasterPyramid2 and IRasterPyramid; both branches build pyramids
                ' only when none are present.
                If Left(SpatialFunctions.ET_GetArcGISVersion(), 2) = ET_SurfaceString.com27 Then
                    Dim pPyramid As IRasterPyramid2 = pSmoothRaster
                    'this should trigger pyramid creation
                    If pPyramid.Present = False Then
                        pPyramid.Create()
                    End If
                Else
                    Dim pPyramid As IRasterPyramid = pSmoothRaster
                    'this should trigger pyramid creation
                    If pPyramid.Present = False Then
                        pPyramid.Create()
                    End If
                End If


            End If


            ' On success, a dated serg68 entry is logged, followed by the undated closing pair.
            strWho = ET_SurfaceString.serg68
            strDoWhat = DisplayName
            ' write to log file
            bAddDate = True
            bNotify = LogFile.ET_WriteLogEntry(strWho, strDoWhat, bAddDate)
            'End the logfile entry
            strWho = ET_SurfaceString.com21
            strDoWhat = ET_SurfaceString.serg67
            bAddDate = False
            bNotify = LogFile.ET_WriteLogEntry(strWho, strDoWhat, bAddDate)

        Catch ex As Exception
            ' Any exception adds one error made from the display name, serg69 and Err.Description;
            ' no closing log entry is written on this path.
            message.AddError(2, DisplayName & ET_SurfaceString.serg69 & Err.Description)
        End Try

    End Sub
#End Region
End Class
