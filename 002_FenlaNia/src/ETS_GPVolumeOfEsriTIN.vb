' Implements a geoprocessing tool that measures a TIN surface against a chosen level and writes
' the cut volume, fill volume, area and wall area to a text file. The framework reads
' ParameterInfo to build three parameters in a fixed order: the input TIN, the output file and the
' level. Validate checks the kind of the input value and warns when the output file already
' exists. Execute gets an ITin from either a dataset or a layer and passes it to the shared core
' engine's VolumeOfEsriTin. It then creates the file, or appends to it if it already exists.
' Indexes 0, 1 and 2 in Validate and Execute depend on that same parameter order.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.Environment
Imports System.Text
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.esriSystem
Imports ETS30_100
Imports NorlaTro
Imports parserClass
Imports App


''' <summary>
''' Every IGPFunction member is declared Private, so the geoprocessing framework reaches them only
''' through the interface.
''' </summary>
Public Class ETS_GPVolumeOfEsriTIN
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

#Region "Class Level Member Variables"

    ''' <summary>
    ''' Holds the parameter value that was unpacked last; Validate and Execute both overwrite it for
    ''' each parameter, so it is only meaningful within the current step.
    ''' </summary>
    Private _gpValue As IGPValue
    ''' <summary>
    ''' Parameter definitions built once on the first call to Validate and reused afterwards, so the
    ''' loop bound and element order stay the same across calls.
    ''' </summary>
    Private _parameterInfo As IArray
    Private m_gpUtilities As GPUtilities

#End Region

#Region "Constructor"

    Public Sub New()
        ' These utilities do the unpacking, existence checks, dataset opening and layer decoding
        ' for both Validate and Execute.
        m_gpUtilities = New GPUtilitiesClass
    End Sub

#End Region

#Region "IGPFunction Members"

    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            ' The same display name also labels the log entries and error messages written in
            ' Execute.
            Return StringTable.GetString(17273)
        End Get
    End Property

    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Dim funcNr As Integer = 41
            Return CType(NameFactory.bd(funcNr), IName)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 5030
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is looked up relative to the folder of the running application.
            Return My.Application.Info.DirectoryPath & StringTable.GetString(28457)
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return StringTable.GetString(39803)
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return StringTable.GetString(4402)
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        Dim bReply As Boolean
        Dim sCode, sMess As String

        ' The licence check is handed to a shared generator form, which is created on the first
        ' call and reused after that; sCode and sMess start empty and are not read afterwards.
        If WindowInterop.GeneratorForm Is Nothing Then
            WindowInterop.GeneratorForm = New STE_GenFRClass

        End If
        sCode = String.Empty
        sMess = String.Empty
        bReply = WindowInterop.GeneratorForm.IsLicensed(sCode, sMess)

        If bReply Then
            Return True
        Else
            Return False
        End If

    End Function

    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' Any exception while building the array makes the property return Nothing instead of
            ' a partly filled array.
            Try
                'check for parameter records
                Dim pGPParameters As IArray = New ESRI.ArcGIS.esriSystem.ArrayClass
                Dim pFCParam As IGPParameterEdit = New GPParameterClass

                'tin------------------------------------
                With pFCParam
                    .DataType = New DETinType
                    .DataType = New GPTinLayerType
                    .Value = New DETin
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = StringTable.GetString(28531)
                    .Enabled = True
                    .Name = StringTable.GetString(28550)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                pGPParameters.Add(pFCParam)

                'file ------------------------------------
                pFCParam = New GPParameterClass
                With pFCParam
                    .DataType = New DEFileType
                    .Value = New DEFile
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    .DisplayName = StringTable.GetString(39854)
                    .Enabled = True
                    .Name = StringTable.GetString(39887)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                pGPParameters.Add(pFCParam)

                'double
                pFCParam = New GPParameterClass
                With pFCParam
                    .DataType = New GPDoubleType
                    .Value = New GPDouble
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = StringTable.GetString(37864)
                    .Enabled = True
                    .Name = StringTable.GetString(37864)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                End With
                pGPParameters.Add(pFCParam)

                Return pGPParameters
            Catch
                Return Nothing
            End Try

        End Get
    End Property

    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, _
                              ByVal updateValues As Boolean, _
                              ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim gpMessage As IGPMessage
        Dim pFC As IFeatureClass = Nothing
        Dim gpMessages As IGPMessages = New GPMessagesClass

        Try
            'create the array of input parameters if it has not yet been created
            If _parameterInfo Is Nothing Then
                ' ParameterInfo builds a new array on every access, so caching it keeps one set of
                ' definitions for the index loop below.
                _parameterInfo = ParameterInfo
            End If

            'do basic validation of the parameters
            gpMessages = m_gpUtilities.InternalValidate(_parameterInfo, paramvalues, updateValues, True, envMgr)

            'enforce specific validation upon specific parameter
            Dim sFile As String
            ' Walks the definitions and the supplied values side by side, so paramvalues must hold
            ' at least as many elements as _parameterInfo.
            For i As Integer = 0 To _parameterInfo.Count - 1
                Dim param As IGPParameter = CType(_parameterInfo.Element(i), IGPParameter)
                Dim paramvar As IGPParameter = CType(paramvalues.Element(i), IGPParameter)
                _gpValue = m_gpUtilities.UnpackGPValue(CType(paramvar, Object))
                ' The messages from InternalValidate are indexed per parameter, so ReplaceError
                ' and ReplaceWarning with index i overwrite that parameter's entry.
                gpMessage = gpMessages.GetMessage(i)

                ' An empty value keeps whatever message InternalValidate already gave it.
                If Not _gpValue.IsEmpty Then
                    If i = 0 Then
                        If m_gpUtilities.Exists(_gpValue) Then
                            sFile = _gpValue.GetAsText
                            ' When the path text contains the marker string, FileTypeResolver
                            ' rewrites it and the result is stored back into the value; the
                            ' message returned by SetAsText is ignored.
                            If sFile.Contains(StringTable.GetString(28454)) Then
                                sFile = FileTypeResolver.ETG_ConvertPathToETSFormat(sFile)
                                Dim pSetMessage As IGPMessage = _gpValue.SetAsText(sFile)

                            End If

                            ' Only two data type names are accepted, the same two that Execute's
                            ' Select Case handles; any other kind turns this parameter's message
                            ' into an error with code 2.
                            If _gpValue.DataType.Name = StringTable.GetString(28783) Or _
                                _gpValue.DataType.Name = StringTable.GetString(28804) Then

                            Else
                                gpMessages.ReplaceError(i, 2, param.Name & StringTable.GetString(28815))
                            End If
                        End If
                    ElseIf i = 1 Then
                        ' An existing output file only gets a warning, which matches Execute
                        ' appending to the file instead of failing.
                        If m_gpUtilities.Exists(_gpValue) Then
                            gpMessages.ReplaceWarning(i, param.DisplayName & StringTable.GetString(39904))
                        End If

                    End If

                End If

            Next

            'return validated values
            Return gpMessages

        Catch
            'give the normal validation message and add the error message
            gpMessages.AddError(2, StringTable.GetString(28942) & Err.Description & StringTable.GetString(28949))
            Return gpMessages
        End Try

    End Function

    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, _
                        ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, _
                        ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, _
                        ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim dVolumeCut, dVolumeFill, dArea, dWallArea As Double
        Dim pTin As ITin = Nothing
        Dim param As IGPParameter
        Dim pdsFC As IFeatureClass = Nothing

        Try
            ' The core engine is created on first use and kept in WindowInterop for later runs.
            If WindowInterop.CoreEngine Is Nothing Then
                WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass
            End If


            ' Get the parameter values
            Dim pParamValues As IArray = paramvalues
            param = pParamValues.Element(0)
            _gpValue = param.Value
            ' A value can arrive wrapped as a variable, so it is unpacked before its data type or
            ' text is read; the two later parameters are handled the same way.
            If TypeOf _gpValue Is IGPVariable Then
                _gpValue = m_gpUtilities.UnpackGPValue(_gpValue)
            End If
            ' One accepted type is opened as a dataset and converted to ITin at run time; the
            ' other is decoded as a layer and its Dataset is used. Any other type adds an error
            ' and returns before the engine runs or a file is written.
            Select Case (_gpValue.DataType.Name)
                Case StringTable.GetString(28804)
                    If (m_gpUtilities.Exists(_gpValue)) Then
                        Dim pDataSet As IDataset
                        pDataSet = m_gpUtilities.OpenDataset(_gpValue)
                        pTin = pDataSet
                    Else
                        message.AddError(2, param.Name & StringTable.GetString(29011))
                        Exit Sub
                    End If
                Case StringTable.GetString(28783)
                    Dim pTinLayer As ITinLayer = CType(m_gpUtilities.DecodeLayer(_gpValue), ITinLayer)
                    pTin = pTinLayer.Dataset
                Case Else
                    message.AddError(2, param.Name & StringTable.GetString(29011))
                    Exit Sub
            End Select

            param = pParamValues.Element(1)
            _gpValue = param.Value

            If TypeOf _gpValue Is IGPVariable Then
                _gpValue = m_gpUtilities.UnpackGPValue(_gpValue)
            End If
            Dim sFile As String = _gpValue.GetAsText

            param = pParamValues.Element(2)
            _gpValue = param.Value

            If TypeOf _gpValue Is IGPVariable Then
                _gpValue = m_gpUtilities.UnpackGPValue(_gpValue)
            End If

            ' CDbl follows the current culture, so "12.5" becomes 12.5 where the decimal separator
            ' is a dot; text that is not a number throws and ends up in the Catch below.
            Dim dSurfaceLevel As Double = CDbl(_gpValue.GetAsText)
            Dim sMssg As String = String.Empty
            Dim bReply As Boolean

            'EXECUTE THE ETS MODULE ----------------------------------------------------------------
            Call LogFile.ET_WriteLogEntry(StringTable.GetString(29319), DisplayName, True)
            ' The four Double variables passed after the level are the ones later written to the
            ' file; when the call returns False, sMssg gives the text appended to the error.
            bReply = WindowInterop.CoreEngine.VolumeOfEsriTin(pTin, dSurfaceLevel, dVolumeFill, dVolumeCut, dWallArea, dArea, sMssg)

            If bReply Then

                ' Writes five labelled lines and one closing line. The file is created when it is
                ' missing and appended to otherwise, so several runs at different levels build up
                ' in one file. Both branches write identical lines, so any change to the format
                ' must be made in both.
                Dim oFileInfo As New FileInfo(sFile)
                If oFileInfo.Exists = False Then
                    Using sw As StreamWriter = File.CreateText(sFile)
                        sw.WriteLine(StringTable.GetString(40042) & CStr(dSurfaceLevel))
                        sw.WriteLine(StringTable.GetString(40057) & CStr(dVolumeCut))
                        sw.WriteLine(StringTable.GetString(40086) & CStr(dVolumeFill))
                        sw.WriteLine(StringTable.GetString(40115) & CStr(dArea))
                        sw.WriteLine(StringTable.GetString(40140) & CStr(dWallArea))
                        sw.WriteLine(StringTable.GetString(40165))
                        sw.Close()
                    End Using
                    oFileInfo = New FileInfo(sFile)
                Else
                    Using sw As StreamWriter = File.AppendText(sFile)
                        sw.WriteLine(StringTable.GetString(40042) & CStr(dSurfaceLevel))
                        sw.WriteLine(StringTable.GetString(40057) & CStr(dVolumeCut))
                        sw.WriteLine(StringTable.GetString(40086) & CStr(dVolumeFill))
                        sw.WriteLine(StringTable.GetString(40115) & CStr(dArea))
                        sw.WriteLine(StringTable.GetString(40140) & CStr(dWallArea))
                        sw.WriteLine(StringTable.GetString(40165))
                        sw.Close()
                    End Using
                End If


                ' On success a completion entry and a closing entry go to the log; the failure
                ' branch writes the same closing entry after its own entry.
                Call LogFile.ET_WriteLogEntry(StringTable.GetString(29448), DisplayName, True)
                Call LogFile.ET_WriteLogEntry(StringTable.GetString(29376), StringTable.GetString(29445), False)

            Else
                ' On failure no file is written and the engine's message is added to the error
                ' shown to the user.
                message.AddError(2, StringTable.GetString(29330) & DisplayName & sMssg)

                Call LogFile.ET_WriteLogEntry(StringTable.GetString(29365), DisplayName, True)
                Call LogFile.ET_WriteLogEntry(StringTable.GetString(29376), StringTable.GetString(29445), False)
            End If

        Catch
            ' Any exception, including one from parsing or file output, becomes an error message
            ' instead of propagating to the framework.
            message.AddError(2, DisplayName & StringTable.GetString(29463) & Err.Description)
        End Try

    End Sub

#End Region

End Class
