' Registers a geoprocessing tool that takes a polygon feature layer of TIN triangles, an output
' feature class and optional azimuth and zenith angles, and hands them to the core engine's TIN
' analysis. ParameterInfo defines four parameters in a fixed order. Validate and Execute both read
' values by those positions, so all three must stay in step. Validate checks that the input has Z
' values and, once the output path names a known workspace kind, builds the output schema from the
' input's fields plus the analysis fields. Execute reads the same values, handles an existing
' output according to the overwrite setting, fills in default angles, runs the engine and logs the
' outcome.
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports App

Public Class ETS_GPAnalyzeTIN
    Implements IGPFunction

    ''' <summary>
    ''' Scratch slot for the most recently unpacked parameter value. Validate and Execute overwrite
    ''' it for each parameter they read, so it carries nothing useful from one call to the next.
    ''' </summary>
    Private m_inValue As IGPValue
    ''' <summary>
    ''' Parameter definitions from ParameterInfo, built on the first Validate call and reused
    ''' afterwards. Index i here matches index i of the value array the framework passes to
    ''' Validate.
    ''' </summary>
    Private m_paramInfo As IArray
    ''' <summary>
    ''' Shared helper for unpacking and packing values, existence checks, deleting outputs and
    ''' decoding layers and data elements.
    ''' </summary>
    Private m_gpUtilities As GPUtilities

    Public Sub New()

        ' Created once per tool instance; both Validate and Execute depend on it, so it must exist
        ' before either runs.
        m_gpUtilities = New GPUtilities

    End Sub

#Region "IGPFunction Members"

    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ET_Global.ReadOnlyConstants.cETAnalyzeTINDescription
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(NameFactory.bd(2), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            ' Topic id looked up in the help file that IGPFunction_HelpFile returns.
            Return 5020
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file name is appended straight to the application directory, with no
            ' separator inserted here.
            Return My.Application.Info.DirectoryPath & ET_Global.ReadOnlyConstants.cScriptHelp
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ET_Global.ReadOnlyConstants.cETAnalyzeTINMetaData
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ET_Global.ReadOnlyConstants.cETAnalyzeTINName
        End Get
    End Property

    ' Has to return nothing, otherwise there is a crash after (or when?) ET finished his job 
    'or does this happen when in GP environment setting "Output Coordinate System Follows Parent Data Frame" is activated ... (don't know for sure)
    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No custom renderer is supplied for any parameter.
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Placeholders passed to IsLicensed; nothing reads them after the call.
        Dim description As String = System.String.Empty
        Dim value As String = System.String.Empty
        ' The generator form on WindowInterop is created on first need, so the license check also
        ' works when no other tool has created it yet.
        If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New ETS30_100.STE_GenFR
        If WindowInterop.GeneratorForm.IsLicensed(description, value) Then
            Return True
        Else
            Return False
        End If
    End Function

    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' Any failure while building the definitions makes the property return Nothing instead
            ' of a partial array.
            Try
                Dim array As IArray
                ' Definitions are added in a fixed order: 0 input layer, 1 output feature class, 2
                ' azimuth, 3 zenith. Validate and Execute address parameters by these positions.
                array = New ESRI.ArcGIS.esriSystem.Array

                Dim paramTIN As IGPParameterEdit
                Dim pFeatureTypes As IGPFeatureClassDomain
                'TIN Input layer
                paramTIN = New GPParameter
                pFeatureTypes = New GPFeatureClassDomain
                ' The domain limits the input to polygon feature layers. Whether the layer carries
                ' Z values is checked separately in Validate.
                pFeatureTypes.AddType(esriGeometryType.esriGeometryPolygon)
                paramTIN.DataType = New GPFeatureLayerType
                paramTIN.Domain = CType(pFeatureTypes, IGPDomain)
                paramTIN.Value = New GPFeatureLayer
                paramTIN.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                paramTIN.DisplayName = ET_Global.ReadOnlyConstants.cETPolygonInputLayer
                paramTIN.Name = ET_Global.ReadOnlyConstants.cETAnalPolygonInputLayer
                paramTIN.Enabled = True
                paramTIN.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                array.Add(paramTIN)

                'output layer
                paramTIN = New GPParameter
                ' The output is a feature class data element, and Validate later fills in its
                ' fields from the input's schema.
                paramTIN.DataType = New DEFeatureClassType
                paramTIN.Value = New DEFeatureClass
                paramTIN.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                paramTIN.DisplayName = ET_Global.ReadOnlyConstants.cETPolygonOutputLayer
                paramTIN.Enabled = True
                paramTIN.Name = ET_Global.ReadOnlyConstants.cETAnalPolygonOutputLayer
                paramTIN.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                array.Add(paramTIN)

                ' Azimuth angle
                paramTIN = New GPParameter
                paramTIN.DataType = New GPDoubleType
                paramTIN.Value = New GPDouble
                paramTIN.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                paramTIN.DisplayName = ET_Global.ReadOnlyConstants.cETAzimuthAngle
                paramTIN.Enabled = True
                paramTIN.Name = ET_Global.ReadOnlyConstants.cETAnalazimuthAngle
                paramTIN.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                Dim numericDomainAzimuth As IGPNumericDomain
                numericDomainAzimuth = New GPNumericDomain
                ' Azimuth accepts 0 to 360 degrees with both ends inclusive. An empty value passes
                ' validation, and Execute then uses 315.
                numericDomainAzimuth.AllowEmpty = True
                numericDomainAzimuth.LowLimit = 0
                numericDomainAzimuth.LowLimitInclusive = True
                numericDomainAzimuth.SetHighLimit(True, 360.0)
                paramTIN.Domain = CType(numericDomainAzimuth, IGPDomain)
                array.Add(paramTIN)

                ' Zenith angle
                paramTIN = New GPParameter
                paramTIN.DataType = New GPDoubleType
                paramTIN.Value = New GPDouble
                paramTIN.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                paramTIN.DisplayName = ET_Global.ReadOnlyConstants.cETZenithAngle
                paramTIN.Enabled = True
                paramTIN.Name = ET_Global.ReadOnlyConstants.cETAnalzenithAngle
                paramTIN.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                Dim numericDomainZenith As IGPNumericDomain
                numericDomainZenith = New GPNumericDomain
                ' Zenith accepts 0 to 90 degrees inclusive. An empty value becomes 45 in Execute.
                numericDomainZenith.AllowEmpty = True
                numericDomainZenith.LowLimit = 0
                numericDomainZenith.LowLimitInclusive = True
                numericDomainZenith.SetHighLimit(True, 90.0)
                paramTIN.Domain = CType(numericDomainZenith, IGPDomain)
                array.Add(paramTIN)

                ' Each Get builds a new array, which is why Validate caches the first one in
                ' m_paramInfo.
                Return array
            Catch
                Return Nothing
            End Try
        End Get
    End Property


    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim i As Integer
        Dim tinLayer As IFeatureClass = Nothing

        Dim gpMsg As IGPMessage
        Dim gpMsgs As IGPMessages
        ' Replaced below by the result of InternalValidate; this instance only matters if the Try
        ' block fails before that call.
        gpMsgs = New GPMessages

        Dim editParam As IGPParameter
        Dim valueParam As IGPParameter
        Dim valueOutputParam As IGPParameter

        Dim strPolygonName As String = String.Empty

        Try

            ' Built lazily, so the definitions are created once per instance and not on every
            ' validation pass.
            If m_paramInfo Is Nothing Then
                m_paramInfo = ParameterInfo
            End If

            ' Framework-level checks run first. The loop below then replaces messages for
            ' individual parameters by index, so message i belongs to parameter i.
            gpMsgs = m_gpUtilities.InternalValidate(m_paramInfo, paramvalues, updateValues, True, envMgr)

            For i = 0 To m_paramInfo.Count - 1

                'get the input parameters and their values
                editParam = CType(m_paramInfo.Element(i), IGPParameter)
                ' Despite the name, this is the runtime value of whichever parameter i is being
                ' checked, not only the output.
                valueOutputParam = CType(paramvalues.Element(i), IGPParameter)
                'get value
                m_inValue = m_gpUtilities.UnpackGPValue(valueOutputParam)
                gpMsg = gpMsgs.GetMessage(i)

                ' An empty parameter keeps whatever message InternalValidate produced and gets no
                ' further checks.
                If m_inValue.IsEmpty() Then Continue For

                Select Case i

                    'TIN Polygon input layer
                    Case 0
                        ' A layer that does not exist keeps its framework message and skips the Z
                        ' check.
                        If m_gpUtilities.Exists(m_inValue) Then
                            strPolygonName = m_inValue.GetAsText()
                            ' A path containing the disk-file prefix is rewritten into the ETS
                            ' form and written back into the value, so the decoding below sees the
                            ' rewritten text.
                            If strPolygonName.Contains(ET_Global.ReadOnlyConstants.cDiskFilePrefix) Then
                                strPolygonName = FileTypeResolver.ETG_ConvertPathToETSFormat(strPolygonName)
                                Dim valueMsg As IGPMessage = m_inValue.SetAsText(strPolygonName)
                            End If
                        Else
                            Continue For
                        End If

                        ' Is fc a valid TIN polygon fc?
                        Dim queryFilter As IQueryFilter = Nothing
                        ' tinLayer receives the feature class behind the layer. The returned query
                        ' filter is not used afterwards.
                        m_gpUtilities.DecodeFeatureLayer(m_inValue, tinLayer, queryFilter)

                        ' Triangles without Z values cannot be analysed in 3D. The error replaces
                        ' message 0, and Exit For leaves the other parameters unchecked in this
                        ' pass.
                        If SpatialFunctions.ET_FCHasZ(tinLayer) Then
                            Continue For
                        Else
                            gpMsgs.ReplaceError(i, 2, editParam.DisplayName & ET_Global.ReadOnlyConstants.cETNo3dInputTIN)
                            Exit For
                        End If

                    ' Output layer
                    Case 1
                        ' If output layer exists, create output fields if necessary
                        Dim strValue As String = m_inValue.GetAsText()
                        ' The output path goes through the same prefix rewrite as the input, so
                        ' FileTypeResolver sees both in one form.
                        If strValue.Contains(ET_Global.ReadOnlyConstants.cDiskFilePrefix) Then
                            strValue = FileTypeResolver.ETG_ConvertPathToETSFormat(strValue)
                        End If

                        Dim strWorkspaceName As String = FileTypeResolver.ETG_GetFileType(strValue)

                        ' While the output path does not resolve to a workspace kind, no schema is
                        ' built and the output stays as typed.
                        If strWorkspaceName = String.Empty Then Continue For

                        ' Get Tin polygon fc and add fields
                        valueParam = CType(paramvalues.Element(0), IGPParameter)
                        ' The output schema is derived from parameter 0, so that value is read
                        ' again here by its fixed index.
                        Dim valueTemp As IGPValue = m_gpUtilities.UnpackGPValue(valueParam)
                        ' With no input there are no fields to derive the output from, so the
                        ' output is left alone.
                        If valueTemp.IsEmpty() Then Continue For
                        Dim dETable As IDETable = m_gpUtilities.DecodeDETable(valueTemp)
                        Dim deFC As IDEFeatureClass = DirectCast(dETable, IDEFeatureClass)
                        Dim outFieldsEdit As IFieldsEdit = CType(dETable.Fields, IFieldsEdit)
                        ' The fields are cloned so that adding output fields never changes the
                        ' input data element's own field collection.
                        Dim fieldsEdit As IFieldsEdit = CType(CType(outFieldsEdit, IClone).Clone, IFieldsEdit)
                        Dim pFields As IFields = Nothing

                        ' Shapefile and geodatabase outputs each get their own base field set from
                        ' FileTypeResolver. Any other workspace kind replaces message 1 with an
                        ' error and ends the loop.
                        Select Case strWorkspaceName
                            Case ET_Global.ReadOnlyConstants.cShapefilePostfix
                                Dim inFields As IFields = fieldsEdit
                                pFields = FileTypeResolver.ET_GetTINMetaDataFieldsPolygonForShapeFiles(inFields)
                            Case ET_Global.ReadOnlyConstants.cGeoDatabasePostfix
                                Dim inFields As IFields = fieldsEdit
                                pFields = FileTypeResolver.ET_GetTINMetaDataFieldsPolygonForGeoDatabases(inFields)
                            Case Else
                                gpMsgs.ReplaceError(i, 2, editParam.DisplayName & ET_Global.ReadOnlyConstants.cETCoreNoValidDestinationWorkspace)
                                Exit For
                        End Select

                        ' If the resolver returns Nothing, the plain clone of the input fields is
                        ' kept and extended.
                        If Not pFields Is Nothing Then fieldsEdit = CType(pFields, IFieldsEdit)

                        Dim fieldIdx As Long

                        ' Each analysis field is added only when FindField returns -1 for its
                        ' name. A second validation pass over a schema that already has all eight
                        ' fields therefore adds none.
                        If fieldsEdit.FindField(ET_Global.ReadOnlyConstants.cETAnalIsTinVertex) = -1 Then

                            ' Add new field for indicating if a polygon candidate is TIN vertex
                            Dim aField As IFieldEdit = New Field
                            aField.Name = ET_Global.ReadOnlyConstants.cETAnalIsTinVertex
                            ' The TIN vertex indicator is an integer field. Every other analysis
                            ' field added below is a double.
                            aField.Type = esriFieldType.esriFieldTypeInteger

                            fieldsEdit.AddField(aField)

                        End If

                        If fieldsEdit.FindField(ET_Global.ReadOnlyConstants.cETAnalLeftSideCandidate) = -1 Then

                            ' Add new field  left side candidate
                            Dim aField As IFieldEdit = New Field
                            aField.Name = ET_Global.ReadOnlyConstants.cETAnalLeftSideCandidate
                            aField.Type = esriFieldType.esriFieldTypeDouble

                            fieldsEdit.AddField(aField)

                        End If

                        If fieldsEdit.FindField(ET_Global.ReadOnlyConstants.cETAnalRightSideCandidate) = -1 Then

                            ' Add new field  right side candidate
                            Dim aField As IFieldEdit = New Field
                            aField.Name = ET_Global.ReadOnlyConstants.cETAnalRightSideCandidate
                            aField.Type = esriFieldType.esriFieldTypeDouble
                            fieldsEdit.AddField(aField)

                        End If

                        If fieldsEdit.FindField(ET_Global.ReadOnlyConstants.cETAnalTriGeomActIdx) = -1 Then

                            Dim aField As IFieldEdit = New Field
                            aField.Name = ET_Global.ReadOnlyConstants.cETAnalTriGeomActIdx
                            aField.Type = esriFieldType.esriFieldTypeDouble
                            fieldsEdit.AddField(aField)

                        End If

                        If fieldsEdit.FindField(ET_Global.ReadOnlyConstants.cETAnalTriGeomHorIdx) = -1 Then

                            Dim aField As IFieldEdit = New Field
                            aField.Name = ET_Global.ReadOnlyConstants.cETAnalTriGeomHorIdx
                            aField.Type = esriFieldType.esriFieldTypeDouble
                            fieldsEdit.AddField(aField)

                        End If

                        ' back sight field
                        fieldIdx = fieldsEdit.FindField(ET_Global.ReadOnlyConstants.cETAnalBackSightField)

                        ' Same add-if-missing rule for the back sight field. fieldIdx holds the
                        ' lookup only for this test.
                        If fieldIdx = -1 Then

                            Dim aField As IFieldEdit = New Field
                            aField.Name = ET_Global.ReadOnlyConstants.cETAnalBackSightField
                            aField.Type = esriFieldType.esriFieldTypeDouble
                            fieldsEdit.AddField(aField)

                        End If

                        ' front sight field
                        fieldIdx = fieldsEdit.FindField(ET_Global.ReadOnlyConstants.cETAnalFrontSightField)

                        ' Same add-if-missing rule for the front sight field.
                        If fieldIdx = -1 Then

                            Dim aField As IFieldEdit = New Field
                            aField.Name = ET_Global.ReadOnlyConstants.cETAnalFrontSightField
                            aField.Type = esriFieldType.esriFieldTypeDouble
                            fieldsEdit.AddField(aField)

                        End If

                        fieldIdx = fieldsEdit.FindField(ET_Global.ReadOnlyConstants.cETAnalAdditionalField)

                        ' Last of the eight analysis fields, added under the same rule.
                        If fieldIdx = -1 Then

                            Dim aField As IFieldEdit = New Field
                            aField.Name = ET_Global.ReadOnlyConstants.cETAnalAdditionalField
                            aField.Type = esriFieldType.esriFieldTypeDouble
                            fieldsEdit.AddField(aField)

                        End If

                        ' The current output value is cloned before its shape type and fields are
                        ' changed. The parameter only receives the new schema through PackGPValue
                        ' below.
                        Dim clone As IClone = CType(m_inValue, IClone)
                        Dim valueCopy As IGPValue = CType(clone.Clone, IGPValue)
                        deFC = CType(valueCopy, IDEFeatureClass)
                        ' The output is always declared as polygons, matching the polygon-only
                        ' input domain.
                        deFC.ShapeType = esriGeometryType.esriGeometryPolygon
                        dETable = CType(deFC, IDETable)
                        dETable.Fields = CType(fieldsEdit, IFields)

                        valueCopy = CType(dETable, IGPValue)

                        ' Writing the copy back into the output parameter lets the tool dialog and
                        ' later steps see the derived schema before Execute runs.
                        m_gpUtilities.PackGPValue(valueCopy, CObj(valueOutputParam))

                    ' Both angle parameters need no checks beyond their numeric domains.
                    Case 2, 3

                End Select

            Next i

            Return gpMsgs

        Catch
            ' Any exception during validation becomes one error carrying the runtime description,
            ' and the messages gathered so far are still returned.
            gpMsgs.AddError(2, ET_Global.ReadOnlyConstants.cETValidateParameterError1 & Err.Description & ET_Global.ReadOnlyConstants.cETValidateParameterError2)
            Return gpMsgs
        End Try

    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim domAngle As Double
        Dim zenithAngle As Double

        Dim tinLayer As IFeatureClass = Nothing
        Dim polygonLayer As IFeatureClass
        Dim paramvar As IGPParameter
        Dim sPolygonName As String

        Try

            ' The core engine on WindowInterop is created on first use and reused after that.
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass

            ' From here on, the runtime values are read by index, in the order ParameterInfo
            ' defines, from a local; the definitions Validate keeps stay in the field.
            Dim m_paramInfo As IArray = paramvalues

            ' Parameter 0 is the TIN polygon input layer, the same position Validate checks.
            paramvar = CType(m_paramInfo.Element(0), IGPParameter)
            m_inValue = paramvar.Value

            ' A value bound to a model variable is unpacked to the value behind it. A plain value
            ' is used as it is. The same step repeats for every parameter below.
            If TypeOf m_inValue Is IGPVariable Then
                m_inValue = m_gpUtilities.UnpackGPValue(m_inValue)
            End If

            ' Is fc a valid TIN polygon fc?
            Dim queryFilter As IQueryFilter = Nothing
            ' tinLayer receives the input's feature class, which is handed to the engine.
            m_gpUtilities.DecodeFeatureLayer(m_inValue, tinLayer, queryFilter)

            paramvar = CType(m_paramInfo.Element(1), IGPParameter)
            m_inValue = paramvar.Value

            If TypeOf m_inValue Is IGPVariable Then
                m_inValue = m_gpUtilities.UnpackGPValue(m_inValue)
            End If

            ' The output's text form is the name the engine receives. Any existing data at that
            ' path is handled first.
            sPolygonName = m_inValue.GetAsText()

            Dim gpGeoProcessorSettings As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)

            ' If the output already exists and OverwriteOutput is on, a warning is logged and the
            ' data is deleted. Otherwise an error is added and Exit Try ends Execute without
            ' calling the engine.
            If m_gpUtilities.Exists(m_inValue) Then
                If gpGeoProcessorSettings.OverwriteOutput Then
                    message.AddWarning(sPolygonName & ET_Global.ReadOnlyConstants.cETCoreDeletePolygonFC)
                    m_gpUtilities.Delete(m_inValue)
                Else
                    message.AddError(2, sPolygonName & ET_Global.ReadOnlyConstants.cETAnalPolygonNameAlreadyExistsError)
                    Exit Try
                End If
            End If

            ' Parameter 2 is the azimuth.
            paramvar = CType(m_paramInfo.Element(2), IGPParameter)
            m_inValue = paramvar.Value

            If TypeOf m_inValue Is IGPVariable Then
                m_inValue = m_gpUtilities.UnpackGPValue(m_inValue)
            End If

            ' An empty azimuth becomes 315 degrees. A supplied value such as 90 is used unchanged.
            If Not m_inValue.IsEmpty Then
                If IsNumeric(CType(m_inValue.GetAsText(), Double)) Then
                    domAngle = CType(m_inValue.GetAsText(), Double)
                Else
                    domAngle = 315.0
                End If
            Else
                domAngle = 315.0
            End If

            ' Parameter 3 is the zenith.
            paramvar = CType(m_paramInfo.Element(3), IGPParameter)
            m_inValue = paramvar.Value

            If TypeOf m_inValue Is IGPVariable Then
                m_inValue = m_gpUtilities.UnpackGPValue(m_inValue)
            End If

            ' An empty zenith becomes 45 degrees. A supplied value such as 30 passes straight
            ' through.
            If Not m_inValue.IsEmpty Then
                If IsNumeric(CType(m_inValue.GetAsText(), Double)) Then
                    zenithAngle = CType(m_inValue.GetAsText(), Double)
                Else
                    zenithAngle = 45.0
                End If
            Else
                zenithAngle = 45.0
            End If

            ' The engine fills this with detail text, which is appended to the error when no layer
            ' comes back.
            Dim strResultMsg As String = String.Empty

            ' The start entry is written before the engine call, so the log shows the attempt even
            ' if the engine then throws.
            LogFile.ET_WriteLogEntry(ET_Global.ReadOnlyConstants.cETStartAnalyseTinOperation, DisplayName, True)

            ' Analyse a tin triangle candidate
            polygonLayer = WindowInterop.CoreEngine.AnalyzeETTin(tinLayer, sPolygonName, True, True, True, True, _
                                                domAngle, zenithAngle, True, strResultMsg)

            ' A Nothing result is how the engine reports failure. The error carries strResultMsg,
            ' and the log gets a failure entry and a closing section heading before Exit Try.
            If polygonLayer Is Nothing Then
                message.AddError(2, ET_Global.ReadOnlyConstants.cETCoreAnalyseTinError & DisplayName & strResultMsg)
                LogFile.ET_WriteLogEntry(ET_Global.ReadOnlyConstants.cETCoreReturnIsNothing, DisplayName, True)
                LogFile.ET_WriteLogEntry(ET_Global.ReadOnlyConstants.cETFunctionLogSectionHeading, ET_Global.ReadOnlyConstants.cETFunctionLogSectionHeading, False)
                Exit Try
            End If


            ' On success, the log gets a success entry followed by the same closing section
            ' heading as the failure path.
            LogFile.ET_WriteLogEntry(ET_Global.ReadOnlyConstants.cETReturnIsNotNothing, DisplayName, True)
            LogFile.ET_WriteLogEntry(ET_Global.ReadOnlyConstants.cETFunctionLogSectionHeading, ET_Global.ReadOnlyConstants.cETFunctionLogSectionHeading, False)

        Catch
            ' Any exception, including one from the engine call, is reported as one error that
            ' combines the tool's display name with the runtime description.
            message.AddError(2, DisplayName & ET_Global.ReadOnlyConstants.cETGeneralError & Err.Description)
        End Try

    End Sub

#End Region

End Class
