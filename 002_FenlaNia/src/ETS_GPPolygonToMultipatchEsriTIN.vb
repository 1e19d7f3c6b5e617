' Exposes a polygon-to-multipatch conversion as a geoprocessing tool with three required
' parameters: a polygon feature layer, a TIN or TIN layer, and an output feature class.
' ParameterInfo builds the parameter schema, which Validate caches in the paramArray field on
' first use and checks user values against through GPUtilities.InternalValidate. Validate also
' rewrites paths that contain ET_dbname, and for the output it derives a multipatch schema from
' the input fields plus five double fields. Execute unpacks the same three positions, resolves the
' TIN, handles an existing output according to the overwrite setting, then calls the shared core
' engine and writes log entries. Both Validate and Execute rely on the parameter order 0, 1, 2.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports App

''' <summary>
''' Implements IGPFunction so the geoprocessing framework can describe, validate and run the tool;
''' the three fields below are overwritten on each Validate or Execute call.
''' </summary>
Public Class ETS_GPPolygonToMultipatchEsriTIN
    Implements IGPFunction

    ''' <summary>
    ''' Scratch holder for the most recently unpacked parameter value, reused by both Validate and
    ''' Execute, so its content only has meaning within the current loop step or stage.
    ''' </summary>
    Private pGPval As IGPValue
    ''' <summary>
    ''' Filled lazily with the schema from ParameterInfo by Validate, but Execute replaces it with
    ''' the caller's value array, so after Execute it holds values rather than the schema.
    ''' </summary>
    Private [paramArray] As IArray
    Private MyGPutils As IGPUtilities

    Public Sub New()
        ' Created once per tool instance and used for unpacking, existence checks, decoding,
        ' packing and deletion throughout the class.
        MyGPutils = New GPUtilities
    End Sub

    ReadOnly Property IGPFunction_DisplayName As String Implements IGPFunction.DisplayName
        Get
            ' The same display name is also written into log entries and error messages by
            ' Execute.
            Return ET_Functions
        End Get
    End Property

    ReadOnly Property IGPFunction_FullName As ESRI.ArcGIS.esriSystem.IName Implements IGPFunction.FullName
        Get
            Return CType(NameFactory.bd(25), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    ReadOnly Property IGPFunction_HelpContext As Integer Implements IGPFunction.HelpContext
        Get
            Return 5020
        End Get
    End Property

    ReadOnly Property IGPFunction_HelpFile As String Implements IGPFunction.HelpFile
        Get
            ' The constant file name is appended directly to the application directory with no
            ' separator added, so the constant has to supply any leading separator itself.
            Return My.Application.Info.DirectoryPath & ET_Functions_HelpFile
        End Get
    End Property

    ReadOnly Property IGPFunction_MetadataFile As String Implements IGPFunction.MetadataFile
        Get
            Return ET_Functions_Poly2TIN_MetadataFile
        End Get
    End Property

    ReadOnly Property IGPFunction_Name As String Implements IGPFunction.Name
        Get
            Return ET_Functions_PolygonToMultipatchEsriTIN
        End Get
    End Property

    ReadOnly Property IGPFunction_DialogCLSID As ESRI.ArcGIS.esriSystem.UID Implements IGPFunction.DialogCLSID
        Get
            ' Returning Nothing supplies no custom dialog class for the tool.
            Return Nothing
        End Get
    End Property

    Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        ' No custom renderer is supplied for any parameter.
        Return Nothing
    End Function

    Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ' The generator form is created on first use and kept in WindowInterop, so the first
        ' licence check also builds the shared form.
        If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New ETS30_100.STE_GenFR
        Dim strLevel As String = String.Empty
        Dim strMessage As String = String.Empty
        ' Level and message are filled by the check, but only its Boolean result decides the
        ' return value.
        If WindowInterop.GeneratorForm.IsLicensed(strLevel, strMessage) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds a new array on each read; the order in which the three parameters are added fixes the
    ''' indexes that Validate and Execute use, and any exception during construction yields Nothing.
    ''' </summary>
    ReadOnly Property IGPFunction_ParameterInfo As IArray Implements IGPFunction.ParameterInfo
        Get
            Dim pFeatureLayerDomain As IGPFeatureClassDomain
            Dim pParamArray As IArray
            Dim pParam As IGPParameterEdit
            Try
                pParamArray = New ESRI.ArcGIS.esriSystem.Array

                pParam = New GPParameter
                pFeatureLayerDomain = New GPFeatureClassDomain
                ' The domain limits the first parameter to polygon feature classes.
                pFeatureLayerDomain.AddType(esriGeometryType.esriGeometryPolygon)
                pParam.DataType = New GPFeatureLayerType
                pParam.Domain = pFeatureLayerDomain
                pParam.Value = New GPFeatureLayer
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ET_Functions_PolygonToMultipatchEsriTIN_in_features_DisplayName
                pParam.Name = ET_Functions_PolygonToMultipatchEsriTIN_in_features
                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArray.Add(pParam)

                ' Validate and Execute accept values for this parameter whose type name matches
                ' either the TIN type or the TIN layer type.
                pParam = New GPParameter
                pParam.DataType = New DETinType
                pParam.DataType = New GPTinLayerType
                pParam.Value = New DETin
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = ET_Functions_PolygonToMultipatchEsriTIN_in_tin_DisplayName
                pParam.Enabled = True
                pParam.Name = ET_Functions_PolygonToMultipatchEsriTIN_in_tin
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArray.Add(pParam)

                ' The output starts as an empty feature class value; Validate later fills in its
                ' shape type and fields.
                pParam = New GPParameter
                pParam.DataType = New DEFeatureClassType
                pParam.Value = New DEFeatureClass
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = ET_Functions_PolygonToMultipatchEsriTIN_out_file_DisplayName
                pParam.Enabled = True
                pParam.Name = ET_Functions_PolygonToMultipatchEsriTIN_out_file
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArray.Add(pParam)

                Return pParamArray
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the framework's standard checks first, then walks the parameters to add tool-specific
    ''' checks; messages are indexed per parameter, so ReplaceError(i, ...) puts an error on
    ''' parameter i. Any exception becomes one error carrying the exception description.
    ''' </summary>
    Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, _
      ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements IGPFunction.Validate
        Dim i As Integer
        Dim pVTab As IFeatureClass = Nothing
        Dim pQueryFilter As IQueryFilter = Nothing

        Dim pMessage As IGPMessage ' Response message
        Dim pMessages As IGPMessages = New GPMessages ' Response messages
        Dim pGpParam As IGPParameter
        Dim pGPutilsVal As IGPParameter
        Dim pFieldEdit As IFieldEdit
        Dim pobjClone As ESRI.ArcGIS.esriSystem.IClone
        Dim pTable As IDETable
        Dim pFieldLength As Long
        Dim txt As String = String.Empty

        Try
            If [paramArray] Is Nothing Then
                [paramArray] = IGPFunction_ParameterInfo
            End If
            ' InternalValidate returns one message per parameter, in the same order as the schema,
            ' which is what lets GetMessage(i) below line up with parameter i.
            pMessages = MyGPutils.InternalValidate([paramArray], paramvalues, updateValues, True, envMgr)
            For i = 0 To [paramArray].Count - 1
                pGpParam = [paramArray].Element(i)
                pGPutilsVal = paramvalues.Element(i)
                pGPval = MyGPutils.UnpackGPValue(pGPutilsVal)
                pMessage = pMessages.GetMessage(i)

                ' Empty values get no tool-specific checks here; required-ness is left to
                ' InternalValidate.
                If Not pGPval.IsEmpty Then
                    Select Case i
                        Case 0 ' Input feature dataset
                            If MyGPutils.Exists(pGPval) Then
                                txt = pGPval.GetAsText
                                ' Paths containing ET_dbname are converted by FileTypeResolver and
                                ' written back into the value, so the decode that follows works on
                                ' the converted path.
                                If txt.Contains(ET_dbname) Then
                                    txt = FileTypeResolver.ETG_ConvertPathToETSFormat(txt)
                                    pGPval.SetAsText(txt)
                                End If
                                MyGPutils.DecodeFeatureLayer(pGPval, pVTab, pQueryFilter)
                            End If

                        Case 1 ' Input Tin/LinearTin
                            If MyGPutils.Exists(pGPval) Then
                                txt = pGPval.GetAsText
                                If txt.Contains(ET_dbname) Then
                                    txt = FileTypeResolver.ETG_ConvertPathToETSFormat(txt)
                                    Call pGPval.SetAsText(txt)
                                End If
                                ' The value passes when its type name equals either TIN type
                                ' constant; for example, a feature layer supplied here gets error
                                ' code 2 on parameter 1.
                                If Not (pGPval.DataType.Name = ET_Functions_GPTinLayerType Or pGPval.DataType.Name = ET_Functions_GPTinType) Then
                                    pMessages.ReplaceError(i, 2, pGpParam.Name & ET_Functions_TinTypeMsg)
                                End If
                            End If

                        Case 2 ' Output feature class
                            ' Unlike the inputs, the converted output path is only used to read
                            ' the feature class name and is not written back into the value.
                            txt = pGPval.GetAsText
                            If txt.Contains(ET_dbname) Then txt = FileTypeResolver.ETG_ConvertPathToETSFormat(txt)
                            ' Check output file extension
                            Dim fcext As String = FileTypeResolver.ET_GetFeatureClassNameFromPath(txt)
                            ' An empty result from the name lookup skips the whole schema
                            ' derivation, leaving the output value unchanged.
                            If fcext <> String.Empty Then
                                Dim pInParam As IGPParameter = paramvalues.Element(0)
                                Dim pInValue As IGPValue = MyGPutils.UnpackGPValue(pInParam)
                                ' With no input yet, Continue For moves on, and since the output
                                ' is the last index the loop ends with no derived schema.
                                If pInValue.IsEmpty() Then Continue For
                                Dim pInTable As ESRI.ArcGIS.Geodatabase.IDETable = MyGPutils.DecodeDETable(pInValue)
                                Dim pInFeatClass As IDEFeatureClass = pInTable
                                Dim afields As IFieldsEdit = pInTable.Fields
                                ' The input fields are cloned, so adding fields below changes only
                                ' the copy and not the input table's definition.
                                pobjClone = afields
                                Dim fieldclone As IFieldsEdit = pobjClone.Clone
                                Dim outfld As IFields = Nothing
                                ' Only the point and polygon extension constants are accepted; any
                                ' other value puts an error on the output parameter and Exit For
                                ' ends the loop.
                                Select Case fcext
                                    Case ET_shpext_ptclass
                                        outfld = FileTypeResolver.Fields_CheckAndAdd_Point(CType(fieldclone, IFields))
                                    Case ET_shpext_polyclass
                                        outfld = FileTypeResolver.Fields_CheckAndAdd_Polygon(CType(fieldclone, IFields))
                                    Case Else
                                        pMessages.ReplaceError(i, 2, pGpParam.DisplayName & ET_VALIDATIONMSG)
                                        Exit For
                                End Select
                                ' When the resolver returns Nothing, the unmodified clone is kept.
                                If Not outfld Is Nothing Then fieldclone = outfld

                                ' Each of the five double fields is added only when FindField
                                ' returns -1, so an existing field of that name keeps its own type
                                ' and repeated validation adds no duplicates.
                                pFieldLength = fieldclone.FindField(ET_FieldName_Z_Max)
                                If pFieldLength = -1 Then
                                    pFieldEdit = New Field
                                    pFieldEdit.Name = ET_FieldName_Z_Max
                                    pFieldEdit.Type = esriFieldType.esriFieldTypeDouble
                                    fieldclone.AddField(pFieldEdit)
                                End If

                                pFieldLength = fieldclone.FindField(ET_FieldName_Z_Min)
                                If pFieldLength = -1 Then
                                    pFieldEdit = New Field
                                    pFieldEdit.Name = ET_FieldName_Z_Min
                                    pFieldEdit.Type = esriFieldType.esriFieldTypeDouble
                                    fieldclone.AddField(pFieldEdit)
                                End If

                                pFieldLength = fieldclone.FindField(ET_FieldName_RelHeight)
                                If pFieldLength = -1 Then
                                    pFieldEdit = New Field
                                    pFieldEdit.Name = ET_FieldName_RelHeight
                                    pFieldEdit.Type = esriFieldType.esriFieldTypeDouble
                                    fieldclone.AddField(pFieldEdit)
                                End If

                                pFieldLength = fieldclone.FindField(ET_FieldName_BldHeight)
                                If pFieldLength = -1 Then
                                    pFieldEdit = New Field
                                    pFieldEdit.Name = ET_FieldName_BldHeight
                                    pFieldEdit.Type = esriFieldType.esriFieldTypeDouble
                                    fieldclone.AddField(pFieldEdit)
                                End If

                                pFieldLength = fieldclone.FindField(ET_FieldName_Z_Mean)
                                If pFieldLength = -1 Then
                                    pFieldEdit = New Field
                                    pFieldEdit.Name = ET_FieldName_Z_Mean
                                    pFieldEdit.Type = esriFieldType.esriFieldTypeDouble
                                    fieldclone.AddField(pFieldEdit)
                                End If

                                ' The output value is cloned and given the multipatch shape type
                                ' and the derived fields, then PackGPValue writes it back into
                                ' parameter 2 so the framework sees the predicted output schema.
                                pobjClone = pGPval
                                Dim pFeatClone As IGPValue = pobjClone.Clone
                                Dim deFeatClass As IDEFeatureClass = pFeatClone
                                deFeatClass.ShapeType = esriGeometryType.esriGeometryMultiPatch
                                pTable = deFeatClass
                                pTable.Fields = fieldclone
                                pFeatClone = pTable
                                MyGPutils.PackGPValue(pFeatClone, pGPutilsVal)
                            End If
                    End Select
                End If
            Next i
            Return pMessages

        Catch
            ' Any exception in the checks above ends validation with one error built from
            ' Err.Description between the two catch texts.
            pMessages.AddError(2, ET_MsgCatch1 & Err.Description & ET_MsgCatch2)
            Return pMessages
        End Try
    End Function
    ' -------------------------------------------------------------------------------------\
    ' Execute
    ' -------------------------------------------------------------------------------------\
    Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, _
    ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        ' Despite its name, pOutputFeat receives the input polygon feature class decoded from
        ' parameter 0; pOutputFeat1 receives the engine's result.
        Dim pOutputFeat As IFeatureClass = Nothing
        Dim pOutputFeat1 As IFeatureClass = Nothing
        Dim ETGPParam As IGPParameter
        Dim pInputTin1 As ITin = Nothing
        Dim pQueryFilter As IQueryFilter = Nothing

        Dim strOutputName As String
        Dim pGeoProcessorSettings As IGeoProcessorSettings
        Dim ET_Message As String = String.Empty

        Try
            ' The core engine is created on first use and shared through WindowInterop, like the
            ' generator form used for licensing.
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_Core
            'Read the inputs
            [paramArray] = paramvalues
            ETGPParam = [paramArray].Element(0)
            pGPval = ETGPParam.Value
            ' A parameter may hold a variable instead of a direct value; unpacking resolves it
            ' before decoding, and the same step repeats for each parameter.
            If TypeOf pGPval Is IGPVariable Then
                pGPval = MyGPutils.UnpackGPValue(pGPval)
            End If
            MyGPutils.DecodeFeatureLayer(pGPval, pOutputFeat, pQueryFilter)

            ETGPParam = [paramArray].Element(1)
            pGPval = ETGPParam.Value
            If TypeOf pGPval Is IGPVariable Then
                pGPval = MyGPutils.UnpackGPValue(pGPval)
            End If

            ' A TIN dataset is opened only when it exists, a TIN layer yields its dataset, and any
            ' other type stops with an error; the Nothing check below catches a TIN that does not
            ' exist.
            Select Case pGPval.DataType.Name
                Case ET_Functions_GPTinType
                    If MyGPutils.Exists(pGPval) Then pInputTin1 = MyGPutils.OpenDataset(pGPval)
                Case ET_Functions_GPTinLayerType
                    pInputTin1 = CType(MyGPutils.DecodeLayer(pGPval), ITinLayer).Dataset
                Case Else
                    message.AddError(2, ETGPParam.Name & ET_Functions_InputMustBeATin)
                    Exit Sub
            End Select
            If pInputTin1 Is Nothing Then
                message.AddError(2, ETGPParam.Name & ET_Functions_InputMustBeATin)
                Exit Sub
            End If

            ETGPParam = [paramArray].Element(2)
            pGPval = ETGPParam.Value
            If TypeOf pGPval Is IGPVariable Then
                pGPval = MyGPutils.UnpackGPValue(pGPval)
            End If

            strOutputName = pGPval.GetAsText

            ' The environment manager is read as geoprocessor settings to get the OverwriteOutput
            ' flag.
            pGeoProcessorSettings = envMgr
            ' An existing output is deleted with a warning when overwriting is on; otherwise the
            ' tool stops with an error before the engine runs.
            If MyGPutils.Exists(pGPval) Then
                If pGeoProcessorSettings.OverwriteOutput = True Then
                    message.AddWarning(strOutputName & ET_Functions_Overwriting)
                    MyGPutils.Delete(pGPval)
                Else
                    message.AddError(2, strOutputName & ET_Functions_AlreadyExists)
                    Exit Sub
                End If
            End If

            ' The message text is cleared before the call; whatever the engine leaves in it is
            ' appended to the error if the result is Nothing.
            ET_Message = String.Empty
            ' Run the conversion
            Call LogFile.ET_WriteLogEntry(ET_LogCalled, IGPFunction_DisplayName, True)
            ' The engine receives the input feature class, the TIN and the output path as text,
            ' and returns the created feature class or Nothing.
            pOutputFeat1 = WindowInterop.CoreEngine.PolygonToMultipatchEsriTin(pOutputFeat, pInputTin1, strOutputName, ET_Message)

            ' A Nothing result is the only failure signal from the engine; the tool then reports
            ' an error and logs the module entry.
            If pOutputFeat1 Is Nothing Then
                message.AddError(2, ET_GPError & IGPFunction_DisplayName & ET_Message)
                ' Write Log File
                Call LogFile.ET_WriteLogEntry(ET_Functions_Module, IGPFunction_DisplayName, True)
                Call LogFile.ET_WriteLogEntry(ET_LogTitle, ET_LogError, False)
                Exit Sub
            Else
                Call LogFile.ET_WriteLogEntry(ET_LogDone, IGPFunction_DisplayName, True)
                ' Both outcomes end with the same title entry, written after either the done or
                ' the module entry.
                Call LogFile.ET_WriteLogEntry(ET_LogTitle, ET_LogError, False)
            End If

        Catch
            ' Any exception during execution becomes one error combining the display name, the
            ' execute text and Err.Description.
            message.AddError(2, IGPFunction_DisplayName & ET_ErrExecute & Err.Description)
        End Try
    End Sub
    '----------------------------------------------------------------------------------\
End Class
