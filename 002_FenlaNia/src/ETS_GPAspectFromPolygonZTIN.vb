' Defines a geoprocessing tool that takes a polygon feature layer whose features carry Z values
' and passes its feature class to the shared core engine, which writes a point feature class with
' an aspect text field. The framework reads ParameterInfo for the input layer and the output
' feature class, calls Validate while the values are edited and calls Execute to run the tool.
' Validate caches the definitions, rejects input without Z values and reshapes the output into a
' point schema. Execute decodes the layer, deletes or refuses an existing output per the overwrite
' setting, runs the engine and logs the result.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports App
Imports esriGeodatabase = ESRI.ArcGIS.Geodatabase
Imports esriGeoprocessing = ESRI.ArcGIS.Geoprocessing
Imports esriSystem = ESRI.ArcGIS.esriSystem

Public Class ETS_GPAspectFromPolygonZTIN
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

    ''' <summary>
    ''' Scratch value reused for each parameter in turn; it may hold the input layer or the output
    ''' value, and every Validate or Execute call overwrites it.
    ''' </summary>
    Private m_inputInTin As IGPValue = Nothing
    ''' <summary>
    ''' Cached definitions from ParameterInfo, filled on the first Validate call and kept for the
    ''' life of the instance.
    ''' </summary>
    Private m_paramvalues As IArray = Nothing
    Private m_gpUtilities As esriGeoprocessing.GPUtilities = New esriGeoprocessing.GPUtilities

#Region "IGPFunction Members"

    Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return My.Resources.Strings.GPAsFrPolyZDN
        End Get
    End Property

    Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return NameFactory.bd(38)
        End Get
    End Property

    Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 5030
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            Return My.Application.Info.DirectoryPath & My.Resources.Strings.ET_Tooltips
        End Get
    End Property

    Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return My.Resources.Strings.ET_GPAspectFromPolyZTIN_XML
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return My.Resources.Strings.GPAsFrPolyZN
        End Get
    End Property

    Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    ''' <summary>
    ''' Asks the shared generator form, created here if it does not yet exist, whether the tool is
    ''' licensed; the two strings go in empty and their returned contents are ignored.
    ''' </summary>
    Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        Dim resName As String
        Dim resCheck As String

        'make sure the ET_EngineObject is instantiated
        If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New ETS30_100.STE_GenFR
        resName = String.Empty : resCheck = String.Empty
        If WindowInterop.GeneratorForm.IsLicensed(resName, resCheck) Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Builds two required definitions on every read: index 0 is a feature layer limited to
    ''' polygons, index 1 is the output feature class. Validate and Execute depend on this order; an
    ''' exception yields Nothing.
    ''' </summary>
    Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                Dim paramvars As IArray = New esriSystem.ArrayClass
                Dim parameter As IGPParameterEdit
                Dim domainPolygon As IGPFeatureClassDomain

                'in esri polygon
                parameter = New GPParameterClass
                domainPolygon = New GPFeatureClassDomainClass
                ' Restricting the domain to polygons lets the standard validation reject other
                ' geometry types, so the custom checks only need to test for Z values.
                domainPolygon.AddType(esriGeometryType.esriGeometryPolygon)
                parameter.DataType = New GPFeatureLayerType
                parameter.Domain = domainPolygon
                ' An empty layer as default makes an unset input read as empty, so Validate skips
                ' its custom checks.
                parameter.Value = New GPFeatureLayer
                parameter.Direction = esriGeoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                parameter.DisplayName = My.Resources.Strings.GPfnPlg
                parameter.Name = My.Resources.Strings.GPfnPlgn
                parameter.Enabled = True
                parameter.ParameterType = esriGeoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                paramvars.Add(parameter)

                'out point feature class
                parameter = New GPParameterClass
                parameter.DataType = New DEFeatureClassType
                parameter.Value = New DEFeatureClass
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                parameter.DisplayName = My.Resources.Strings.GPAsFrPoint
                parameter.Enabled = True
                parameter.Name = My.Resources.Strings.GPAsFrPointN
                parameter.ParameterType = esriGeoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                paramvars.Add(parameter)

                Return paramvars

            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs standard validation first, then custom checks on each non-empty value, matching
    ''' parameter i to message i so ReplaceError overrides only that parameter's message. The input
    ''' must exist before its Z values are checked.
    ''' </summary>
    Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim fcInput As IFeatureClass = Nothing
        Dim pGPMessage As IGPMessage
        Dim gpMessages As IGPMessages = New GPMessages
        Dim ST_tinpath As String = String.Empty

        Try
            If m_paramvalues Is Nothing Then
                m_paramvalues = ParameterInfo
            End If

            ' Standard messages come back one per parameter, indexed the same way as the
            ' definitions.
            gpMessages = m_gpUtilities.InternalValidate(m_paramvalues, paramvalues, updateValues, True, envMgr)

            Dim pParam As IGPParameter
            Dim pGPValue As IGPParameter
            Dim i As Integer = 0
            For i = 0 To m_paramvalues.Count - 1
                pParam = m_paramvalues.Element(i)
                pGPValue = paramvalues.Element(i)
                ' Unpacking yields the underlying value of a variable or reference, so its text
                ' and existence can be read.
                m_inputInTin = m_gpUtilities.UnpackGPValue(pGPValue)

                pGPMessage = gpMessages.GetMessage(i)

                If Not m_inputInTin.IsEmpty Then
                    Select Case i
                        Case 0 'in polygon feature layer

                            If m_gpUtilities.Exists(m_inputInTin) Then

                                'check if catalog path contains "''"If found strip one 
                                Dim strInDS As String = m_inputInTin.GetAsText
                                If strInDS.Contains(g_ET.ETs.ETS) Then
                                    'strip one "'"
                                    strInDS = FileTypeResolver.ETG_FileNameWithoutQuotes(strInDS)

                                    ' The cleaned path is written back into the unpacked value
                                    ' before the layer is decoded below.
                                    m_inputInTin.SetAsText(strInDS)
                                End If

                                'the input polygons must carry Z values
                                Dim qFilter As IQueryFilter = Nothing
                                ' Decoding yields the layer's feature class, which the Z check
                                ' inspects.
                                m_gpUtilities.DecodeFeatureLayer(m_inputInTin, fcInput, qFilter)
                                If Not SpatialFunctions.ET_FCHasZ(fcInput) Then
                                    gpMessages.ReplaceError(i, 2, pParam.DisplayName & My.Resources.Strings.GPAsFrPolyZnoZ)
                                    ' Leaving the loop here means that, when the input lacks Z
                                    ' values, the output parameter (i = 1) is not reshaped in this
                                    ' pass; the messages are still returned.
                                    Exit For
                                End If
                            End If
                        ' The output is not rejected here; it is rebuilt so its point shape and
                        ' aspect field are known ahead of the run.
                        Case 1 'out featureClass covering theme
                            Dim outPath As String = m_inputInTin.GetAsText
                            If outPath.Contains(g_ET.ETs.ETS) Then
                                'strip one "'"
                                outPath = FileTypeResolver.ETG_FileNameWithoutQuotes(outPath)
                            End If
                            ' Only a path that yields a feature class name gets the schema; an
                            ' empty name leaves the value as entered.
                            Dim outFile As String = FileTypeResolver.ET_GetFeatureClassNameFromPath(outPath)
                            If outFile <> String.Empty Then
                                Dim qFieldsEdit As IFieldsEdit = Nothing
                                Dim qFields As IFields = New esriGeodatabase.FieldsClass
                                If qFields IsNot Nothing Then qFieldsEdit = CType(qFields, IFieldsEdit)
                                ' A result of -1 means no field with that name exists, so the
                                ' aspect field is added as a string field.
                                Dim lFieldIdx As Int64 = qFieldsEdit.FindField(My.Resources.Strings.FNASPECT)
                                If lFieldIdx = -1 Then
                                    ' couldn't find field so add it
                                    Dim tmpFieldEdit1 As IFieldEdit = New Field
                                    tmpFieldEdit1.Name = My.Resources.Strings.FNASPECT
                                    tmpFieldEdit1.Type = esriFieldType.esriFieldTypeString
                                    qFieldsEdit.AddField(tmpFieldEdit1)
                                End If

                                ' The clone is reshaped instead of the original; a value that is
                                ' not a DE feature class fails the cast and ends in the Catch.
                                Dim outGPVar As IClone = CType(m_inputInTin, IClone)
                                Dim pDEFC As IDEFeatureClass = CType(outGPVar.Clone, IDEFeatureClass)
                                pDEFC.ShapeType = esriGeometryType.esriGeometryPoint
                                Dim pDE As IDETable = pDEFC
                                pDE.Fields = qFieldsEdit
                                Dim outDEVal As IGPValue = CType(pDE, IGPValue)

                                ' Packing places the reshaped element back into the parameter
                                ' passed in, so the entered value is replaced by the point schema.
                                Call m_gpUtilities.PackGPValue(outDEVal, pGPValue)
                            End If

                    End Select

                End If

            Next i

            Return gpMessages

        Catch ex As Exception
            ' An exception adds one error with its text; messages gathered before it are kept.
            gpMessages.AddError(2, "Error in Validate method: " & Err.Description & ".")
            Return gpMessages
        End Try
    End Function

    ''' <summary>
    ''' Reads the run's values in the order ParameterInfo defines, decodes the input layer, checks
    ''' the output location and calls the engine. The Z check from Validate is not repeated here.
    ''' Each failure adds an error to message and returns without throwing.
    ''' </summary>
    Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim fcInTin As IFeatureClass = Nothing
        Dim outTheme As IFeatureClass
        Dim pGPParam As IGPParameter
        Dim outFeatureClass As IFeatureClass = Nothing

        Try
            'make sure the ET_Core is instantiated
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_Core

            ' A local holds this run's values, so the definitions Validate keeps stay in the field.
            Dim m_paramvalues As IArray = paramvalues
            Dim pGPVar As IGPVariable

            'parameter 0 in polygon feature layer
            pGPParam = m_paramvalues.Element(0)
            m_inputInTin = pGPParam.Value

            pGPVar = TryCast(m_inputInTin, IGPVariable)
            If pGPVar IsNot Nothing Then
                m_inputInTin = m_gpUtilities.UnpackGPValue(m_inputInTin)
            End If
            Dim qFilter As IQueryFilter = Nothing
            ' The decoded feature class, not the layer, is what the engine receives below.
            m_gpUtilities.DecodeFeatureLayer(m_inputInTin, fcInTin, qFilter)

            'parameter 1 out fCover
            pGPParam = m_paramvalues.Element(1)
            m_inputInTin = pGPParam.Value
            ' The output value is unwrapped like the input before its text and existence are read.
            If TypeOf (m_inputInTin) Is IGPVariable Then m_inputInTin = m_gpUtilities.UnpackGPValue(m_inputInTin)
            Dim outFeatureCoverName As String = m_inputInTin.GetAsText
            Dim envm As IGeoProcessorSettings = envMgr
            ' An existing output is removed with a warning when overwriting is allowed; otherwise
            ' the run stops with an error before the engine is called.
            If m_gpUtilities.Exists(m_inputInTin) Then
                If envm.OverwriteOutput Then
                    message.AddWarning(outFeatureCoverName & My.Resources.Strings.ET_WarningOutputAlreadyExisted)
                    m_gpUtilities.Delete(m_inputInTin)
                Else
                    message.AddError(2, outFeatureCoverName & My.Resources.Strings.ET_ErrorOutputAlreadyExisted)
                    Return
                End If
            End If

            '-------------------------------------------------------------------------------
            ' perform operation
            Dim errorReport As String = String.Empty

            '-------------------------------------------------------------------------------
            'Log start of execution
            LogFile.ET_WriteLogEntry(My.Resources.Strings.ET_LogStartExecScriptMsg, DisplayName, True)

            ' The engine returns the created point feature class, or Nothing with a reason written
            ' into errorReport.
            outTheme = WindowInterop.CoreEngine.AspectFromETTin(fcInTin, outFeatureCoverName, errorReport)
            If outTheme Is Nothing Then
                message.AddError(2, My.Resources.Strings.GPasFrErrExecFailed & DisplayName & errorReport)
                LogFile.ET_WriteLogEntry(My.Resources.Strings.ET_LogEnd, DisplayName, True)
                ' On failure the finished log entry repeats the full error text, including the
                ' display name and errorReport.
                LogFile.ET_WriteLogEntry(My.Resources.Strings.ET_LogFinished, My.Resources.Strings.GPasFrErrExecFailed & DisplayName & errorReport, False)
                Return
            End If
            LogFile.ET_WriteLogEntry(My.Resources.Strings.ET_LogSucceeded, DisplayName, True)
            LogFile.ET_WriteLogEntry(My.Resources.Strings.ET_LogFinished, My.Resources.Strings.ET_GeneralSucceeded, False)

        Catch ex As Exception
            ' Unexpected exceptions become one error built from the display name and exception
            ' text; nothing is rethrown and no end or finished log entry is written.
            message.AddError(2, DisplayName & My.Resources.Strings.ET_ErrorOccured & Err.Description)

        End Try

    End Sub

#End Region


End Class
