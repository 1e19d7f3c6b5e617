' Defines a geoprocessing tool that turns a polygon feature layer carrying Z values into an output
' feature class of slope results, reported in degrees or percent and grouped by class breaks.
' ParameterInfo fixes the order of four parameters: input layer, output feature class, slope units
' and an optional class-breaks text file. Validate and Execute both address parameters by that
' position. Validate checks that the input has Z and builds the output schema. Execute unpacks the
' same four values in order, handles an existing output, chooses class breaks, and hands the work
' to WindowInterop.CoreEngine.SlopeFromETTin with log entries before and after.
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports App

Public Class ETS_GPSlopeFromPolygonZTIN
    Implements ESRI.ArcGIS.geoprocessing.IGPFunction

    Private v_Value As IGPValue
    Private v_ParamInfo As esriSystem.IArray
    ''' <summary>
    ''' A single utilities instance serves both Validate and Execute for unpacking, decoding,
    ''' existence checks and deletion; v_Value above is likewise shared scratch state that each step
    ''' overwrites with the parameter it is reading.
    ''' </summary>
    Private v_GPUtilities As ESRI.ArcGIS.geoprocessing.GPUtilities = New ESRI.ArcGIS.geoprocessing.GPUtilities

#Region "IGPFunction Interface Implementations"
    Private ReadOnly Property DisplayName() As String Implements geoprocessing.IGPFunction.DisplayName
        Get
            Return et_Resources.et_GPFunctions(4)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As esriSystem.IName Implements geoprocessing.IGPFunction.FullName
        Get
            Return CType(NameFactory.bd(40), esriSystem.IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements geoprocessing.IGPFunction.HelpContext
        Get
            Return 5030
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements geoprocessing.IGPFunction.HelpFile
        Get
            Return My.Application.Info.DirectoryPath & et_Resources.et_HelpFile
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements geoprocessing.IGPFunction.MetadataFile
        Get
            Return et_Resources.et_GPFunctions(24)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements geoprocessing.IGPFunction.Name
        Get
            Return et_Resources.et_GPFunctions(3)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As esriSystem.UID Implements geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As geoprocessing.IGPParameter) As Object Implements geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements geoprocessing.IGPFunction.IsLicensed
        ' The generator form is created lazily and kept on WindowInterop, so later tools reuse it;
        ' the licence message and tool name it returns are not used, and only the Boolean result
        ' decides licensing.
        If WindowInterop.GeneratorForm Is Nothing Then
            WindowInterop.GeneratorForm = New ETS30_100.STE_GenFR
        End If

        Dim strLicMessage As String = String.Empty
        Dim strToolName As String = String.Empty

        If WindowInterop.GeneratorForm.IsLicensed(strLicMessage, strToolName) Then
            Return True
        End If
        Return False
    End Function

    Private ReadOnly Property ParameterInfo() As esriSystem.IArray Implements geoprocessing.IGPFunction.ParameterInfo
        Get
            ' The parameters are added in a fixed order, and that position is the index Validate's
            ' Select Case and Execute's Element calls depend on, so reordering here means changing
            ' both methods.
            Try
                Dim pParamList As esriSystem.IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim pParameter As IGPParameterEdit

                pParameter = New GPParameter
                Dim pFeatDomain As IGPFeatureClassDomain
                pFeatDomain = New GPFeatureClassDomain
                ' Restricting the domain to polygons means only polygon layers are accepted as
                ' input.
                pFeatDomain.AddType(esriGeometryType.esriGeometryPolygon)
                pParameter.DataType = New GPFeatureLayerType
                pParameter.Domain = pFeatDomain
                pParameter.Value = New GPFeatureLayer
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = et_Resources.Tool_Param2
                pParameter.Name = "input_build_features"
                pParameter.Enabled = True
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamList.Add(pParameter)

                pParameter = New GPParameter
                pParameter.DataType = New DEFeatureClassType
                pParameter.Value = New DEFeatureClass
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParameter.DisplayName = et_Resources.Tool_Param3
                pParameter.Enabled = True
                pParameter.Name = "out_feature_class"
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamList.Add(pParameter)

                pParameter = New GPParameter
                pParameter.DataType = New GPStringType
                pParameter.Value = New GPString
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = et_Resources.Tool_Param5
                pParameter.Name = "OutSlopeUnits"
                pParameter.Enabled = True
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                Dim pSUNDomain As IGPCodedValueDomain
                pSUNDomain = New GPCodedValueDomain
                ' Each coded value uses the same resource string as both code and display name, so
                ' Execute can compare the chosen text directly with Chc_Degree.
                pSUNDomain.AddStringCode(et_Resources.Chc_Degree, et_Resources.Chc_Degree)
                pSUNDomain.AddStringCode(et_Resources.Chc_Percent, et_Resources.Chc_Percent)
                pParameter.Domain = pSUNDomain
                pParamList.Add(pParameter)

                pParameter = New GPParameter
                pParameter.DataType = New ESRI.ArcGIS.DataSourcesFile.DETextFileType
                pParameter.Value = New ESRI.ArcGIS.DataSourcesFile.DETextFile
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = et_Resources.Tool_Param6
                ' The name and display name come from the same resource string, unlike the other
                ' parameters, which use fixed internal names.
                pParameter.Name = et_Resources.Tool_Param6
                pParameter.Enabled = True
                ' Only this parameter is optional; when it is left blank, Execute falls back to
                ' the default class breaks.
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pParamList.Add(pParameter)

                Return pParamList
            Catch
                Return Nothing
            End Try

        End Get

    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As geoprocessing.IGPEnvironmentManager) As geodatabase.IGPMessages Implements geoprocessing.IGPFunction.Validate
        Dim strFClassName As String = String.Empty
        Dim ipFClass As ESRI.ArcGIS.geodatabase.IFeatureClass = Nothing
        Dim ipGPMessages As ESRI.ArcGIS.geodatabase.IGPMessages = New ESRI.ArcGIS.geodatabase.GPMessages


        Try
            ' The parameter definitions are built once and cached, so repeated validation calls
            ' reuse the same array.
            If v_ParamInfo Is Nothing Then
                v_ParamInfo = ParameterInfo
            End If

            'update parameters
            ipGPMessages = v_GPUtilities.InternalValidate(v_ParamInfo, paramvalues, updateValues, True, envMgr)


            Dim iParam As Integer
            Dim pParam As IGPParameter
            Dim pValue As IGPParameter
            ' The generic validation runs first; the per-parameter checks below can only replace
            ' or add errors in the messages it returned.
            For iParam = 0 To v_ParamInfo.Count - 1 Step 1
                pParam = v_ParamInfo.Element(iParam)
                pValue = paramvalues.Element(iParam)
                v_Value = v_GPUtilities.UnpackGPValue(pValue)
                Dim errMessage As IGPMessage = ipGPMessages.GetMessage(iParam)

                ' Empty values are skipped, so the Z check and the schema building run only after
                ' the user has supplied a value.
                If Not v_Value.IsEmpty Then
                    Select Case iParam
                        Case 0
                            ' The Z check needs the data to exist, because DecodeFeatureLayer has
                            ' to open the feature class.
                            If v_GPUtilities.Exists(v_Value) Then

                                strFClassName = v_Value.GetAsText

                                ' Paths containing the InsertGDBPath marker are converted and
                                ' written back into the value before the layer is decoded.
                                If strFClassName.Contains(et_Resources.InsertGDBPath) Then
                                    strFClassName = FileTypeResolver.ETG_ConvertPathToETSFormat(strFClassName)
                                    Dim ogpval As IGPMessage = v_Value.SetAsText(strFClassName)
                                End If

                                Dim pQueryFilter As IQueryFilter = Nothing
                                v_GPUtilities.DecodeFeatureLayer(v_Value, ipFClass, pQueryFilter)

                                ' A layer without Z values gets an error that replaces the message
                                ' for this parameter, and Exit For stops the loop, so the output
                                ' schema is not built on this pass.
                                If SpatialFunctions.ET_FCHasZ(ipFClass) = False Then
                                    ipGPMessages.ReplaceError(iParam, 2, pParam.DisplayName & et_Resources.Mess012)
                                    Exit For
                                End If
                            End If
                        Case 1
                            Dim strOutputFC As String

                            strOutputFC = v_Value.GetAsText
                            If strOutputFC.Contains(et_Resources.InsertGDBPath) Then
                                strOutputFC = FileTypeResolver.ETG_ConvertPathToETSFormat(strOutputFC)
                            End If

                            ' If no parent path can be taken from the output name, the schema step
                            ' is skipped for this pass without adding an error.
                            Dim strOutPath As String = FileTypeResolver.ET_GP_GetParentPath(strOutputFC)

                            If strOutPath = String.Empty Then
                                Continue For
                            End If

                            ' Create the output fields
                            Dim pOutFields As IFields = Nothing
                            Dim pOutFieldsEdit As IFieldsEdit
                            Dim pOutFieldEdit As IFieldEdit
                            Dim pClone As esriSystem.IClone

                            Dim pValueF1 As IGPValue

                            ' The field collection starts empty, so the FindField lookup returns
                            ' -1 and the Area3D field is always added as a string field.
                            pOutFields = New Fields
                            pOutFieldsEdit = CType(pOutFields, IFieldsEdit)

                            Dim lIndex As Long
                            lIndex = pOutFieldsEdit.FindField(et_Resources.DEM_BuildFC_Field_Area3D)
                            If lIndex = -1 Then
                                pOutFieldEdit = New Field
                                pOutFieldEdit.Name = et_Resources.DEM_BuildFC_Field_Area3D
                                pOutFieldEdit.Type = esriFieldType.esriFieldTypeString
                                pOutFieldsEdit.AddField(CType(pOutFieldEdit, IField))
                            End If

                            ' Output schema
                            pClone = CType(v_Value, esriSystem.IClone)
                            ' A clone is edited rather than the user's value, and the result is
                            ' packed back into the parameter so the tool dialog and model builder
                            ' can show the output schema.
                            pValueF1 = CType(pClone.Clone, IGPValue)
                            Dim pOutputDataEdit As IDEFeatureClass
                            Dim pOutputData As IDETable

                            pOutputDataEdit = CType(pValueF1, IDEFeatureClass)
                            ' The output schema is declared with point geometry and contains only
                            ' the one field built above.
                            pOutputDataEdit.ShapeType = esriGeometryType.esriGeometryPoint
                            pOutputData = CType(pOutputDataEdit, IDETable)
                            pOutputData.Fields = pOutFieldsEdit
                            pValueF1 = CType(pOutputData, IGPValue)

                            v_GPUtilities.PackGPValue(pValueF1, pValue)
                    End Select
                End If

            Next iParam

            Return ipGPMessages
        Catch
            ' Any exception during validation is turned into an error message that includes
            ' Err.Description, instead of being thrown back to the geoprocessing framework.
            ipGPMessages.AddError(2, String.Format(et_Resources.Mess059, Err.Description))
            Return ipGPMessages
        End Try

    End Function

    ''' <summary>
    ''' Reads the parameters in the order ParameterInfo defined them and writes progress and
    ''' failures to both the GP messages and the log file.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As esriSystem.IArray, ByVal trackcancel As esriSystem.ITrackCancel, ByVal envMgr As geoprocessing.IGPEnvironmentManager, ByVal message As geodatabase.IGPMessages) Implements geoprocessing.IGPFunction.Execute

        Dim iFClass As IFeatureClass = Nothing

        Try

            ' The core engine is created lazily and kept on WindowInterop, in the same way as the
            ' generator form in IsLicensed.
            If WindowInterop.CoreEngine Is Nothing Then
                WindowInterop.CoreEngine = New ETS30_100.ETS_Core
            End If

            Dim pParam As IGPParameter

            Dim ipFClass As ESRI.ArcGIS.geodatabase.IFeatureClass = Nothing
            pParam = paramvalues.Element(0)
            v_Value = pParam.Value
            ' A value may arrive wrapped as a variable, for example from a model, so it is
            ' unpacked to the real value before use; each parameter below does the same.
            If TypeOf v_Value Is IGPVariable Then
                v_Value = v_GPUtilities.UnpackGPValue(v_Value)
            End If
            Dim pQueryFilter As IQueryFilter = Nothing
            ' DecodeFeatureLayer fills ipFClass with the feature class behind the input layer; the
            ' query filter it returns is not passed on.
            v_GPUtilities.DecodeFeatureLayer(v_Value, ipFClass, pQueryFilter)


            pParam = paramvalues.Element(1)
            v_Value = pParam.Value
            If TypeOf v_Value Is IGPVariable Then
                v_Value = v_GPUtilities.UnpackGPValue(v_Value)
            End If

            Dim strOutFClass As String = v_Value.GetAsText

            Dim ipGPSettings As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)
            ' An existing output is deleted only when the overwrite-output setting is on;
            ' otherwise an error is added and the run stops.
            If v_GPUtilities.Exists(v_Value) Then
                If ipGPSettings.OverwriteOutput Then 'overwrite output
                    message.AddWarning(strOutFClass & et_Resources.Mess014)
                    v_GPUtilities.Delete(v_Value)
                Else
                    message.AddError(2, strOutFClass & et_Resources.Mess015)
                    Exit Sub
                End If

            End If

            Dim strSlopeMode As String

            pParam = paramvalues.Element(2)
            v_Value = pParam.Value
            If TypeOf v_Value Is IGPVariable Then
                v_Value = v_GPUtilities.UnpackGPValue(v_Value)
            End If

            strSlopeMode = v_Value.GetAsText
            Dim blnSlopePercent As Boolean
            ' Only an exact match with the degree choice gives degrees; any other text, including
            ' a blank value, selects percent. For example, choosing Chc_Percent sets
            ' blnSlopePercent to True.
            If strSlopeMode = et_Resources.Chc_Degree Then
                blnSlopePercent = False
            Else
                blnSlopePercent = True
            End If



            pParam = paramvalues.Element(3)
            v_Value = pParam.Value
            If TypeOf v_Value Is IGPVariable Then
                v_Value = v_GPUtilities.UnpackGPValue(v_Value)
            End If

            Dim inClassBreaksFile As String = v_Value.GetAsText

            Dim strPath As String

            Dim vClassbreaks As Object

            ' A path of only spaces counts as no file, and a file whose class breaks cannot be
            ' read also falls back to the defaults, so vClassbreaks always reaches the engine set.
            If Len(Trim(inClassBreaksFile)) > 0 Then
                vClassbreaks = ClassBreaksHelper.ET_GetClassBreaks(inClassBreaksFile, blnSlopePercent)
                If vClassbreaks Is Nothing Then
                    vClassbreaks = ClassBreaksHelper.ET_GetDefaultClassBreaks(blnSlopePercent)
                End If
            Else
                vClassbreaks = ClassBreaksHelper.ET_GetDefaultClassBreaks(blnSlopePercent)
            End If

            ' strPath starts empty and is added to the end of the error message if the engine
            ' returns no feature class.
            strPath = String.Empty

            ' The start entry is written only after the inputs are resolved, so an early exit for
            ' an existing output leaves nothing in the log.
            LogFile.ET_WriteLogEntry(et_Resources.Log_NewLogEntry, Me.DisplayName, True)

            ' The engine receives the decoded input feature class, the output name as text, the
            ' class breaks and the unit flag, and returns the created feature class or Nothing on
            ' failure.
            Dim ipOutputFC As IFeatureClass = WindowInterop.CoreEngine.SlopeFromETTin(ipFClass, strOutFClass, vClassbreaks, blnSlopePercent, strPath)

            ' When the result is Nothing, an error is reported, the failure is logged and the log
            ' border is closed before returning.
            If ipOutputFC Is Nothing Then
                message.AddError(2, et_Resources.Mess055 & DisplayName & strPath)
                LogFile.ET_WriteLogEntry(et_Resources.Mess056, DisplayName, True)
                LogFile.ET_WriteLogEntry(et_Resources.Gen_Blank, et_Resources.Gen_LogBoarder, False)
                Return
            End If

            LogFile.ET_WriteLogEntry(et_Resources.Mess057, DisplayName, True)


            LogFile.ET_WriteLogEntry(et_Resources.Gen_Blank, et_Resources.Gen_LogBoarder, False)

        Catch
            ' An exception reaches this point without the closing log border being written, so the
            ' log entry started above stays open.
            message.AddError(2, DisplayName & et_Resources.Mess058 & Err.Description)
        End Try

    End Sub
#End Region

End Class
