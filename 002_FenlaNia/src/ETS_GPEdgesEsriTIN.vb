' Runs an edge-extraction geoprocessing tool: it takes an Esri TIN dataset or TIN layer, an output
' feature class path, a samples-per-face flag and an edge type, and hands them to the core engine,
' which writes the edges. ParameterInfo fixes four parameters in a set order, and Validate and
' Execute both read them by index 0 to 3, so that order must stay the same in all three. Validate
' puts relative paths into ETS form, checks the input's type and packs back an output schema of
' polyline shape with four added fields. Execute resolves the TIN, handles an existing output,
' calls CoreEngine.EdgesFromEsriTin and reports any failure through the messages and the log file.
' The fields m_paramvalues and m_pGPValue are shared by these calls and are overwritten in each of
' them.
#Region " Imports "
Imports System.IO
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesFile

#End Region

''' <summary>
''' Holds all of the functionality for Extract Edges from an Esri TIN
''' </summary>
''' <remarks></remarks>
Public Class ETS_GPEdgesEsriTIN
    Implements IGPFunction

#Region " Class Level Variables "
    ''' <summary>
    ''' Holds the parameter template from ParameterInfo, which Validate uses as the reference for
    ''' InternalValidate; Execute replaces it with the runtime values, so it holds whichever set was
    ''' written last.
    ''' </summary>
    Private m_paramvalues As IArray
    ''' <summary>
    ''' Scratch holder for the parameter value currently being examined, overwritten once per
    ''' parameter in Validate and Execute; it carries no meaning from one call to the next.
    ''' </summary>
    Private m_pGPValue As IGPValue
    Private m_pGPUtil As ESRI.ArcGIS.Geoprocessing.IGPUtilities
#End Region

#Region " Constructor "
    Sub New()
        ' One GPUtilities instance serves every unpack, pack, existence check, open, layer decode
        ' and delete in this class.
        m_pGPUtil = New ESRI.ArcGIS.Geoprocessing.GPUtilities

    End Sub
#End Region

#Region "IGPFunction Implementation"

    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "Extract Edges from Esri TIN"
        End Get
    End Property

    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(App.NameFactory.bd(15), IName)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 6140
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help path is the application's install directory joined with a file name held in
            ' a shared constant.
            Return My.Application.Info.DirectoryPath & "\" & g_FnEsriTINToEdges_HelpFile
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return g_FnEsriTINToEdges_MetadataFile
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return g_FnEsriTINToEdges
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        Dim compatible As String = String.Empty
        Dim errormsg As String = String.Empty
        ' The generator form is created lazily on the first licence check and then reused; the
        ' licence decision is entirely its own, and the compatible and errormsg values it fills
        ' are not used here.
        If App.WindowInterop.GeneratorForm Is Nothing Then App.WindowInterop.GeneratorForm = New ETS30_100.STE_GenFRClass
        If App.WindowInterop.GeneratorForm.IsLicensed(compatible, errormsg) Then
            Return True
        Else
            Return False
        End If
    End Function

    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            'Extract Edges From an Esri TIN
            Try

                ' The order of the Add calls below sets the indexes 0 to 3 that Validate and
                ' Execute read, so inserting or reordering a parameter means changing both of
                ' those methods too.
                Dim [paramarray] As IArray = New ArrayClass

                'Input Esri TIN
                Dim paramEsriTin As IGPParameterEdit = New GPParameterClass

                paramEsriTin.DataType = New DETinType
                paramEsriTin.DataType = New GPTinLayerTypeClass()
                paramEsriTin.Value = New DETin
                paramEsriTin.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                paramEsriTin.DisplayName = "Input Esri TIN"
                paramEsriTin.Enabled = True
                paramEsriTin.Name = "Input_ESRI_TIN"
                paramEsriTin.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramarray].Add(paramEsriTin)

                ' Output Edge Shapefile
                Dim param_EdgeFC As IGPParameterEdit = New GPParameterClass
                param_EdgeFC.DataType = New DEFeatureClassType
                ' Starts as an empty feature class value; Validate later replaces it with a clone
                ' that carries the polyline shape and the extra fields.
                param_EdgeFC.Value = New DEFeatureClass
                param_EdgeFC.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                param_EdgeFC.DisplayName = "Output Edge Shapefile"
                param_EdgeFC.Enabled = True
                param_EdgeFC.Name = "Output_Edge_FC"
                param_EdgeFC.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramarray].Add(param_EdgeFC)

                ' Several samples per face
                Dim param_TinSampleMethod As IGPParameterEdit = New GPParameterClass
                ' Optional flag; Execute reads it at index 2 and passes it to the core engine as
                ' bSmooth.
                param_TinSampleMethod.DataType = New GPBooleanType
                param_TinSampleMethod.Value = New GPBoolean
                param_TinSampleMethod.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param_TinSampleMethod.DisplayName = "Several samples per face"
                param_TinSampleMethod.Enabled = True
                param_TinSampleMethod.Name = "TinSampleMethod"
                param_TinSampleMethod.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                [paramarray].Add(param_TinSampleMethod)

                ' Edge Type
                Dim param_EdgeMethod As IGPParameterEdit = New GPParameterClass
                param_EdgeMethod.DataType = New GPStringType
                param_EdgeMethod.Value = New GPString
                param_EdgeMethod.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param_EdgeMethod.DisplayName = "Edge Type"
                param_EdgeMethod.Enabled = True
                param_EdgeMethod.Name = "Edge_Method"
                param_EdgeMethod.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' The coded domain limits Edge_Method to four strings, and each code also serves
                ' as its own display text; Execute falls back to the None method when the text
                ' arrives empty.
                Dim DomainEdge As IGPCodedValueDomain = New GPCodedValueDomain
                DomainEdge.AddStringCode(g_ETS_EdgeMethodNone, g_ETS_EdgeMethodNone)
                DomainEdge.AddStringCode(g_ETS_EdgeMethodHard, g_ETS_EdgeMethodHard)
                DomainEdge.AddStringCode(g_ETS_EdgeMethodSoft, g_ETS_EdgeMethodSoft)
                DomainEdge.AddStringCode(g_ETS_EdgeMethodBoth, g_ETS_EdgeMethodBoth)

                param_EdgeMethod.Domain = DomainEdge
                [paramarray].Add(param_EdgeMethod)

                'Return Parameters
                Return [paramarray]
            Catch ex As Exception
                ' If building fails, Nothing is returned; Validate would then stay with a Nothing
                ' template, its loop over Count would throw, and its Catch would report an
                ' unexpected error.
                Return Nothing
            End Try
        End Get
    End Property

    'IGPFunction.Validate
    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pFClass As IFeatureClass = Nothing
        Dim pParam As IGPParameter
        Dim pGPParam As IGPParameter
        Dim pMsg As IGPMessage
        If m_paramvalues Is Nothing Then m_paramvalues = Me.ParameterInfo

        Dim pMsgs As IGPMessages = New GPMessagesClass

        Dim pGPValue As IGPValue
        Dim IsOutputTin As Boolean = False
        Try
            '###############################################################################
            ' setp 1: test the input parameters. It makes no sense to start the 
            ' validate until all the parameters which are required are supplied by the 
            ' user
            '###############################################################################

            If m_paramvalues Is Nothing Then m_paramvalues = Me.ParameterInfo

            ' InternalValidate checks the user's values against the template and yields one
            ' message per parameter, so message i matches parameter i and can be replaced below.
            pMsgs = m_pGPUtil.InternalValidate(Me.m_paramvalues, paramvalues, updateValues, True, envMgr)

            For i As Integer = 0 To Me.m_paramvalues.Count - 1
                pParam = m_paramvalues.Element(i)
                pGPParam = paramvalues.Element(i)

                ' Unpacking resolves a variable into its underlying value, so the checks below see
                ' the real data rather than a wrapper.
                m_pGPValue = m_pGPUtil.UnpackGPValue(pGPParam)

                pMsg = pMsgs.GetMessage(i)

                ' Parameters not yet filled in are skipped, so the custom checks run only for
                ' values the user has supplied.
                If Not m_pGPValue.IsEmpty Then
                    Select Case i
                        Case 0  ' Input Esri TIN
                            ' The type check runs only for an input that exists; a missing input
                            ' is left to the messages that InternalValidate produced.
                            If m_pGPUtil.Exists(m_pGPValue) Then
                                Dim strTinName As String = m_pGPValue.GetAsText
                                ' check to see if the output name has a path name supplied.
                                If strTinName.Contains(g_strRelPath) Then
                                    strTinName = App.FileTypeResolver.ETG_ConvertPathToETSFormat(strTinName)
                                    Dim pSetMsg As IGPMessage = m_pGPValue.SetAsText(strTinName)
                                End If
                                'check to see if this is a tin
                                If m_pGPValue.DataType.Name = g_ETS_GPTypeTin Or m_pGPValue.DataType.Name = g_ETS_GPTypeTinLayer Then
                                Else
                                    pMsgs.ReplaceError(i, g_errorCode, pParam.Name & g_ETS_ErrorInvalidInputTinFormat)
                                    Exit For
                                End If
                            End If

                        Case 1  'Output Edge Shapefile
                            Dim strOutputEdges As String = m_pGPValue.GetAsText
                            ' check to see if the output name has a path name supplied.
                            If strOutputEdges.Contains(g_strRelPath) Then
                                strOutputEdges = App.FileTypeResolver.ETG_ConvertPathToETSFormat(strOutputEdges)
                            End If
                            Dim cmpString As String = App.FileTypeResolver.ET_GP_GetParentPath(strOutputEdges)
                            ' When no parent path can be derived, the loop stops without adding an
                            ' error, and the output keeps whatever schema it already had.
                            If cmpString = String.Empty Then
                                Exit For
                            End If
                            ' do we need to ad the H,  S and  HS fields to the input Esri target TIN?
                            Dim test As Long
                            Dim pAFields As IFieldsEdit
                            Dim pfieldClass As New FieldsClass
                            If Not pfieldClass Is Nothing Then
                                pAFields = pfieldClass
                            Else : Return Nothing
                            End If
                            Dim pAfield As IFieldEdit
                            ' The fields collection starts empty, so each FindField here returns
                            ' -1 and all four fields are added: three integers (edge, shape index,
                            ' face index) and one single for the average Z.
                            test = pAFields.FindField(g_ETS_H_IncreaseEdgeFields)
                            If test = -1 Then
                                pAfield = New Field
                                pAfield.Name = g_ETS_H_IncreaseEdgeFields
                                pAfield.Type = esriFieldType.esriFieldTypeInteger
                                pAFields.AddField(pAfield)
                            End If
                            test = pAFields.FindField(g_ETS_H_ShapeIndex)
                            If test = -1 Then
                                pAfield = New Field
                                pAfield.Name = g_ETS_H_ShapeIndex
                                pAfield.Type = esriFieldType.esriFieldTypeInteger
                                pAFields.AddField(pAfield)
                            End If
                            test = pAFields.FindField(g_ETS_H_FaceIndex)
                            If test = -1 Then
                                pAfield = New Field
                                pAfield.Name = g_ETS_H_FaceIndex
                                pAfield.Type = esriFieldType.esriFieldTypeInteger
                                pAFields.AddField(pAfield)
                            End If
                            test = pAFields.FindField(g_ETS_H_Z_Average)
                            If test = -1 Then
                                pAfield = New Field
                                pAfield.Name = g_ETS_H_Z_Average
                                pAfield.Type = esriFieldType.esriFieldTypeSingle
                                pAFields.AddField(pAfield)
                            End If
                            ' The output value is cloned and the clone is changed, given polyline
                            ' shape and the new field set, then packed back into the parameter so
                            ' that later tools in a model see the expected output schema.
                            Dim dset As IClone = m_pGPValue

                            Dim ClonedCopy As IGPValue = dset.Clone
                            Dim pFC As IDEFeatureClass = CType(ClonedCopy, IDEFeatureClass)
                            pFC.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline
                            Dim pTable As IDETable = pFC
                            pTable.Fields = pAFields
                            pGPValue = pTable
                            m_pGPUtil.PackGPValue(pGPValue, pGPParam)

                        ' Indexes 2 and 3 get no checks beyond InternalValidate, because the
                        ' boolean type and the coded domain already limit their values.
                        Case 2  'Smooth Edge
                        Case 3  'Edge Method

                    End Select
                End If

            Next i


            Return pMsgs

        Catch
            ' Any exception during validation becomes a single error with code 2 that includes
            ' Err.Description, and the messages gathered so far are still returned.
            pMsgs.AddError(2, g_UnexpectedError + Err.Description + g_PossibleGeoprocessorLimitation)
            Return pMsgs
        End Try

    End Function

    'IGPFunction.Execute
    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim pGPParam As IGPParameter
        Dim pFClass As IFeatureClass = Nothing
        Dim pTin As ITin = Nothing
        Dim pFC As IFeatureClass
        Dim pSmoothBool As IGPBoolean
        Dim bSmooth As Boolean
        Dim output As String
        Dim pEdgesFC As IFeatureClass = Nothing

        Dim EdgeValueStr As String
        'Extract Edges from an Esri TIN

        Try
            ' The core engine is created lazily on the first run and then reused by later
            ' executions.
            If App.WindowInterop.CoreEngine Is Nothing Then App.WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass

            ' From here on the shared field holds the runtime values rather than the template
            ' built by ParameterInfo.
            m_paramvalues = paramvalues

            pGPParam = m_paramvalues.Element(0)
            m_pGPValue = pGPParam.Value

            ' Values passed as model variables are unpacked before their type name is read; each
            ' parameter below repeats this step.
            If TypeOf m_pGPValue Is IGPVariable Then
                m_pGPValue = m_pGPUtil.UnpackGPValue(m_pGPValue)
            End If

            ' A TIN dataset is opened through GPUtilities, while a TIN layer is decoded and its
            ' dataset taken; any other type fails at once with an invalid-input error.
            Select Case m_pGPValue.DataType.Name
                Case g_ETS_GPTypeTin
                    ' A dataset that does not exist leaves pTin as Nothing, and the check just
                    ' after the Select reports it as invalid input.
                    If m_pGPUtil.Exists(m_pGPValue) Then
                        Dim pDS As IDataset = m_pGPUtil.OpenDataset(m_pGPValue)
                        pTin = pDS
                    End If

                Case g_ETS_GPTypeTinLayer
                    Dim pTinL As ITinLayer = m_pGPUtil.DecodeLayer(m_pGPValue)
                    pTin = pTinL.Dataset
                Case Else
                    message.AddError(2, pGPParam.Name & g_invalidInput)
                    Exit Sub
            End Select
            If pTin Is Nothing Then
                message.AddError(2, pGPParam.Name & g_invalidInput)
                Exit Sub
            End If


            ' Get the output dataset
            pGPParam = m_paramvalues.Element(1)
            m_pGPValue = pGPParam.Value
            If TypeOf m_pGPValue Is IGPVariable Then
                m_pGPValue = m_pGPUtil.UnpackGPValue(m_pGPValue)
            End If
            output = m_pGPValue.GetAsText
            'Check for overwrite 
            Dim gpEnv As IGeoProcessorSettings = envMgr
            ' An existing output is deleted, with a warning, only when the environment allows
            ' overwriting; otherwise the tool stops with an error before any edge work starts.
            If m_pGPUtil.Exists(m_pGPValue) Then
                If gpEnv.OverwriteOutput Then
                    message.AddWarning(output & g_OverwriteWarningMessage)
                    m_pGPUtil.Delete(m_pGPValue)
                Else
                    message.AddError(2, output & g_OverwriteErrorMessage)
                    Exit Sub
                End If
            End If

            ' Get the boolean smoothing flag
            pGPParam = m_paramvalues.Element(2)
            m_pGPValue = pGPParam.Value
            If TypeOf m_pGPValue Is IGPVariable Then
                m_pGPValue = m_pGPUtil.UnpackGPValue(m_pGPValue)
            End If
            ' The value is cast to IGPBoolean, so parameter 2 must unpack to a boolean value.
            pSmoothBool = m_pGPValue
            bSmooth = pSmoothBool.Value

            '  Get the Edge type
            pGPParam = m_paramvalues.Element(3)
            m_pGPValue = pGPParam.Value
            If TypeOf m_pGPValue Is IGPVariable Then
                m_pGPValue = m_pGPUtil.UnpackGPValue(m_pGPValue)
            End If
            EdgeValueStr = m_pGPValue.GetAsText
            ' An empty edge-type string is replaced with the None method, so the engine always
            ' receives one of the domain's codes or whatever text the user supplied.
            If Len(EdgeValueStr) = 0 Then EdgeValueStr = g_ETS_EdgeMethodNone

            Dim errMsg As String = String.Empty
            ' The start entry is written only after every parameter has been resolved, so a run
            ' that fails earlier leaves no start entry in the log.
            App.LogFile.ET_WriteLogEntry("Starting Tool: ", DisplayName, True)
            'Extract Edges from an Esri TIN 
            pFC = App.WindowInterop.CoreEngine.EdgesFromEsriTin(pTin, output, bSmooth, EdgeValueStr, errMsg)

            If pFC Is Nothing Then
                ' Engine failures use error code 120000, and the message joins the tool's display
                ' name with the engine's own text; the log then records a halt instead of a normal
                ' ending.
                message.AddError(120000, g_ETS_ErrorSimplifyEdgesFailure & DisplayName & g_ETS_FunctionFailure & errMsg)
                App.LogFile.ET_WriteLogEntry("Halt running Tool: ", DisplayName, True)
                App.LogFile.ET_WriteLogEntry("Warnings/Errors encountered", "", False)
                Exit Sub
            End If

            App.LogFile.ET_WriteLogEntry("Successfully completed Tool: ", DisplayName, True)
            App.LogFile.ET_WriteLogEntry("Normal ending", "", False)


        Catch
            ' Any unexpected exception is reported as an error with code 2, carrying the display
            ' name and Err.Description; no log entry is written on this path.
            message.AddError(2, DisplayName & g_UnexpectedError & Err.Description)
        End Try
    End Sub


#End Region

End Class
