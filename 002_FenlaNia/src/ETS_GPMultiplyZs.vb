' Multiplies the Z values of a Z-aware point, multipoint or polyline layer by a user-supplied
' factor and writes the result to a new feature class, as a geoprocessing tool. ParameterInfo
' defines three parameters by position: input layer at 0, output feature class at 1 and factor at
' 2. Validate and Execute both read values at those same indexes. Validate checks that the input
' has Z values and builds the output schema ahead of time. Execute unpacks the values and passes
' them to the shared core engine's MultiplyZ.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports App


Public Class ETS_GPMultiplyZs
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

#Region "descriptive feature members"

    ''' <summary>
    ''' Scratch value shared by Validate and Execute; each loop step or parameter read overwrites
    ''' it, so after either method returns it holds the last parameter value unpacked.
    ''' </summary>
    Dim pGPValue As IGPValue

    ''' <summary>
    ''' Validate fills this from ParameterInfo only when it is Nothing. Execute replaces it with the
    ''' runtime values, so any later Validate call on this instance loops over that array instead.
    ''' </summary>
    Private gpParameters As IArray

    ''' <summary>
    ''' One utilities object per tool instance, used for validating, unpacking, decoding, packing,
    ''' testing existence and deleting values.
    ''' </summary>
    Private gpUtilities As GPUtilities = New GPUtilitiesClass
#End Region

    ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return ("Multiply ObjZs")
        End Get
    End Property

    ReadOnly Property FullName() As IName Implements IGPFunction.FullName
        Get
            Return NameFactory.bd(36)
        End Get
    End Property

    ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 5020
        End Get
    End Property

    ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        Get
            Dim path As String
            Dim result As String
            ' The help file is expected beside the running application's executable, so moving the
            ' help file away from that folder breaks the link.
            path = My.Application.Info.DirectoryPath + "\help.chm"
            result = path
            Return result
        End Get
    End Property

    ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return "ET_GPMultZs.xml"
        End Get
    End Property

    ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Return "ET_GPMultiplyzs"
        End Get
    End Property

    Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

    ReadOnly Property DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed

        ' The generator form is created lazily and kept on WindowInterop, so every later license
        ' check reuses the same object.
        If WindowInterop.GeneratorForm Is Nothing Then
            WindowInterop.GeneratorForm = New ETS30_100.STE_GenFRClass
        End If
        Dim LicenseErrorMessage As String = String.Empty
        Dim LicenseInfo As String = String.Empty
        ' IsLicensed fills the two strings, but only its Boolean result is used; the error message
        ' and license info are discarded here.
        If WindowInterop.GeneratorForm.IsLicensed(LicenseErrorMessage, LicenseInfo) = True Then
            Return True
        Else
            Return False
        End If
    End Function

    ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            Try

                ' A new array is built on every call. The order of Add calls fixes the indexes 0,
                ' 1 and 2 that Validate and Execute rely on, so reordering them breaks both
                ' methods.
                Dim pParamArray As IArray = New ArrayClass
                Dim pGPParameterEdit As IGPParameterEdit = New GPParameterClass
                Dim pPointDomain As IGPFeatureClassDomain = New GPFeatureClassDomainClass

                ' Point, multipoint and polyline layers are accepted as input.
                pPointDomain.AddType(esriGeometryType.esriGeometryPoint)
                pPointDomain.AddType(esriGeometryType.esriGeometryMultipoint)
                pPointDomain.AddType(esriGeometryType.esriGeometryPolyline)

                'add the input feature layer parameter
                pGPParameterEdit.DataType = New GPFeatureLayerTypeClass
                pGPParameterEdit.Domain = pPointDomain
                pGPParameterEdit.Value = New GPFeatureLayerClass
                pGPParameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParameterEdit.DisplayName = "Vector Point Data (Multipart shape disolve by group)"
                pGPParameterEdit.Name = "VectorPtData"
                pGPParameterEdit.Enabled = True
                pGPParameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArray.Add(pGPParameterEdit)

                'add the output feature class parameter
                pGPParameterEdit = New GPParameterClass
                pGPParameterEdit.DataType = New DEFeatureClassTypeClass
                pGPParameterEdit.Value = New DEFeatureClassClass
                pGPParameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pGPParameterEdit.DisplayName = "Vector Point Data w/ Multiplied Z"
                pGPParameterEdit.Enabled = True
                pGPParameterEdit.Name = "VectorPtData_ZMultiplied"
                pGPParameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArray.Add(pGPParameterEdit)

                'add the conversion factor parameter
                pGPParameterEdit = New GPParameterClass
                pGPParameterEdit.DataType = New GPDoubleTypeClass
                pGPParameterEdit.Value = New GPDoubleClass
                pGPParameterEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParameterEdit.DisplayName = "Conversion Factor (Source Z Unit => Project XY Unit.. e.g. ft to m = 0.3048)"
                pGPParameterEdit.Enabled = True
                pGPParameterEdit.Name = "ConversionFactor"
                pGPParameterEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParamArray.Add(pGPParameterEdit)

                Return pParamArray

            Catch
                ' If building fails, Nothing is returned; Validate then raises on
                ' gpParameters.Count, and its Catch turns that into an error message.
                Return Nothing
            End Try
        End Get
    End Property

    Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate

        Dim icnt As Integer
        Dim pFClass As IFeatureClass = Nothing
        Dim pField As IFieldEdit = Nothing
        Dim pFieldEdit As IFieldsEdit = Nothing
        Dim pGPMessage As IGPMessage
        Dim pGPMessages As IGPMessages = New GPMessagesClass
        Dim pInputParam As IGPParameter
        Dim pGpParam As IGPParameter
        Dim sOutFieldName As String = String.Empty
        Dim pFields As IFields
        Dim sOutRastorFile As String
        Dim pClone As IClone
        Dim pOutClass As IDEFeatureClass
        Dim pGPValue2 As IGPValue

        Dim pFeatureClass As IDEFeatureClass

        Try
            If gpParameters Is Nothing Then
                gpParameters = ParameterInfo
            End If

            'Call the utility object to call the original validate function in the parameter info structure.
            pGPMessages = gpUtilities.InternalValidate(gpParameters, paramvalues, updateValues, True, envMgr)

            ' Index icnt lines up the definition in gpParameters, the value in paramvalues and the
            ' message slot returned by InternalValidate. That is why ReplaceError(icnt, …) lands
            ' on the message for the parameter being checked.
            For icnt = 0 To gpParameters.Count - 1
                pInputParam = gpParameters.Element(icnt)
                pGpParam = paramvalues.Element(icnt)
                'call the utility object to unpack the GPValue from the IGPParameter object
                pGPValue = gpUtilities.UnpackGPValue(pGpParam)
                pGPMessage = pGPMessages.GetMessage((icnt))
                'Check to make sure a value was provided for the input parameter

                If pGPValue.IsEmpty = False Then
                    If icnt = 0 Then
                        ' The Z check runs only for an input that exists. A missing input jumps to
                        ' the next parameter without adding a message of its own.
                        If gpUtilities.Exists(pGPValue) Then
                            'assign pFClass to the featureclass
                            Dim strValue As String = pGPValue.GetAsText
                            ' When the path carries the ORIGINAL_GP_VAR marker, it is converted
                            ' and written back into the value, so DecodeFeatureLayer below works
                            ' on the converted path.
                            If strValue.Contains(ORIGINAL_GP_VAR) Then
                                strValue = FileTypeResolver.ETG_ConvertPathToETSFormat(strValue)
                                Dim msg As IGPMessage = pGPValue.SetAsText(strValue)

                            End If

                            gpUtilities.DecodeFeatureLayer(pGPValue, pFClass, Nothing)

                            Dim zAware As Boolean = ET_FCHasZ(pFClass)

                            ' An input without Z values replaces parameter 0's message with an
                            ' error and jumps past the loop, so the output schema is not built.
                            If zAware = False Then
                                pGPMessages.ReplaceError(icnt, esriGPMessageType.esriGPMessageTypeError, pInputParam.DisplayName & " does not have Z-Values")
                                GoTo exitValidation
                            End If


                        Else
                            GoTo nextParameter
                        End If
                    ElseIf icnt = 1 Then
                        'check to see if there is a name
                        sOutRastorFile = pGPValue.GetAsText
                        If sOutRastorFile.Contains(ORIGINAL_GP_VAR) Then
                            sOutRastorFile = FileTypeResolver.ETG_ConvertPathToETSFormat(sOutRastorFile)
                        End If

                        Dim sName As String = FileTypeResolver.ET_GetFeatureClassNameFromPath(sOutRastorFile)

                        If sName = String.Empty Then
                            GoTo nextParameter
                        End If

                        ' The input is read again from paramvalues, because this iteration holds
                        ' only the output parameter. An empty input skips schema building.
                        Dim pParameter As IGPParameter = paramvalues.Element(0)
                        Dim pGPValue1 As IGPValue = gpUtilities.UnpackGPValue(pParameter)
                        If pGPValue1.IsEmpty() Then GoTo nextParameter
                        Dim pInDETable As IDETable = gpUtilities.DecodeDETable(pGPValue1)
                        pFeatureClass = pInDETable

                        ' The input's field list is cloned, so the helpers below edit the copy and
                        ' never the input table's own fields.
                        pFieldEdit = pInDETable.Fields
                        pClone = CType(pFieldEdit, IClone)
                        pFieldEdit = pClone.Clone
                        pFields = Nothing

                        ' Only two output names are accepted. Any other name sets an error on
                        ' parameter 1's message and stops validation; pInputParam here is the
                        ' output parameter's definition, so the message shows its display name.
                        If sName = OUTPUT_MULTIPART_POINT_FILE Then
                            pFields = (getMultiPointOutputFields(pFieldEdit))

                        ElseIf sName = OUTPUT_POINT_FILE Then
                            pFields = (getPointOutputFields(pFieldEdit))

                        Else
                            pGPMessages.ReplaceError(icnt, esriGPMessageType.esriGPMessageTypeError, pInputParam.DisplayName & " is not a valid selection")
                            GoTo exitValidation
                        End If


                        ' If the chosen helper returns Nothing, the cloned input fields are used
                        ' unchanged as the output schema.
                        If IsNothing(pFields) = False Then
                            pFieldEdit = pFields
                        End If

                        ' The output value is cloned and given the input's shape type, which the
                        ' copy keeps, and the new field list, then packed back into the parameter,
                        ' so tools downstream see the output schema before Execute runs.
                        pClone = CType(pGPValue, IClone)
                        pGPValue2 = CType(pClone.Clone, IGPValue)


                        pOutClass = CType(pGPValue2, IDEFeatureClass)
                        pOutClass.ShapeType = pFeatureClass.ShapeType
                        pInDETable = CType(pOutClass, IDETable)
                        pInDETable.Fields = pFieldEdit
                        pGPValue2 = CType(pInDETable, IGPValue)
                        ' The packed value goes into pGpParam, which is the element in paramvalues
                        ' itself, so the caller sees the updated output schema.
                        gpUtilities.PackGPValue(pGPValue2, pGpParam)


                    ElseIf icnt = 2 Then



                    End If

                End If


nextParameter:
            Next
' Reached either after every parameter or straight from an error, in which case later parameters
' are not checked.
exitValidation:

            Validate = pGPMessages

        Catch
            ' Any exception adds an error with code 2 and keeps the messages already gathered, so
            ' Validate still returns a messages object.
            pGPMessages.AddError(2, "Error in Validate function: " & Err.Description)
            Validate = pGPMessages
        End Try
    End Function

    Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute

        Dim pInputFeatureClass As IFeatureClass = Nothing
        Dim pOutFeatureClass As IFeatureClass
        Dim pParameter As IGPParameter
        Dim pFeatureClass As IFeatureClass = Nothing
        Dim pGPVariable As IGPVariable
        Dim sOutputData As String
        Dim dConversionFactor As Double
        Dim pGPSettings As IGeoProcessorSettings
        Dim pInformation As String
        Dim sErrorMessage As String


        Try

            ' The core engine is created lazily and shared through WindowInterop, so later runs
            ' reuse the same instance.
            If WindowInterop.CoreEngine Is Nothing Then
                WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass
            End If



            'assign the parameters so the validate function will have access
            gpParameters = paramvalues

            ' pull the input feature layer from the parameters
            pParameter = paramvalues.Element(0)
            ' A value that arrives as a variable is unpacked to the value it holds before
            ' decoding. The output and factor parameters below follow the same pattern.
            pGPValue = pParameter.Value
            pGPVariable = TryCast(pGPValue, IGPVariable)
            If Not pGPVariable Is Nothing Then
                pGPValue = gpUtilities.UnpackGPValue(pGPValue)
            End If
            gpUtilities.DecodeFeatureLayer(pGPValue, pInputFeatureClass, Nothing)
            ' get the output feature class
            pParameter = paramvalues.Element(1)
            pGPValue = pParameter.Value
            pGPVariable = TryCast(pGPValue, IGPVariable)
            If Not pGPVariable Is Nothing Then
                pGPValue = gpUtilities.UnpackGPValue(pGPValue)
            End If
            sOutputData = pGPValue.GetAsText
            ' The environment manager is read through IGeoProcessorSettings to get the overwrite
            ' setting.
            pGPSettings = envMgr

            ' Check and delete output data if it already exists

            If gpUtilities.Exists(pGPValue) Then
                ' The existing output is deleted only when overwrite is allowed in the
                ' environment. Otherwise an error is added and the tool stops.
                If pGPSettings.OverwriteOutput = True Then
                    message.AddWarning(sOutputData + " already exists - Deleting it")
                    gpUtilities.Delete(pGPValue)
                Else
                    message.AddError(2, sOutputData + " already exists")
                    Exit Sub
                End If
            End If
            ' get the conversion factor
            pParameter = paramvalues.Element(2)
            pGPValue = pParameter.Value
            pGPVariable = TryCast(pGPValue, IGPVariable)
            If Not pGPVariable Is Nothing Then
                pGPValue = gpUtilities.UnpackGPValue(pGPValue)
            End If
            ' The factor is parsed from its text with CDbl; for example "0.3048" gives 0.3048.
            ' Text that does not parse raises, which the Catch below reports as an error.
            dConversionFactor = CDbl(pGPValue.GetAsText)

            ' Reset just before the engine call, so the error text below carries only what
            ' MultiplyZ leaves in it.
            sErrorMessage = String.Empty

            pInformation = "Check if Surface Tools object is already instantiated"
            ET_WriteLogEntry(pInformation, DisplayName, True)

            ' The input class, the output path as text and the factor go to the engine, which
            ' creates the output. The returned class is only tested for Nothing.
            pOutFeatureClass = WindowInterop.CoreEngine.MultiplyZ(pInputFeatureClass, sOutputData, dConversionFactor, sErrorMessage)

            ' A Nothing result is treated as failure: an error is added with the engine's text
            ' appended, the log is closed with the completed entry, and the method exits.
            If pOutFeatureClass Is Nothing Then
                message.AddError(2, "Unable to Multiply XY Coordinates for input Files:" + DisplayName + sErrorMessage)

                pInformation = "Executing Multiply XY Coordinates for: "
                ET_WriteLogEntry(pInformation, DisplayName, True)

                pInformation = COMPLETED_LOG_TEXT
                ET_WriteLogEntry(pInformation, String.Empty, False)

                Exit Sub

            End If


            pInformation = "Executed Multiply XY Coordinates for input Files: "
            ET_WriteLogEntry(pInformation, DisplayName, True)

            pInformation = COMPLETED_LOG_TEXT
            ET_WriteLogEntry(pInformation, String.Empty, False)

            Exit Sub

        Catch
            ' Any exception is reported as an error with code 2. DisplayName is joined directly to
            ' "Error: " with no separator.
            message.AddError(2, DisplayName + "Error: " + Err.Description)
        End Try

    End Sub

End Class
