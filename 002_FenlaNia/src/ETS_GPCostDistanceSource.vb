' Defines a geoprocessing tool that turns a layer of points, a numeric value field, a maximum
' distance and an optional cell size into a single-band cost-distance raster. ParameterInfo builds
' five parameter definitions in a fixed order, and both Validate and Execute read parameters only
' by position 0 to 4, so all three must keep that order. Validate caches the definitions and
' carries the extent and spatial reference it reads from parameter 0 into the output raster
' description it builds for parameter 1, so it relies on the loop reaching index 0 first. Execute
' unpacks each value, checks the output raster name and hands everything to the core engine's
' CostDistanceSource. It then builds pyramids on the result and writes start, outcome and end
' entries to the log.
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ETS30_100
Imports App

Public Class ETS_GPCostDistanceSource
    Implements IGPFunction

#Region "Member Variables"
    ''' <summary>
    ''' Scratch slot shared by Validate and Execute for the unpacked value of whichever parameter is
    ''' being handled; it carries nothing useful from one call to the next.
    ''' </summary>
    Private pGPvalue As IGPValue
    ''' <summary>
    ''' Parameter definitions, built by the first Validate from ParameterInfo and reused on later
    ''' calls; Execute declares a local of the same name and never touches this field.
    ''' </summary>
    Private pParameterInfoArray As IArray
    ''' <summary>
    ''' Helper used throughout to unpack and pack variables, decode feature layers, test existence
    ''' and run the framework's standard validation.
    ''' </summary>
    Private gp As New GPUtilities
#End Region

#Region "IGPFunction Members"

    ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return "Cost Distance Source"
        End Get
    End Property

    ReadOnly Property FullName() As IName Implements IGPFunction.FullName
        Get
            Return CType(NameFactory.bd(59), IName)
        End Get
    End Property
    ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 2080

        End Get
    End Property
    ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The help file is looked up under a help folder beside the running application's
            ' directory, so it must be installed there.
            Return My.Application.Info.DirectoryPath + "\help\FenlaNiaHelp.chm"

        End Get
    End Property
    ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return "ETS_GPCostDistanceSource.xml"
        End Get
    End Property
    ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Return "ETS_GPCostDistanceSource"
        End Get
    End Property
    ReadOnly Property DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            ' Nothing here lets the geoprocessing framework use its default dialog.
            Return Nothing
        End Get
    End Property
    'Get symbology
    Public Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        ' No renderer is supplied, so the output is drawn with default symbology.
        Return Nothing
    End Function
    'Check if the extension is licensed
    Public Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed

        Dim sLicErr As String, sExpr As String
        ' Check if valid license

        If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New STE_GenFRClass
        ' Both strings go into the license check empty; whatever it leaves in them is not read
        ' here, and only the Boolean result decides.
        sLicErr = String.Empty : sExpr = String.Empty
        If WindowInterop.GeneratorForm.IsLicensed(sLicErr, sExpr) Then Return True
        Return False

    End Function
    Public ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get

            'Set the datatype of the parameter
            Dim pInfoArray As IArray
            Dim pParameterArray As IArray
            Dim pFCDomain As IGPFeatureClassDomain
            Dim pParam As IGPParameterEdit
            Dim uid As New UIDClass
            Try
                ' This class id becomes the ControlCLSID of the value-field parameter below, so
                ' that parameter is edited with that control.
                uid.Value = ("{e725a07e-3db9-11d6-8fd3-00c04f3c1f31}")


                ' Parameters are added in the order Validate and Execute index them: 0 input
                ' points, 1 output raster, 2 value field, 3 maximum distance, 4 cell size.
                pParameterArray = New ArrayClass
                pParam = New GPParameter
                pFCDomain = New GPFeatureClassDomain
                ' The domain admits point feature classes only.
                pFCDomain.AddType(esriGeometryType.esriGeometryPoint)
                pParam.DataType = New GPFeatureLayerType
                pParam.Domain = pFCDomain
                pParam.Value = New GPFeatureLayer
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = gc_sParamrInFC
                pParam.Name = gc_sParamInIFC
                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParameterArray.Add(pParam)

                'SOutDistanceRaster
                pParam = New GPParameter
                pParam.DataType = New DERasterDatasetType
                pParam.Value = New DERasterDataset
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = gc_sParamOutRaster
                pParam.Enabled = True
                pParam.Name = gc_sParamOutRaster02
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParameterArray.Add(pParam)

                'SInputValueField
                pParam = New GPParameter
                pParam.DataType = New FieldType
                Dim pFieldDom As IGPFieldDomain = New GPFieldDomain
                ' The value field is limited to short integer, long integer and double fields.
                pFieldDom.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pFieldDom.AddType(esriFieldType.esriFieldTypeInteger)
                pFieldDom.AddType(esriFieldType.esriFieldTypeDouble)
                pParam.Domain = pFieldDom
                pParam.Value = New Field
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = gc_sParamInField
                pParam.Enabled = True
                ' The dependency names the input layer parameter, so the field list comes from
                ' that layer; it must match the name set on the first parameter.
                pParam.AddDependency(gc_sParamInIFC)
                pParam.Name = gc_sParamInField01
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParam.ControlCLSID = uid

                pParameterArray.Add(pParam)

                'in max distance
                pParam = New GPParameter
                pParam.DataType = New GPDoubleType
                pParam.Value = New GPDouble
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = gc_sParamMaxDistance
                pParam.Enabled = True
                pParam.Name = gc_sParamMaxDistance02
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParameterArray.Add(pParam)

                'in cellsize - optional
                pParam = New GPParameter
                pParam.DataType = New GPDoubleType
                pParam.Value = New GPDouble
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = gc_sParamOutCellSize
                pParam.Enabled = True
                pParam.Name = gc_sParamOutCellSize02
                ' Cell size is the only optional parameter; Execute substitutes 0 when it is left
                ' blank or is not numeric.
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParameterArray.Add(pParam)

                pInfoArray = pParameterArray
            Catch
                ' Any failure while building the definitions returns Nothing rather than a partial
                ' array.
                pInfoArray = Nothing
            End Try
            Return pInfoArray
        End Get
    End Property
    'Internal validate each parameter for errors
    Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements IGPFunction.Validate


        Dim iParamCount As Integer
        Dim pParameter As IGPParameter
        Dim pEditValue As IGPParameter
        Dim pMsgs As IGPMessages
        Dim pMessage As IGPMessage
        Dim sLayerPath As String = String.Empty
        Dim pGeoDataSet As IGeoDataset
        Dim pOutGeoDataset As IDEGeoDataset

        Dim pExtent As IEnvelope = Nothing
        Dim pSpatialReference As ISpatialReference = Nothing
        Dim pInputFC As IFeatureClass = Nothing

        ' Created before the Try so the Catch always has a message object to add to.
        pMsgs = New GPMessages


        Try


            If pParameterInfoArray Is Nothing Then pParameterInfoArray = Me.ParameterInfo
            ' The standard validation returns messages that the loop below reads and replaces by
            ' the same index as the parameters.
            pMsgs = gp.InternalValidate(pParameterInfoArray, paramvalues, updateValues, True, envMgr)

            ' Check the parameter count
            For iParamCount = 0 To pParameterInfoArray.Count - 1

                pParameter = pParameterInfoArray.Element(iParamCount)
                pEditValue = paramvalues.Element(iParamCount)
                'Set the parameter property
                ' If the input parameters are Variables, get the data elements for validation 
                pGPvalue = gp.UnpackGPValue(pEditValue)
                pMessage = pMsgs.GetMessage(iParamCount)
                ' Empty values get no custom checks; if parameter 0 is empty, pExtent and
                ' pSpatialReference stay Nothing and case 1 writes Nothing into the output
                ' description.
                If (pGPvalue.IsEmpty) Then Continue For

                'Input Source Feature Class

                Select Case iParamCount
                    Case 0
                        ' For data that already exists, the feature class is decoded and its
                        ' extent and spatial reference are taken from it.
                        If gp.Exists(pGPvalue) Then

                            'If we are working with a layer in ArcMap - use it        
                            sLayerPath = pGPvalue.GetAsText

                            ' A path containing this separator is converted and written back into
                            ' the value, so every later step reads the converted text.
                            If sLayerPath.Contains(gc_sLayerBackSlash) Then
                                sLayerPath = FileTypeResolver.ETG_ConvertPathToETSFormat(sLayerPath)

                                Dim gpMsg As IGPMessage = pGPvalue.SetAsText(sLayerPath)
                            End If

                            gp.DecodeFeatureLayer(pGPvalue, pInputFC, Nothing)
                            pGeoDataSet = pInputFC
                            pExtent = pGeoDataSet.Extent
                            pSpatialReference = pGeoDataSet.SpatialReference
                        Else

                            'Set the theGeoDataset to be the input layer
                            pOutGeoDataset = CType(pGPvalue, IDEGeoDataset)
                            pExtent = pOutGeoDataset.Extent
                            pSpatialReference = pOutGeoDataset.SpatialReference
                        End If


                        'Out Distance Raster
                    Case 1
                        Dim sChkWorkspace As String = String.Empty
                        Dim sCheckRaster As String = String.Empty
                        Dim sLongFileName As String = String.Empty
                        Dim bValidFileName As Boolean = False

                        sLayerPath = pGPvalue.GetAsText

                        ' Same conversion as for the input path, applied to the output raster path
                        ' before it is checked.
                        If sLayerPath.Contains(gc_sLayerBackSlash) Then
                            sLayerPath = FileTypeResolver.ETG_ConvertPathToETSFormat(sLayerPath)

                            pGPvalue.SetAsText(sLayerPath)
                        End If


                        ' Get the Output Raster Name                         
                        Dim sRasterCheck As String = RasterFileUtils.ETG_IsValidRasterName(sLayerPath, sChkWorkspace, sCheckRaster, sLongFileName, bValidFileName, True)
                        ' Only a good name leaves the message alone; a good workspace with a bad
                        ' name, or any other result, replaces this parameter's message with an
                        ' error of severity 2.
                        Select Case sRasterCheck

                            Case gc_sRasNameOK
                                'Raster good  - no problem

                            Case gc_sRasWorkspaceGood
                                pMsgs.ReplaceError(iParamCount, 2, gc_sRasNameBad)

                            Case Else
                                pMsgs.ReplaceError(iParamCount, 2, pParameter.Name + gc_sRasParams + sRasterCheck)
                        End Select

                        'We have to clone the location - can't copy the reference
                        Dim pClone As ESRI.ArcGIS.esriSystem.IClone = pGPvalue


                        'Set the properties of the dataset
                        pOutGeoDataset = CType(pClone.Clone, IDEGeoDataset)
                        ' These values come from case 0 earlier in this loop; with parameter 0
                        ' empty or failed, they are Nothing.
                        pOutGeoDataset.Extent = pExtent
                        pOutGeoDataset.SpatialReference = pSpatialReference

                        ' Set the band count to 1
                        Dim pOuputRasterDataset As IDERasterDataset = CType(pOutGeoDataset, IDERasterDataset)
                        ' The output is described as a single-band raster.
                        pOuputRasterDataset.BandCount = 1
                        'Set the datatype to wrap
                        Dim pDataElement As IDataElement = pOuputRasterDataset
                        Dim pSetValue As IGPValue = pDataElement
                        ' The edited copy is packed back into this run's parameter value, so the
                        ' framework sees the described output.
                        gp.PackGPValue(pSetValue, pEditValue)

                    ' No check beyond what the standard validation reports.
                    Case 2 'In value field

                    Case 3 'In max distance
                        ' IsNumeric works on the text: "12.5" passes, while "abc" or an empty
                        ' string replaces the message with an error.
                        If Not IsNumeric(pGPvalue.GetAsText) Then pMsgs.ReplaceError(iParamCount, 2, pParameter.Name + gc_sParamInFieldCheck)
                    Case 4 'In cellsize  - optional
                        If Not IsNumeric(pGPvalue.GetAsText) Then pMsgs.ReplaceError(iParamCount, 2, pParameter.Name + gc_sParamInFieldCheck)

                End Select

            Next
            Validate = pMsgs

        Catch ex As Exception

            ' One general error is added on top of any messages already present, using the text of
            ' the exception that stopped the loop.
            pMsgs.AddError(2, gc_sParamValidateError + Err.Description + gc_sParamValidateError02)
            Validate = pMsgs

        End Try


    End Function

    'Execute the CostDistance tool
    Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements IGPFunction.Execute


        Dim sBaseName As String
        Dim bDeleteRaster As Boolean
        Dim pParameter As IGPParameter
        Dim pRasterDataset As IRasterDataset2 = Nothing
        Dim sInputRaster As String
        Dim sLongFileName2 As String
        Dim sWorkSpace2 As String
        Dim sBandNum2 As String
        Dim bValid2 As Boolean
        Dim sExcept As String
        Dim pInputFeatureClass As IFeatureClass = Nothing
        Dim dMaxDistance As Double
        Dim sInputValueField As String
        Dim dOutputCellSize As Double
        Dim bLogged As Boolean
        Dim pInputDataset As IRasterDataset

        Try


            ' The core engine is created on first use and shared through WindowInterop, like the
            ' generator form.
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS_CoreClass

            ' From here a local array holds this run's values; the cached definitions stay.
            Dim pParameterInfoArray As IArray = paramvalues
            ' Parameter 0 is the input point layer; a variable is unpacked to its underlying data
            ' before the feature class is decoded.
            pParameter = pParameterInfoArray.Element(0)


            ' Get the variable then go to the underlying data set for the parameter (used once)
            pGPvalue = pParameter.Value
            If (TypeOf pGPvalue Is IGPVariable) Then
                pGPvalue = gp.UnpackGPValue(pGPvalue)
            End If
            gp.DecodeFeatureLayer(pGPvalue, pInputFeatureClass, Nothing)


            pParameter = pParameterInfoArray.Element(1)
            ' Get the variable then go to the underlying data set for the parameter (used once)
            pGPvalue = pParameter.Value
            If (TypeOf pGPvalue Is IGPVariable) Then
                pGPvalue = gp.UnpackGPValue(pGPvalue)
            End If
            ' Parameter 1 is the output raster path, despite the variable name.
            sInputRaster = pGPvalue.GetAsText
            sLongFileName2 = String.Empty
            sWorkSpace2 = String.Empty
            sBandNum2 = String.Empty
            bValid2 = False


            ' Get the Input Raster Name                         
            sExcept = RasterFileUtils.ETG_IsValidRasterName(sInputRaster, sLongFileName2, sWorkSpace2, sBandNum2, bValid2, True)
            ' An error added in this Select ends the sub after the Select, so CostDistanceSource
            ' is not called.
            Select Case sExcept

                Case gc_sRasNameOK

                Case gc_sRasWorkspaceGood
                    ' With a good workspace, a dataset is opened at the given name and
                    ' ETG_DeleteTempRaster is called on it; failing to open or a False result adds
                    ' an error.
                    pInputDataset = RasterHelpers.ETG_OpenRasterDataset(sLongFileName2, sWorkSpace2)

                    If pInputDataset Is Nothing Then
                        sExcept = gc_sParamRasInRas + sInputRaster

                        'can't open the input raster - add error and drop through
                        message.AddError(2, sExcept)
                        Exit Select
                    End If

                    'Delete temp raster if has RAT
                    bDeleteRaster = RasterFileUtils.ETG_DeleteTempRaster(pInputDataset)
                    If Not bDeleteRaster Then
                        sExcept = gc_sParamRasInRas + sInputRaster


                        'can't delete the temp raster - add error and drop through
                        message.AddError(2, sExcept)
                        Exit Select
                    End If
                    ' Resetting the result lets processing continue past the check below.
                    sExcept = gc_sRasNameOK

                Case Else
                    message.AddError(2, sExcept)
            End Select
            If sExcept <> gc_sRasNameOK Then Exit Sub

            '******************* Process Value field ****************
            pParameter = pParameterInfoArray.Element(2)
            ' Get the variable then go to the underlying data set for the parameter (used once)
            pGPvalue = pParameter.Value
            If (TypeOf pGPvalue Is IGPVariable) Then
                pGPvalue = gp.UnpackGPValue(pGPvalue)
            End If

            ' Only the field name text is passed on; the field itself is resolved by
            ' CostDistanceSource.
            sInputValueField = pGPvalue.GetAsText

            '******************* Process Max Distance ****************
            pParameter = pParameterInfoArray.Element(3)
            ' Get the variable then go to the underlying data set for the parameter (used once)
            pGPvalue = pParameter.Value
            If (TypeOf pGPvalue Is IGPVariable) Then
                pGPvalue = gp.UnpackGPValue(pGPvalue)
            End If
            ' CDbl throws on non-numeric text; the Catch then reports it, though Validate normally
            ' flags such input first.
            dMaxDistance = CDbl(pGPvalue.GetAsText)

            '******************* Process Output Cell Size ****************
            pParameter = pParameterInfoArray.Element(4)
            pGPvalue = pParameter.Value
            If (TypeOf pGPvalue Is IGPVariable) Then
                pGPvalue = gp.UnpackGPValue(pGPvalue)
            End If

            ' A blank or non-numeric cell size becomes 0; CostDistanceSource receives that 0 as
            ' is.
            If IsNumeric(pGPvalue.GetAsText) Then
                dOutputCellSize = CDbl(pGPvalue.GetAsText)
            Else
                dOutputCellSize = 0
            End If

            ' user defined placeholder
            sBaseName = String.Empty
            ' Marks the start of the run in the log; the returned flag is overwritten by each
            ' later log call.
            bLogged = LogFile.ET_WriteLogEntry(gc_sLogInformation, DisplayName, True)

            'Call routine to save results
            pRasterDataset = WindowInterop.CoreEngine.CostDistanceSource(pInputFeatureClass, sLongFileName2, sWorkSpace2, sBandNum2, sInputValueField, dMaxDistance, dOutputCellSize, sBaseName)

            ' A Nothing result adds a fatal error, logs failure and end, and returns before any
            ' pyramid work.
            If pRasterDataset Is Nothing Then
                message.AddError(2, gc_sFatalError + DisplayName + sBaseName)
                bLogged = LogFile.ET_WriteLogEntry(gc_sLogFailure, DisplayName, True)
                bLogged = LogFile.ET_WriteLogEntry(gc_sError, gc_sLogEnd, False)
                Exit Sub
            End If

            ' Build pyramids for the output raster
            If Left(SpatialFunctions.ET_GetArcGISVersion(), 2) = gc_sVer92 Then
                Dim pRasterPyramid As IRasterPyramid2 = CType(pRasterDataset, IRasterPyramid2)
                ' Pyramids are created only when none are present yet.
                If Not (pRasterPyramid.Present) Then pRasterPyramid.Create()
            Else ' for ArcGIS9.3 and above
                Dim pRasterPyramid3 As IRasterPyramid = CType(pRasterDataset, IRasterPyramid)
                If Not (pRasterPyramid3.Present) Then pRasterPyramid3.Create()
            End If

            ' Success and end entries are written only on this path; the Catch below adds an error
            ' message but writes no log entry.
            bLogged = LogFile.ET_WriteLogEntry(gc_sSuccess, DisplayName, True)
            bLogged = LogFile.ET_WriteLogEntry(gc_sError, gc_sLogEnd, False)
            Exit Sub


        Catch ex As Exception
            ' Any exception in the run becomes one error naming the tool and giving the exception
            ' text.
            message.AddError(2, DisplayName + gc_sProcessGeneralError + Err.Description)
        End Try

    End Sub


#End Region


End Class
