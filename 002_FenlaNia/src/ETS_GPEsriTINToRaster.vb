' Wraps a TIN-to-raster conversion as a geoprocessing tool with three parameters: an input TIN
' dataset or TIN layer, an output raster dataset and a cell size. Validate checks these parameters
' and Execute runs the conversion, and both read them by position 0, 1 and 2, so the order built
' in ParameterInfo must stay as it is. Within one Validate pass, the input TIN's extent and
' spatial reference carry from parameter 0 to parameter 1 through local variables and are stamped
' onto a cloned output description. Execute opens the TIN, resolves the output path, calls the
' core engine's EsriTIN2Raster, builds pyramids and brackets the run with log entries.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geometry
Imports App

Public Class ETS_GPEsriTINToRaster
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction


#Region "Class Variables"
    ''' <summary>
    ''' Working value shared by Validate and Execute. Each parameter step reassigns it, so after a
    ''' call it holds only the last parameter's unpacked value.
    ''' </summary>
    Private pInValueArray As IGPValue
    ''' <summary>
    ''' Validate fills this from ParameterInfo only when it is Nothing. Execute overwrites it with
    ''' the incoming values array, and later Validate calls keep using that array.
    ''' </summary>
    Private pParamInfo As IArray
    Private pGeoProcessor As ESRI.ArcGIS.Geoprocessing.GPUtilities
#End Region

#Region "Class Constructor"

    Public Sub New()
        ' Helper used throughout for unpacking and packing values, existence checks, opening
        ' datasets and decoding layers.
        pGeoProcessor = New GPUtilities
    End Sub

#End Region

#Region "Gp Function Properties"

    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "ET GeoWizards TIN To Raster"
        End Get

    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(NameFactory.bd(21), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 6140
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' Resolved against the application's install folder on every read, so the help file
            ' must sit beside the assembly.
            Return My.Application.Info.DirectoryPath & "\VelriVan.chm"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "TinToRasterP.xml"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "TinToRaster_VelriVan"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' No custom dialog is supplied.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing

    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Creates the shared generator form on first use and passes the license decision to it.
        ' The product and expiry strings are filled by reference, but their returned contents are
        ' not used here.
        If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New ETS30_100.STE_GenFR
        Dim sPrd As String = String.Empty
        Dim sExpire As String = String.Empty
        If WindowInterop.GeneratorForm.IsLicensed(sPrd, sExpire) Then
            IGPFunction_IsLicensed = True
        Else
            IGPFunction_IsLicensed = False
        End If

    End Function

    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get

            ' Any exception while building the parameters makes the property return Nothing
            ' instead of a partial array.
            Try
                'Add in your parameters
                Dim pParamInfos As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim pparameter As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                With pparameter
                    .DataType = New DETinType
                    .DataType = New GPTinLayerType
                    .Value = New DETin
                    .Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = "Input TIN"
                    .Enabled = True
                    .Name = "InTin"
                    .ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                End With
                ' Position 0. Validate's Case 0 and Execute's Element(0) both depend on this slot
                ' holding the input TIN.
                pParamInfos.Add(pparameter)

                pparameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pparameter.DataType = New DERasterDatasetType
                pparameter.Value = New DERasterDataset
                pparameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pparameter.DisplayName = "Output Raster"
                pparameter.Enabled = True
                pparameter.Name = "OutRaster"
                pparameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Position 1, the output raster. Validate rewrites its value with the input TIN's
                ' extent and spatial reference.
                pParamInfos.Add(pparameter)

                pparameter = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                ' Position 2, the cell size. Validate rejects non-numeric text and values of zero
                ' or less before Execute parses it with CDbl.
                pparameter.DataType = New GPDoubleType
                pparameter.Value = New GPDouble
                pparameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pparameter.DisplayName = "Cell Size"
                pparameter.Enabled = True
                pparameter.Name = "CellSize"
                pparameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamInfos.Add(pparameter)

                Return pParamInfos

            Catch
                Return Nothing
            End Try

        End Get
    End Property


    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim lErr As Integer
        Dim pFC As IFeatureClass = Nothing
        Dim pGDS As IDEGeoDataset
        Dim pEnv As IEnvelope
        Dim pGeo As IGeoDataset
        Dim pSpref As ISpatialReference
        Dim pgpParam As IGPParameter
        Dim pGPMsg As IGPMessage
        Dim pGPMsgs As IGPMessages = New GPMessages
        Dim pgpValue As IGPParameter
        Dim sComp As String = String.Empty
        Dim pRasterDS As IRasterDataset2 = Nothing
        Dim pTment As IRasterLayer = Nothing
        Dim pRaster As IRaster = Nothing
        Dim sInTin As String
        Dim bHasError As Boolean
        Dim sName As String
        Dim sPath As String
        Dim sExt As String
        Dim sErr As String

        pGeo = Nothing : pTment = Nothing : pRaster = Nothing : pRasterDS = Nothing
        pEnv = Nothing : pSpref = Nothing

        Try
            ' Builds the parameter definitions lazily so internal validation and the loop below
            ' have a definition for each value index.
            If pParamInfo Is Nothing Then pParamInfo = Me.ParameterInfo
            'Internal Validation
            pGPMsgs = pGeoProcessor.InternalValidate(pParamInfo, paramvalues, updateValues, True, envMgr)

            'Go thru all paramvalues for additional checks
            For lErr = 0 To pParamInfo.Count - 1
                ' The loop index is both the parameter position and the index of the message that
                ' ReplaceError overwrites.
                pgpParam = pParamInfo.Element(lErr)
                pgpValue = paramvalues.Element(lErr)
                pInValueArray = pGeoProcessor.UnpackGPValue(pgpValue)
                pGPMsg = pGPMsgs.GetMessage(lErr)

                'Additional Checks
                If Not pInValueArray.IsEmpty Then
                    ' Extra checks run only for non-empty values. If parameter 0 is empty, pEnv
                    ' and pSpref stay Nothing when Case 1 stamps them onto the output.
                    Select Case lErr
                        Case 0
                            If pGeoProcessor.Exists(pInValueArray) Then
                                sInTin = pInValueArray.GetAsText
                                ' Text that contains the default geodatabase path is converted and
                                ' written back into the value, so the type test and open below see
                                ' the converted path.
                                If sInTin.Contains(goUtility.sDefaultGeodatabasePath) Then
                                    sInTin = FileTypeResolver.ETG_ConvertPathToETSFormat(sInTin)
                                    pInValueArray.SetAsText(sInTin)
                                End If
                                ' The data type name decides how the TIN is reached: a dataset is
                                ' opened from disk, and a layer is decoded and used as the geo
                                ' dataset.
                                If pInValueArray.DataType.Name = "DETin" Then
                                    If pGeoProcessor.Exists(pInValueArray) Then
                                        pGeo = pGeoProcessor.OpenDataset(pInValueArray)
                                    Else
                                        pGPMsgs.ReplaceError(lErr, 2, pgpParam.Name & " does not exist.")
                                    End If
                                ElseIf pInValueArray.DataType.Name = "GPTinLayer" Then
                                    Dim pTinLayer As ITinLayer = pGeoProcessor.DecodeLayer(pInValueArray)
                                    pGeo = pTinLayer
                                Else
                                    pGPMsgs.ReplaceError(lErr, 2, pgpParam.Name & " is not a supported TIN type.")
                                End If
                                ' The extent and spatial reference are kept for Case 1 of this
                                ' same pass. They are set first because the loop visits parameter
                                ' 0 before parameter 1.
                                If pGeo IsNot Nothing Then
                                    pEnv = pGeo.Extent
                                    pSpref = pGeo.SpatialReference
                                End If
                            Else
                                ' When the input does not exist yet, the value is read directly as
                                ' a geo dataset element to take its declared extent and spatial
                                ' reference.
                                pGDS = pInValueArray
                                pEnv = pGDS.Extent
                                pSpref = pGDS.SpatialReference
                            End If

                        Case 1
                            sName = String.Empty : sPath = String.Empty : sExt = String.Empty : bHasError = False
                            sInTin = pInValueArray.GetAsText
                            If sInTin.Contains(goUtility.sDefaultGeodatabasePath) Then
                                sInTin = FileTypeResolver.ETG_ConvertPathToETSFormat(sInTin)
                                pInValueArray.SetAsText(sInTin)
                            End If
                            ' Splits the output text into path, name and extension through the
                            ' ByRef arguments and returns a status string that the Select below
                            ' compares with the known constants.
                            sErr = RasterFileUtils.ETG_IsValidRasterName(sInTin, sPath, sName, sExt, bHasError, True)
                            Select Case sErr
                                ' A valid name needs no message.
                                Case rsValidRasterName
                                Case rsInvalidRasterName
                                    pGPMsgs.ReplaceError(lErr, 2, "The output name is not valid for a GRID dataset.")
                                Case Else
                                    pGPMsgs.ReplaceError(lErr, 2, pgpParam.Name & " is not a valid name. " & sErr)
                            End Select

                            ' The output value is cloned so the edited element is a separate
                            ' object. It then gets the input's extent and spatial reference and
                            ' one band, and PackGPValue stores it back into the parameter value.
                            With CType(pInValueArray, IClone)
                                pGDS = CType(.Clone, IDEGeoDataset)
                            End With
                            pGDS.Extent = pEnv
                            pGDS.SpatialReference = pSpref
                            With CType(pGDS, IDERasterDataset)
                                .BandCount = 1
                            End With
                            pGeoProcessor.PackGPValue(CType(pGDS, IDataElement), pgpValue)
                        ' Example: "abc" gets the "must be a valid number" message, "0" or "-5"
                        ' gets the "greater than zero" message, and "2.5" passes with no message.
                        Case 2
                            ' The text must be numeric and the value greater than zero.
                            If IsNumeric(pInValueArray.GetAsText) = False Then
                                pGPMsgs.ReplaceError(lErr, 2, pgpParam.Name & " must be a valid number.")
                            ElseIf CDbl(pInValueArray.GetAsText) <= 0 Then
                                pGPMsgs.ReplaceError(lErr, 2, pgpParam.Name & " must be greater than zero.")
                            End If
                    End Select
                End If
            Next
            Return pGPMsgs

        Catch
            ' Any exception in the checks adds one general error with the runtime description and
            ' returns the messages gathered so far.
            pGPMsgs.AddError(2, "Error occurred in validation: " & Err.Description & ".")
            Return pGPMsgs
        End Try

    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim bDel As Boolean
        Dim pFC As IFeatureClass = Nothing
        Dim pTmentFromInTin As IFeatureClass = Nothing
        Dim pTin As ITin = Nothing
        Dim pRDS As IRasterDataset = Nothing
        Dim pRasOut As IRasterDataset2
        Dim pParam As IGPParameter
        Dim sRasterName As String = "OutCs"
        Dim dInCellSize As Double
        Dim sOutRas As String
        Dim sRasPath As String
        Dim sRasName As String
        Dim bHasError As Boolean
        Dim sErr As String
        Dim sRasterExten As String
        Dim bLogOpen As Boolean = False

        Try
            ' Creates the shared core engine on first use. It performs the actual conversion
            ' below.
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_Core

            'Set the Pointers to the gp Params
            pParamInfo = paramvalues

            'Check for Parameter 1 - InTIN
            pParam = pParamInfo.Element(0)
            'set value of TIN to the pInValueArray object
            pInValueArray = pParam.Value
            ' Values can arrive as geoprocessing variables, so they are unpacked to reach the
            ' underlying value before its data type is tested.
            If TypeOf pInValueArray Is IGPVariable Then
                pInValueArray = pGeoProcessor.UnpackGPValue(pInValueArray)
            End If

            If pInValueArray.DataType.Name = "DETin" Then
                If pGeoProcessor.Exists(pInValueArray) Then
                    pTin = pGeoProcessor.OpenDataset(pInValueArray)
                Else
                    message.AddError(2, pParam.Name & " does not exist.")
                End If
            ElseIf pInValueArray.DataType.Name = "GPTinLayer" Then
                Dim oTinLayer As ITinLayer = pGeoProcessor.DecodeLayer(pInValueArray)
                pTin = oTinLayer.Dataset
            Else
                'Error
                message.AddError(2, pParam.Name & " is not a supported input type.")
            End If
            ' Each failed branch above has already added its error, so this exits without running
            ' the conversion.
            If pTin Is Nothing Then Exit Sub

            'Get the out ds
            pParam = pParamInfo.Element(1)
            'Set the pInValueArray to the pparam object
            pInValueArray = pParam.Value
            If TypeOf pInValueArray Is IGPVariable Then
                pInValueArray = pGeoProcessor.UnpackGPValue(pInValueArray)
            End If

            'output raster 
            sOutRas = pInValueArray.GetAsText

            sRasPath = String.Empty : sRasName = String.Empty : sRasterExten = String.Empty : bHasError = False
            ' Re-parses the output text at run time to get the path, name and extension passed to
            ' the engine.
            sErr = RasterFileUtils.ETG_IsValidRasterName(sOutRas, sRasPath, sRasName, sRasterExten, bHasError, True)
            Select Case sErr
                Case rsValidRasterName
                ' For this status, the raster at the parsed path and name is opened and deleted,
                ' and sErr is then set to the valid constant so execution continues. A failed open
                ' or delete leaves sErr set to an error string.
                Case rsInvalidRasterName
                    'get the ds for the existing raster
                    pRDS = RasterHelpers.ETG_OpenRasterDataset(sRasPath, sRasName)
                    If pRDS Is Nothing Then
                        sErr = "Could not open raster from memory : " & sOutRas
                        message.AddError(2, sErr)
                    Else
                        'delete the existing raster
                        bDel = RasterFileUtils.ETG_DeleteTempRaster(pRDS)
                        If bDel = False Then
                            sErr = "Could not open raster from memory : " & sOutRas
                            message.AddError(2, sErr)
                        Else
                            sErr = rsValidRasterName
                        End If
                    End If
                Case Else
                    message.AddError(2, sErr)
            End Select
            ' Any status other than the valid constant stops here. The error for it was added
            ' above.
            If sErr <> rsValidRasterName Then Exit Sub

            'Get the parameter cell size, in distance unit
            pParam = pParamInfo.Element(2)
            'Set to pInValueArray object with pparam value 
            pInValueArray = pParam.Value
            ' Unpacked like the other parameters. CDbl below relies on Validate having already
            ' confirmed the text is numeric and greater than zero.
            If TypeOf pInValueArray Is IGPVariable Then
                pInValueArray = pGeoProcessor.UnpackGPValue(pInValueArray)
            End If
            'Populate the cell size with pInValueArray object
            dInCellSize = CDbl(pInValueArray.GetAsText)

            Dim sOutRasterExt As String = String.Empty
            ' Writes the process entry first. bLogOpen lets the Catch block write the failed and
            ' end entries only when this start entry exists.
            Call LogFile.ET_WriteLogEntry(cProcess, DisplayName, True)
            bLogOpen = True
            ' The engine receives the path, name and extension parsed above and fills
            ' sOutRasterExt by reference. That text is appended to the error message when no
            ' raster comes back.
            pRasOut = WindowInterop.CoreEngine.EsriTIN2Raster(pTin, sRasPath, sRasName, sRasterExten, dInCellSize, sOutRasterExt)
            If pRasOut Is Nothing Then
                message.AddError(2, "Failed to get the output raster: " & DisplayName & sOutRasterExt)
                Call LogFile.ET_WriteLogEntry(cFailed, DisplayName, True)
                Call LogFile.ET_WriteLogEntry(cEnd, cEndMark, False)
                Exit Sub
            End If

            ' The pyramid interface is chosen by whether the reported version string starts with
            ' "95". In both branches pyramids are created only when none are present.
            If Left(SpatialFunctions.ET_GetArcGISVersion, 2) = "95" Then
                Dim pRasterPyramid As IRasterPyramid2 = pRasOut
                If (Not pRasterPyramid.Present) Then
                    pRasterPyramid.Create()
                End If
            Else
                'Build Pyramids
                Dim pRasterPyramid As IRasterPyramid = pRasOut
                If (Not pRasterPyramid.Present) Then
                    pRasterPyramid.Create()
                End If
            End If

            ' A success entry followed by the end marker closes the log block that was opened
            ' before the conversion.
            Call LogFile.ET_WriteLogEntry(cSucceed, DisplayName, True)
            Call LogFile.ET_WriteLogEntry(cEnd, cEndMark, False)

        Catch
            ' Any exception, including one raised while building pyramids, becomes a single error
            ' message. The log is closed only if it was opened.
            message.AddError(2, DisplayName & " failed to compute the output raster, " & Err.Description)
            If bLogOpen Then
                Call LogFile.ET_WriteLogEntry(cFailed, DisplayName, True)
                Call LogFile.ET_WriteLogEntry(cEnd, cEndMark, False)
            End If
        End Try

    End Sub


#End Region


End Class
