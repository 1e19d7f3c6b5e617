' Implements a geoprocessing tool that turns a TIN into contour polylines written to a new feature
' class. ParameterInfo defines five parameters in a fixed order: input TIN, output feature class,
' contour interval, base Z and an optional superelevation flag. Validate and Execute both read
' parameters by those positions. Validate runs the standard checks and then adds its own: it
' rewrites the input path, gives the output a polyline schema with a level field, and requires a
' positive interval. Execute unpacks each value, opens the TIN, handles an existing output
' according to the overwrite setting, and passes everything to the shared core engine. The pValue
' field is reused as scratch by both methods, and the WindowInterop objects are created on first
' use.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.DataSourcesFile
Imports App
Public Class ETS_GPContoursFromEsriTIN
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

    ''' <summary>
    ''' Scratch holder, overwritten on each pass of the Validate loop and at each parameter read in
    ''' Execute. No value is carried between calls.
    ''' </summary>
    Private pValue As IGPValue
    ''' <summary>
    ''' Parameter definitions cached by the first Validate call. They keep the order from
    ''' ParameterInfo, so index N lines up with element N of paramvalues.
    ''' </summary>
    Private pEnumGPEnvironment As IArray
    ''' <summary>
    ''' One utilities instance serves every unpack, pack, exists, open, decode and delete call in
    ''' the tool.
    ''' </summary>
    Private m_gpUtilities As IGPUtilities = New GPUtilitiesClass()

    ''' <summary>
    ''' Also used as the label in log entries and error messages written by Execute.
    ''' </summary>
    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "Interpolate_Contours - An Esri TIN"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Dim nameTypeID As Integer = 4
            Return NameFactory.bd(nameTypeID)

        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 5030
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' Resolved against the running application's folder, so the help file must sit beside
            ' the assembly.
            Return My.Application.Info.DirectoryPath & "\FenlaNia.pdf"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "ETS_GPContoursfromEsriTIN_Metadata.xml"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "ETS_GPContoursFromEsriTIN"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' The form is created only once and kept on WindowInterop, so later license checks and
        ' other tools reuse it.
        If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New ETS30_100.STE_GenFR
        Dim strExp As String = String.Empty
        Dim strMessage As String = String.Empty
        ' The two string arguments are filled by the call but ignored here; only the Boolean
        ' result decides the license state.
        If WindowInterop.GeneratorForm.IsLicensed(strExp, strMessage) Then Return True
        Return False
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' A fresh array is built on every read. Any exception returns Nothing rather than a
            ' partial parameter list.
            Try
                Dim pArray As IArray = New ArrayClass
                'Input Esri TIN
                Dim pInputEsriTIN As IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pInputEsriTIN.DataType = New DETinType
                pInputEsriTIN.DataType = New GPTinLayerType
                pInputEsriTIN.Value = New DETin
                pInputEsriTIN.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pInputEsriTIN.DisplayName = "Input ESRI TIN"
                pInputEsriTIN.Enabled = True
                pInputEsriTIN.Name = "inputESRI_TIN"
                pInputEsriTIN.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pInputEsriTIN)

                'Output Contour FC
                Dim pOutputFC As IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pOutputFC.DataType = New DEFeatureClassType
                pOutputFC.Value = New DEFeatureClass 'need empty constructor otherwise it reports that it's not initialised if MsgLvl = 3
                pOutputFC.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pOutputFC.DisplayName = "Output"
                pOutputFC.Enabled = True
                pOutputFC.Name = "outputFC"
                pOutputFC.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pOutputFC)

                'Contour Interval — Contour Interval for Elevation Z System.Double
                Dim pContourInterval As IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pContourInterval.DataType = New GPDoubleType
                pContourInterval.Value = New GPDouble 'need empty constructor otherwise it reports that it's not initialised if MsgLvl = 3
                pContourInterval.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pContourInterval.DisplayName = "Contour Interval"
                pContourInterval.Enabled = True
                pContourInterval.Name = "contourInterval"
                pContourInterval.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pContourInterval)

                ' Base value Z for constructing Contour Lines System.Double
                Dim pContourBaseZ As IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pContourBaseZ.DataType = New GPDoubleType
                pContourBaseZ.Value = New GPDouble 'need empty constructor otherwise it reports that it's not initialised if MsgLvl = 3
                pContourBaseZ.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pContourBaseZ.DisplayName = "Base Z"
                pContourBaseZ.Enabled = True
                pContourBaseZ.Name = "baseZ"
                pContourBaseZ.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(pContourBaseZ)

                'Create Superelevations? — Create Superelevations System.Boolean
                Dim pCreateSuperelevations As IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pCreateSuperelevations.DataType = New GPBooleanType
                pCreateSuperelevations.Value = New GPBoolean 'need empty constructor otherwise it reports that it's not initialised if MsgLvl = 3
                pCreateSuperelevations.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pCreateSuperelevations.DisplayName = "Create Superelevations?"
                pCreateSuperelevations.Enabled = True
                pCreateSuperelevations.Name = "superelevation"
                ' This is the only optional parameter, so the standard checks accept it when
                ' empty, and the Validate loop skips it.
                pCreateSuperelevations.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pArray.Add(pCreateSuperelevations)

                ' Assigning to the property name sets the value the getter returns.
                IGPFunction_ParameterInfo = pArray
            Catch
                IGPFunction_ParameterInfo = Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pOutputChk As Integer
        Dim pProxy As IFeatureClass = Nothing
        Dim pOutputMessage As IGPMessage
        Dim pMessages As IGPMessages
        pMessages = New GPMessagesClass
        Dim pParam As IGPParameter
        Dim pParamVar As IGPParameter
        Dim pLayerFileName As String = String.Empty
        Dim aFileType As String
        Try
            ' Filled only when still Nothing; Execute leaves these definitions as they are.
            If pEnumGPEnvironment Is Nothing Then pEnumGPEnvironment = IGPFunction_ParameterInfo

            ' InternalValidate does the generic type and required checks and yields one message
            ' per parameter. The loop below overrides some of these with ReplaceError at the same
            ' index.
            pMessages = m_gpUtilities.InternalValidate(pEnumGPEnvironment, paramvalues, updateValues, True, envMgr)

            'Check here for any specific parameter type, content, or interdependency checking
            For pOutputChk = 0 To pEnumGPEnvironment.Count - 1
                pParam = pEnumGPEnvironment.Element(pOutputChk)
                pParamVar = paramvalues.Element(pOutputChk)
                pValue = m_gpUtilities.UnpackGPValue(pParamVar)
                pOutputMessage = pMessages.GetMessage(pOutputChk)

                ' Empty values get no extra checks, so InternalValidate's own message for them
                ' stands.
                If pValue.IsEmpty Then GoTo CONTINUE_Renamed

                If pOutputChk = 0 Then
                    ' A non-existent input gets no extra checks either; only the generic message
                    ' from InternalValidate applies.
                    If m_gpUtilities.Exists(pValue) = False Then GoTo CONTINUE_Renamed
                    Dim aString As String = pValue.GetAsText
                    ' A backslash path is converted by FileTypeResolver and written back into the
                    ' value. The message returned by SetAsText is not checked.
                    If aString.Contains("\") Then
                        aString = FileTypeResolver.ETG_ConvertPathToETSFormat(aString)
                        Dim pMessage As IGPMessage = pValue.SetAsText(aString)
                    End If
                    ' Only the GPTinLayer and DETin type names are accepted. Any other type
                    ' replaces this parameter's message with an error.
                    If pValue.DataType.Name.Equals("GPTinLayer") Or pValue.DataType.Name.Equals("DETin") Then
                    Else
                        pMessages.ReplaceError(pOutputChk, 2, pParam.Name & " must be a Layer or 3D Analyst TIN layer Type.")

                    End If
                ElseIf pOutputChk = 1 Then ' Make sure that it is a FeatureClass Name
                    pLayerFileName = pValue.GetAsText
                    ' The converted path is used only to work out the file type. An empty file
                    ' type means no output schema is set.
                    If pLayerFileName.Contains("\") Then pLayerFileName = FileTypeResolver.ETG_ConvertPathToETSFormat(pLayerFileName)
                    aFileType = FileTypeResolver.ETG_GetFileType(pLayerFileName)
                    If Not aFileType = String.Empty Then
                        Dim m_TableEdit As IFieldsEdit = Nothing
                        ' A new, empty Fields collection is built, so FindField below finds
                        ' nothing, and the level field is added as a double.
                        Dim m_Fields As IFields = New Fields
                        If Not m_Fields Is Nothing Then m_TableEdit = CType(m_Fields, IFieldsEdit)
                        Dim idx As Long = m_TableEdit.FindField(g_cInt_Level)
                        If idx = -1 Then
                            Dim m_Field As IFieldEdit = New Field
                            m_Field.Name_2 = g_cInt_Level
                            m_Field.Type_2 = esriFieldType.esriFieldTypeDouble
                            m_TableEdit.AddField(m_Field)
                        End If
                        ' The schema is set on a clone and packed back into the same parameter
                        ' slot. This lets the output parameter describe a polyline feature class
                        ' carrying the level field before the tool runs.
                        Dim anIClone As IClone = pValue
                        Dim pOutValue As IGPValue = anIClone.Clone
                        Dim pFeatureClassName As IDEFeatureClass = pOutValue
                        pFeatureClassName.ShapeType = esriGeometryType.esriGeometryPolyline
                        Dim pDEDataset As IDETable = pFeatureClassName
                        pDEDataset.Fields = m_TableEdit
                        pOutValue = pDEDataset
                        m_gpUtilities.PackGPValue(pOutValue, pParamVar)
                    End If
                ElseIf pOutputChk = 3 Then

                ElseIf pOutputChk = 2 Then
                    ' Index 2 is the contour interval; Base Z (index 3) may be zero or below. Text
                    ' that is not a number makes CDbl throw, which ends up in the Catch below.
                    If CDbl(pValue.GetAsText) <= 0 Then
                        pMessages.ReplaceError(pOutputChk, 2, pParam.DisplayName & " Field must be greater than Zero")
                    End If
                End If
CONTINUE_Renamed:
            Next

            ' Holds one message per parameter, some replaced by the checks above.
            Return pMessages
        Catch
            ' Any exception in the loop, including a failed CDbl, adds one general error and
            ' returns the messages gathered so far.
            pMessages.AddError(2, "Error encountered in Initialize code. Error is : " & Err.Description & " Contact MiviLin")
            Return pMessages
        End Try


    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Try
            ' The core engine is created on first use and kept on WindowInterop, so later runs
            ' reuse it.
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_Core

            ' A local holds this run's parameters, so the definitions Validate uses stay in the
            ' field.
            Dim pEnumGPEnvironment As IArray = paramvalues
            'Get the tool parameters from the array
            'Defaults to Input TIN
            Dim pTinInLayer As ITin = Nothing
            ' Each parameter read follows the same pattern: take Value by position, then unpack it
            ' if it is an IGPVariable, to reach the underlying value.
            Dim pParameter As IGPParameter = CType(pEnumGPEnvironment.Element(0), IGPParameter)
            pValue = pParameter.Value
            If TypeOf pValue Is IGPVariable Then
                pValue = m_gpUtilities.UnpackGPValue(pValue)
            End If
            ' A DETin value is opened as a dataset, and a GPTinLayer is decoded to a layer whose
            ' Dataset is used. Any other type adds an error and stops, so pTinInLayer is never
            ' left as Nothing past this block.
            If pValue.DataType.Name = "DETin" Then
                ' When the TIN does not exist, an error is added and the tool stops.
                If m_gpUtilities.Exists(pValue) Then

                    pTinInLayer = m_gpUtilities.OpenDataset(pValue)
                Else
                    message.AddError(2, pParameter.Name & " must be a FeatureLayer, or 3D Analyst TIN layer Type.")
                    Exit Sub
                End If
            ElseIf pValue.DataType.Name = "GPTinLayer" Then
                Dim pTinLayer As ITinLayer = m_gpUtilities.DecodeLayer(pValue)
                ' Unlike the DETin branch, no existence check is made for a layer.
                pTinInLayer = pTinLayer.Dataset
            Else
                message.AddError(2, pParameter.Name & " must be a FeatureLayer, or 3D Analyst TIN layer Type.")
                Exit Sub
            End If

            'Get the tool parameters from the array
            'Defaults to outputFC
            Dim pTriOutputFC As String
            pParameter = CType(pEnumGPEnvironment.Element(1), IGPParameter)
            pValue = pParameter.Value
            If TypeOf pValue Is IGPVariable Then
                pValue = m_gpUtilities.UnpackGPValue(pValue)
            End If
            ' The output's text form is what the engine receives as the output location.
            pTriOutputFC = pValue.GetAsText
            ' Check if file ( dataset) exists.
            Dim pGeoProcessorSettings As IGeoProcessorSettings = envMgr
            ' An existing output is deleted only when overwriting is allowed. Otherwise the run
            ' stops before any contouring starts.
            If m_gpUtilities.Exists(pValue) Then
                If pGeoProcessorSettings.OverwriteOutput = True Then
                    message.AddWarning(pTriOutputFC & "already Exists ... DELETING dataset")
                    m_gpUtilities.Delete(pValue)
                Else
                    message.AddError(2, pTriOutputFC & "already exists and overWrite set to False")
                    Exit Sub
                End If
            End If
            'Get the tool parameters from the array
            'Defaults to contourInterval system.Double

            Dim pContourInterval As Double
            pParameter = CType(pEnumGPEnvironment.Element(2), IGPParameter)
            pValue = pParameter.Value
            If TypeOf pValue Is IGPVariable Then
                pValue = m_gpUtilities.UnpackGPValue(pValue)
            End If
            ' Validate has already required this to be greater than zero. Text that is not a
            ' number throws here and is reported by the Catch.
            pContourInterval = CDbl(pValue.GetAsText)
            'Get the tool parameters from the array
            'Defaults to baseZ
            Dim pBaseZ As Double
            pParameter = CType(pEnumGPEnvironment.Element(3), IGPParameter)
            pValue = pParameter.Value
            If TypeOf pValue Is IGPVariable Then
                pValue = m_gpUtilities.UnpackGPValue(pValue)
            End If
            ' Base Z has no range check, so zero and negative values pass straight to the engine.
            pBaseZ = CDbl(pValue.GetAsText)
            'Get the tool parameters from the array
            'Defaults to superelevation
            pParameter = CType(pEnumGPEnvironment.Element(4), IGPParameter)
            pValue = pParameter.Value
            If TypeOf pValue Is IGPVariable Then
                pValue = m_gpUtilities.UnpackGPValue(pValue)
            End If
            ' The optional flag is cast directly to IGPBoolean, and its Value becomes the
            ' superelevation switch passed to the engine.
            Dim pCreateSuperelevations As IGPBoolean = pValue
            Dim bCreateSuperelevations As Boolean = pCreateSuperelevations.Value

            Dim strMapUnit As String = String.Empty
            LogFile.ET_WriteLogEntry("Interpolate Contours Esri TIN", IGPFunction_DisplayName, True)
            ' The engine receives the TIN, output location, interval, base Z, a literal 0, the
            ' superelevation flag and strMapUnit. A Nothing result is treated as failure.
            Dim pOutputFC As IFeatureClass = WindowInterop.CoreEngine.InterpolateContoursEsriTin(pTinInLayer, pTriOutputFC, pContourInterval, pBaseZ, 0, bCreateSuperelevations, strMapUnit)
            If pOutputFC Is Nothing Then
                ' Whatever text strMapUnit holds after the call is appended to the error shown to
                ' the user.
                message.AddError(2, "Error Encountered running: " & IGPFunction_DisplayName & strMapUnit)
                LogFile.ET_WriteLogEntry("Error Encountered running", IGPFunction_DisplayName, True)
                ' Both the failure and success paths end with the same closing log entry, written
                ' with the False flag.
                LogFile.ET_WriteLogEntry("Check Log File for ERRORS", "Normal_End", False)
                Return
            End If
            LogFile.ET_WriteLogEntry("Normal end of Processing for ", IGPFunction_DisplayName, True)
            LogFile.ET_WriteLogEntry("Check Log File for ERRORS", "Normal_End", False)
        Catch
            ' An exception anywhere in Execute becomes a single tool error. Unlike the
            ' Nothing-result branch, nothing is written to the log file here.
            message.AddError(2, IGPFunction_DisplayName & " error: " & Err.Description)
        End Try

    End Sub

End Class
