' Defines an ArcGIS geoprocessing tool that takes a Z-aware polyline feature layer and writes a
' new feature class of per-line characteristics through the shared core engine. ParameterInfo
' defines five parameters in a fixed order: input layer, output feature class, two optional
' integers, and an optional double. Validate and Execute both read parameters by that index, so
' the order in ParameterInfo must stay in step with them. Validate checks the input for Z values
' and builds the output schema: it clones the input fields, passes them through a template chosen
' by the output name, and appends double fields. Execute reads the values, handles an existing
' output, applies defaults and hands everything to the core engine, logging success or failure.
' The fields pPrevParamvalues and pVariable are shared scratch state between the two methods.
Option Explicit On
Option Strict On

Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF
Imports App

''' <summary>
''' Implements IGPFunction, so the geoprocessing host gets the tool's names, help, parameters,
''' validation and execution only through these members.
''' </summary>
Public Class ETS_GPPolylineZChars
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

    ''' <summary>
    ''' Scratch value reused by Validate and Execute; each method overwrites it before reading, so
    ''' it carries no meaning between calls.
    ''' </summary>
    Dim pVariable As IGPValue
    ''' <summary>
    ''' Parameter definitions used by Validate for InternalValidate and display names; Validate
    ''' fills it lazily from ParameterInfo, and Execute replaces it with the live values it was
    ''' given.
    ''' </summary>
    Dim pPrevParamvalues As IArray
    ''' <summary>
    ''' Shared helper for every unpack, decode, pack, exists and delete call in this class.
    ''' </summary>
    Dim pUtils As IGPUtilities

    Public Sub New()

        ' Created here because Validate and Execute use pUtils without checking it for Nothing.
        pUtils = New GPUtilities

    End Sub

    ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName

        Get
            DisplayName = COMPLIANT_CAPTION_01
        End Get

    End Property

    ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName

        Get
            FullName = CType(NameFactory.bd(31), ESRI.ArcGIS.esriSystem.IName)
        End Get

    End Property

    ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext

        Get
            HelpContext = 5020
        End Get

    End Property

    ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile

        Get
            ' The constant is appended directly to the directory path with no separator added, so
            ' it must carry its own leading separator.
            HelpFile = My.Application.Info.DirectoryPath & ETTEHSHelpFile
        End Get

    End Property

    ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile

        Get
            ' Returned as a bare file name, with no directory.
            MetadataFile = "ETS_GPPolylineZChars.xml"
        End Get

    End Property

    ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name

        Get
            Name = NAME_OF_TOOL_11

        End Get

    End Property

    ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID


        Get
            ' Returning Nothing leaves the tool dialog to the host's default.
            DialogCLSID = Nothing
        End Get

    End Property

    Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer

        ' No custom renderer is supplied for any parameter.
        GetRenderer = Nothing
    End Function

    Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed

        ' Creates the shared generator form on first use so that later calls, from this or other
        ' tools, reuse the same instance.
        If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New ETS30_100.STE_GenFR

        Dim pEnvKeys As Object
        Dim pEnvVars As Object
        Dim bNotExpired As Boolean

        ' Both arguments start as empty strings and are not read afterwards; the licence answer
        ' comes only from the Boolean the form returns.
        pEnvKeys = String.Empty
        pEnvVars = String.Empty
        bNotExpired = WindowInterop.GeneratorForm.IsLicensed(pEnvKeys, pEnvVars)

        If bNotExpired = True Then
            IsLicensed = True
        Else
            IsLicensed = False
        End If

    End Function

    ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo

        Get
            ' Builds a fresh array on each call; if any step throws, the property returns Nothing,
            ' and Validate then fails at Count and reports through its own Catch.
            Try
                Dim pArrayOfParameters As IArray
                pArrayOfParameters = New ESRI.ArcGIS.esriSystem.Array

                Dim pParameter As IGPParameterEdit
                Dim pFeatureClassDomain As IGPFeatureClassDomain

                '-1--------------
                pParameter = New GPParameter
                ' The domain limits parameter 0 to feature classes with polyline geometry.
                pFeatureClassDomain = New GPFeatureClassDomain
                pFeatureClassDomain.AddType(esriGeometryType.esriGeometryPolyline)

                ' internal value type
                pParameter.DataType = New GPFeatureLayerType
                pParameter.Domain = CType(pFeatureClassDomain, IGPDomain)
                pParameter.Value = New GPFeatureLayer
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = PARAM_CAPTION_291
                pParameter.Name = PARAM_NAME_291
                pParameter.Enabled = True
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArrayOfParameters.Add(pParameter)

                '-2--------------
                ' characteristics
                pParameter = New GPParameter
                ' Output data element; Validate later sets its shape type and field list so the
                ' host can show the output schema before the tool runs.
                pParameter.DataType = New DEFeatureClassType
                pParameter.Value = New DEFeatureClass
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParameter.DisplayName = PARAM_CAPTION_101
                pParameter.Enabled = True
                pParameter.Name = PARAM_NAME_101
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArrayOfParameters.Add(pParameter)

                '-3--------------
                pParameter = New GPParameter
                ' Optional integer parameter, read by Execute as index 2.
                pParameter.DataType = New GPLongType
                pParameter.Value = New GPLong
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = PARAM_CAPTION_292
                pParameter.Enabled = True
                pParameter.Name = PARAM_NAME_292
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                ' domain
                Dim plngDom As IGPNumericDomain
                plngDom = New GPNumericDomain
                ' AllowEmpty lets the user leave it blank; Execute then substitutes 2. Set values
                ' must lie from 0 to 8 inclusive.
                plngDom.AllowEmpty = True
                plngDom.LowLimit = 0
                plngDom.LowLimitInclusive = True
                plngDom.SetHighLimit(True, 8)

                pParameter.Domain = CType(plngDom, IGPDomain)
                pArrayOfParameters.Add(pParameter)

                '-4--------------
                pParameter = New GPParameter
                ' Second optional integer, read by Execute as index 3, with the same blank-allowed
                ' 0 to 8 inclusive range.
                pParameter.DataType = New GPLongType
                pParameter.Value = New GPLong
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = PARAM_CAPTION_293
                pParameter.Enabled = True
                pParameter.Name = PARAM_NAME_293
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                ' domain
                Dim plngDom1 As IGPNumericDomain
                plngDom1 = New GPNumericDomain
                plngDom1.AllowEmpty = True
                plngDom1.LowLimit = 0
                plngDom1.LowLimitInclusive = True
                plngDom1.SetHighLimit(True, 8)
                pParameter.Domain = CType(plngDom1, IGPDomain)

                pArrayOfParameters.Add(pParameter)

                '-5--------------
                pParameter = New GPParameter
                ' Optional double with no domain, so any value is accepted here; Execute turns
                ' empty or non-numeric text into a fixed fallback.
                pParameter.DataType = New GPDoubleType
                pParameter.Value = New GPDouble
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = PARAM_CAPTION_294
                pParameter.Enabled = True
                pParameter.Name = PARAM_NAME_294
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                pArrayOfParameters.Add(pParameter)

                ' The Add order fixes indexes 0 to 4, which Validate and Execute use directly.
                ParameterInfo = pArrayOfParameters

            Catch
                ParameterInfo = Nothing
            End Try

        End Get

    End Property

    ''' <summary>
    ''' Runs the standard validation first, then adds tool-specific checks that can replace the
    ''' message for a parameter, and returns the combined message set.
    ''' </summary>
    Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim i As Integer
        Dim pInputFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Dim pGPMessage As IGPMessage

        Dim pGPMsgs As IGPMessages = New GPMessages
        Dim pBaseParamvalue As IGPParameter
        Dim pParamvalue As IGPParameter

        Dim pFields As IFields
        Dim pField As IFieldEdit

        Dim pFieldsEdit As IFieldsEdit
        Dim pFieldsEdit1 As IFieldsEdit

        Dim pDEFeatureClass As IDEFeatureClass

        Dim pQueryFilter As IQueryFilter = Nothing

        Try

            '-----------------------------
            'Get the parameters for current tool
            If pPrevParamvalues Is Nothing Then
                ' Validate can run before Execute, so the definitions are taken from ParameterInfo
                ' the first time.
                pPrevParamvalues = Me.ParameterInfo
            End If
            ' InternalValidate yields one message per parameter, which GetMessage(i) and
            ' ReplaceError(i, ...) below address by the same index.
            pGPMsgs = pUtils.InternalValidate(pPrevParamvalues, paramvalues, updateValues, True, envMgr)

            '------------------------------
            'LOOP through parameters
            For i = 0 To pPrevParamvalues.Count - 1

                ' Definitions and live values are indexed in parallel, so paramvalues must have at
                ' least as many elements as the definitions.
                pBaseParamvalue = CType(pPrevParamvalues.Element(i), IGPParameter)
                pParamvalue = CType(paramvalues.Element(i), IGPParameter)

                pVariable = pUtils.UnpackGPValue(pParamvalue)
                pGPMessage = pGPMsgs.GetMessage(i)

                'check if is empty
                If pVariable.IsEmpty = True Then GoTo NextOne

                '------------
                Select Case i
                        '------------
                    Case 0
                        'validate input featurelayer
                        If pUtils.Exists(pVariable) = False Then GoTo NextOne
                        Dim fclstr As String
                        fclstr = pVariable.GetAsText()

                        ' Paths containing c_ArgNoteChar are converted and written back into the
                        ' value, so the decode below sees the converted form.
                        If fclstr.Contains(c_ArgNoteChar) Then
                            pVariable.SetAsText(FileTypeResolver.ETG_ConvertPathToETSFormat(fclstr))
                        End If

                        pQueryFilter = Nothing
                        ' Fills pInputFC and pQueryFilter through their arguments; only the
                        ' feature class is used afterwards.
                        pUtils.DecodeFeatureLayer(pVariable, pInputFC, pQueryFilter)
                        ' Without Z values the error replaces parameter 0's message and the jump
                        ' to EndSub skips the rest of the loop, so the output schema is not built.
                        If ET_FCHasZ(pInputFC) = False Then
                            pGPMsgs.ReplaceError(i, 2, _
                                                     pBaseParamvalue.DisplayName & ET_HASZ_ERROR)
                            GoTo EndSub
                        End If

                        '------------
                    Case 1
                        '--------------
                        'get the proposed output gdb-path
                        Dim pOutputGDBPath As String
                        Dim pOutputFC As String
                        pOutputGDBPath = pVariable.GetAsText()
                        ' The same conversion as for the input is applied to a local copy only;
                        ' the output value itself is not rewritten.
                        If pOutputGDBPath.Contains(c_ArgNoteChar) Then pOutputGDBPath = FileTypeResolver.ETG_ConvertPathToETSFormat(pOutputGDBPath)

                        'get path and feature class
                        pOutputFC = FileTypeResolver.ET_GetFeatureClassNameFromPath(pOutputGDBPath)
                        ' An empty feature class name means the output cannot be classified yet,
                        ' so no schema is built.
                        If pOutputFC = String.Empty Then GoTo NextOne

                        '--------------
                        'first open the input GP-value
                        Dim pGPvalue As IGPValue
                        Dim pGPParam As IGPParameter
                        ' Parameter 0 is read again from paramvalues because pVariable now holds
                        ' the output value.
                        pGPParam = CType(paramvalues.Element(0), IGPParameter)
                        pGPvalue = pUtils.UnpackGPValue(pGPParam)
                        ' Without an input there are no fields to copy, so the output schema
                        ' waits.
                        If pGPvalue.IsEmpty() Then GoTo NextOne

                        'then decode it 
                        Dim pInputTable As IDETable
                        ' The input is decoded as a table data element, and the same object is
                        ' also used as a feature class data element.
                        pInputTable = pUtils.DecodeDETable(pGPvalue)
                        pDEFeatureClass = CType(pInputTable, IDEFeatureClass)

                        'get the fc extension (get the fields)
                        pFieldsEdit = CType(pInputTable.Fields, IFieldsEdit)

                        'then make a clone
                        Dim pClone1 As IClone
                        ' Cloning keeps the fields added below off the input's own field list.
                        pClone1 = CType(pFieldsEdit, IClone)
                        pFieldsEdit1 = CType(pClone1.Clone, IFieldsEdit)

                        'get the template fields
                        Dim pTemplateFields As IFields = Nothing
                        pFields = Nothing
                        ' Only two output names are accepted: one passes the cloned fields through
                        ' the characteristics template, the other through the max template. Any
                        ' other name puts an error on parameter 1 and stops validation.
                        Select Case pOutputFC
                            Case STR_FC_Characteristics
                                pFields = pFieldsEdit1
                                pTemplateFields = getCharTemplate(pFields)

                            Case STR_FC_Max
                                pFields = pFieldsEdit1
                                pTemplateFields = getMaxTemplate(pFields)

                            Case Else
                                pGPMsgs.ReplaceError(i, 2, _
                                                     pBaseParamvalue.DisplayName & S_ADD_ERROR_1)
                                GoTo EndSub
                        End Select

                        '------------------------------------------

                        If Not pTemplateFields Is Nothing Then
                            'replace pfields
                            pFieldsEdit1 = CType(pTemplateFields, IFieldsEdit)
                        End If

                        '------------------------------------------

                        'add new fields		
                        Dim aFieldloc As Long

                        'add new fields		
                        aFieldloc = pFieldsEdit1.FindField(S_FN_CNT)
                        If aFieldloc = -1 Then
                            pField = New Field
                            pField.Name = S_FN_CNT
                            pField.Type = esriFieldType.esriFieldTypeDouble
                            pFieldsEdit1.AddField(pField)
                        End If

                        '------
                        aFieldloc = pFieldsEdit1.FindField(S_FN_MinX)
                        If aFieldloc = -1 Then
                            pField = New Field
                            pField.Name = S_FN_MinX
                            pField.Type = esriFieldType.esriFieldTypeDouble
                            pFieldsEdit1.AddField(pField)
                        End If

                        '------
                        aFieldloc = pFieldsEdit1.FindField(S_FN_MaxX)
                        If aFieldloc = -1 Then
                            pField = New Field
                            pField.Name = S_FN_MaxX
                            pField.Type = esriFieldType.esriFieldTypeDouble
                            pFieldsEdit1.AddField(pField)
                        End If

                        '------
                        aFieldloc = pFieldsEdit1.FindField(S_FN_ID)
                        If aFieldloc = -1 Then
                            pField = New Field
                            pField.Name = S_FN_ID
                            pField.Type = esriFieldType.esriFieldTypeDouble
                            pFieldsEdit1.AddField(pField)
                        End If

                        '------
                        aFieldloc = pFieldsEdit1.FindField(S_FN_FID)
                        If aFieldloc = -1 Then
                            pField = New Field
                            pField.Name = S_FN_FID
                            pField.Type = esriFieldType.esriFieldTypeDouble
                            pFieldsEdit1.AddField(pField)
                        End If

                        '------
                        aFieldloc = pFieldsEdit1.FindField(S_FN_MeanZ)
                        If aFieldloc = -1 Then
                            pField = New Field
                            pField.Name = S_FN_MeanZ
                            pField.Type = esriFieldType.esriFieldTypeDouble
                            pFieldsEdit1.AddField(pField)
                        End If

                        '------
                        aFieldloc = pFieldsEdit1.FindField(S_FN_MINMAX)
                        If aFieldloc = -1 Then
                            pField = New Field
                            pField.Name = S_FN_MINMAX
                            pField.Type = esriFieldType.esriFieldTypeDouble
                            pFieldsEdit1.AddField(pField)
                        End If

                        '------
                        aFieldloc = pFieldsEdit1.FindField(S_FN_BaseZ)
                        If aFieldloc = -1 Then
                            pField = New Field
                            pField.Name = S_FN_BaseZ
                            pField.Type = esriFieldType.esriFieldTypeDouble
                            pFieldsEdit1.AddField(pField)
                        End If

                        '------
                        aFieldloc = pFieldsEdit1.FindField(S_FN_SLOPE)
                        If aFieldloc = -1 Then
                            pField = New Field
                            pField.Name = S_FN_SLOPE
                            pField.Type = esriFieldType.esriFieldTypeDouble
                            pFieldsEdit1.AddField(pField)
                        End If

                        '------
                        aFieldloc = pFieldsEdit1.FindField(S_FN_MinBoxX)
                        If aFieldloc = -1 Then
                            pField = New Field
                            pField.Name = S_FN_MinBoxX
                            pField.Type = esriFieldType.esriFieldTypeDouble
                            pFieldsEdit1.AddField(pField)
                        End If

                        '------
                        aFieldloc = pFieldsEdit1.FindField(S_FN_MaxBoxX)
                        If aFieldloc = -1 Then
                            pField = New Field
                            pField.Name = S_FN_MaxBoxX
                            pField.Type = esriFieldType.esriFieldTypeDouble
                            pFieldsEdit1.AddField(pField)
                        End If

                        '------
                        aFieldloc = pFieldsEdit1.FindField(S_FN_MinBoxY)
                        If aFieldloc = -1 Then
                            pField = New Field
                            pField.Name = S_FN_MinBoxY
                            pField.Type = esriFieldType.esriFieldTypeDouble
                            pFieldsEdit1.AddField(pField)
                        End If

                        'replace the requested fc shapetype for extension
                        Dim pClone As IClone
                        ' The output value is cloned before its shape type and fields are changed,
                        ' and the edited copy is packed back at the end.
                        pClone = CType(pVariable, IClone)

                        '------------
                        pVariable = CType(pClone.Clone, IGPValue)
                        pDEFeatureClass = CType(pVariable, IDEFeatureClass)
                        ' Forces polyline output whatever shape type the data element held before.
                        pDEFeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline

                        'open as a Table
                        pInputTable = CType(pDEFeatureClass, IDETable)

                        'replace the fields with new ones
                        pInputTable.Fields = pFieldsEdit1

                        'set to gp-value							
                        pVariable = CType(pInputTable, IGPValue)

                        'pack again
                        pUtils.PackGPValue(pVariable, pParamvalue)
                        '------------

                        '------------
                    Case 2
                        'nothing

                        '------------
                    Case 3
                        'nothing

                End Select
' Skip target for empty, missing or incomplete values; the loop moves on to the next parameter.
NextOne:
            Next i

' Jump target for a fatal check; messages set so far, including replaced errors, are returned.
EndSub:
            Validate = pGPMsgs

        Catch
            ' Any exception adds one more error carrying Err.Description to the messages gathered
            ' so far.
            pGPMsgs.AddError(2, ERR_RETURN_SSTRING & Err.Description & ERR_RETURN_ESTRING)
            Validate = pGPMsgs

        End Try

    End Function

    ''' <summary>
    ''' Reads the five parameters by index, unpacking variables where needed, and handles an
    ''' existing output. It then calls the core engine and records the outcome in messages and in
    ''' the log.
    ''' </summary>
    Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim pInputFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Dim pOutFC As ESRI.ArcGIS.Geodatabase.IFeatureClass

        Dim pUseZ As Integer
        Dim pNumOfLen As Integer

        Dim pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter
        Dim pthreshold As Double

        Try

            '-----------------------------------------------------
            'check CORE
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_Core

            '-----------------------------------------------------
            pPrevParamvalues = paramvalues
            pParam = CType(pPrevParamvalues.Element(0), IGPParameter)
            pVariable = pParam.Value
            ' Values bound to model variables are unpacked to their underlying value before
            ' decoding.
            If TypeOf pVariable Is IGPVariable Then pVariable = pUtils.UnpackGPValue(pVariable)
            Dim pQueryFilter As IQueryFilter = Nothing
            pUtils.DecodeFeatureLayer(pVariable, pInputFC, pQueryFilter)

            '----------------------
            'Get the output gdb location
            Dim pOutputFC As String
            pParam = CType(pPrevParamvalues.Element(1), IGPParameter)
            pVariable = pParam.Value
            If TypeOf pVariable Is IGPVariable Then pVariable = pUtils.UnpackGPValue(pVariable)
            ' The output text serves both as the target passed to the core and as the prefix of
            ' warnings and errors.
            pOutputFC = pVariable.GetAsText

            '----------------------
            Dim settings As IGeoProcessorSettings
            ' The environment manager is cast to read the overwrite setting.
            settings = CType(envMgr, IGeoProcessorSettings)
            '-------------------------------
            If pUtils.Exists(pVariable) = True Then
                If settings.OverwriteOutput = True Then
                    message.AddWarning(pOutputFC & ET_OVERWRITE_WARNING)
                    'delete the thing
                    Call pUtils.Delete(pVariable)
                Else
                    message.AddError(2, pOutputFC & FILE_EXISTS_MSG)
                    Exit Sub
                End If
            End If

            '=====================================
            'Use Z?

            pParam = CType(pPrevParamvalues.Element(2), IGPParameter)
            pVariable = pParam.Value
            If TypeOf pVariable Is IGPVariable Then pVariable = pUtils.UnpackGPValue(pVariable)
            ' Blank means 2. Other text is converted with CType, so text that is not a whole
            ' number throws and is reported by the Catch.
            If Len(pVariable.GetAsText) = 0 Then
                pUseZ = 2
            Else
                pUseZ = CType(pVariable.GetAsText, Integer)
            End If

            '=====================================
            'Number of length?

            pParam = CType(pPrevParamvalues.Element(3), IGPParameter)
            pVariable = pParam.Value
            If TypeOf pVariable Is IGPVariable Then pVariable = pUtils.UnpackGPValue(pVariable)
            ' Same rule as the previous parameter: blank becomes 2, and anything else must convert
            ' to Integer.
            If Len(pVariable.GetAsText) = 0 Then
                pNumOfLen = 2
            Else
                pNumOfLen = CType(pVariable.GetAsText, Integer)
            End If

            '=====================================
            'max box length
            pParam = CType(pPrevParamvalues.Element(4), IGPParameter)
            pVariable = pParam.Value
            If TypeOf pVariable Is IGPVariable Then pVariable = pUtils.UnpackGPValue(pVariable)
            ' IsNumeric is checked first so that blank or invalid text takes the fallback value
            ' instead of throwing.
            If IsNumeric(pVariable.GetAsText) = True Then
                pthreshold = CType(pVariable.GetAsText, Double)
            Else
                pthreshold = -1000000000
            End If

            '=====================================
            Dim pOutFile As String

            ' Starts empty, is passed to the core call, and is appended to the failure message.
            pOutFile = String.Empty
            ' The start of the run is logged before any processing.
            ET_WriteLogEntry(TOOLBOXNAME_10, Me.DisplayName, True)

            '=====================================
            'now process the output
            '=====================================

            pOutFC = CType(WindowInterop.CoreEngine.PolylineZCharacteristics(pInputFC, False, pOutputFC, pUseZ, pNumOfLen, pthreshold, _
                                                  pOutFile), ESRI.ArcGIS.Geodatabase.IFeatureClass)
            If pOutFC Is Nothing Then
                'Give an error message
                message.AddError(2, TOOLNAME_NOPROCESSED & Me.DisplayName & pOutFile)
                ET_WriteLogEntry(TOOLNAME_NOSUCCESS, Me.DisplayName, True)
                ET_WriteLogEntry(TOOLNAME_HEADLINE, TOOLNAME_LOGEND, False)
                Exit Sub
            Else

                'Give a success message
                '-----------------------------------------
                'write to a logfile
                ET_WriteLogEntry(TOOLNAME_SUCCESS, Me.DisplayName, True)
                '-----------------------------------------
                ET_WriteLogEntry(TOOLNAME_HEADLINE, TOOLNAME_LOGEND, False)
            End If

        Catch
            ' An exception adds an error with the tool name and Err.Description; no closing log
            ' entry is written on this path.
            message.AddError(2, DisplayName & TOOL_ERROR_TEXT & Err.Description)
        End Try

    End Sub

End Class
