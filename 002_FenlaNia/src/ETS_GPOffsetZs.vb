' Defines a geoprocessing tool that reads a Z-enabled polyline feature layer, an output feature
' class path and a double value, and passes them to the core engine's OffsetZ call to produce the
' output feature class. ParameterInfo declares the three parameters in a fixed order, and both
' Validate and Execute address them only by index 0, 1 and 2. Validate builds that definition
' array lazily on its first call, checks that the input has Z values and stamps a polyline schema,
' derived from a clone of the input fields, onto the output value. Execute reads the same three
' values, handles an existing output according to the overwrite setting, and logs around the
' engine call. Both methods share one GPUtilities instance and reuse the argInParameters field as
' scratch.
Imports System.Diagnostics
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports System.Runtime.InteropServices
Imports App

''' <summary>
''' Implements IGPFunction, so the geoprocessing framework reads the descriptive properties and
''' calls Validate and Execute on an instance of this class.
''' </summary>
Public Class ETS_GPOffsetZs
    Implements IGPFunction

    Sub New()

    End Sub

    ''' <summary>
    ''' Scratch slot that Validate and Execute overwrite for each parameter they read; it holds no
    ''' state that lasts from one call to the next.
    ''' </summary>
    Private argInParameters As IGPValue
    ''' <summary>
    ''' Parameter definitions built from ParameterInfo on the first Validate call and reused after
    ''' that; Execute declares a local of the same name that hides this field.
    ''' </summary>
    Private argInputArray As IArray
    Private gpUtilities As GPUtilities = New GPUtilities

    ''' <summary>
    ''' Also used as the tool label in Execute's log entries and error messages.
    ''' </summary>
    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return StringTable.sw(16213)
        End Get
    End Property

    ''' <summary>
    ''' Gives the framework the tool's name object, taken from NameFactory at index 35.
    ''' </summary>
    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(NameFactory.bd(35), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 5020
        End Get
    End Property

    ''' <summary>
    ''' The StringTable entry is appended straight to the application folder path, with no separator
    ''' added between them.
    ''' </summary>
    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            Return My.Application.Info.DirectoryPath & StringTable.sw(28457)
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return StringTable.sw(33267)
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return StringTable.sw(4140)
        End Get
    End Property

    ''' <summary>
    ''' Nothing means the tool supplies no custom dialog.
    ''' </summary>
    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' No parameter gets a custom renderer.
    ''' </summary>
    Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    ''' <summary>
    ''' Creates the shared generator form on first use, then returns its license answer directly;
    ''' the status and message strings it receives are not used.
    ''' </summary>
    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        If WindowInterop.GeneratorForm Is Nothing Then
            WindowInterop.GeneratorForm = New ETS30_100.STE_GenFR
        End If
        Dim strStatus As String = String.Empty
        Dim strMessage As String = String.Empty
        If WindowInterop.GeneratorForm.IsLicensed(strStatus, strMessage) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The order of the Add calls fixes the indexes 0, 1 and 2 that Validate and Execute depend on.
    ''' Any exception while building the array gives Nothing instead of propagating.
    ''' </summary>
    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try

                Dim [paramArray] As ESRI.ArcGIS.esriSystem.IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim paramCls As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit
                Dim fcDomain As ESRI.ArcGIS.Geoprocessing.IGPFeatureClassDomain

                ' ET Surfaces
                paramCls = New ESRI.ArcGIS.Geoprocessing.GPParameter
                ' The domain accepts only polyline inputs, so the framework rejects other geometry
                ' types before Validate's own Z check runs.
                fcDomain = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomain
                fcDomain.AddType(ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline)
                paramCls.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerType
                paramCls.Domain = fcDomain
                paramCls.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayer
                paramCls.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                paramCls.DisplayName = StringTable.sw(29521)
                paramCls.Name = StringTable.sw(29548)
                paramCls.Enabled = True
                paramCls.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(paramCls)

                ' Offset ET Surfaces
                paramCls = New ESRI.ArcGIS.Geoprocessing.GPParameter
                ' The output is declared as a data-element feature class, so Validate can set its
                ' schema before the tool runs.
                paramCls.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassType
                paramCls.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClass
                paramCls.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                paramCls.DisplayName = StringTable.sw(28569)
                paramCls.Enabled = True
                paramCls.Name = StringTable.sw(28610)
                paramCls.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(paramCls)

                ' Z Value
                paramCls = New ESRI.ArcGIS.Geoprocessing.GPParameter
                ' A required double; Execute reads it back as text and converts it with CDbl.
                paramCls.DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleType
                paramCls.Value = New ESRI.ArcGIS.Geoprocessing.GPDouble
                paramCls.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                paramCls.DisplayName = StringTable.sw(33304)
                paramCls.Enabled = True
                paramCls.Name = StringTable.sw(33327)
                paramCls.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(paramCls)

                Return [paramArray]

            Catch ex As System.Exception
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Always reports True; it carries no Implements clause, so it is not part of the IGPFunction
    ''' mapping.
    ''' </summary>
    Private ReadOnly Property CanRunInBackground() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Runs the framework's base validation first, then adds tool-specific checks per parameter,
    ''' and returns that message set with errors replaced in place at the parameter's index.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim messages As IGPMessages = New GPMessages
        Dim intIndex As Integer

        Dim gpParameter As IGPParameter
        Dim gpParameterNew As IGPParameter
        Dim inputFC As IFeatureClass = Nothing
        Dim inputQueryFilter As IQueryFilter = Nothing
        Dim strTextIN As String = String.Empty
        Dim field As IFieldEdit = Nothing
        Dim fields As IFieldsEdit = Nothing

        Try

            ' Set up parameters on the first pass through
            If argInputArray Is Nothing Then
                ' Built only once and kept in the field, so later validation passes compare
                ' against the same definitions.
                argInputArray = Me.ParameterInfo
            End If

            ' Run Base Validation Routine
            messages = gpUtilities.InternalValidate(argInputArray, paramvalues, updateValues, True, envMgr)

            ' Loop through the arguments
            For intIndex = 0 To argInputArray.Count - 1

                ' The definition comes from the cached array and the current value from
                ' paramvalues; the two arrays are matched by position.
                gpParameter = CType(argInputArray.Element(intIndex), IGPParameter)
                gpParameterNew = CType(paramvalues.Element(intIndex), IGPParameter)
                argInParameters = gpUtilities.UnpackGPValue(gpParameterNew)
                Dim gpMessage As IGPMessage = messages.GetMessage(intIndex)

                ' Skip ahead if no value to try and process
                If argInParameters.IsEmpty Then
                    ' Empty parameters are left to the base validation result, so a tool with
                    ' nothing filled in yet produces no extra errors.
                    Continue For
                End If

                Select Case intIndex

                    Case 0
                        ' Checked only when the input exists; a missing input is left to the base
                        ' validation messages.
                        If gpUtilities.Exists(argInParameters) Then
                            strTextIN = argInParameters.GetAsText
                            ' When the path contains this StringTable entry it is converted and
                            ' written back to the value, so the decode below receives the
                            ' converted path.
                            If strTextIN.Contains(StringTable.sw(28454)) Then
                                strTextIN = FileTypeResolver.ETG_ConvertPathToETSFormat(strTextIN)
                                argInParameters.SetAsText(strTextIN)
                            End If

                            ' Converts the FeatureLayer to a feature class
                            gpUtilities.DecodeFeatureLayer(argInParameters, inputFC, inputQueryFilter)

                            ' A feature class without Z values gets error severity 2 on parameter
                            ' 0, and Exit For stops the loop, so the output schema is not derived
                            ' in that pass.
                            If SpatialFunctions.ET_FCHasZ(inputFC) = False Then
                                ' Missing Z-Coordinates
                                messages.ReplaceError(intIndex, 2, gpParameter.DisplayName & StringTable.sw(29575))
                                Exit For
                            End If
                        End If

                    Case 1
                        ' Set the output accordingly
                        Dim strTemp As String = argInParameters.GetAsText
                        ' The same path conversion as for the input is applied, but only to the
                        ' local copy; the parameter value itself is left unchanged.
                        If strTemp.Contains(StringTable.sw(28454)) Then
                            strTemp = FileTypeResolver.ETG_ConvertPathToETSFormat(strTemp)
                        End If
                        Dim strOutput As String = FileTypeResolver.ET_GetFeatureClassNameFromPath(strTemp)
                        ' A path with no feature class name yet skips schema work for this pass
                        ' and does not add an error.
                        If strOutput = String.Empty Then
                            Continue For
                        End If

                        Dim oFinGPParameter As IGPParameter
                        Dim finGPVal As IGPValue
                        Dim gpClone As IClone
                        Dim finGPVal2 As IGPValue
                        Dim orgFlds As IFieldsEdit
                        Dim outFields As IFields = Nothing
                        Dim ideTbl As IDETable
                        Dim ideFC As IDEFeatureClass
                        Dim ideFC2 As IDEFeatureClass

                        ' The schema source is read again from paramvalues rather than from the
                        ' earlier case, because this case can run on a pass where index 0 was
                        ' skipped.
                        oFinGPParameter = CType(paramvalues.Element(0), IGPParameter)
                        finGPVal = gpUtilities.UnpackGPValue(oFinGPParameter)
                        If finGPVal.IsEmpty() Then Continue For
                        ideTbl = gpUtilities.DecodeDETable(finGPVal)
                        ideFC = CType(ideTbl, IDEFeatureClass)
                        orgFlds = CType(ideTbl.Fields, IFieldsEdit)

                        ' The field collection is cloned so that the field builders below change a
                        ' copy and the input's own schema stays as it is.
                        gpClone = CType(orgFlds, IClone)
                        fields = CType(gpClone.Clone, IFieldsEdit)
                        outFields = Nothing
                        ' The output feature class name chooses which field builder is applied;
                        ' any name that matches neither StringTable entry gets an error on
                        ' parameter 1 and ends the loop.
                        Select Case strOutput
                            Case StringTable.sw(27872)
                                outFields = FileTypeResolver.ET_GetPointFieldsNonM(fields)
                            Case StringTable.sw(27891)
                                outFields = FileTypeResolver.ET_GetPointFields(fields)
                            Case Else
                                messages.ReplaceError(intIndex, 2, gpParameter.DisplayName & StringTable.sw(30458))
                                Exit For
                        End Select
                        ' When a builder returns Nothing, the plain clone of the input fields is
                        ' kept as the output schema.
                        If Not (outFields Is Nothing) Then
                            fields = CType(outFields, IFieldsEdit)
                        End If

                        ' Set the output schema
                        gpClone = CType(argInParameters, IClone)
                        ' The output value is cloned, given a polyline shape type and the chosen
                        ' fields, then packed back into the live parameter so that the framework
                        ' sees the schema before Execute runs.
                        finGPVal2 = CType(gpClone.Clone, IGPValue)
                        ideFC2 = CType(finGPVal2, IDEFeatureClass)
                        ideFC2.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline
                        ideTbl = CType(ideFC2, IDETable)
                        ideTbl.Fields = fields
                        finGPVal2 = CType(ideTbl, IGPValue)
                        gpUtilities.PackGPValue(finGPVal2, gpParameterNew)

                    ' The Z value gets no check beyond the base validation of its double type.
                    Case 2 ' Z-Value

                    Case Else
                End Select

            Next
            Return messages

        Catch ex As System.Exception
            ' Any exception in the checks is reported as a single error wrapped around
            ' Err.Description, and the messages built so far are still returned.
            messages.AddError(2, StringTable.sw(28942) & Err.Description & StringTable.sw(28949))
            Return messages
        End Try

    End Function

    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, _
                ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim inputFC As IFeatureClass = Nothing ' Input features
        Dim outFC As IFeatureClass
        Dim gpParameter As IGPParameter
        Dim outputFeatures As IFeatureClass = Nothing

        Try

            ' The core engine is created on first use and shared through WindowInterop with later
            ' runs.
            If WindowInterop.CoreEngine Is Nothing Then
                WindowInterop.CoreEngine = New ETS30_100.ETS_Core
            End If

            ' The run's values go to a local array. The definitions Validate built stay in the field.
            Dim argInputArray As IArray = paramvalues
            ' ****************************************************************
            ' Get Parameters *************************************************
            ' ****************************************************************

            ' Get input featureset
            gpParameter = CType(argInputArray.Element(0), IGPParameter)
            argInParameters = gpParameter.Value
            ' A value bound to a model variable is unwrapped to the value it holds before it is
            ' decoded; the same step is repeated for each parameter.
            If TypeOf (argInParameters) Is IGPVariable Then
                argInParameters = gpUtilities.UnpackGPValue(argInParameters)
            End If
            Dim inputQueryFilter As IQueryFilter = Nothing
            ' Only the feature class is used from the decode; the query filter it also returns is
            ' not passed on.
            gpUtilities.DecodeFeatureLayer(argInParameters, inputFC, inputQueryFilter)

            ' Get Output Feature Class
            gpParameter = CType(argInputArray.Element(1), IGPParameter)
            argInParameters = gpParameter.Value
            If TypeOf argInParameters Is IGPVariable Then
                argInParameters = gpUtilities.UnpackGPValue(argInParameters)
            End If
            ' The output path text is taken before the existence check because it is used both in
            ' the warning and error text and in the engine call.
            Dim outFCSTR As String = argInParameters.GetAsText

            ' Delete Output FeatureClass if it already exists and if overwrite set to true
            Dim envMgrNew As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)
            ' An existing output is deleted only when overwriting is enabled, and a warning is
            ' written before the delete. Otherwise an error is added and the tool stops.
            If gpUtilities.Exists(argInParameters) = True Then
                If envMgrNew.OverwriteOutput = True Then
                    message.AddWarning(outFCSTR & StringTable.sw(29070))
                    gpUtilities.Delete(argInParameters)
                Else
                    message.AddError(2, outFCSTR & StringTable.sw(29133))
                    Exit Sub
                End If
            End If

            ' Get Z-Value
            gpParameter = CType(argInputArray.Element(2), IGPParameter)
            argInParameters = gpParameter.Value
            If TypeOf argInParameters Is IGPVariable Then
                argInParameters = gpUtilities.UnpackGPValue(argInParameters)
            End If
            ' CDbl parses the text with the current culture; text it cannot convert throws, and
            ' the Catch block below reports it as an error.
            Dim dblZValue As Double = CDbl(argInParameters.GetAsText)

            ' Make ET call
            Dim strStepName As String = String.Empty
            ' A start entry is logged before the engine call, and each later exit through the
            ' failure or success path writes its own result entry plus the same closing entry.
            LogFile.ET_WriteLogEntry(StringTable.sw(29319), Me.DisplayName, True)
            ' OffsetZ receives the input feature class, the output path and the offset value, and
            ' returns the new feature class, or Nothing on failure. strStepName is added to the
            ' error text when the result is Nothing.
            outFC = WindowInterop.CoreEngine.OffsetZ(inputFC, outFCSTR, dblZValue, strStepName)

            If (outFC Is Nothing) Then
                message.AddError(2, StringTable.sw(29330) & Me.DisplayName & strStepName)
                LogFile.ET_WriteLogEntry(StringTable.sw(29365), Me.DisplayName, True)
                LogFile.ET_WriteLogEntry(StringTable.sw(29376), StringTable.sw(29445), False)
                Exit Sub
            End If

            ' The success path logs its result entry and the same closing entry as the failure
            ' path.
            LogFile.ET_WriteLogEntry(StringTable.sw(29448), Me.DisplayName, True)
            LogFile.ET_WriteLogEntry(StringTable.sw(29376), StringTable.sw(29445), False)


        Catch ex As System.Exception
            ' Exceptions anywhere in Execute, including the CDbl conversion and the delete of an
            ' existing output, end up as one error built from the tool name and Err.Description.
            message.AddError(2, Me.DisplayName & StringTable.sw(30517) & Err.Description)
        End Try

    End Sub

End Class
