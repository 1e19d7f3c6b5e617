' Geoprocessing tool that takes a polygon boundary layer with Z values and a Z level, and asks the
' shared core engine for the volume and area above and below that level. It then appends the
' results to a text file. The framework reads ParameterInfo to build three parameters in a fixed
' order: boundary layer, output text file and Z value. Validate checks them before a run, and
' Execute reads them by the same indexes, calls the engine and logs the outcome. m_ParameterArray
' and m_GPValue are shared between these methods, and Execute replaces the parameter array that
' Validate otherwise builds lazily.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesFile
Imports App

Public Class ETS_GPVolumeOfPolygonZTIN

    Implements IGPFunction

#Region "Class level variables"
    ''' <summary>
    ''' Scratch holder for the parameter value currently being examined; Validate and Execute
    ''' overwrite it for every parameter, so nothing in it is meaningful between calls.
    ''' </summary>
    Dim m_GPValue As IGPValue
    ''' <summary>
    ''' Parameter array Validate walks as its schema; it is built from ParameterInfo only when still
    ''' Nothing, and Execute replaces it with the runtime values, so a later Validate reuses those
    ''' instead of rebuilding.
    ''' </summary>
    Dim m_ParameterArray As IArray
    Private m_GPUtilities As GPUtilities = New GPUtilitiesClass
#End Region

    ''' <summary>
    ''' Also used as the label in Execute's log entries and error texts, so changing this resource
    ''' changes those messages too.
    ''' </summary>
    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return My.Resources.T_V_EC_057_VolumeOfPolygonFromTIN
        End Get
    End Property

    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(NameFactory.bd(42), IName)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 5030
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' No separator is inserted between the application directory and the help file
            ' resource, so that resource text has to supply one; the part after "::" selects the
            ' topic inside the compiled help file.
            Return My.Application.Info.DirectoryPath & My.Resources.T_G_ET_Surface_chm + "::/HTML/ETS_EC_042_VolumeOfPolygonFromTIN.htm"
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return My.Resources.T_V_EC_057_VolumeOfPolygonFromTIN_xml
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return My.Resources.T_GPVolumeOfPolygonZTIN
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            'Return Nothing in order to have the Modelbuilder create the dialog based on the parameter types
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Nothing here means no custom renderer for any parameter.
    ''' </summary>
    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    ''' <summary>
    ''' Creates the shared generator form on first use and reuses it afterwards; the two empty
    ''' strings are passed to its license check, anything it puts in them is ignored, and the tool
    ''' counts as licensed only when that check returns True.
    ''' </summary>
    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        'Reference to ETS_Core30 COM component
        If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New ETS30_100.STE_GenFRClass
        Dim s1 As String = String.Empty
        Dim s2 As String = String.Empty
        If WindowInterop.GeneratorForm.IsLicensed(s1, s2) = True Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Builds a fresh array on every read; the index order here (0 boundary layer, 1 output file, 2
    ''' Z value) is what Validate's Select Case and Execute's Element(n) lookups depend on, so
    ''' reordering means changing all three places. Any exception returns Nothing.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                'Create array of parameters
                Dim pGPParamArr As IArray
                pGPParamArr = New ESRI.ArcGIS.esriSystem.Array

                'Parameter 0:  input GPFeatureLayer
                'Polygon type feature class acting as input boundary class
                'It may be a shapefile or a geodatabase FC
                Dim oFCName As IGPFeatureClassDomain
                Dim pGPParams As IGPParameterEdit = New GPParameter
                'Another object named oFCName is also used to set the Content property of the object pGPParameters
                oFCName = New GPFeatureClassDomain
                ' The domain limits the input to polygon geometry; whether the features carry Z is
                ' checked separately in Validate.
                oFCName.AddType((ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon))

                'Bug # 98 A feature layer has been created to solve this issue.
                pGPParams.DataType = New GPFeatureLayerType
                pGPParams.Domain = oFCName
                pGPParams.Value = New GPFeatureLayer
                pGPParams.Direction = (esriGPParameterDirection.esriGPParameterDirectionInput)
                pGPParams.DisplayName = My.Resources.C_Par_003_InputBoundaryClass
                pGPParams.Name = My.Resources.C_Par_003_InputBoundaryClass
                pGPParams.Enabled = True
                pGPParams.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pGPParamArr.Add(pGPParams)

                'Parameter 1:  OutPut textfile
                'Textfile to list all output volumes
                pGPParams = New GPParameter
                ' An output DEFile lets the user name a file that does not exist yet; Execute
                ' creates or appends to it.
                pGPParams.DataType = New DEFileType
                pGPParams.Value = New DEFile
                pGPParams.Direction = (esriGPParameterDirection.esriGPParameterDirectionOutput)
                pGPParams.DisplayName = My.Resources.C_Par_038_OutputTextFile
                pGPParams.Enabled = True
                pGPParams.Name = My.Resources.C_Par_038_OutputTextFile
                pGPParams.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pGPParamArr.Add(pGPParams)

                'Parameter 2: Input z value
                pGPParams = New GPParameter
                ' Required level against which Execute has the engine split volume and area into
                ' above and below.
                pGPParams.DataType = (New GPDoubleType)
                pGPParams.Value = (New GPDouble)
                pGPParams.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParams.DisplayName = My.Resources.C_Par_001_ZValue
                pGPParams.Enabled = True
                pGPParams.Name = My.Resources.C_Par_001_ZValue
                pGPParams.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pGPParamArr.Add(pGPParams)

                Return pGPParamArr


            Catch ex As Exception
                Return Nothing
            End Try

        End Get

    End Property

    ''' <summary>
    ''' Runs the standard internal validation first, then adds checks only for non-empty values: a
    ''' boundary layer without Z turns that parameter's message into an error, and an existing
    ''' output file gets a warning. Any exception is turned into one added error instead of
    ''' propagating.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, _
                              ByVal updateValues As Boolean, _
                              ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pFc As IFeatureClass = Nothing
        Dim pMessage As IGPMessage
        Dim pOutMessages As IGPMessages = New GPMessagesClass()

        Try
            If m_ParameterArray Is Nothing Then m_ParameterArray = ParameterInfo()
            ' The loop below reads GetMessage(validateIndex), so it relies on these messages
            ' lining up with the parameter indexes.
            pOutMessages = m_GPUtilities.InternalValidate(m_ParameterArray, paramvalues, updateValues, True, envMgr)

            Dim validateIndex As Integer
            Dim sDataset As String

            For validateIndex = 0 To m_ParameterArray.Count - 1

                Dim para As IGPParameter = DirectCast(m_ParameterArray.Element(validateIndex), IGPParameter)
                Dim pGPValue As IGPParameter = DirectCast(paramvalues.Element(validateIndex), IGPParameter)
                ' Unpacking resolves variables to their underlying value so that IsEmpty and
                ' Exists test the real data.
                m_GPValue = m_GPUtilities.UnpackGPValue(pGPValue)
                pMessage = pOutMessages.GetMessage(validateIndex)

                ' To set a Warning message when an existing shape file/Geodatabase FC used as output
                If Not m_GPValue.IsEmpty Then

                    Select Case validateIndex
                        Case 0

                            If m_GPUtilities.Exists(m_GPValue) Then
                                sDataset = m_GPValue.GetAsText()
                                ' A path containing the dataset marker is rewritten and stored
                                ' back into the value, so the rewritten path is the one decoded
                                ' below.
                                If sDataset.Contains(My.Resources.S_DatasetPathMarker) Then
                                    sDataset = FileTypeResolver.ETG_ConvertPathToETSFormat(sDataset)
                                    m_GPValue.SetAsText(sDataset)
                                End If
                                ' Fills pFc with the feature class behind the layer, which the Z
                                ' check needs.
                                m_GPUtilities.DecodeFeatureLayer(m_GPValue, pFc, Nothing)
                                'check for the Z value
                                If SpatialFunctions.ET_FCHasZ(pFc) = False Then
                                    ' Error code 2 replaces the default message; Exit For then
                                    ' ends the loop, so the output-file warning is not produced in
                                    ' the same pass.
                                    pOutMessages.ReplaceError(validateIndex, 2, _
                                                              para.DisplayName + My.Resources.V_007_CoordinatesWithoutZ)
                                    Exit For
                                End If
                            End If

                        Case 1
                            ' Only a warning, because Execute appends a new block to an existing
                            ' file rather than failing.
                            If m_GPUtilities.Exists(m_GPValue) Then pOutMessages.ReplaceWarning(validateIndex, (para.DisplayName + My.Resources.V_004_FileAlreadyExists))
                    End Select

                End If

            Next

            Return pOutMessages

        Catch ex As Exception
            ' The resource text is followed by the exception description and a closing parenthesis
            ' added here.
            pOutMessages.AddError(2, My.Resources.V_001_ValidateError & Err.Description & ")")
            Return pOutMessages
        End Try

    End Function

    ''' <summary>
    ''' Reads the three parameters by index, runs the engine's volume routine and writes its
    ''' results; success and engine failure both log and leave through Exit Sub, while any exception
    ''' is reported as one error code 2.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, _
                        ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, _
                        ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, _
                        ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Try
            'We need a reference to ETS_Core30 COM component
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass

            ' From here the field holds the runtime values, not the schema that ParameterInfo
            ' builds.
            m_ParameterArray = paramvalues

            Dim pParam As IGPParameter
            pParam = m_ParameterArray.Element(0)

            'Get input boundary class
            Dim opFeatArea As IFeatureClass = Nothing
            ' In ModelBuilder a parameter can hold a variable instead of a direct value, hence the
            ' unpack before decoding; the same pattern repeats for the other two parameters.
            m_GPValue = pParam.Value
            ' The value of the parameter is an IGPVariable object containing a string.
            Dim pInputVariable As IGPVariable = TryCast(m_GPValue, IGPVariable)
            If pInputVariable IsNot Nothing Then
                '   Get the value of the variable; it may be a string or an IGPValue object.
                m_GPValue = m_GPUtilities.UnpackGPValue(m_GPValue)
            End If
            ' Fills opFeatArea with the boundary feature class passed to the engine.
            m_GPUtilities.DecodeFeatureLayer(m_GPValue, opFeatArea, Nothing)

            'Get output text file containing volume
            pParam = m_ParameterArray.Element(1)
            m_GPValue = pParam.Value
            Dim pOutputVariable As IGPVariable = TryCast(m_GPValue, IGPVariable)
            If pOutputVariable IsNot Nothing Then
                '   Get the value of the variable; it may be a string or an IGPValue object.
                m_GPValue = m_GPUtilities.UnpackGPValue(m_GPValue)
            End If
            Dim outputTextFile As String
            ' The text of the value is used as a plain file path for System.IO below.
            outputTextFile = m_GPValue.GetAsText()

            'Get input z value
            pParam = m_ParameterArray.Element(2)
            m_GPValue = pParam.Value
            Dim pZVariable As IGPVariable = TryCast(m_GPValue, IGPVariable)
            If pZVariable IsNot Nothing Then
                '   Get the value of the variable; it may be a string or an IGPValue object.
                m_GPValue = m_GPUtilities.UnpackGPValue(m_GPValue)
            End If
            Dim dZvalue As Double
            ' Assigning text to a Double uses VB's implicit conversion under the current culture,
            ' so "12.5" becomes 12.5 where the decimal separator is a dot; text that cannot be
            ' converted throws into the Catch at the end.
            dZvalue = m_GPValue.GetAsText


            'declare output variables
            Dim dVolumeAbove, dAreaAbove, dSAreaAbove As Double
            Dim dVolumeBelow, dAreaBelow, dSAreaBelow As Double
            Dim sInfo As String

            sInfo = String.Empty

            ' The start entry is logged before the engine call, so the log shows the attempt even
            ' if the call throws.
            LogFile.ET_WriteLogEntry(Ets_Language.ETS_LogEntry, DisplayName, True)
            ' True means the out values are usable; False leaves the engine's explanation in
            ' sInfo, which is appended to the error below.
            If WindowInterop.CoreEngine.VolumeOfETTin(opFeatArea, dZvalue, dAreaAbove, dVolumeAbove, dAreaBelow, dVolumeBelow, sInfo) = True Then

                'open text file in append mode. If file doesn't exists, create it
                Dim strOutputTextFile As System.IO.FileInfo
                strOutputTextFile = New System.IO.FileInfo(outputTextFile)
                ' Both branches write the same six lines (Z, volume above, area above, volume
                ' below, area below, separator), so every run adds one block; for example, runs
                ' with Z 10 and then Z 20 leave two blocks in that order.
                If (strOutputTextFile.Exists = False) Then
                    'if file doesn't exists then create it, write input z value , volume (Below and above)
                    'and area (Below and above)
                    Using sw As System.IO.StreamWriter = System.IO.File.CreateText(outputTextFile)
                        'Write to the file
                        sw.WriteLine((My.Resources.Z_EC_TXT_001_ZvalueForCalculations & dZvalue))
                        sw.WriteLine((My.Resources.Z_EC_TXT_002_VolumeAboveTIN & dVolumeAbove))
                        sw.WriteLine((My.Resources.Z_EC_TXT_003_AreaAboveTIN & dAreaAbove))
                        sw.WriteLine((My.Resources.Z_EC_TXT_004_VolumeBelowTIN & dVolumeBelow))
                        sw.WriteLine((My.Resources.Z_EC_TXT_005_AreaBelowTIN & dAreaBelow))
                        sw.WriteLine(My.Resources.Z_EC_TXT_006_Space_String)
                        'Close the file
                        sw.Close()
                    End Using
                    strOutputTextFile = New System.IO.FileInfo(outputTextFile)
                Else
                    'if file exists then append the volume and area with current input z value
                    Using sw As System.IO.StreamWriter = System.IO.File.AppendText(outputTextFile)
                        'Write to the file
                        sw.WriteLine((My.Resources.Z_EC_TXT_001_ZvalueForCalculations & dZvalue))
                        sw.WriteLine((My.Resources.Z_EC_TXT_002_VolumeAboveTIN & dVolumeAbove))
                        sw.WriteLine((My.Resources.Z_EC_TXT_003_AreaAboveTIN & dAreaAbove))
                        sw.WriteLine((My.Resources.Z_EC_TXT_004_VolumeBelowTIN & dVolumeBelow))
                        sw.WriteLine((My.Resources.Z_EC_TXT_005_AreaBelowTIN & dAreaBelow))
                        sw.WriteLine(My.Resources.Z_EC_TXT_006_Space_String)
                        'Close the file
                        sw.Close()
                    End Using
                End If

                ' The success entry is followed by a horizontal line that separates this run from
                ' the next in the log.
                LogFile.ET_WriteLogEntry(My.Resources.S_14_PFS_OK, DisplayName, True)
                LogFile.ET_WriteLogEntry(My.Resources.S_13_HLine, My.Resources.S_15_Blank, False)
                Exit Sub

            Else
                ' Error code 2 combines the failure prefix, the tool name and the engine's own
                ' text from sInfo.
                message.AddError(2, My.Resources.S_09_PFS_Fail & DisplayName & sInfo)
                LogFile.ET_WriteLogEntry(My.Resources.S_09_PFS_Fail, DisplayName, True)
                LogFile.ET_WriteLogEntry(My.Resources.S_13_HLine, My.Resources.S_15_Blank, False)
                Exit Sub
            End If
        Catch
            ' Covers conversion, decoding and file errors alike; unlike the two branches above,
            ' this path writes no closing log entry.
            message.AddError(2, DisplayName & My.Resources.S_16_CatchError & Err.Description)
        End Try
    End Sub


    End Class
