' Exposes a geoprocessing tool that reads a polygon feature layer carrying Z values and writes a
' polyline feature class built by the core engine's EdgesFromETTin call. ParameterInfo declares
' three parameters in a fixed order: a required input polygon layer, a required output feature
' class and an optional boolean. Validate and Execute both address these by index 0, 1 and 2, so
' that order must be kept. Validate rejects input without Z and describes the output schema as
' polylines with four added fields. Execute unpacks the values, handles an existing output
' according to the overwrite setting, runs the engine and writes log entries for start and
' outcome.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports App
Public Class ETS_GPEdgesPolygonZTIN
    Implements IGPFunction
    ''' <summary>
    ''' Scratch holder for the unpacked value of whichever parameter is being handled; Validate and
    ''' Execute each overwrite it per parameter, so it carries no meaning from one call to the next.
    ''' </summary>
    Private pEdgesVar As IGPValue
    ''' <summary>
    ''' Validate fills this from ParameterInfo only while it is Nothing and then reuses it as the
    ''' parameter definitions; Execute assigns the runtime values array here.
    ''' </summary>
    Private pEdgesVarArray As IArray
    Private pGPUtilities As New GPUtilities

#Region "IGPFunction Members"
    Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return StringTable.ETSTextRes(11277)
        End Get
    End Property
    Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return NameFactory.bd(18)
        End Get
    End Property
    Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 6140
        End Get
    End Property
    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The resource text is appended directly to the application directory, with no
            ' separator inserted between them.
            Return My.Application.Info.DirectoryPath & StringTable.ETSTextRes(28457)
        End Get
    End Property
    Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return StringTable.ETSTextRes(29468)
        End Get
    End Property
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return StringTable.ETSTextRes(3243)
        End Get
    End Property
    Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the geoprocessing framework to show its default dialog.
            Return Nothing
        End Get
    End Property
    Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function
    Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New ETS30_100.STE_GenFRClass
        Dim strVersion As String = String.Empty
        Dim strCopywrite As String = String.Empty
        If DirectCast(WindowInterop.GeneratorForm, ETS30_100._STE_GenFR).IsLicensed(strVersion, strCopywrite) = True Then Return True
        Return False
    End Function
    Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' A fresh array is built on every read; any exception while building it yields Nothing
            ' instead of an error.
            Try
                Dim pParameters As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim pFeatureClasDomain As IGPFeatureClassDomain
                Dim pParam As IGPParameterEdit = New GPParameter
                'Input Polygon Features
                pFeatureClasDomain = New GPFeatureClassDomain
                ' The domain limits the input layer to polygon feature classes.
                pFeatureClasDomain.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon)
                pParam.DataType = New GPFeatureLayerType
                pParam.Domain = pFeatureClasDomain
                pParam.Value = New GPFeatureLayer
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = StringTable.ETSTextRes(29521)
                pParam.Name = StringTable.ETSTextRes(29548)
                pParam.Enabled = True
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                pParameters.Add(pParam)

                'Output  Edge Feature
                pParam = New GPParameter
                ' The output is a feature class description whose shape type and fields are filled
                ' in later by Validate.
                pParam.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType
                pParam.Value = New DEFeatureClass
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = StringTable.ETSTextRes(28569)
                pParam.Enabled = True
                pParam.Name = StringTable.ETSTextRes(28610)
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                pParameters.Add(pParam)

                'Optimize Output
                pParam = New GPParameter
                pParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPBooleanType
                pParam.Value = New ESRI.ArcGIS.Geoprocessing.GPBoolean
                pParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = StringTable.ETSTextRes(28645)
                pParam.Enabled = True
                pParam.Name = StringTable.ETSTextRes(28682)
                ' Optional, so the value may stay at the GPBoolean default; Execute reads its
                ' Value without checking whether it was set.
                pParam.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                pParameters.Add(pParam)

                Return pParameters
            Catch
                Return Nothing
            End Try

        End Get
    End Property


    Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pFeatureClass As IFeatureClass = Nothing
        Dim pMessage As IGPMessage
        Dim pEditmessages As IGPMessages = New GPMessages
        Dim lNewFieldPos As Long
        Dim pParameter As IGPParameter
        Dim pGpParameter As IGPParameter
        Dim strWorkname As String = String.Empty
        Try
            If pEdgesVarArray Is Nothing Then
                pEdgesVarArray = ParameterInfo
            End If

            ' InternalValidate runs the framework's standard checks and returns one message per
            ' parameter, which the loop below fetches by the same index as the definitions and
            ' values.
            pEditmessages = pGPUtilities.InternalValidate(pEdgesVarArray, paramvalues, updateValues, True, envMgr)


            For intCount As Integer = 0 To pEdgesVarArray.Count - 1
                pParameter = pEdgesVarArray.Element(intCount)
                pGpParameter = paramvalues.Element(intCount)
                pEdgesVar = pGPUtilities.UnpackGPValue(pGpParameter)
                pMessage = pEditmessages.GetMessage(intCount)
                ' Empty values are skipped, so a blank parameter keeps only the standard message.
                If pEdgesVar.IsEmpty = False Then
                    Select Case intCount
                        Case 0 'Input Polygons
                            ' A missing input is left with its standard message; no Z check runs
                            ' for it.
                            If pGPUtilities.Exists(pEdgesVar) = False Then Continue For
                            strWorkname = pEdgesVar.GetAsText
                            ' The path is brought to the form the tools open only when the marker
                            ' text is found, and the message returned by SetAsText is not used.
                            If strWorkname.Contains(StringTable.ETSTextRes(28454)) Then
                                strWorkname = FileTypeResolver.ETG_ConvertPathToETSFormat(strWorkname)
                                Dim pMsg As IGPMessage = pEdgesVar.SetAsText(strWorkname)
                            End If
                            Dim pQueryFilter As IQueryFilter = Nothing
                            ' DecodeFeatureLayer resolves the layer value into its feature class;
                            ' the query filter it also returns is not used.
                            pGPUtilities.DecodeFeatureLayer(pEdgesVar, pFeatureClass, pQueryFilter)
                            ' Input without Z replaces that parameter's message with an error of
                            ' code 2, and Exit For ends the loop, so the output schema is not set
                            ' in this pass.
                            If SpatialFunctions.ET_FCHasZ(pFeatureClass) = False Then
                                pEditmessages.ReplaceError(intCount, 2, pParameter.DisplayName & StringTable.ETSTextRes(29575))
                                Exit For
                            End If
                        Case 1 'Output
                            strWorkname = pEdgesVar.GetAsText
                            ' The same marker check and conversion as for the input, but only the
                            ' local text changes; the parameter value is not rewritten.
                            If strWorkname.Contains(StringTable.ETSTextRes(28454)) Then strWorkname = FileTypeResolver.ETG_ConvertPathToETSFormat(strWorkname)
                            Dim strDbFromName As String = FileTypeResolver.ET_GetFeatureClassNameFromPath(strWorkname)
                            ' No feature class name can be taken from the text yet, so no schema
                            ' is built for the output.
                            If strDbFromName = String.Empty Then Continue For
                            Dim pFields As IFields
                            Dim pFieldsEdit As IFieldsEdit
                            Dim pNewField As IFieldEdit
                            pFieldsEdit = Nothing
                            ' The collection starts empty, so each FindField guard returns -1 and
                            ' only stops the same name from being added twice within this block.
                            pFields = New Fields
                            'Using the IFields Interface
                            If TypeOf (pFields) Is IFields Then
                                pFieldsEdit = pFields
                            End If
                            ' Three double fields followed by one string field are appended in
                            ' this order.
                            lNewFieldPos = pFieldsEdit.FindField(StringTable.ETSTextRes(28872))
                            If lNewFieldPos = -1 Then
                                pNewField = New ESRI.ArcGIS.Geodatabase.Field
                                pNewField.Name = StringTable.ETSTextRes(28872)
                                pNewField.Type = esriFieldType.esriFieldTypeDouble
                                pFieldsEdit.AddField(pNewField)
                            End If
                            lNewFieldPos = pFieldsEdit.FindField(StringTable.ETSTextRes(28893))
                            If lNewFieldPos = -1 Then
                                pNewField = New ESRI.ArcGIS.Geodatabase.Field
                                pNewField.Name = StringTable.ETSTextRes(28893)
                                pNewField.Type = esriFieldType.esriFieldTypeDouble
                                pFieldsEdit.AddField(pNewField)
                            End If
                            lNewFieldPos = pFieldsEdit.FindField(StringTable.ETSTextRes(28910))
                            If lNewFieldPos = -1 Then
                                pNewField = New ESRI.ArcGIS.Geodatabase.Field
                                pNewField.Name = StringTable.ETSTextRes(28910)
                                pNewField.Type = esriFieldType.esriFieldTypeDouble
                                pFieldsEdit.AddField(pNewField)
                            End If
                            lNewFieldPos = pFieldsEdit.FindField(StringTable.ETSTextRes(28927))
                            If lNewFieldPos = -1 Then
                                pNewField = New ESRI.ArcGIS.Geodatabase.Field
                                pNewField.Name = StringTable.ETSTextRes(28927)
                                pNewField.Type = esriFieldType.esriFieldTypeString
                                pFieldsEdit.AddField(pNewField)
                            End If
                            ' The output value is cloned, the clone is edited as a feature class
                            ' description, and it is packed back into the parameter below.
                            Dim myClone As IClone = pEdgesVar
                            Dim pDEFeatureClass As IDEFeatureClass
                            Dim pDETable As IDETable
                            Dim pValue As IGPValue
                            pValue = myClone.Clone
                            pDEFeatureClass = pValue
                            ' The output is described as polylines even though the input is
                            ' polygons.
                            pDEFeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline
                            pDETable = pDEFeatureClass
                            pDETable.Fields = pFieldsEdit
                            pValue = pDETable
                            ' Writing the described schema back into the parameter lets the
                            ' framework see the output's shape type and fields before Execute
                            ' runs.
                            pGPUtilities.PackGPValue(pValue, pGpParameter)
                        Case 2

                    End Select
                End If
            Next
            Return pEditmessages
        Catch
            ' Any exception becomes one error of code 2 wrapping Err.Description between two
            ' resource strings, and the messages gathered so far are still returned.
            pEditmessages.AddError(2, StringTable.ETSTextRes(28942) & Err.Description & StringTable.ETSTextRes(28949))
            Return pEditmessages
        End Try
    End Function
    Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pInputLayer As IFeatureClass = Nothing
        Dim strOptimize As String = StringTable.ETSTextRes(28968)
        Dim pOutputFc As IFeatureClass
        Dim pGpParameter As IGPParameter
        Dim pOutputFeatureClass As IFeatureClass = Nothing
        Dim pInputGpBoolean As IGPBoolean
        Dim bOptimize As Boolean
        Dim strWorkname As String
        Try
            ' The shared core engine is created on first use and then reused by later runs.
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass
            ' Runtime values are read by index in the order ParameterInfo declared them: 0 input,
            ' 1 output, 2 flag.
            pEdgesVarArray = paramvalues
            pGpParameter = pEdgesVarArray.Element(0)
            pEdgesVar = pGpParameter.Value
            ' A value may arrive wrapped in a variable, so it is unpacked to the underlying value
            ' before use.
            If TypeOf (pEdgesVar) Is IGPVariable Then
                pEdgesVar = pGPUtilities.UnpackGPValue(pEdgesVar)
            End If
            Dim pQueryFilter As IQueryFilter = Nothing
            pGPUtilities.DecodeFeatureLayer(pEdgesVar, pInputLayer, pQueryFilter)
            pGpParameter = pEdgesVarArray.Element(1)
            pEdgesVar = pGpParameter.Value
            If TypeOf (pEdgesVar) Is IGPVariable Then
                pEdgesVar = pGPUtilities.UnpackGPValue(pEdgesVar)
            End If
            ' The output's text form is the path handed to the engine as the target to create.
            strWorkname = pEdgesVar.GetAsText
            Dim pgset As IGeoProcessorSettings = envMgr
            ' An existing output is deleted after a warning when overwrite is enabled; otherwise
            ' an error is added and the engine is never called.
            If pGPUtilities.Exists(pEdgesVar) Then
                If pgset.OverwriteOutput = True Then
                    message.AddWarning(strWorkname & StringTable.ETSTextRes(29070))
                    pGPUtilities.Delete(pEdgesVar)
                Else
                    message.AddError(2, strWorkname & StringTable.ETSTextRes(29133))
                    Exit Sub
                End If
            End If

            pGpParameter = pEdgesVarArray.Element(2)
            pEdgesVar = pGpParameter.Value
            If TypeOf (pEdgesVar) Is IGPVariable Then
                pEdgesVar = pGPUtilities.UnpackGPValue(pEdgesVar)
            End If
            ' The cast expects the third value to be a GPBoolean; any other type throws and ends
            ' in the Catch block.
            pInputGpBoolean = pEdgesVar
            bOptimize = pInputGpBoolean.Value
            Dim strError As String = String.Empty
            LogFile.ET_WriteLogEntry(StringTable.ETSTextRes(29319), DisplayName, True)
            ' EdgesFromETTin takes the input feature class, output path and flag, and fills
            ' strError by reference; a Nothing result signals failure.
            pOutputFc = DirectCast(WindowInterop.CoreEngine, ETS30_100._ETS_Core).EdgesFromETTin(pInputLayer, strWorkname, bOptimize, strError)
            ' Both branches write a closing pair of log entries; only the failure branch adds an
            ' error carrying the engine's strError text.
            If pOutputFc Is Nothing Then
                message.AddError(2, StringTable.ETSTextRes(29330) & DisplayName & strError)
                LogFile.ET_WriteLogEntry(StringTable.ETSTextRes(29365), DisplayName, True)
                LogFile.ET_WriteLogEntry(StringTable.ETSTextRes(29376), StringTable.ETSTextRes(29445), False)
                Exit Sub
            Else
                LogFile.ET_WriteLogEntry(StringTable.ETSTextRes(29448), DisplayName, True)
                LogFile.ET_WriteLogEntry(StringTable.ETSTextRes(29376), StringTable.ETSTextRes(29445), False)
                Exit Sub
            End If

        Catch
            ' Any exception during the run is reported as one error of code 2 that carries the
            ' tool's display name and Err.Description.
            message.AddError(2, DisplayName & StringTable.ETSTextRes(29463) & Err.Description)
        End Try

    End Sub
#End Region
End Class
