' Defines a geoprocessing tool that builds a multipatch feature class from input polygon features
' and a second, Z-enabled polygon layer used as the surface. The framework reads ParameterInfo to
' get three parameters: input polygons, surface and output. Validate and Execute both index those
' parameters by position 0, 1 and 2. Validate rewrites paths into the engine's format, requires Z
' values on the surface and derives the output schema from the input layer's fields. Execute
' decodes the same three values, applies the overwrite setting to an existing output, logs the run
' and hands the conversion to the shared core engine.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports System.Runtime.InteropServices.Marshal
Imports ESRI.ArcGIS.Geometry
Imports App


Public Class ETS_GPPolygonToMultipatchPolygonZTIN : Implements IGPFunction
    ''' <summary>
    ''' Scratch value reused by Validate and Execute: it holds whichever parameter is currently
    ''' unpacked and is overwritten at each step, so it carries no meaning between calls.
    ''' </summary>
    Private m_paramvalues As IGPValue
    ''' <summary>
    ''' Parameter definitions, built once from ParameterInfo on the first Validate call and reused
    ''' afterwards; their order must match the runtime values array element by element.
    ''' </summary>
    Private argValArr As IArray
    Private m_GPUtilities As GPUtilities = New GPUtilities

    ''' <summary>
    ''' Caption shown in the tool dialog, also reused by Execute in log entries and error messages.
    ''' </summary>
    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "Extrude Polygons to Multipatches ZTIN"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' The function name object comes from the shared factory at index 26.
            Return CType(NameFactory.bd(26), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 5020
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is resolved next to the running assembly's directory, so it must be
            ' deployed alongside it.
            Return My.Application.Info.DirectoryPath + "\ET_2D3Dtools_Help.chm"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "conv_poly_mulitpatcg.xml"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "ET_GPPolygonToMultipatchZTIN"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returning Nothing leaves parameter rendering to the framework.
    ''' </summary>
    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Dim renderer As Object = Nothing
        Return renderer
    End Function

    ''' <summary>
    ''' The generator form is created lazily and shared through WindowInterop; the tool is licensed
    ''' exactly when its IsLicensed call returns True.
    ''' </summary>
    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New ETS30_100.STE_GenFRClass
        Dim productName As String = String.Empty
        Dim extensionName As String = String.Empty
        If CType(WindowInterop.GeneratorForm, ETS30_100.STE_GenFR).IsLicensed(productName, extensionName) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' The order of Add calls fixes the indexes used everywhere else: 0 is the input polygons, 1
    ''' the surface and 2 the output. Any exception while building them yields Nothing rather than a
    ''' partial array.
    ''' </summary>
    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                Dim paramArr As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim param As IGPParameterEdit
                Dim pFCDomain As IGPFeatureClassDomain

                ' Input and surface get separate domain objects, each limited to polygon geometry,
                ' so the dialog only offers polygon layers for both.
                param = New GPParameter

                pFCDomain = New GPFeatureClassDomain
                pFCDomain.AddType(esriGeometryType.esriGeometryPolygon)

                param.DataType = New GPFeatureLayerType
                param.Domain = CType(pFCDomain, IGPDomain)
                param.Value = New GPFeatureLayer
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = "Input Polygon Features"
                param.Name = "in_features"
                param.Enabled = True
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                paramArr.Add(param)

                param = New GPParameter

                pFCDomain = New GPFeatureClassDomain
                pFCDomain.AddType(esriGeometryType.esriGeometryPolygon)

                param.DataType = New GPFeatureLayerType
                param.Domain = CType(pFCDomain, IGPDomain)
                param.Value = New GPFeatureLayer
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = "Surface TIN"
                param.Name = "surface_features"
                param.Enabled = True
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                paramArr.Add(param)


                ' The output has no domain; its schema and shape type are filled in by Validate
                ' once the input is known.
                param = New GPParameter
                param.DataType = New DEFeatureClassType
                param.Value = CType(New DEFeatureClass, IGPValue)
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                param.DisplayName = "Output Multipatch Features"
                param.Enabled = True
                param.Name = "out_feature_class"
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                paramArr.Add(param)

                Return paramArr

            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Returns one message per parameter slot, and individual checks replace the slot's message
    ''' with an error. Most checks are skipped while a value is empty or does not exist, leaving the
    ''' framework's own message for that slot in place.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim idx As Integer
        Dim argFC As IFeatureClass = Nothing
        Dim msg As IGPMessage
        Dim msgs As IGPMessages = New GPMessages
        Dim param, argPrmtr As IGPParameter
        Dim argPath As String = String.Empty
        Dim q As Long

        Try
            ' The definitions are cached in the field so repeated validation calls do not rebuild
            ' them.
            If argValArr Is Nothing Then
                argValArr = CType(IGPFunction_ParameterInfo, IArray)
            End If
            'Use the Utilities interface to do internal validation. When all the FALSE flags are passed,
            'this operation just validates the schema of the parameters against the parameter infos. For
            'example, the number of parameters is correct, the data types are correct, the parameter
            'values are members of any value list, & so on.
            msgs = m_GPUtilities.InternalValidate(argValArr, paramvalues, updateValues, True, envMgr)

            ' Definitions and runtime values are paired by index, so paramvalues must hold at
            ' least as many elements as the definitions.
            For idx = 0 To argValArr.Count - 1
                param = CType(argValArr.Element(idx), IGPParameter)
                argPrmtr = CType(paramvalues.Element(idx), IGPParameter)
                m_paramvalues = m_GPUtilities.UnpackGPValue(argPrmtr) 'IGPValue
                msg = msgs.GetMessage(idx)
                ' Parameters the user has not filled yet get no custom checks.
                If m_paramvalues.IsEmpty Then Continue For

                Select Case idx
                    Case 0

                        ' For an input that does not exist, the framework's existence message from
                        ' InternalValidate stands and no decoding is tried.
                        If Not m_GPUtilities.Exists(m_paramvalues) Then Continue For

                        argPath = m_paramvalues.GetAsText
                        ' A path containing the marker string is converted and written back into
                        ' the parameter value, so later steps and Execute see the converted form;
                        ' the message returned by SetAsText is not inspected.
                        If argPath.Contains(StringTable.sw(28454)) Then
                            argPath = FileTypeResolver.ETG_ConvertPathToETSFormat(argPath)
                            Dim msg10 As IGPMessage = m_paramvalues.SetAsText(argPath)
                        End If

                        Dim queryFilter As IQueryFilter = Nothing
                        ' Decoding resolves the layer to its feature class in argFC; the query
                        ' filter is not used afterwards.
                        m_GPUtilities.DecodeFeatureLayer(m_paramvalues, argFC, queryFilter)
                    Case 1
                        If m_GPUtilities.Exists(m_paramvalues) = False Then Continue For

                        argPath = m_paramvalues.GetAsText
                        If argPath.Contains(StringTable.sw(28454)) Then
                            argPath = FileTypeResolver.ETG_ConvertPathToETSFormat(argPath)
                            Dim msg11 As IGPMessage = m_paramvalues.SetAsText(argPath)
                        End If

                        Dim queryFilter As IQueryFilter = Nothing
                        m_GPUtilities.DecodeFeatureLayer(m_paramvalues, argFC, queryFilter)
                        ' argFC is shared with case 0 and here always holds the surface class just
                        ' decoded, so the Z check applies to the surface only.
                        If SpatialFunctions.ET_FCHasZ(argFC) = False Then
                            msgs.ReplaceError(idx, 2, param.DisplayName & " feature class does not have a Z value")
                        End If
                        Continue For
                    Case 2
                        ' The converted output path is used only to read the class name; unlike
                        ' the inputs, it is not written back.
                        Dim path As String = m_paramvalues.GetAsText
                        If path.Contains(StringTable.sw(28454)) Then
                            path = FileTypeResolver.ETG_ConvertPathToETSFormat(path)
                        End If

                        Dim baseName As String = FileTypeResolver.ET_GetFeatureClassNameFromPath(path)
                        ' Without a class name no schema can be built yet, so the output is left
                        ' as entered.
                        If baseName = "" Then
                            Continue For
                        Else
                            ' The output schema is derived from the input polygons at index 0, not
                            ' from the surface.
                            Dim inputParam As IGPParameter = CType(paramvalues.Element(0), IGPParameter)

                            Dim val1 As IGPValue = m_GPUtilities.UnpackGPValue(inputParam)
                            If val1.IsEmpty() Then Continue For
                            Dim val2 As IDETable = m_GPUtilities.DecodeDETable(val1)

                            Dim FC3_FCT As IDEFeatureClass = CType(val2, IDEFeatureClass)
                            ' The input's field set is cloned so that adding fields below alters
                            ' only the output schema.
                            Dim fieldsEdit As IFieldsEdit = CType(CType(CType(val2.Fields, IFieldsEdit), IClone).Clone, IFieldsEdit)
                            Dim fields As IFields = Nothing

                            ' Only the two SDC class names get their extra field sets. Any other
                            ' name marks the output as an error and leaves the loop, so no later
                            ' checks run in this call.
                            Select Case baseName
                                Case "SDCSurveyPointLayer"
                                    fields = FileTypeResolver.Add_ET_SDCSP_Fields(CType(fieldsEdit, IFields))
                                Case "SDCSurveyLineLayer"
                                    fields = FileTypeResolver.Add_ET_SDCSL_Fields(CType(fieldsEdit, IFields))
                                Case Else
                                    msgs.ReplaceError(idx, 2, param.DisplayName & " feature class is not and SDC class")
                                    Exit For
                            End Select

                            ' If the helper returns Nothing, the cloned input fields are used
                            ' unchanged.
                            If fields IsNot Nothing Then
                                fieldsEdit = CType(fields, IFieldsEdit)
                            End If

                            ' FindField returns -1 when a field is absent, so each of the five
                            ' fields is added only once. Calling Validate again on a schema that
                            ' already has them adds no duplicates.
                            q = fieldsEdit.FindField("EngrSurfID")
                            If q = -1 Then
                                Dim myField11 As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                myField11.Name = "EngrSurfID"
                                myField11.Type = esriFieldType.esriFieldTypeDouble
                                fieldsEdit.AddField(myField11)
                            End If

                            q = fieldsEdit.FindField("BreakLineID")
                            If q = -1 Then
                                Dim myField11 As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                myField11.Name = "BreakLineID"
                                myField11.Type = esriFieldType.esriFieldTypeDouble
                                fieldsEdit.AddField(myField11)
                            End If


                            q = fieldsEdit.FindField("Flag_ET_Feature")
                            If q = -1 Then
                                Dim myField11 As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                myField11.Name = "Flag_ET_Feature"
                                myField11.Type = esriFieldType.esriFieldTypeDouble
                                fieldsEdit.AddField(myField11)
                            End If

                            q = fieldsEdit.FindField("ID_Point")
                            If q = -1 Then
                                Dim myField11 As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                myField11.Name = "ID_Point"
                                myField11.Type = esriFieldType.esriFieldTypeDouble
                                fieldsEdit.AddField(myField11)
                            End If

                            q = fieldsEdit.FindField(StringTable.sw(29930))
                            If q = -1 Then
                                Dim myField11 As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                myField11.Name = StringTable.sw(29930)
                                myField11.Type = esriFieldType.esriFieldTypeDouble
                                fieldsEdit.AddField(myField11)
                            End If

                            ' The output value is cloned before changing it, then given multipatch
                            ' geometry and the prepared fields.
                            Dim fc5 As IClone = CType(m_paramvalues, IClone)
                            Dim fc6 As IGPValue = CType(fc5.Clone, IGPValue)
                            Dim fc7 As IDEFeatureClass = CType(fc6, IDEFeatureClass)


                            fc7.ShapeType = esriGeometryType.esriGeometryMultiPatch

                            Dim FC3_edit As IDETable = CType(fc7, IDETable)


                            FC3_edit.Fields = CType(fieldsEdit, IFields)

                            ' Packing the edited clone back into the runtime parameter is what
                            ' lets the framework show the predicted output schema.
                            m_GPUtilities.PackGPValue(CType(FC3_edit, IGPValue), argPrmtr)

                        End If

                End Select

            Next

            Return msgs

        Catch
            ' Any exception inside validation becomes an error message in the returned list
            ' instead of propagating to the framework.
            msgs.AddError(2, "Unhandled error: " & Err.Description & " - Contact Northwind Support")
            Return msgs

        End Try
    End Function

    ''' <summary>
    ''' Failures are reported through the message object rather than thrown. An existing output
    ''' without overwrite, a Nothing result from the core engine and any exception each add an error
    ''' and end the run.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim inFeatureClass As IFeatureClass = Nothing
        Dim inSurfaceFC As ITin = Nothing
        Dim outFeatureClass As IFeatureClass
        Dim exg_FC As IFeatureClass = Nothing

        Dim param As IGPParameter
        Try

            ' The core engine is created once and kept in WindowInterop for later runs.
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass

            ' From here on the local argValArr holds the runtime values. The definitions cached by
            ' Validate stay in the field.
            Dim argValArr As IArray = paramvalues

            'Get the fc
            param = CType(argValArr.Element(0), IGPParameter)
            m_paramvalues = param.Value

            ' Values from model variables arrive wrapped and must be unpacked before they can be
            ' decoded as layers.
            If TypeOf m_paramvalues Is IGPVariable Then m_paramvalues = m_GPUtilities.UnpackGPValue(m_paramvalues)

            Dim queryFilter As IQueryFilter = Nothing
            m_GPUtilities.DecodeFeatureLayer(m_paramvalues, inFeatureClass, queryFilter)

            'Get the Surface fc
            param = CType(argValArr.Element(1), IGPParameter)
            m_paramvalues = param.Value

            If TypeOf m_paramvalues Is IGPVariable Then m_paramvalues = m_GPUtilities.UnpackGPValue(m_paramvalues)

            Dim surfaceFeatureClass As IFeatureClass = Nothing
            queryFilter = Nothing
            ' The surface is decoded to a feature class, which is what the core engine call below
            ' receives.
            m_GPUtilities.DecodeFeatureLayer(m_paramvalues, surfaceFeatureClass, queryFilter)

            'Get the output feature class
            param = CType(argValArr.Element(2), IGPParameter)
            m_paramvalues = param.Value
            If TypeOf m_paramvalues Is IGPVariable Then
                m_paramvalues = m_GPUtilities.UnpackGPValue(m_paramvalues)
            End If

            ' The output is passed to the engine as a text path, not as a feature class object.
            Dim outPutPath As String = m_paramvalues.GetAsText

            Dim gpEnv As IGeoProcessorSettings
            gpEnv = CType(envMgr, IGeoProcessorSettings)

            ' An existing output is deleted only when overwrite is enabled. Otherwise an error is
            ' added and the tool stops.
            If m_GPUtilities.Exists(m_paramvalues) Then
                If gpEnv.OverwriteOutput Then
                    message.AddWarning(outPutPath & " already exists. It will be overwritten.")
                    m_GPUtilities.Delete(m_paramvalues)
                Else
                    message.AddError(2, outPutPath & " already exists. To overwrite existing outputs, set geoprocessing environment overwrite to true.")
                    Exit Sub
                End If
            End If

            ' message2 is filled by the engine and appended to the error text only when conversion
            ' fails.
            Dim message2 As String = String.Empty
            Dim pGFN As String = IGPFunction_DisplayName
            ' A start entry is written before conversion so the log shows the attempt even if the
            ' engine throws.
            LogFile.ET_WriteLogEntry("ETS_GPExt", pGFN, True)

            ' The engine does the whole conversion and signals failure by returning Nothing.
            outFeatureClass = WindowInterop.CoreEngine.PolygonToMultipatchETTin(inFeatureClass, surfaceFeatureClass, outPutPath, message2)

            If outFeatureClass Is Nothing Then
                message.AddError(2, IGPFunction_DisplayName + "..Failed!" + message2)

                ' On failure the log gets the tool name and a separator line, matching the success
                ' path so runs stay separated.
                pGFN = "ET_GPExt"
                LogFile.ET_WriteLogEntry(pGFN, IGPFunction_DisplayName, True)
                pGFN = "ET_GPExt"
                LogFile.ET_WriteLogEntry(pGFN, "-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-", False)
                Exit Sub
            Else

                pGFN = "ET_GPExt"
                ' On success the log gets a finished entry, then the same separator line as on
                ' failure.
                LogFile.ET_WriteLogEntry(pGFN, IGPFunction_DisplayName + "...Finished!", True)
                pGFN = "ET_GPExt"
                LogFile.ET_WriteLogEntry(pGFN, "-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-", False)

            End If

        Catch
            ' Err.Description carries the text of the exception caught here into the tool's error
            ' message.
            message.AddError(2, IGPFunction_DisplayName & " failed. " & Err.Description)

        End Try

    End Sub

End Class
