' Presents a computation done by the core engine's CutFillETTin as an ArcGIS geoprocessing tool.
' It declares five parameters: two polygon feature layers, an output feature class, an optional
' numeric field and an optional double. The framework calls ParameterInfo to get these
' definitions, Validate while values are edited, and Execute to run. Validate and Execute address
' the parameters only by index 0 to 4, so the order built in ParameterInfo must stay in step with
' both. The fields mipParams and ipGPValue are shared by these calls.
Imports System.Text
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports System.Windows.Forms
Imports ESRI.ArcGIS.esriSystem
Imports App

''' <summary>
''' Tool object handed to the geoprocessing framework, which reads its naming and help properties
''' and passes every value array to Validate and Execute in the order ParameterInfo produced.
''' </summary>
Public Class ETS_GPCutFillPolygonZTIN
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

    ''' <summary>
    ''' Last unpacked parameter value; Validate and Execute both overwrite it, so it only means
    ''' something inside the call that set it.
    ''' </summary>
    Private ipGPValue As IGPValue
    ''' <summary>
    ''' Parameter list that Validate indexes. Validate fills it from ParameterInfo only while it is
    ''' Nothing, and Execute replaces it with the runtime value array, so a Validate that runs after
    ''' Execute loops over that array instead.
    ''' </summary>
    Private mipParams As IArray
    ''' <summary>
    ''' One helper instance per tool object, used to unpack, pack, decode, test for existence and
    ''' delete geoprocessing values.
    ''' </summary>
    Private mipUtils As IGPUtilities = New GPUtilitiesClass


    ''' <summary>
    ''' Besides naming the tool, this text is the prefix of every log entry and error message that
    ''' Execute writes.
    ''' </summary>
    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get

            Return My.Resources.ResourceManager.GetString("GPFUNCTION_ETS_GPCutFillPolygonZTIN_DisplayName")
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' The CType cast throws if the object returned does not implement IName.
            Return CType(NameFactory.bd(46), IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 5020
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' Plain string concatenation, so the resource value has to bring its own leading path
            ' separator after the application folder.
            Return My.Application.Info.DirectoryPath + My.Resources.ResourceManager.GetString("ETS_ExtensionSharedHelpFile")
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return My.Resources.ResourceManager.GetString("ETS_GPCutFillPolygonZTIN_MetadataFile")
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return My.Resources.ResourceManager.GetString("GPFUNCTION_ETS_GPCutFillPolygonZTIN_Name")
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Nothing lets the framework use its default dialog for the tool.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No parameter gets a custom renderer.
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' The generator form is created on the first licence check and kept in
        ' WindowInterop.GeneratorForm, so later calls reuse that instance.
        If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New ETS30_100.STE_GenFRClass
        Dim esc, Sub_key As String
        ' esc and Sub_key both start empty before being passed to IsLicensed, and this method does
        ' not read them afterward.
        esc = String.Empty
        Sub_key = String.Empty
        Dim lic As Boolean = CType(WindowInterop.GeneratorForm, ETS30_100.STE_GenFR).IsLicensed(esc, Sub_key)
        If lic Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' A new array is built on every read. Index 0 and 1 are polygon layers, 2 is the output
    ''' feature class, 3 the optional numeric field and 4 the optional double; any exception while
    ''' building returns Nothing instead.
    ''' </summary>
    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get

            Dim clsUID As UID = New UIDClass
            Try



                ' This control UID is attached only to the field parameter at index 3.
                clsUID.Value = ("ESRIGeoprocessingUI.DEFeatureClassProperties")
                Dim pArray = New ArrayClass

                Dim pFeatureParam As IGPParameterEdit = New GPParameterClass
                Dim pFeatureDom As IGPFeatureClassDomain = New GPFeatureClassDomainClass
                ' The domain limits the layer to polygon geometry.
                pFeatureDom.AddType(esriGeometryType.esriGeometryPolygon)
                pFeatureParam.DataType = New GPFeatureLayerTypeClass
                pFeatureParam.Domain = pFeatureDom
                pFeatureParam.Value = New GPFeatureLayerClass
                pFeatureParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pFeatureParam.DisplayName = My.Resources.ResourceManager.GetString("ETS_KRF_displayname")
                pFeatureParam.Name = My.Resources.ResourceManager.GetString("ETS_ZTIN_name")
                pFeatureParam.Enabled = True
                pFeatureParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Index 0: the layer whose fields feed both the field list of index 3 and the
                ' output schema built in Validate.
                pArray.Add(pFeatureParam)


                'create parameter feature layer: Structure Feature
                pFeatureParam = New GPParameterClass
                pFeatureDom = New GPFeatureClassDomainClass
                pFeatureDom.AddType(esriGeometryType.esriGeometryPolygon)
                pFeatureParam.DataType = New GPFeatureLayerTypeClass
                pFeatureParam.Domain = pFeatureDom
                pFeatureParam.Value = New GPFeatureLayerClass
                pFeatureParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pFeatureParam.DisplayName = My.Resources.ResourceManager.GetString("ETS_ZTIN_displayname")
                pFeatureParam.Name = My.Resources.ResourceManager.GetString("ETS_KRF_name")
                pFeatureParam.Enabled = True
                pFeatureParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Index 1: Validate rejects this layer unless its feature class has Z values.
                pArray.Add(pFeatureParam)

                'Output-Terrain-Features----------------------------
                Dim pFeatureOutParam As IGPParameterEdit = New GPParameterClass
                ' The output starts as an empty DEFeatureClass; Validate later gives it a shape
                ' type and a field set taken from input 0.
                pFeatureOutParam.DataType = New DEFeatureClassTypeClass
                pFeatureOutParam.Value = New DEFeatureClass

                pFeatureOutParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pFeatureOutParam.DisplayName = My.Resources.ResourceManager.GetString("GPFUNCTION_ETS_GPCutFillPolygonZTIN_Parameter_param1_displayname")
                pFeatureOutParam.Enabled = True
                pFeatureOutParam.Name = My.Resources.ResourceManager.GetString("GPFUNCTION_ETS_GPCutFillPolygonZTIN_Parameter_param1_name")
                pFeatureOutParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' Index 2: Execute uses its path text as the output name.
                pArray.Add(pFeatureOutParam)

                'Create Parameter Result-Field for field name.
                Dim pFNEParam As IGPParameterEdit = New GPParameterClass
                pFNEParam.DataType = New FieldTypeClass
                Dim pFieldDomain As IGPFieldDomain = New GPFieldDomainClass
                ' Only the four numeric field types are offered in the list.
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                pFNEParam.Domain = pFieldDomain
                pFNEParam.Value = New FieldClass
                pFNEParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pFNEParam.DisplayName = My.Resources.ResourceManager.GetString("ETS_TIN_LookupfieldListy_display")
                pFNEParam.Enabled = True
                ' The dependency names the parameter whose Name is ETS_ZTIN_name, which is index
                ' 0, so the field choices come from that layer.
                pFNEParam.AddDependency(My.Resources.ResourceManager.GetString("ETS_ZTIN_name"))
                pFNEParam.Name = My.Resources.ResourceManager.GetString("ETS_TIN_LookupfieldListy_2_name")
                pFNEParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pFNEParam.ControlCLSID = clsUID
                ' Index 3: Execute passes only its text to the engine.
                pArray.Add(pFNEParam)


                pFNEParam = New GPParameterClass
                ' Optional double; Execute treats an empty value as 0.0.
                pFNEParam.DataType = New GPDoubleTypeClass
                pFNEParam.Value = New GPDoubleClass
                pFNEParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pFNEParam.DisplayName = My.Resources.ResourceManager.GetString("ETS_TIN_LayerHoehe_display")
                pFNEParam.Enabled = True
                pFNEParam.Name = My.Resources.ResourceManager.GetString("ETS_ZTIN_LayerHoehe_name")
                pFNEParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                ' Index 4.
                pArray.Add(pFNEParam)


                IGPFunction_ParameterInfo = pArray


            Catch
                ' Validate then ends in its own Catch, because mipParams stays Nothing and the
                ' loop cannot read its Count.
                IGPFunction_ParameterInfo = Nothing

            End Try

        End Get

    End Property

    ''' <summary>
    ''' Runs the framework's own checks first and then adds tool checks by index. Each error
    ''' replaces the message slot of the same index, so it shows beside that parameter. The message
    ''' array is returned on every path, including the Catch.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim ipGpParam As IGPParameter
        Dim ipFeatureClass As IFeatureClass = Nothing
        Dim I As Integer
        Dim ipGPMessage As IGPMessage
        Dim ipGPMessages As IGPMessages = New GPMessagesClass
        Dim gpParam As IGPParameter
        Dim strType As String = String.Empty
        Try

            'internally validate the parameters
            If mipParams Is Nothing Then
                mipParams = Me.IGPFunction_ParameterInfo
            End If

            ' The framework's result becomes the message array; the code below only replaces
            ' entries in it or adds to it.
            ipGPMessages = mipUtils.InternalValidate(mipParams, paramvalues, updateValues, True, envMgr)

            ' Assumes paramvalues holds at least as many elements as mipParams, in the same order.
            For I = 0 To mipParams.Count - 1
                ipGpParam = mipParams.Element(I)
                gpParam = paramvalues.Element(I)

                ipGPValue = mipUtils.UnpackGPValue(gpParam)
                ipGPMessage = ipGPMessages.GetMessage(I)

                ' Empty values get no tool checks; whether a required value is missing is left to
                ' InternalValidate.
                If Not ipGPValue.IsEmpty Then
                    Select Case I
                        Case 0

                            ' Path text is normalised only when the dataset exists. Any text
                            ' containing the ET_PathSeperator resource is rewritten by
                            ' ETG_ConvertPathToETSFormat and stored back into the value.
                            If mipUtils.Exists(ipGPValue) Then
                                Dim strX = ipGPValue.GetAsText
                                If strX.Contains(My.Resources.ResourceManager.GetString("ET_PathSeperator")) Then
                                    strX = FileTypeResolver.ETG_ConvertPathToETSFormat(strX)
                                    ipGPValue.SetAsText(strX)
                                End If

                                Dim ipQueryFilter As IQueryFilter = Nothing
                                Call mipUtils.DecodeFeatureLayer(ipGPValue, ipFeatureClass, ipQueryFilter)

                            End If
                        Case 1
                            If mipUtils.Exists(ipGPValue) Then
                                Dim strX = ipGPValue.GetAsText
                                If strX.Contains(My.Resources.ResourceManager.GetString("ET_PathSeperator")) Then
                                    strX = FileTypeResolver.ETG_ConvertPathToETSFormat(strX)
                                    ipGPValue.SetAsText(strX)
                                End If

                                Dim ipQueryFilter As IQueryFilter = Nothing
                                Call mipUtils.DecodeFeatureLayer(ipGPValue, ipFeatureClass, ipQueryFilter)

                                'Check for Z-Aware
                                If SpatialFunctions.ET_FCHasZ(ipFeatureClass) = False Then
                                    ipGPMessages.ReplaceError(I, 2, ipGpParam.DisplayName & My.Resources.ResourceManager.GetString("ETS_VALIDATE_ErrMsg_HasNoZ"))
                                    Exit For
                                End If
                            End If
                        Case 2


                            ' Here only the local copy of the output text is normalised; the
                            ' output value itself is not rewritten.
                            strType = ipGPValue.GetAsText
                            If strType.Contains(My.Resources.ResourceManager.GetString("ET_PathSeperator")) Then
                                strType = FileTypeResolver.ETG_ConvertPathToETSFormat(strType)
                            End If
                            ' The feature class name at the end of the output path picks the
                            ' schema. An empty name skips the rest of index 2 and goes on to index
                            ' 3.
                            Dim strField As String = FileTypeResolver.ET_GetFeatureClassNameFromPath(strType)
                            If strField = String.Empty Then Continue For

                            Dim gpParamKDAAS = CType(paramvalues.Element(0), IGPParameter)
                            Dim ipGPValueKDAAS = mipUtils.UnpackGPValue(gpParamKDAAS)
                            ' Without input 0 there is no source schema, so the output value is
                            ' left as it was.
                            If ipGPValueKDAAS.IsEmpty() Then Continue For
                            ' Both ipDETable and its IDEFeatureClass cast refer to the decoded
                            ' input 0, which provides the fields and the shape type.
                            Dim ipDETable = mipUtils.DecodeDETable(ipGPValueKDAAS)
                            Dim ipDEFeatureClassKDAAS = CType(ipDETable, IDEFeatureClass)

                            Dim pFieldsD As IFieldsEdit
                            Dim pFieldsDObj As IClone
                            Dim pFieldsD_clone As IFieldsEdit
                            Dim i_id As Int64
                            Dim ipFields As IFields

                            pFieldsD = ipDETable.Fields
                            pFieldsDObj = CType(pFieldsD, IClone)
                            ' Fields are edited on a clone, so adding fields below does not change
                            ' input 0's own field set.
                            pFieldsD_clone = CType(pFieldsDObj.Clone, IFieldsEdit)

                            ipFields = Nothing
                            'Kopieren der relevanten Fields aus FC
                            Select Case strField
                                Case My.Resources.ResourceManager.GetString("ETS_KDAAS_null")
                                    ipFields = FileTypeResolver.GetKDAAS_3D_Pnt_Null_Fields(CType(pFieldsD_clone, IFields))

                                Case My.Resources.ResourceManager.GetString("ETS_KDAAS_NAZ")
                                    ipFields = FileTypeResolver.GetKDAAS_3D_Pnt_Nazdim_Fields(CType(pFieldsD_clone, IFields))

                                Case Else
                                    Call ipGPMessages.ReplaceError(I, 2, ipGpParam.DisplayName & My.Resources.ResourceManager.GetString("ETS_GENERAL_ErrMsg_NotSupported"))
                                    Exit For
                            End Select

                            ' The clone is replaced only when the helper returned a field set.
                            If ipFields IsNot Nothing Then
                                pFieldsD_clone = ipFields
                            End If


                            ' Each of the following five blocks adds its field only when FindField
                            ' returns -1, so running Validate again creates no duplicates. If the
                            ' source already has NSAZ and NKMP, only NSTYP, NSCHICHT and the
                            ' string-table field are added: three new fields.
                            i_id = pFieldsD_clone.FindField(My.Resources.ResourceManager.GetString("ETS_KDAAS_NSAZ"))
                            If i_id = -1 Then
                                Dim pFD_Nsaz As IFieldEdit = New FieldClass
                                pFD_Nsaz.Name = My.Resources.ResourceManager.GetString("ETS_KDAAS_NSAZ")
                                ' NSAZ is the only added field of string type; the other four are
                                ' doubles.
                                pFD_Nsaz.Type = esriFieldType.esriFieldTypeString
                                pFieldsD_clone.AddField(pFD_Nsaz)

                            End If

                            i_id = pFieldsD_clone.FindField(My.Resources.ResourceManager.GetString("ETS_KDAAS_NSTYP"))
                            If i_id = -1 Then
                                Dim pFD_Nstyp As IFieldEdit = New FieldClass
                                pFD_Nstyp.Name = My.Resources.ResourceManager.GetString("ETS_KDAAS_NSTYP")
                                pFD_Nstyp.Type = esriFieldType.esriFieldTypeDouble
                                pFieldsD_clone.AddField(pFD_Nstyp)
                            End If

                            i_id = pFieldsD_clone.FindField(My.Resources.ResourceManager.GetString("ETS_KDAAS_NKMP"))
                            If i_id = -1 Then
                                Dim pFD_Nkmp As IFieldEdit = New FieldClass
                                pFD_Nkmp.Name = My.Resources.ResourceManager.GetString("ETS_KDAAS_NKMP")
                                pFD_Nkmp.Type = esriFieldType.esriFieldTypeDouble
                                pFieldsD_clone.AddField(pFD_Nkmp)
                            End If

                            i_id = pFieldsD_clone.FindField(My.Resources.ResourceManager.GetString("ETS_KDAAS_NSCHICHT"))
                            If i_id = -1 Then
                                Dim pFD_Nschicht As IFieldEdit = New FieldClass
                                pFD_Nschicht.Name = My.Resources.ResourceManager.GetString("ETS_KDAAS_NSCHICHT")
                                pFD_Nschicht.Type = esriFieldType.esriFieldTypeDouble
                                pFieldsD_clone.AddField(pFD_Nschicht)
                            End If

                            ' The fifth extra field takes its name from StringTable entry 31375
                            ' and is looked up by that same call.
                            i_id = pFieldsD_clone.FindField(StringTable.GetString(31375))
                            If i_id = -1 Then
                                Dim pFD_Extra As IFieldEdit = New FieldClass
                                pFD_Extra.Name = StringTable.GetString(31375)
                                pFD_Extra.Type = esriFieldType.esriFieldTypeDouble
                                pFieldsD_clone.AddField(pFD_Extra)
                            End If

                            ' The output value is cloned, its shape type and fields are set on the
                            ' clone, and the clone is packed back into the parameter, so the
                            ' framework gets a new value carrying the derived schema.
                            pFieldsDObj = CType(ipGPValue, IClone)
                            Dim ipGPValueOut As IGPValue = CType(pFieldsDObj.Clone, IGPValue)
                            Dim ipGPValueNew = CType(ipGPValueOut, IDEFeatureClass)
                            ' The output geometry type follows input 0, which the parameter domain
                            ' limits to polygons.
                            ipGPValueNew.ShapeType = ipDEFeatureClassKDAAS.ShapeType


                            Dim ipDETableNew = CType(ipGPValueNew, IDETable)

                            ipDETableNew.Fields = pFieldsD_clone
                            ipGPValueOut = CType(ipDETableNew, IGPValue)
                            ' PackGPValue writes into gpParam, the element of paramvalues at index
                            ' 2, so the edited value goes back to the caller's array.
                            mipUtils.PackGPValue(ipGPValueOut, gpParam)

                    End Select

                End If
            Next I

            Return ipGPMessages

        Catch
            ' Any exception becomes one error with code 2 that includes Err.Description. Messages
            ' already set by the loop are kept.
            Call ipGPMessages.AddError(2, My.Resources.ResourceManager.GetString("GPFUNCTION_GENERAL_PARSER_MSG_ErrCode") & Err.Description & My.Resources.ResourceManager.GetString("GPFUNCTION_GENERAL_PARSER_MSG_Fail"))
            Return ipGPMessages

        End Try

    End Function

    ''' <summary>
    ''' Reads the five values in ParameterInfo order, deals with an existing output, runs the engine
    ''' and reports through message and the log file. A value that arrives as a variable is unpacked
    ''' before it is used.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim strOutFeatClass As String = String.Empty
        Dim ipOutputFeatureClass As IFeatureClass = Nothing

        Dim KDAAS_Features As IFeatureClass = Nothing
        Dim ET_Flächen_ZTIN As IFeatureClass = Nothing
        Dim ipGpParam As IGPParameter
        Dim KDAAS_Field As String = String.Empty
        Dim dLayerHoeheNew As Double
        Dim ipQueryFilter As IQueryFilter = Nothing

        Try

            ' The core engine is created on first use and kept in WindowInterop.CoreEngine for
            ' later runs.
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass


            ' From here on mipParams holds runtime values, not parameter definitions.
            mipParams = paramvalues


            ipGpParam = mipParams.Element(0)
            ipGPValue = ipGpParam.Value
            If TypeOf ipGPValue Is IGPVariable Then
                ipGPValue = mipUtils.UnpackGPValue(ipGPValue)
            End If

            Call mipUtils.DecodeFeatureLayer(ipGPValue, KDAAS_Features, ipQueryFilter)

            ipGpParam = mipParams.Element(1)
            ipGPValue = ipGpParam.Value
            If TypeOf ipGPValue Is IGPVariable Then
                ipGPValue = mipUtils.UnpackGPValue(ipGPValue)
            End If

            ' Cleared before input 1 is decoded, so that decode starts with no filter in the
            ' variable.
            ipQueryFilter = Nothing
            Call mipUtils.DecodeFeatureLayer(ipGPValue, ET_Flächen_ZTIN, ipQueryFilter)

            ipGpParam = mipParams.Element(2)
            ipGPValue = ipGpParam.Value
            If TypeOf ipGPValue Is IGPVariable Then
                ipGPValue = mipUtils.UnpackGPValue(ipGPValue)
            End If

            ' The output is handled as path text; CutFillETTin receives this string, not a decoded
            ' class.
            strOutFeatClass = ipGPValue.GetAsText
            Dim gpUtilities3 As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)
            ' For an existing output, a warning is added and the dataset is deleted when
            ' OverwriteOutput is set. Otherwise an error is added and Execute returns before the
            ' engine runs.
            If mipUtils.Exists(ipGPValue) Then
                If gpUtilities3.OverwriteOutput = True Then

                    message.AddWarning(strOutFeatClass & My.Resources.ResourceManager.GetString("GPFUNCTION_GENERAL_OutDelete_Success"))
                    mipUtils.Delete(ipGPValue)
                Else
                    message.AddError(2, strOutFeatClass & My.Resources.ResourceManager.GetString("GPFUNCTION_GENERAL_OutDelete_Failure"))
                    Exit Sub
                End If
            End If


            ipGpParam = mipParams.Element(3)
            ipGPValue = ipGpParam.Value
            If TypeOf ipGPValue Is IGPVariable Then
                ipGPValue = mipUtils.UnpackGPValue(ipGPValue)
            End If

            ' Only the text of the field parameter reaches the engine.
            KDAAS_Field = ipGPValue.GetAsText
            ipGpParam = mipParams.Element(4)
            ipGPValue = ipGpParam.Value
            If TypeOf ipGPValue Is IGPVariable Then
                ipGPValue = mipUtils.UnpackGPValue(ipGPValue)
            End If

            ' An empty height becomes 0.0. Otherwise CDbl parses the text using the current
            ' culture, so "2.5" gives 2.5; text it cannot parse throws and ends in the Catch.
            If Not (ipGPValue.IsEmpty) Then
                dLayerHoeheNew = CDbl(ipGPValue.GetAsText)
            Else
                dLayerHoeheNew = 0.0
            End If


            ' Receives the engine's message text, which is added to the error when the run fails.
            Dim strMsg As String = String.Empty

            '' write logentry:
            Call LogFile.ET_WriteLogEntry(My.Resources.ResourceManager.GetString("ETS_LOG_Info"), Me.IGPFunction_DisplayName, True)
            ' Arguments in order: layer 0, layer 1, output path, height, field name, message. A
            ' Nothing result is treated as failure.
            ipOutputFeatureClass = CType(WindowInterop.CoreEngine, ETS30_100.ETS_Core).CutFillETTin(KDAAS_Features, ET_Flächen_ZTIN, strOutFeatClass, dLayerHoeheNew, KDAAS_Field, strMsg)

            If ipOutputFeatureClass Is Nothing Then
                ' On failure the error names the tool and adds strMsg; two log entries follow, and
                ' the method returns.
                message.AddError(2, My.Resources.ResourceManager.GetString("ETS_GENERAL_Result_Error_Message1") & Me.IGPFunction_DisplayName & strMsg)
                Call LogFile.ET_WriteLogEntry(My.Resources.ResourceManager.GetString("ETS_GENERAL_Result_Error_Message2"), Me.IGPFunction_DisplayName, True)
                Call LogFile.ET_WriteLogEntry(My.Resources.ResourceManager.GetString("ET_GENERAL_Result_Note"), My.Resources.ResourceManager.GetString("ET_GENERAL_Result_Error"), False)
                Exit Sub
            Else

                ' On success the tool writes only log entries and adds nothing to message.
                Call LogFile.ET_WriteLogEntry(My.Resources.ResourceManager.GetString("ETS_GENERAL_Result_Message"), Me.IGPFunction_DisplayName, True)
                Call LogFile.ET_WriteLogEntry(My.Resources.ResourceManager.GetString("ET_GENERAL_Result_Note"), My.Resources.ResourceManager.GetString("ET_GENERAL_Result_Error"), False)
            End If


        Catch
            ' Any exception, including failed casts or parsing above, becomes a single error that
            ' starts with the display name and includes Err.Description.
            message.AddError(2, Me.IGPFunction_DisplayName & My.Resources.ResourceManager.GetString("ET_GENERAL_Sys_Error") & Err.Description)
        End Try
    End Sub

End Class
