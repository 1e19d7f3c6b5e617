' Exposes a peaks-and-sinks operation as an ArcGIS geoprocessing tool. It reads a Z-enabled
' polygon layer and writes a point feature class through the shared core engine. ParameterInfo
' defines four parameters by position: input layer, output feature class, flat-as-peak flag and
' add-to-map flag. Validate and Execute read them by those same indexes, so reordering one means
' changing all three. Validate checks the input for Z values and shapes the output's schema
' description. Execute unpacks the values, deals with an existing output and calls the engine.
Imports App
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

Public Class ETS_GPPeaksAndSinksPolygonZTIN
    Implements IGPFunction

    ''' <summary>
    ''' Scratch holder for whichever parameter value is being unpacked. It is reused across loop
    ''' iterations and between Validate and Execute, so its content only means something right after
    ''' it is assigned.
    ''' </summary>
    Private pEnumGPValue As IGPValue
    ''' <summary>
    ''' Parameter array shared by Validate and Execute. Validate fills it lazily from ParameterInfo,
    ''' and Execute overwrites it with the runtime values.
    ''' </summary>
    Private parameters As IArray

    '****Geoprocessing interface implementation****
    Private pGPUtilities As GPUtilities = New GPUtilities

    ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ET_Description.GP_PeaksAndSinksFromLinesZTIN_DispName
        End Get
    End Property

    ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return NameFactory.bd(19)
        End Get
    End Property

    ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 6140
        End Get
    End Property

    ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            Return My.Application.Info.DirectoryPath & ET_Description.OnlineHelp_DLL_File
        End Get
    End Property

    ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ET_Description.GP_PeaksAndSinksFromLinesZTIN_MetadataFile
        End Get
    End Property

    ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ET_Description.GP_PeaksAndSinksFromLinesZTIN_Name
        End Get
    End Property

    ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' The generator form is created on first use, so any tool can trigger the license check.
        If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New ETS30_100.STE_GenFR

        Dim errorMsg As String = String.Empty
        Dim ExceptionMsg As String = String.Empty

        ' The error and exception texts the check fills are discarded here, so a failed check only
        ' yields False.
        If WindowInterop.GeneratorForm.IsLicensed(errorMsg, ExceptionMsg) = True Then
            Return True
        Else
            Return False
        End If
    End Function

    ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                ' A fresh array is built on each read, and any exception while building it yields
                ' Nothing instead of propagating.
                Dim [paramArray] As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim param As IGPParameterEdit = New GPParameter

                Dim featureLayerDom As IGPFeatureClassDomain = New GPFeatureClassDomain
                ' Restricting the domain to polygons lets the framework reject other geometry
                ' types before Validate's own Z check runs.
                featureLayerDom.AddType(esriGeometryType.esriGeometryPolygon)
                param.DataType = New GPFeatureLayerType
                param.Domain = featureLayerDom
                param.Value = New GPFeatureLayer
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = ET_Description.Param_Input_Layer
                param.Name = ET_Description.GP_Peaks_and_Sinks_Param_Name_InputFCPoint
                param.Enabled = True
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(param)

                param = New GPParameter
                ' The output is a data-element feature class whose schema Validate fills in under
                ' case 1, before the tool runs.
                param.DataType = New DEFeatureClassType
                param.Value = New DEFeatureClass
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                param.DisplayName = ET_Description.Param_Output_Feature_Class
                param.Enabled = True
                param.Name = ET_Description.GP_Peaks_and_Sinks_Param_Name_Out
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(param)

                param = New GPParameter
                param.DataType = New GPBooleanType
                param.Value = New GPBoolean
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = ET_Description.Param_Peaks_And_Sinks_Treat_Flat_As_Peak
                param.Enabled = True
                param.Name = ET_Description.GP_Peaks_and_Sinks_Param_Name_ThreeD
                param.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                [paramArray].Add(param)

                param = New GPParameter
                param.DataType = New GPBooleanType
                param.Value = New GPBoolean
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = ET_Description.Param_Add_To_Map
                param.Enabled = True
                param.Name = ET_Description.GP_Param_Name_Add_ToMap

                param.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                [paramArray].Add(param)

                Return [paramArray]
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim inputFCPoint As IFeatureClass = Nothing
        Dim outFCName As String = ""

        Dim returnMessages As IGPMessages = New GPMessages
        Dim errorMessages As IGPMessages
        Try
            ' The cached array is reused on later calls. If ParameterInfo returned Nothing,
            ' parameters.Count below throws and control lands in the Catch.
            If parameters Is Nothing Then parameters = ParameterInfo() ' Get the tool's parameter array

            ' The loop below reads GetMessage(i) and calls ReplaceError(i, ...) with the parameter
            ' index. It therefore relies on the returned messages being indexed like the
            ' parameters.
            returnMessages = pGPUtilities.InternalValidate(parameters, paramvalues, updateValues, True, envMgr)

            Dim i As Integer

            For i = 0 To parameters.Count - 1
                Dim param As IGPParameter = parameters.Element(i)
                Dim paramvar As IGPParameter = paramvalues.Element(i)
                pEnumGPValue = pGPUtilities.UnpackGPValue(paramvar)
                Dim updateMessage As IGPMessage = returnMessages.GetMessage(i)
                ' Empty values skip the custom checks and keep whatever message InternalValidate
                ' already gave them.
                If pEnumGPValue.IsEmpty Then Continue For ' Do not validate empty values
                Select Case i
                    Case 0
                        If pGPUtilities.Exists(pEnumGPValue) Then
                            Dim valString As String = pEnumGPValue.GetAsText()
                            ' Text containing the data-element divider is cut down to its leaf
                            ' name and written back into the value, so the decode below works on
                            ' the plain name.
                            If valString.Contains(ETGlobals.esriDETextDiv) Then
                                valString = FileTypeResolver.ET_GetLeafName(valString)
                                'Update the value with new value (this is needed for the script to work
                                updateMessage = pEnumGPValue.SetAsText(valString)
                            End If
                            pGPUtilities.DecodeFeatureLayer(pEnumGPValue, inputFCPoint, Nothing)
                            ' If the decoded input has no Z, the first parameter's message becomes
                            ' a severity 2 error. Exit For then ends the loop, so the output
                            ' schema is not built in that pass.
                            If SpatialFunctions.ET_FCHasZ(inputFCPoint) = False Then 'limit to features with Z values.
                                returnMessages.ReplaceError(i, 2, param.DisplayName & ET_Description.GP_Error_NoZ)
                                Exit For
                            End If
                        End If
                    Case 1
                        Dim valString As String = pEnumGPValue.GetAsText()
                        If valString.Contains(ETGlobals.esriDETextDiv) Then
                            valString = FileTypeResolver.ET_GetLeafName(valString)
                        End If
                        Dim fCName As String = FileTypeResolver.ET_GetFeatureClassNameFromPath(valString)
                        ' An output path that yields no feature class name is left as
                        ' InternalValidate judged it, with no schema built.
                        If fCName = String.Empty Then
                            Continue For
                        End If

                        Dim fieldsEdit As IFieldsEdit = Nothing
                        ' The Fields collection is new and empty on each call, so FindField
                        ' returns -1 and the Z string field is added every time. The described
                        ' output therefore carries only that one field.
                        Dim fields As IFields = New Fields
                        If Not fields Is Nothing Then
                            fieldsEdit = fields
                        End If
                        Dim fieldIndex As Long = fieldsEdit.FindField(ET_Description.GP_Common_VertexZ_Field)
                        If fieldIndex = -1 Then
                            Dim newField As IFieldEdit = New Field
                            newField.Name = ET_Description.GP_Common_VertexZ_Field
                            newField.Type = esriFieldType.esriFieldTypeString
                            fieldsEdit.AddField(newField)
                        End If

                        ' The schema edits go onto a clone of the value, and PackGPValue writes
                        ' the clone back into the parameter.
                        Dim cloneName As IClone = DirectCast(pEnumGPValue, IClone)
                        Dim deFCName As IGPValue = DirectCast(cloneName.Clone, IGPValue)
                        Dim deFeatureClass As IDEFeatureClass = DirectCast(deFCName, IDEFeatureClass)
                        ' The output is described as points although the input layer holds
                        ' polygons.
                        deFeatureClass.ShapeType = esriGeometryType.esriGeometryPoint
                        Dim deTable As IDETable = deFeatureClass
                        deTable.Fields = fieldsEdit
                        deFCName = deTable

                        pGPUtilities.PackGPValue(deFCName, paramvar)


                    ' The two boolean parameters need no checks beyond InternalValidate.
                    Case 2
                    Case 3
                End Select
            Next i
            errorMessages = returnMessages
        Catch ex As Exception
            ' Any exception adds a general error built from Err.Description, and the messages
            ' gathered so far stay in the returned set.
            returnMessages.AddError(2, ET_Description.GP_GeneralInternalError & Err.Description & ET_Description.GP_GeneralInternalError2)
            errorMessages = returnMessages
        End Try

        Return errorMessages
    End Function

    Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim firstParam As IGPParameter
        Dim userCancelled As IGPBoolean

        Dim inputFCPoint As IFeatureClass = Nothing
        Dim outFCPoint As IFeatureClass = Nothing
        Dim inputFCName As String = ET_Description.GP_Common_Polygons
        Dim outFCName As String
        Dim treatFlatAsAPeak As Boolean
        Dim addXY As Boolean
        Dim duplicateFC As IFeatureClass = Nothing

        Try
            ' The core engine is created lazily and shared through WindowInterop.
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_Core
            ' From here on, parameters holds runtime values rather than definitions. A later
            ' Validate will reuse this array as its reference, because it is no longer Nothing.
            parameters = paramvalues

            firstParam = parameters.Element(0)
            pEnumGPValue = firstParam.Value
            ' Values bound to model variables are unpacked before use, and the same pattern
            ' repeats for each of the four indexes.
            If TypeOf (pEnumGPValue) Is IGPVariable Then
                pEnumGPValue = pGPUtilities.UnpackGPValue(pEnumGPValue)
            End If
            ' Fills inputFCPoint, which is handed to the engine unchanged.
            pGPUtilities.DecodeFeatureLayer(pEnumGPValue, inputFCPoint, Nothing)

            firstParam = parameters.Element(1)
            pEnumGPValue = firstParam.Value
            If TypeOf (pEnumGPValue) Is IGPVariable Then
                pEnumGPValue = pGPUtilities.UnpackGPValue(pEnumGPValue)
            End If
            outFCName = pEnumGPValue.GetAsText
            Dim settings As IGeoProcessorSettings = envMgr
            ' If the output already exists and overwrite is on, a warning is added and the
            ' existing data is deleted before the run. Otherwise an error is added and the engine
            ' is never called.
            If pGPUtilities.Exists(pEnumGPValue) = True Then
                If settings.OverwriteOutput = True Then
                    message.AddWarning(outFCName & ET_Description.GP_Warning_Overwrite)
                    pGPUtilities.Delete(pEnumGPValue)
                Else
                    message.AddError(2, outFCName & ET_Description.GP_Error_FC_Exists)
                    Exit Sub
                End If
            End If

            firstParam = parameters.Element(2)
            pEnumGPValue = firstParam.Value
            If TypeOf (pEnumGPValue) Is IGPVariable Then
                pEnumGPValue = pGPUtilities.UnpackGPValue(pEnumGPValue)
            End If
            ' Each boolean parameter is cast through IGPBoolean. A value of another type fails the
            ' cast and reaches the Catch.
            userCancelled = pEnumGPValue
            treatFlatAsAPeak = userCancelled.Value

            firstParam = parameters.Element(3)
            pEnumGPValue = firstParam.Value
            If TypeOf (pEnumGPValue) Is IGPVariable Then
                pEnumGPValue = pGPUtilities.UnpackGPValue(pEnumGPValue)
            End If
            userCancelled = pEnumGPValue
            ' The fourth parameter is the add-to-map option; the engine's add-XY flag stays off.
            addXY = userCancelled.Value

            ' The engine fills this text with its own message, and it is reported only when the
            ' engine returns Nothing.
            Dim message_not_used As String = String.Empty

            LogFile.ET_WriteLogEntry(ET_Description.DebugMode_RunningProcess, DisplayName, True)
            ' The engine receives the input feature class, the output name text and the flat flag,
            ' with the fourth argument fixed at False.
            outFCPoint = WindowInterop.CoreEngine.PeaksAndSinksFromETTin(inputFCPoint, outFCName, treatFlatAsAPeak, False, message_not_used)

            ' Nothing from the engine means failure. A severity 2 error carrying the engine's text
            ' is added, the error header and path are logged, and the method exits.
            If outFCPoint Is Nothing Then
                message.AddError(2, ET_Description.GP_ToolProblemFatalError & DisplayName & message_not_used)
                LogFile.ET_WriteLogEntry(ET_Description.DebugMode_ERRORheader, DisplayName, True)
                LogFile.ET_WriteLogEntry(ET_Description.DebugMode_PathText, ET_Description.DebugMode_PathGP, False)
                Exit Sub
            End If

            ' The success path logs the short pass header and the geoprocessing path entry.
            LogFile.ET_WriteLogEntry(ET_Description.DebugMode_PassedheaderShort, DisplayName, True)
            LogFile.ET_WriteLogEntry(ET_Description.DebugMode_PathText, ET_Description.DebugMode_PathGP, False)

        Catch ex As Exception
            ' An unexpected exception becomes a single error built from Err.Description, and no
            ' log entry is written on this path.
            message.AddError(2, DisplayName & ET_Description.GP_GeneralAdditionalError & Err.Description)
        End Try
    End Sub
End Class
