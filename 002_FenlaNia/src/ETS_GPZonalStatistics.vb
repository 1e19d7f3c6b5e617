' Builds a geoprocessing tool that computes zonal statistics of a value raster over the polygons
' of a feature layer and writes the results to a new feature class. ArcGIS calls ParameterInfo for
' the four parameter definitions, Validate while the user edits values, and Execute to run the
' tool; all three address the parameters by the same index order, 0 to 3. Validate also builds the
' output schema by adding statistic fields whose names start with a prefix taken from
' Statistics_Type. Execute unpacks the values, clears or refuses an existing output, converts the
' raster's pixel type into a temporary dataset when needed, and hands the work to
' CoreEngine.ZonalStatistics.
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ETS30_100
Imports App

''' <summary>
''' Exposed to ArcToolbox through IGPFunction; the interface members are Private and are reached
''' only through that interface.
''' </summary>
Public Class ETS_GPZonalStatistics
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

    ''' <summary>
    ''' Scratch value shared by Execute and Validate; each call overwrites it for every parameter it
    ''' reads, so it holds nothing between calls that can be relied on.
    ''' </summary>
    Dim pInputValue As ESRI.ArcGIS.Geodatabase.IGPValue
    ''' <summary>
    ''' Holds the parameter definitions. Validate fills it from ParameterInfo on its first call and
    ''' reuses it afterwards, while Execute reads a local of the same name from paramvalues instead.
    ''' </summary>
    Dim pArguments As ESRI.ArcGIS.esriSystem.IArray
    ''' <summary>
    ''' Created once in the constructor and used for every unpack, decode, open, exists and delete
    ''' step in both Execute and Validate.
    ''' </summary>
    Dim pGPUtility As ESRI.ArcGIS.Geoprocessing.GPUtilities
    ''' <summary>
    ''' pInputField is Validate's working text for Statistics_Type, read afresh where it is used;
    ''' the output schema turns it into the field prefix.
    ''' </summary>
    Dim pInputField As String

    Public Sub New()
        pGPUtility = New GPUtilitiesClass
        pInputField = String.Empty
    End Sub

    ' This is the name of the function that will appear in ArcToolBox. Therefore this name property  needs to be set.
    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ("ZonalStatisticsCAD")
        End Get
    End Property

    ' This is the fully qualified name of the class that has been used to create the function, set the value in this
    ' property

    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Dim pnm As ESRI.ArcGIS.esriSystem.IName
            pnm = NameFactory.bd(ETS_Names.ETSGPZonalStatistics_enum)
            Return pnm
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ("")
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ("")
        End Get
    End Property

    ' Gets the parameter array. 
    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' 4 parameters: input features, value raster, output featureclass name, statistics type

            'If no error return params

            Try
                ' A new array is built on every read, so callers never share parameter objects.
                ' The position of each Add fixes the index that Execute and Validate use.
                Dim pGPParams As IArray = New ArrayClass
                'First Parameter
                ' input feature class
                Dim pParam As IGPParameterEdit = New GPParameterClass
                Dim pFCDomain As IGPFeatureClassDomain = New GPFeatureClassDomainClass
                ' Limits the first parameter to polygon feature classes; these polygons are the
                ' zones handed to ZonalStatistics.
                pFCDomain.AddType(esriGeometryType.esriGeometryPolygon)
                pParam.DataType = New GPFeatureLayerTypeClass
                pParam.Domain = pFCDomain
                pParam.Value = New GPFeatureLayerClass
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ("Input_Point_Features")
                pParam.Name = ("Input_Point_Features")
                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pGPParams.Add(pParam)
                'second parameter input value raster or string
                pParam = New GPParameterClass
                pParam.DataType = New DERasterDatasetTypeClass
                pParam.DataType = New GPRasterLayerTypeClass
                ' Whatever value type is chosen here, Execute and Validate accept both
                ' GPRasterLayer and DERasterDataset by checking DataType.Name.
                pParam.Value = New DERasterDatasetClass
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ("Input_Value_Raster")
                pParam.Enabled = True
                pParam.Name = ("Input_Value_Raster")
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pGPParams.Add(pParam)

                'Third Parameter
                pParam = New GPParameterClass

                pParam.DataType = New DEFeatureClassTypeClass
                pParam.Value = New DEFeatureClassClass
                ' As an output parameter, its value is what Validate replaces with a feature class
                ' description carrying the statistic fields.
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = ("Output_Point_Features")
                pParam.Enabled = True
                pParam.Name = ("Output_Point_Features")
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pGPParams.Add(pParam)

                'Fourth Parameter
                pParam = New GPParameterClass
                pParam.DataType = New GPStringTypeClass
                pParam.Value = New GPStringClass
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ("Statistics_Type")
                pParam.Enabled = True
                pParam.Name = ("Statistics_Type")
                ' Optional, so the value may be empty. In that case Validate builds field names
                ' with an empty prefix, such as "_MIN".
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pGPParams.Add(pParam)

                Return pGPParams
            Catch
                ' Any failure while building the definitions yields Nothing rather than a partial
                ' array.
                Return Nothing
            End Try
        End Get
    End Property

    ' This is the help file name
    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is looked up in the directory of the running application, so
            ' ETS_DOC.chm must sit beside it.
            Return (My.Application.Info.DirectoryPath & "\ETS_DOC.chm")
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 5020
        End Get
    End Property

    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal TrackCancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim pInFeatureClass As IFeatureClass = Nothing
        Dim pGPParameter As ESRI.ArcGIS.Geoprocessing.IGPParameter
        Dim pTin As ITin = Nothing
        Dim outFeatureClass As IFeatureClass
        Dim pRaster As IRaster = Nothing
        Dim pRasterDataset As IRasterDataset2 = Nothing
        Dim pOutputFeatureClass As IFeatureClass = Nothing
        Dim pLayer As IRasterLayer = Nothing
        Dim sParam As String
        Dim sParam2 As String
        Dim sOutputFC As String
        Dim bRetVal As Boolean
        Dim pNewRasterDataset As IRasterDataset2
        Dim pOutputRaster As String
        Dim sTempRasterName As String
        Dim pSettings As IGeoProcessorSettings

        Try
            ' CoreEngine is created on first use and is then reused by later runs.
            If CoreEngine Is Nothing Then CoreEngine = New ETS_CoreClass

            ' a 4 parameters array (a local: the field keeps the definitions Validate uses)
            Dim pArguments As ESRI.ArcGIS.esriSystem.IArray = paramvalues

            ' start to process
            ' 1. get the input feature class/layer
            pGPParameter = pArguments.Element(0)

            ' Each parameter is read the same way: it is unpacked when it is a variable, such as a
            ' model variable, so that the actual value is decoded.
            pInputValue = pGPParameter.Value

            If TypeOf pInputValue Is IGPVariable Then
                pInputValue = pGPUtility.UnpackGPValue(pInputValue)
            End If
            ' Fills pInFeatureClass from the layer or path; the same feature class is later passed
            ' to ZonalStatistics as the zones.
            pGPUtility.DecodeFeatureLayer(pInputValue, pInFeatureClass, Nothing)

            ' 2. the value raster
            pGPParameter = pArguments.Element(1)

            pInputValue = pGPParameter.Value

            If TypeOf pInputValue Is IGPVariable Then
                pInputValue = pGPUtility.UnpackGPValue(pInputValue)
            End If

            ' The raster is opened according to the value's type name. A layer goes through
            ' ETG_OpenRasterFromLayer, and a dataset yields a full raster through
            ' CreateFullRaster.
            Select Case pInputValue.DataType.Name

                Case ("GPRasterLayer")
                    pLayer = pGPUtility.OpenDataset(pInputValue)
                    pRaster = ETG_OpenRasterFromLayer(pLayer)

                Case ("DERasterDataset")
                    pRasterDataset = pGPUtility.OpenDataset(pInputValue)

                    pRaster = pRasterDataset.CreateFullRaster()
                Case Else
                    ' For any other type an error is added, but processing carries on with pRaster
                    ' still Nothing.
                    message.AddError(2, (pGPParameter.Name & ("is not a valid value raster data type.")))
            End Select

            pGPParameter = pArguments.Element(2)

            pInputValue = pGPParameter.Value
            'Out put FC
            If TypeOf pInputValue Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pInputValue = pGPUtility.UnpackGPValue(pInputValue)
            End If
            ' The output's text is used both in messages and as the output name given to
            ' ZonalStatistics.
            sOutputFC = pInputValue.GetAsText()
            ' The environment manager is read through IGeoProcessorSettings only to learn whether
            ' outputs may be overwritten.
            pSettings = envMgr

            ' An existing output is deleted, with a warning, when overwriting is allowed.
            ' Otherwise the run stops with an error before anything is logged or computed.
            If pGPUtility.Exists(pInputValue) Then
                If pSettings.OverwriteOutput = True Then
                    message.AddWarning((sOutputFC & (" will be overwrited.")))
                    Call pGPUtility.Delete(pInputValue)
                Else
                    message.AddError(2, sOutputFC & (" already exists !"))
                    Exit Sub
                End If
            End If
            ' 4. the statistics type
            pGPParameter = pArguments.Element(3)
            pInputValue = pGPParameter.Value
            If TypeOf pInputValue Is ESRI.ArcGIS.Geodatabase.IGPVariable Then
                pInputValue = pGPUtility.UnpackGPValue(pInputValue)
            End If

            ' The statistics text is passed as is. The length limit and the three-character cut
            ' are applied only in Validate.
            sParam = pInputValue.GetAsText()

            ' Starts empty, is passed to ZonalStatistics, and is appended to the error text if no
            ' feature class comes back.
            sParam2 = String.Empty

            ' From here on, each normal outcome writes a closing log entry followed by CmdSep.
            ET_WriteLogEntry(CmdStart, DisplayName, True)

            pNewRasterDataset = Nothing
            ' When the pixel type needs changing and ETG_CanChangeType allows it, the raster is
            ' converted into a temporary dataset. A full raster is taken from that dataset, and
            ' the dataset is passed to ETG_DeleteTempRaster after the statistics run. If the change is refused,
            ' the original raster is used unchanged.
            If ETG_NeedToChangeType(pRaster) Then

                pOutputRaster = LicenseChecks.cc()
                sTempRasterName = ETG_GetTempRasterName("", "")

                If ETG_CanChangeType(pRaster, 0, "", 0, 0) Then

                    pNewRasterDataset = ETG_ChangeDataType(pRaster, pOutputRaster, sTempRasterName, "", "", False, False, DisplayName, "")

                    ' Releases the reference to the original raster before the converted one takes
                    ' its place.
                    pRaster = Nothing

                    pRaster = pNewRasterDataset.CreateFullRaster
                End If

            End If

            ' output feature class ()
            outFeatureClass = CoreEngine.ZonalStatistics(pInFeatureClass, pRaster, sOutputFC, sParam, sParam2)
            ' The temporary dataset is removed before the result is checked, so it is deleted
            ' whether ZonalStatistics succeeded or returned Nothing.
            If pNewRasterDataset IsNot Nothing Then bRetVal = ETG_DeleteTempRaster(pNewRasterDataset)

            ' Nothing from ZonalStatistics counts as failure, and the error text carries sParam2.
            If outFeatureClass Is Nothing Then
                message.AddError(2, " error !" & DisplayName & sParam2)
                ET_WriteLogEntry(CmdEnd, DisplayName, True)
                ET_WriteLogEntry(CmdEnd, CmdSep, False)
                Exit Sub
            Else
                ET_WriteLogEntry(CmdOK, DisplayName, True)
                ET_WriteLogEntry(CmdEnd, CmdSep, False)
            End If


        Catch ex As Exception
            ' Err.Description reflects the exception just caught, so its text goes into the tool's
            ' message list instead of propagating.
            message.AddError(2, (DisplayName & (" error !" & Err.Description)))
        End Try
    End Sub

    ' Generate renderers and metadata for the outputs.
    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No renderer is supplied for any output parameter.
        Return Nothing
    End Function

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returns Nothing, so no custom dialog class is named for the tool.
            Return Nothing
        End Get
    End Property

    ' Param validation.
    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pGPMessages As IGPMessages = New GPMessagesClass

        Dim pInFeatureClass As IFeatureClass = Nothing
        Dim pGPParam As IGPParameter
        Dim pUnkArg As IGPParameter
        Dim pOutRaster As IRaster
        Dim pROName As IDEGeoDataset
        Dim pDS As IDataset
        Dim pExtent As IEnvelope
        Dim pSR As ISpatialReference
        Dim pOutRasterDS As ESRI.ArcGIS.Geodatabase.IRasterDataset2
        Dim pLayer As IRasterLayer
        Dim pMessage As IGPMessage
        Dim sVariable As String = String.Empty
        Dim sTempStr As String
        Dim pPixelType As Short

        Dim sOutputFC As String
        Dim sCopy As String

        Dim pDd As IDETable
        Dim pCloner As IClone
        Dim pNewFields As IFieldsEdit
        Dim pFieldsEdit As IFieldsEdit
        Dim pFields As IFields
        Dim pField As IFieldEdit
        Dim lIndex As Integer
        Dim pFeatureClass As IDEFeatureClass
        Dim pFeatureClass2 As IDEFeatureClass
        Dim pGPVal As IGPValue
        Dim pGPVal2 As IGPValue
        Dim pGPParam2 As IGPParameter


        Dim pIdx As Integer

        pOutRasterDS = Nothing
        pLayer = Nothing
        pOutRaster = Nothing
        pDS = Nothing
        pExtent = Nothing
        pSR = Nothing

        Try
            ' Create array if needed
            If pArguments Is Nothing Then
                ' Built only once; later validations reuse these definitions, so changes to
                ' ParameterInfo take effect only for a new instance.
                pArguments = ParameterInfo
            End If

            ' Use the InternalValidate method of IGPUtilities to take care of
            ' general validation.
            pGPMessages = pGPUtility.InternalValidate(pArguments, paramvalues, updateValues, True, envMgr)



            ' Definitions and values are walked in parallel by index, which relies on paramvalues
            ' having the same order as ParameterInfo.
            For pIdx = 0 To pArguments.Count - 1
                pGPParam = pArguments.Element(pIdx)
                pUnkArg = paramvalues.Element(pIdx)

                pInputValue = pGPUtility.UnpackGPValue(pUnkArg)

                ' Holds the message for the current parameter. In case 0 it is overwritten by the
                ' message that SetAsText returns.
                pMessage = pGPMessages.GetMessage(pIdx)

                ' Empty values are skipped. The output schema reads Statistics_Type itself, so
                ' leaving it blank gives an empty prefix.
                If Not pInputValue.IsEmpty Then

                    Select Case pIdx

                        Case 0

                            If pGPUtility.Exists(pInputValue) Then

                                sTempStr = pInputValue.GetAsText
                                ' Paths containing TrimChar are rewritten by
                                ' ETG_ConvertPathToETSFormat and stored back into the value, so
                                ' later steps see the converted path.
                                If sTempStr.Contains(TrimChar) Then
                                    sTempStr = FileTypeResolver.ETG_ConvertPathToETSFormat(sTempStr)
                                    pMessage = pInputValue.SetAsText(sTempStr)
                                End If
                                pGPUtility.DecodeFeatureLayer(pInputValue, pInFeatureClass, Nothing)
                            End If

                        Case 1

                            sTempStr = pInputValue.GetAsText

                            If pGPUtility.Exists(pInputValue) Then

                                If sTempStr.Contains(TrimChar) Then
                                    sTempStr = FileTypeResolver.ETG_ConvertPathToETSFormat(sTempStr)

                                    pInputValue.SetAsText(sTempStr)

                                End If

                                ' Opening follows the same two type names as Execute, so a raster
                                ' accepted here opens the same way at run time.
                                If pInputValue.DataType.Name = "GPRasterLayer" Then
                                    pLayer = DirectCast(pGPUtility.OpenDataset(pInputValue), IRasterLayer)

                                    pOutRaster = ETG_OpenRasterFromLayer(pLayer)

                                ElseIf pInputValue.DataType.Name = "DERasterDataset" Then


                                    pOutRasterDS = pGPUtility.OpenDataset(pInputValue)

                                    pOutRaster = pOutRasterDS.CreateFullRaster()

                                End If

                                'check pixel type
                                sTempStr = ETG_GetPixelType(pOutRaster, pPixelType)

                                Select Case pPixelType
                                    ' Only the code 99 is acted on; it replaces the parameter's
                                    ' message with an error, which stops the tool from running.
                                    Case 99

                                        pGPMessages.ReplaceError(pIdx, 2, pGPParam.Name + " " + gMsgGPERROR_NOT_INT38_TYPE)


                                End Select

                            Else

                                ' When the raster does not exist yet, the value is read as a
                                ' dataset description to take its extent and spatial reference.
                                pROName = pInputValue

                                pExtent = pROName.Extent

                                'This is the extent of the source grid.
                                pSR = pROName.SpatialReference

                            End If

                        Case 2 'output fc Here.


                            ' The output path is converted the same way as the inputs, but only in
                            ' this local; the stored value is left unchanged.
                            sOutputFC = pInputValue.GetAsText()
                            If sOutputFC.Contains(TrimChar) Then
                                sOutputFC = FileTypeResolver.ETG_ConvertPathToETSFormat(sOutputFC)
                            End If

                            ' Only the feature class name taken from the path is used to choose
                            ' the field set.
                            sCopy = FileTypeResolver.ET_GetFeatureClassNameFromPath(sOutputFC)

                            ' An empty name skips the schema work entirely and leaves the output
                            ' value as InternalValidate left it.
                            If sCopy <> String.Empty Then

                                pGPParam2 = paramvalues.Element(0)
                                pGPVal = pGPUtility.UnpackGPValue(pGPParam2)
                                ' Without an input feature layer there is no source schema to
                                ' copy, so this parameter is skipped.
                                If pGPVal.IsEmpty() Then Continue For

                                pDd = pGPUtility.DecodeDETable(pGPVal)
                                pFeatureClass2 = pDd

                                pNewFields = pDd.Fields 'Source fields

                                pCloner = pNewFields
                                ' The source fields are cloned so that the removals and additions
                                ' below change only the output schema and never the input's
                                ' description.
                                pFieldsEdit = pCloner.Clone()
                                pFields = Nothing

                                ' The output name must be MIN or MAX, each selecting its own
                                ' removal helper. Any other name replaces the message with an
                                ' error and ends the loop, so Statistics_Type is then not checked.
                                Select Case sCopy

                                    Case "MIN"
                                        pFields = RemoveMinFields(pFieldsEdit)

                                    Case "MAX"

                                        pFields = RemoveMaxFields(pFieldsEdit)

                                    Case Else
                                        pGPMessages.ReplaceError(pIdx, 2, pGPParam.DisplayName & " Not a valid name or missing ! ")
                                        Exit For
                                End Select

                                ' If the helper returns Nothing, the clone is kept as it is.
                                If Not pFields Is Nothing Then
                                    pFieldsEdit = pFields
                                End If


                                pGPParam2 = paramvalues.Element(3)
                                ' Statistics_Type is read straight from paramvalues, because index
                                ' 3 has not been reached yet in this loop. For example "MEAN" is
                                ' cut to "MEA_RS", "AB" becomes "AB_RS", and an empty value stays
                                ' empty.
                                pInputField = pGPUtility.UnpackGPValue(pGPParam2).GetAsText() 'Statistics_Type
                                If Len(pInputField) > 3 Then
                                    pInputField = Left(pInputField, 3) + "_RS"
                                ElseIf Len(pInputField) <> 0 Then
                                    pInputField = pInputField + "_RS"
                                End If

                                'min/max
                                lIndex = pFieldsEdit.FindField(pInputField + "_MIN")
                                If lIndex = -1 Then
                                    pField = New ESRI.ArcGIS.Geodatabase.Field
                                    pField.Name = pInputField + "_MIN"
                                    ' _MIN is the one integer field; every other statistic field
                                    ' below is a double.
                                    pField.Type = esriFieldType.esriFieldTypeInteger
                                    pFieldsEdit.AddField(pField)
                                End If

                                lIndex = pFieldsEdit.FindField(pInputField + "_MAX")
                                If lIndex = -1 Then
                                    pField = New ESRI.ArcGIS.Geodatabase.Field
                                    pField.Name = pInputField + "_MAX"
                                    pField.Type = esriFieldType.esriFieldTypeDouble
                                    pFieldsEdit.AddField(pField)
                                End If
                                'range
                                lIndex = pFieldsEdit.FindField(pInputField + "_RNG")
                                If lIndex = -1 Then
                                    pField = New ESRI.ArcGIS.Geodatabase.Field
                                    pField.Name = pInputField + "_RNG"
                                    pField.Type = esriFieldType.esriFieldTypeDouble
                                    pFieldsEdit.AddField(pField)
                                End If
                                'avg
                                lIndex = pFieldsEdit.FindField(pInputField + "_AVG")
                                If lIndex = -1 Then
                                    pField = New ESRI.ArcGIS.Geodatabase.Field
                                    pField.Name = pInputField + "_AVG"
                                    pField.Type = esriFieldType.esriFieldTypeDouble
                                    pFieldsEdit.AddField(pField)
                                End If

                                'sum
                                lIndex = pFieldsEdit.FindField(pInputField + "_SUM")
                                If lIndex = -1 Then
                                    pField = New ESRI.ArcGIS.Geodatabase.Field
                                    pField.Name = pInputField + "_SUM"
                                    pField.Type = esriFieldType.esriFieldTypeDouble
                                    pFieldsEdit.AddField(pField)
                                End If
                                'var
                                lIndex = pFieldsEdit.FindField(pInputField + "_VAR")
                                If lIndex = -1 Then
                                    pField = New ESRI.ArcGIS.Geodatabase.Field
                                    pField.Name = pInputField + "_VAR"
                                    pField.Type = esriFieldType.esriFieldTypeDouble
                                    pFieldsEdit.AddField(pField)
                                End If
                                'stddev
                                lIndex = pFieldsEdit.FindField(pInputField + "_STD")
                                If lIndex = -1 Then
                                    pField = New ESRI.ArcGIS.Geodatabase.Field
                                    pField.Name = pInputField + "_STD"
                                    pField.Type = esriFieldType.esriFieldTypeDouble
                                    pFieldsEdit.AddField(pField)
                                End If

                                'MEDIAN
                                lIndex = pFieldsEdit.FindField(pInputField + "_MED")
                                If lIndex = -1 Then
                                    pField = New ESRI.ArcGIS.Geodatabase.Field
                                    pField.Name = pInputField + "_MED"
                                    pField.Type = esriFieldType.esriFieldTypeDouble
                                    pFieldsEdit.AddField(pField)
                                End If

                                ' Percentile field, following the same add-if-absent pattern as
                                ' the others.
                                lIndex = pFieldsEdit.FindField(pInputField + "_PRC")

                                If lIndex = -1 Then
                                    pField = New ESRI.ArcGIS.Geodatabase.Field
                                    pField.Name = pInputField + "_PRC"
                                    pField.Type = esriFieldType.esriFieldTypeDouble
                                    pFieldsEdit.AddField(pField)
                                End If


                                'MAJ
                                lIndex = pFieldsEdit.FindField(pInputField + "_MAJ")
                                If lIndex = -1 Then
                                    pField = New ESRI.ArcGIS.Geodatabase.Field
                                    pField.Name = pInputField + "_MAJ"
                                    pField.Type = esriFieldType.esriFieldTypeDouble
                                    pFieldsEdit.AddField(pField)
                                End If


                                'Minority
                                lIndex = pFieldsEdit.FindField(pInputField + "_MNT")
                                If lIndex = -1 Then
                                    pField = New ESRI.ArcGIS.Geodatabase.Field
                                    pField.Name = pInputField + "_MNT"
                                    pField.Type = esriFieldType.esriFieldTypeDouble
                                    pFieldsEdit.AddField(pField)
                                End If

                                'TempFields for outfc
                                'Need to set FC first 
                                pCloner = DirectCast(pInputValue, ESRI.ArcGIS.esriSystem.IClone)

                                pGPVal2 = DirectCast(pCloner.Clone, IGPValue)

                                pFeatureClass = DirectCast(pGPVal2, IDEFeatureClass)

                                ' The output takes the geometry type of the input feature class,
                                ' which the first parameter limits to polygons.
                                pFeatureClass.ShapeType = pFeatureClass2.ShapeType

                                pDd = pFeatureClass

                                pDd.Fields = pFieldsEdit

                                pGPVal2 = pDd

                                ' Packing the edited description back into the parameter makes the
                                ' new schema visible to the dialog and to tools that follow in a
                                ' model.
                                pGPUtility.PackGPValue(pGPVal2, pUnkArg)

                            End If


                        Case 3

                            ' The output schema built above reads Statistics_Type itself. Here the
                            ' text is only checked for its length.
                            pInputField = pInputValue.GetAsText() 'Statistics_Type

                            ' Longer text only raises a warning and does not block the run; case 2
                            ' already cuts the prefix to three characters.
                            If Len(pInputField) > 3 Then

                                pGPMessages.ReplaceWarning(pIdx, " text length must <= 3 !")

                            End If


                    End Select

                End If
            Next pIdx


            Return pGPMessages

        Catch ex As Exception
            ' Failures during validation are reported as an error message on the returned list
            ' instead of being thrown to the caller.
            pGPMessages.AddError(2, "Error in validation:  " & _
            Err.Description & ".")
            Return pGPMessages

        End Try

    End Function


    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        'This function returns boolean

        Dim sVersion As String = String.Empty
        Dim sDiag As String = String.Empty

        ' GeneratorForm is created on first use and is then shared with later checks.
        If GeneratorForm Is Nothing Then GeneratorForm = New STE_GenFRClass

        ' The tool counts as licensed exactly when GeneratorForm.IsLicensed reports true. The
        ' version and diagnostic strings it may fill are not used here.
        If GeneratorForm.IsLicensed(sVersion, sDiag) Then
            Return True
        Else
            Return False
        End If

    End Function
End Class
