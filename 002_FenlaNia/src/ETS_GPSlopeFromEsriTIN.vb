Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Carto
Imports App

''' <summary>
''' Geoprocessing tool that reads a TIN and writes a feature class of slope classes using the Esri
''' or Horn method, with optional custom breaks.
''' </summary>
Public Class ETS_GPSlopeFromEsriTIN
    Implements IGPFunction
    ' Member Variables
    Private m_Value As IGPValue
    Private m_parameterInfos As IArray
    Private m_gpUtilities As GPUtilities = New GPUtilities

    ' Constructor
    Public Sub New()

    End Sub

    ' IGPFunction Interface Implementations
    Private ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            ' This text also appears in log entries and in every error message from Execute.
            Return "Slope - Esri TIN"
        End Get
    End Property

    Private ReadOnly Property FullName() As IName Implements IGPFunction.FullName
        Get
            Return CType(NameFactory.bd(39), IName)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 5030
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The help file is looked up under the application's own folder, not the working
            ' directory.
            Return My.Application.Info.DirectoryPath & "\help\Geoprocessing.chm"
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return "TinSlope_gptool.xml"
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Return "TinSlope"
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' determine whether the license allows this tool to run
        If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New ETS30_100.STE_GenFR
        Dim fr1 As String = String.Empty
        Dim fr2 As String = String.Empty
        ' The two strings go in empty and are not read afterwards; only the Boolean result
        ' matters.
        If WindowInterop.GeneratorForm.IsLicensed(fr1, fr2) = True Then
            Return True
        Else
            Return False
        End If
    End Function

    Private ReadOnly Property ParameterInfo() As IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                Dim parameterInfos As IArray = New ESRI.ArcGIS.esriSystem.Array

                'INPUT Esri TIN
                Dim inputEsriTin As IGPParameterEdit = New GPParameterClass
                'FORMAT: name, display name, data type, direction, type
                With inputEsriTin
                    .DataType = New DETinType
                    ' The later DataType assignment is the one that stays. Validate and Execute
                    ' still accept both "GPTinLayer" and "DETin" names.
                    .DataType = New GPTinLayerType
                    .Value = New DETin
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = "Input Esri TIN"
                    .Enabled = True
                    .Name = "in_esriTin"
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                parameterInfos.Add(inputEsriTin)

                'OUTPUT Slope Feature Class
                Dim OutputSlopeRaster As IGPParameterEdit = New GPParameterClass
                'FORMAT: name, display name, data type, direction, type
                With OutputSlopeRaster
                    .DataType = New DEFeatureClassType
                    .Value = New DEFeatureClass
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    .DisplayName = "Output Feature Class"
                    .Enabled = True
                    .Name = "out_SlopeRaster"
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                parameterInfos.Add(OutputSlopeRaster)

                'Algorithm 
                Dim inAlgo As IGPParameterEdit = New GPParameterClass
                With inAlgo
                    .DataType = New GPStringType
                    .Value = New GPString
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = "Algorithm"
                    .Enabled = True
                    .Name = "inAlgo"
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired


                    'domains
                    Dim domainAvailMetrics As IGPCodedValueDomain = New GPCodedValueDomain
                    ' These codes must stay equal to the text compared in Execute. Any value other
                    ' than "Esri" runs as the non-Esri algorithm.
                    domainAvailMetrics.AddStringCode("Esri", "Esri")
                    domainAvailMetrics.AddStringCode("Horn", "Horn")

                    'assign the domain to the Parameter object
                    inAlgo.Domain = CType(domainAvailMetrics, IGPDomain)

                End With
                ' The order of Add calls fixes the indices 0 to 3 that Validate and Execute read
                ' with Element(i). Reordering here means changing both.
                parameterInfos.Add(inAlgo)

                'in percent parameter
                Dim inputPercent As IGPParameterEdit = New GPParameterClass

                'FORMAT: name, display name, data type, direction, type
                With inputPercent
                    .DataType = New DETextFileType
                    .Value = New DETextFile
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = "EngineerMetric"
                    .Name = "EngineerMetric"
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                End With
                parameterInfos.Add(inputPercent)

                Return parameterInfos
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pFClass As IFeatureClass = Nothing
        Dim gpMessages As IGPMessages = New GPMessages
        Dim paramName As String = String.Empty
        Try
            'calls GPUtilities to evaluate environment settings, output variables
            If m_parameterInfos Is Nothing Then m_parameterInfos = ParameterInfo
            ' The per-parameter messages come from InternalValidate, and later checks only replace
            ' them.
            gpMessages = m_gpUtilities.InternalValidate(m_parameterInfos, paramvalues, updateValues, True, envMgr)
            ' Definitions, values and messages share the index i, so message i belongs to
            ' parameter i.
            For i As Integer = 0 To m_parameterInfos.Count - 1

                Dim pOutputRasterParam As IGPParameter = m_parameterInfos.Element(i)
                Dim pOutputParam As IGPParameter = paramvalues.Element(i)
                m_Value = m_gpUtilities.UnpackGPValue(pOutputParam)

                'Is the value empty?
                Dim outputGPMessage As IGPMessage = gpMessages.GetMessage(i)
                ' Empty values get no checks here beyond what InternalValidate did.
                If (m_Value.IsEmpty()) Then
                    Continue For
                End If

                If i = 0 Then
                    'Skip the validation if the dataset does not exist
                    If (Not m_gpUtilities.Exists(m_Value)) Then
                        Continue For
                    End If
                    Dim pTheOutputRasterName As String
                    pTheOutputRasterName = m_Value.GetAsText()
                    ' A full path is put in the ETS path format and written back into the value.
                    ' The message SetAsText returns is not used.
                    If pTheOutputRasterName.Contains("\") Then
                        pTheOutputRasterName = FileTypeResolver.ETG_ConvertPathToETSFormat(pTheOutputRasterName)
                        'Now put it back in the parameter
                        Dim pID As IGPMessage = m_Value.SetAsText(pTheOutputRasterName)
                    End If
                    'Here we will validate the incoming dataset   
                    If m_Value.DataType.Name = "GPTinLayer" Or m_Value.DataType.Name = "DETin" Then
                        Continue For
                    Else
                        'Checks that the incoming file is valid
                        gpMessages.ReplaceError(i, 2, pOutputRasterParam.Name & ":  Must be a Esri Tin File")
                        Continue For

                    End If

                ElseIf i = 1 Then
                    ' For the output, give the value a schema: point geometry and one string field
                    ' "Class". Packing this back into the parameter lets later tools see the
                    ' fields before the run.
                    Dim pOutputRasterLayerName As String = m_Value.GetAsText
                    If pOutputRasterLayerName.Contains("\") Then
                        pOutputRasterLayerName = FileTypeResolver.ET_GetLeafName(pOutputRasterLayerName)
                    End If

                    'lets check if they appended the right extension
                    Dim pUnit As String
                    pUnit = FileTypeResolver.ET_GetFeatureClassNameFromPath(pOutputRasterLayerName)
                    ' The schema is set only when a base name and extension can be taken from the
                    ' path.
                    If pUnit <> String.Empty Then
                        Dim pClsFieldsEdit As IFieldsEdit
                        Dim pOutFields As IFields
                        Dim pFieldLong As IFieldEdit
                        Dim lRunoffDepthFieldIndex As Long
                        Dim pClone As IClone
                        Dim pGPClone As IGPValue

                        pClsFieldsEdit = Nothing
                        pOutFields = New Fields
                        Dim pFClassFields As IFields = pOutFields

                        ' pOutFields is always a new, empty Fields, so FindField returns -1 and
                        ' "Class" is always added.
                        If Not pFClassFields Is Nothing Then pClsFieldsEdit = pOutFields
                        lRunoffDepthFieldIndex = pClsFieldsEdit.FindField("Class")

                        'if the field was not found then add it
                        If lRunoffDepthFieldIndex = -1 Then
                            pFieldLong = New ESRI.ArcGIS.Geodatabase.Field
                            pFieldLong.Name = "Class"
                            pFieldLong.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString
                            pClsFieldsEdit.AddField(pFieldLong)

                        End If
                        ' Edit a clone, not m_Value itself, then pack the clone into the
                        ' parameter.
                        pClone = CType(m_Value, IClone)
                        pGPClone = CType(pClone.Clone, IGPValue)
                        Dim pFeatureClass As IDEFeatureClass = CType(pGPClone, IDEFeatureClass)
                        pFeatureClass.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint
                        Dim pDETable As IDETable = pFeatureClass
                        pDETable.Fields = pClsFieldsEdit
                        pGPClone = pDETable
                        m_gpUtilities.PackGPValue(pGPClone, pOutputParam)
                    End If
                End If
            Next
            Return gpMessages
        Catch ex As Exception
            ' Err.Description holds the same text as ex here. The error goes in with code 2 after
            ' any earlier messages.
            gpMessages.AddError(2, "An error occurred while validating the tool parameters. (" & Err.Description & ")")
            Return gpMessages
        End Try
    End Function

    ''' <summary>
    ''' Steps run in a fixed order: TIN (0), output path (1), algorithm (2), class-break file (3).
    ''' Each value is unwrapped from a variable wrapper first, because values can arrive wrapped.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Try

            'Instantiate the core library
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_Core

            'Instantiate object to store the parameter values
            Dim pTIN As ITin = Nothing

            'Input Esri TIN
            Dim m_parameterInfos As IArray = paramvalues
            ' From here on the local m_parameterInfos holds this run's values. The definitions
            ' Validate built stay in the field.
            Dim parameter As IGPParameter
            Dim inputEsriTin As IFeatureClass = Nothing
            parameter = m_parameterInfos.Element(0)
            m_Value = parameter.Value
            If TypeOf m_Value Is IGPVariable Then
                ' value is wrapped in a variable wrapper
                m_Value = m_gpUtilities.UnpackGPValue(m_Value)
            End If


            ' A DETin that does not exist, like any other input type, adds an error and the run
            ' stops.
            If m_Value.DataType.Name = "DETin" Then
                If m_gpUtilities.Exists(m_Value) Then
                    Dim pdataset As IDataset = m_gpUtilities.OpenDataset(m_Value)
                    pTIN = CType(pdataset, ITin)
                Else
                    message.AddError(2, parameter.Name & ":  Must be a Esri Tin File")  'Dataset is not valid
                    Exit Sub
                End If
            ElseIf m_Value.DataType.Name = "GPTinLayer" Then
                ' get the TIN from the layer
                Dim pLayer As ITinLayer = m_gpUtilities.DecodeLayer(m_Value)
                pTIN = pLayer.Dataset
            Else
                message.AddError(2, parameter.Name & ":  Must be a Esri Tin File")  'Dataset is not valid
                Exit Sub
            End If

            ' get the output file parameter
            parameter = m_parameterInfos.Element(1) 'Output feature class
            m_Value = parameter.Value
            If TypeOf m_Value Is IGPVariable Then
                ' value is wrapped in a variable wrapper
                m_Value = m_gpUtilities.UnpackGPValue(m_Value)
            End If
            Dim pFolderPath As String
            pFolderPath = m_Value.GetAsText()
            Dim pcurrentGPEnv As IGeoProcessorSettings = envMgr

            ' An existing output is deleted only when overwrite is allowed in the environment.
            ' Otherwise an error is added and the run stops.
            If m_gpUtilities.Exists(m_Value) Then
                If (pcurrentGPEnv.OverwriteOutput = True) Then
                    message.AddWarning(pFolderPath & ": Dataset will be overwritten")
                    'Delete existing dataset
                    m_gpUtilities.Delete(m_Value)
                Else
                    message.AddError(2, pFolderPath & ": Dataset already exists, failing")
                    Exit Sub
                End If

            End If

            'Input Algorithm - Convert to Boolean
            parameter = m_parameterInfos.Element(2)
            m_Value = parameter.Value
            If TypeOf m_Value Is IGPVariable Then
                ' value is wrapped in a variable wrapper
                m_Value = m_gpUtilities.UnpackGPValue(m_Value)
            End If
            Dim pAlgorithmChoice As String
            pAlgorithmChoice = m_Value.GetAsText()
            Dim b As Boolean
            ' The match is exact and case-sensitive. Only "Esri" gives True, while "Horn" or any
            ' other text gives False. The tool offers no unit choice: slopes and breaks are in degrees,
            ' so the engine's percent flag is False.
            If pAlgorithmChoice = "Esri" Then
                b = True
            Else : b = False
            End If


            'Input Percent Rise
            parameter = m_parameterInfos.Element(3)
            m_Value = parameter.Value
            If TypeOf m_Value Is IGPVariable Then
                ' value is wrapped in a variable wrapper
                m_Value = m_gpUtilities.UnpackGPValue(m_Value)
            End If
            Dim pPercentRise As String
            pPercentRise = m_Value.GetAsText()
            Dim pClassBreaks As Object
            ' A blank or whitespace-only path uses the default breaks. A file that yields Nothing
            ' also falls back to the defaults, so pClassBreaks is never left unset here.
            If Len(Trim(pPercentRise)) > 0 Then
                'The user passed us values
                pClassBreaks = ClassBreaksHelper.ET_GetClassBreaks(pPercentRise, False)
                ' ET_GetClassBreaks returns Nothing when the file gives no usable breaks.
                If pClassBreaks Is Nothing Then
                    pClassBreaks = ClassBreaksHelper.ET_GetDefaultClassBreaks(False)
                End If
            Else
                pClassBreaks = ClassBreaksHelper.ET_GetDefaultClassBreaks(False)
            End If


            Dim pErrorReturn As String = String.Empty

            'Log access to the tool.
            Dim bResult As Boolean = LogFile.ET_WriteLogEntry("SurfTools", Me.DisplayName, True)

            'Execute the request
            Dim pOutputFeatureClass As IFeatureClass
            ' A Nothing result means failure, and pErrorReturn carries the engine's text.
            pOutputFeatureClass = WindowInterop.CoreEngine.SlopeFromEsriTin(pTIN, pFolderPath, pClassBreaks, False, pErrorReturn)

            ' Both branches log the same pair of entries: the tool name again, then "ET_Exit" with
            ' flag False.
            If pOutputFeatureClass Is Nothing Then
                ' pErrorReturn is joined straight after the display name, with no separator.
                message.AddError(2, "The operation could not be completed: " & Me.DisplayName & pErrorReturn)

                'Log the completion of the tool
                bResult = LogFile.ET_WriteLogEntry("SurfTools", Me.DisplayName, True)
                LogFile.ET_WriteLogEntry("SurfTools", "ET_Exit", False)
                Exit Sub
            Else
                'Log the completion of the tool
                bResult = LogFile.ET_WriteLogEntry("SurfTools", Me.DisplayName, True)
                bResult = LogFile.ET_WriteLogEntry("SurfTools", "ET_Exit", False)
            End If


        Catch
            ' Any exception ends the run with a single error built from Err.Description.
            message.AddError(2, Me.DisplayName & " operation could not be completed. " & Err.Description)
        End Try
    End Sub

End Class
