' Geoprocessing tool for ArcGIS that takes two polygon feature layers and creates an output
' feature class by passing them to the core engine's Polygon3DCharsETTin. ParameterInfo defines
' three parameters in a fixed order: input 0, input 1 and the output at index 2. Validate and
' Execute both read the parameters by those positions. Validate also checks that input 1 has Z
' values, and it builds the output schema from input 0's fields plus five double fields. Execute
' unpacks the same positions, handles an existing output, calls the engine and writes start,
' result and end entries to the log. The m_pInputValue field is reused for each parameter in turn,
' and the WindowInterop generator form and core engine are created on first use and shared.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports App

''' <summary>
''' Implements IGPFunction so the geoprocessing framework can read its parameters, call Validate
''' while values are edited and call Execute to run it; indexes 0, 1 and 2 must mean the same
''' parameter in ParameterInfo, Validate and Execute.
''' </summary>
Public Class ETS_GPPolygon3dCharsPolygonZTIN
    Implements IGPFunction

    ''' <summary>
    ''' Holds whichever parameter value was unpacked last; Validate and Execute overwrite it for
    ''' each parameter, so it only means something inside the current step.
    ''' </summary>
    Private m_pInputValue As IGPValue
    ''' <summary>
    ''' Parameter definitions cached by the first Validate call; Validate loops over its Count, so a
    ''' parameter added in ParameterInfo also adds a pass to that loop.
    ''' </summary>
    Private m_paramvarray As IArray
    ''' <summary>
    ''' Single utilities object, created in the constructor, used for every unpack, decode, exists,
    ''' delete and pack call.
    ''' </summary>
    Private m_gpUtilities As GPUtilities

    Public Sub New()
        m_gpUtilities = New GPUtilitiesClass
    End Sub

#Region "IGPFunction Members"
    Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            ' Execute also uses this value as the log entry name and as part of its error
            ' messages.
            DisplayName = Polygon3dCharsMessages.sGP_3DChars_TI
        End Get
    End Property

    Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            FullName = CType(NameFactory.bd(24), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            HelpContext = 5020
        End Get
    End Property


    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' Plain concatenation with no separator added, so the help path is resolved against
            ' the folder the application runs from.
            HelpFile = My.Application.Info.DirectoryPath & Polygon3dCharsMessages.sETS_HelpURL
        End Get
    End Property


    Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            MetadataFile = Polygon3dCharsMessages.sMYETS_GPPolygon3dCharsPolygonZTIN_XML
        End Get
    End Property


    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Name = Polygon3dCharsMessages.sMYETS_GPPolygon3dCharsPolygonZTIN_Name
        End Get
    End Property

    Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the framework to use its default tool dialog.
            DialogCLSID = Nothing
        End Get
    End Property



    Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No parameter gets a custom renderer.
        GetRenderer = Nothing
    End Function

    Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' The shared generator form is created on the first license check; later checks reuse it.
        If WindowInterop.GeneratorForm Is Nothing Then
            WindowInterop.GeneratorForm = New ETS30_100.STE_GenFRClass
        End If

        Dim strLicenseInfo As String
        Dim strLicenseNumb As String = String.Empty
        strLicenseInfo = String.Empty

        ' The result comes entirely from the generator form's IsLicensed; the number and info
        ' strings go in empty and are not read afterwards.
        IsLicensed = WindowInterop.GeneratorForm.IsLicensed(strLicenseNumb, strLicenseInfo)
        If IsLicensed = True Then Exit Function

        IsLicensed = False
    End Function


    Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' If building any parameter fails, the property returns Nothing rather than a partial
            ' array.
            Try
                Dim _pv As New ESRI.ArcGIS.esriSystem.ArrayClass
                Dim pParamEdit As IGPParameterEdit
                Dim pFeatureDomain As IGPFeatureClassDomain

                ' Index 0: required input feature layer, restricted by its domain to polygon
                ' geometry; Validate later builds the output fields from it.
                pParamEdit = New GPParameterClass
                pFeatureDomain = New GPFeatureClassDomain
                pFeatureDomain.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon)
                pParamEdit.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
                pParamEdit.Domain = pFeatureDomain
                pParamEdit.Value = New GPFeatureLayer
                pParamEdit.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParamEdit.DisplayName = Polygon3dCharsMessages.sDefInputTinFC
                pParamEdit.Name = Polygon3dCharsMessages.sMYInputTinFC
                pParamEdit.Enabled = True
                pParamEdit.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                _pv.Add(pParamEdit)


                ' Index 1: second required polygon layer; Validate also requires it to have Z
                ' values.
                pParamEdit = New GPParameterClass
                pFeatureDomain = New GPFeatureClassDomain
                pFeatureDomain.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon)
                pParamEdit.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
                pParamEdit.Domain = pFeatureDomain
                pParamEdit.Value = New GPFeatureLayer
                pParamEdit.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                pParamEdit.DisplayName = Polygon3dCharsMessages.sDefPolygonFC
                pParamEdit.Name = Polygon3dCharsMessages.sMYPolygonFC
                pParamEdit.Enabled = True
                pParamEdit.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                _pv.Add(pParamEdit)

                '' Output
                pParamEdit = New GPParameterClass
                ' Index 2: output feature class with no domain; Validate gives its value a polygon
                ' shape type and fields before Execute runs.
                pParamEdit.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType
                pParamEdit.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass

                pParamEdit.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                pParamEdit.DisplayName = Polygon3dCharsMessages.sOutputTinFC
                pParamEdit.Enabled = True
                pParamEdit.Name = Polygon3dCharsMessages.sOutTinFC
                pParamEdit.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired

                _pv.Add(pParamEdit)
                ' The array is assigned only after all three parameters are added.
                ParameterInfo = _pv

            Catch
                ParameterInfo = Nothing
            End Try
        End Get
    End Property

    Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        ' Created first so a message set exists even if ParameterInfo fails before
        ' InternalValidate returns one.
        Validate = New ESRI.ArcGIS.Geodatabase.GPMessages

        Dim pPolygonFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Dim pEPValue As ESRI.ArcGIS.Geodatabase.IGPMessage
        Dim strInTinFC As String = String.Empty

        Try
            ' Only the first call builds the definitions; later calls reuse the cache.
            If m_paramvarray Is Nothing Then m_paramvarray = ParameterInfo

            ' InternalValidate runs the standard checks and returns one message per parameter; the
            ' loop below reads them by index and replaces them with ReplaceError where its own
            ' checks fail.
            Validate = m_gpUtilities.InternalValidate(m_paramvarray, paramvalues, updateValues, True, envMgr)

            ' The loop walks the definitions but reads the value at the same index from
            ' paramvalues, so both arrays must share the same order.
            For iEval As Integer = 0 To m_paramvarray.Count - 1
                Dim pParam As IGPParameter = CType(m_paramvarray.Element(iEval), IGPParameter)

                Dim pPValue As IGPParameter = CType(paramvalues.Element(iEval), IGPParameter)
                m_pInputValue = m_gpUtilities.UnpackGPValue(pPValue)
                pEPValue = Validate.GetMessage(iEval)
                ' An empty value gets no custom check on this pass.
                If m_pInputValue.IsEmpty() Then Continue For

                If iEval = 0 Then
                    ' A value that does not exist is skipped without any further message from this
                    ' loop.
                    If m_gpUtilities.Exists(m_pInputValue) = False Then Continue For

                    strInTinFC = m_pInputValue.GetAsText

                    ' When the text contains the toolbox marker, it is converted by
                    ' ETG_ConvertPathToETSFormat and written back into the value, so the decode
                    ' below uses the converted path.
                    If strInTinFC.Contains(Polygon3dCharsMessages.sToolboxConstraint) = True Then
                        strInTinFC = FileTypeResolver.ETG_ConvertPathToETSFormat(strInTinFC)   ''  must do
                        m_pInputValue.SetAsText(strInTinFC)
                    End If

                    m_gpUtilities.DecodeFeatureLayer(m_pInputValue, pPolygonFC, Nothing)

                ElseIf iEval = 1 Then
                    If m_gpUtilities.Exists(m_pInputValue) = False Then Continue For

                    strInTinFC = m_pInputValue.GetAsText

                    ' Same conversion as index 0, applied to the second input before it is decoded
                    ' and checked for Z.
                    If strInTinFC.Contains(Polygon3dCharsMessages.sToolboxConstraint) = True Then
                        strInTinFC = FileTypeResolver.ETG_ConvertPathToETSFormat(strInTinFC)    ''  must do
                        Dim pEP2Value As ESRI.ArcGIS.Geodatabase.IGPMessage
                        pEP2Value = m_pInputValue.SetAsText(strInTinFC)
                    End If

                    m_gpUtilities.DecodeFeatureLayer(m_pInputValue, pPolygonFC, Nothing)

                    ' Without Z, the message for this parameter becomes an error and Exit For ends
                    ' the loop, so the output schema is not built on this pass.
                    If SpatialFunctions.ET_FCHasZ(pPolygonFC) = False Then
                        Validate.ReplaceError(iEval, 2, pParam.DisplayName & Polygon3dCharsMessages.sFeatureClassNotHaveZ)
                        Exit For
                    End If
                ElseIf iEval = 2 Then
                    ' The output gets no Exists check, since it normally does not exist yet; only
                    ' its path text is used.
                    strInTinFC = m_pInputValue.GetAsText

                    If strInTinFC.Contains(Polygon3dCharsMessages.sToolboxConstraint) = True Then
                        strInTinFC = FileTypeResolver.ETG_ConvertPathToETSFormat(strInTinFC)    ''  must do
                    End If


                    ' The feature class name in the output path selects the starting field set.
                    ' The constraint name uses pValidateFieldsConstraint, the all-fields name uses
                    ' pValidateAllFields, and any other non-empty name is an error that ends the
                    ' loop. An empty name skips schema building.
                    Dim strParam1 As String = FileTypeResolver.ET_GetFeatureClassNameFromPath(strInTinFC)

                    If strParam1 <> String.Empty Then
                        Dim pTinValue As IGPParameter = CType(paramvalues.Element(0), IGPParameter)
                        Dim pInputTinValue As ESRI.ArcGIS.Geodatabase.IGPValue = m_gpUtilities.UnpackGPValue(pTinValue)
                        ' The schema comes from input 0, so nothing is packed while that input is
                        ' empty.
                        If pInputTinValue.IsEmpty() Then Continue For
                        ' Input 0 is decoded as a DE table and its fields are cloned, so the
                        ' fields added below change only the copy and not the input's description.
                        Dim pDeTbl As ESRI.ArcGIS.Geodatabase.IDETable = m_gpUtilities.DecodeDETable(pInputTinValue)
                        Dim pInputDEFC As ESRI.ArcGIS.Geodatabase.IDEFeatureClass = pDeTbl
                        Dim pInputFieldsEdit As ESRI.ArcGIS.Geodatabase.IFieldsEdit = pDeTbl.Fields
                        Dim pInClone As ESRI.ArcGIS.esriSystem.IClone
                        pInClone = CType(pInputFieldsEdit, ESRI.ArcGIS.esriSystem.IClone)
                        Dim pInFieldsEdit As IFieldsEdit = pInClone.Clone

                        Dim pInFields As IFields = Nothing

                        If strParam1 = Polygon3dCharsMessages.sFieldsConstraint Then
                            pInFields = FileTypeResolver.pValidateFieldsConstraint(pInFieldsEdit)
                        ElseIf strParam1 = Polygon3dCharsMessages.sFieldsAllField Then
                            pInFields = FileTypeResolver.pValidateAllFields(pInFieldsEdit)
                        Else
                            Validate.ReplaceError(iEval, 2, pParam.DisplayName & Polygon3dCharsMessages.sErrorTINInputParameter)
                            Exit For
                        End If

                        ' If the chosen helper returns Nothing, the unmodified clone is used as it
                        ' stands.
                        If Not pInFields Is Nothing Then
                            pInFieldsEdit = CType(pInFields, IFieldsEdit)
                        End If

                        Dim iFieldIdx As Long

                        ' Each of the five fields is added as a double only when FindField returns
                        ' -1, so running Validate again on an extended field set adds no
                        ' duplicates. For example, if input 0 already has sFldFace, only the type,
                        ' angle, dip and slope fields are added.
                        iFieldIdx = pInFieldsEdit.FindField(Polygon3dCharsMessages.sFldFace)
                        If iFieldIdx = -1 Then
                            Dim pNewField As IFieldEdit = New Field
                            pNewField.Name = Polygon3dCharsMessages.sFldFace
                            pNewField.Type = esriFieldType.esriFieldTypeDouble
                            pInFieldsEdit.AddField(pNewField)
                        End If

                        iFieldIdx = pInFieldsEdit.FindField(Polygon3dCharsMessages.sFldType)
                        If iFieldIdx = -1 Then
                            Dim pNewField As IFieldEdit = New Field
                            pNewField.Name = Polygon3dCharsMessages.sFldType
                            pNewField.Type = esriFieldType.esriFieldTypeDouble
                            pInFieldsEdit.AddField(pNewField)
                        End If

                        iFieldIdx = pInFieldsEdit.FindField(Polygon3dCharsMessages.sFldAngle)
                        If iFieldIdx = -1 Then
                            Dim pNewField As IFieldEdit = New Field
                            pNewField.Name = Polygon3dCharsMessages.sFldAngle
                            pNewField.Type = esriFieldType.esriFieldTypeDouble
                            pInFieldsEdit.AddField(pNewField)
                        End If

                        iFieldIdx = pInFieldsEdit.FindField(Polygon3dCharsMessages.sFldDip)
                        If iFieldIdx = -1 Then
                            Dim pNewField As IFieldEdit = New Field
                            pNewField.Name = Polygon3dCharsMessages.sFldDip
                            pNewField.Type = esriFieldType.esriFieldTypeDouble
                            pInFieldsEdit.AddField(pNewField)
                        End If

                        iFieldIdx = pInFieldsEdit.FindField(Polygon3dCharsMessages.sFldSlope)
                        If iFieldIdx = -1 Then
                            Dim pNewField As IFieldEdit = New Field
                            pNewField.Name = Polygon3dCharsMessages.sFldSlope
                            pNewField.Type = esriFieldType.esriFieldTypeDouble
                            pInFieldsEdit.AddField(pNewField)
                        End If

                        Dim pCloneIn As ESRI.ArcGIS.esriSystem.IClone
                        Dim pNewInGPFC As IGPValue
                        Dim pInDEFC As IDEFeatureClass

                        ' The output value itself is cloned and the clone is given the polygon
                        ' shape type and the built fields. It is then packed back into the output
                        ' parameter, so the framework sees this schema for the output.
                        pCloneIn = CType(m_pInputValue, ESRI.ArcGIS.esriSystem.IClone)

                        pNewInGPFC = CType(pCloneIn.Clone, ESRI.ArcGIS.Geodatabase.IGPValue)
                        pInDEFC = pNewInGPFC

                        pInDEFC.ShapeType = esriGeometryType.esriGeometryPolygon
                        pDeTbl = pInDEFC
                        pDeTbl.Fields = pInFieldsEdit
                        pNewInGPFC = pDeTbl

                        m_gpUtilities.PackGPValue(pNewInGPFC, pPValue)
                    End If

                End If
            Next iEval

            Return Validate

        Catch ex As Exception
            ' Any exception adds one error made from sValError, Err.Description and a closing
            ' parenthesis; messages already gathered are returned with it.
            Validate.AddError(2, Polygon3dCharsMessages.sValError + Err.Description + ")")
            Return Validate
        End Try
    End Function

    Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pPolygonFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Dim pTinFC As ESRI.ArcGIS.Geodatabase.ITin = Nothing
        Dim pOutGpFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim strOutTinFC As String
        Dim pInFeatureClass As IFeatureClass = Nothing

        Dim pParam As IGPParameter

        Try
            ' The core engine is created on the first Execute and kept on WindowInterop for later
            ' runs.
            If WindowInterop.CoreEngine Is Nothing Then
                WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass
            End If

            ' The run's values go to a local m_paramvarray. The definitions Validate built stay in
            ' the field.
            Dim m_paramvarray As IArray = paramvalues

            ' Parameter 0 becomes pInFeatureClass; a value that is a variable is unpacked before
            ' it is decoded.
            pParam = CType(m_paramvarray.Element(0), IGPParameter)
            m_pInputValue = pParam.Value
            If TypeOf m_pInputValue Is IGPVariable Then
                m_pInputValue = m_gpUtilities.UnpackGPValue(m_pInputValue)
            End If
            m_gpUtilities.DecodeFeatureLayer(m_pInputValue, pInFeatureClass, Nothing)


            ' Parameter 1 becomes pPolygonFC, decoded the same way.
            pParam = CType(m_paramvarray.Element(1), IGPParameter)
            m_pInputValue = pParam.Value

            If TypeOf m_pInputValue Is IGPVariable Then
                m_pInputValue = m_gpUtilities.UnpackGPValue(m_pInputValue)
            End If

            m_gpUtilities.DecodeFeatureLayer(m_pInputValue, pPolygonFC, Nothing)

            pParam = CType(m_paramvarray.Element(2), IGPParameter)
            m_pInputValue = pParam.Value
            If TypeOf m_pInputValue Is IGPVariable Then m_pInputValue = m_gpUtilities.UnpackGPValue(m_pInputValue)

            ' This path text is what the engine receives as the output name.
            strOutTinFC = m_pInputValue.GetAsText

            Dim pGPEnvMgr As ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings = CType(envMgr, ESRI.ArcGIS.Geoprocessing.IGeoProcessorSettings)

            ' An existing output is deleted with a warning only when the overwrite setting is on;
            ' otherwise the run stops with an error before any log entry is written.
            If m_gpUtilities.Exists(m_pInputValue) Then
                If pGPEnvMgr.OverwriteOutput = True Then
                    message.AddWarning(strOutTinFC & Polygon3dCharsMessages.sOverwriteExistFileOK)
                    m_gpUtilities.Delete(m_pInputValue)
                Else
                    message.AddError(2, strOutTinFC & Polygon3dCharsMessages.sOverwriteExistFileErr)
                    Exit Sub
                End If
            End If

            Dim strMsgBreak As String = String.Empty

            Dim strHeader As String
            Dim strMyName As String
            Dim bSuccess As Boolean


            strHeader = Polygon3dCharsMessages.sMsgExecuteStart
            strMyName = Me.DisplayName
            ' The start entry is written before the engine call, so every run that gets past the
            ' overwrite check logs a start.
            bSuccess = LogFile.ET_WriteLogEntry(strHeader, strMyName, True)


            ' The engine takes the index 1 class first and the index 0 class second, the reverse
            ' of the parameter order; any text left in strMsgBreak after the call is appended to
            ' the failure message.
            pOutGpFClass = WindowInterop.CoreEngine.Polygon3DCharsETTin(pPolygonFC, pInFeatureClass, strOutTinFC, strMsgBreak)
            ' A Nothing result means failure: an error is added and the end and separator entries
            ' are written, with no success entry.
            If pOutGpFClass Is Nothing Then
                message.AddError(2, Polygon3dCharsMessages.sMsgGenericErr + Me.DisplayName + strMsgBreak)

                strHeader = Polygon3dCharsMessages.sMsgExecuteEnd
                strMyName = Me.DisplayName
                bSuccess = LogFile.ET_WriteLogEntry(strHeader, strMyName, True)
                strHeader = Polygon3dCharsMessages.sMsgNewLine
                strMyName = Polygon3dCharsMessages.sMsgLogSeparateLine
                bSuccess = LogFile.ET_WriteLogEntry(strHeader, strMyName, False)

                Exit Sub
            End If

            ' On success the log gets, in order, a success entry, an end entry and a separator
            ' line; only the separator call passes False as its third argument.
            strHeader = Polygon3dCharsMessages.sMsgSuccessOK
            strMyName = Me.DisplayName
            bSuccess = LogFile.ET_WriteLogEntry(strHeader, strMyName, True)

            strHeader = Polygon3dCharsMessages.sMsgExecuteEnd
            strMyName = Me.DisplayName
            bSuccess = LogFile.ET_WriteLogEntry(strHeader, strMyName, True)

            strHeader = Polygon3dCharsMessages.sMsgNewLine
            strMyName = Polygon3dCharsMessages.sMsgLogSeparateLine
            bSuccess = LogFile.ET_WriteLogEntry(strHeader, strMyName, False)

        Catch
            ' Any exception adds one error made from the display name, sExecError and
            ' Err.Description, and no end or separator entries are written on this path.
            message.AddError(2, DisplayName & Polygon3dCharsMessages.sExecError + Err.Description)
            Exit Sub
        End Try
    End Sub

#End Region

End Class
