' Builds a TIN feature class from an input feature layer, taking a chosen numeric field as the
' height value. parameterInfo defines three parameters in a fixed order: input layer, output
' feature class and height field. Validate and Execute both read values by those positions.
' Validate runs the standard checks and then rewrites the output parameter's schema, adding a Z
' field chosen by the output name. Execute unpacks the three values and applies the overwrite
' setting before passing the layer, output name and field text to the shared core engine's
' BuildETTin. The core engine and license form live in WindowInterop and are created lazily, while
' pParameters and pValue are reused across calls.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ETS30_100
Imports App

Public Class ETS_GPBuildTIN : Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

    ''' <summary>
    ''' Scratch slot that holds the most recently unpacked parameter value; Validate overwrites it
    ''' on each loop pass and Execute on each parameter read.
    ''' </summary>
    Private pValue As IGPValue
    ''' <summary>
    ''' Holds the parameter definitions once Validate fills it lazily from parameterInfo; Execute
    ''' replaces it with the runtime values.
    ''' </summary>
    Private pParameters As IArray
    Private pGPutil As GPUtilities

    Public Sub New()
        pGPutil = New GPUtilities
    End Sub


#Region "IGPFunction Members"

    Private ReadOnly Property displayname() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "Build ET TIN"
        End Get
    End Property


    Private ReadOnly Property fullname() As IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(NameFactory.bd(0), IName)
        End Get
    End Property

    Private ReadOnly Property helpcontext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 2080
        End Get
    End Property

    Private ReadOnly Property helpfile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file path is built from the application's own directory, so the .chm must
            ' sit beside the running executable.
            Return My.Application.Info.DirectoryPath & "\ETS30_sdk.chm"
        End Get
    End Property

    Private ReadOnly Property metadatafile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "GPBuildTIN.xml"
        End Get
    End Property

    Private ReadOnly Property name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "ET_Build_TIN"
        End Get
    End Property

    Private ReadOnly Property dialogCLSID() As UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing makes the geoprocessing framework show its default tool dialog.
            Return Nothing
        End Get
    End Property

    Private Function getRenderer(ByVal pParam As IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function isLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' The license form is created on the first check and kept in WindowInterop so later calls
        ' reuse it.
        If WindowInterop.GeneratorForm Is Nothing Then
            WindowInterop.GeneratorForm = New STE_GenFR
        End If
        Dim sStatus As String = String.Empty
        Dim bValidated As Boolean
        Dim sLicenseName As String = String.Empty
        ' IsLicensed also returns a status text and license name by reference, but only the
        ' Boolean result decides the answer.
        bValidated = WindowInterop.GeneratorForm.IsLicensed(sStatus, sLicenseName)
        If bValidated = True Then
            Return True
        End If
        Return False
    End Function

    Private ReadOnly Property parameterInfo() As IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get

            ' This UID becomes the ControlCLSID of the height field parameter further down.
            Dim cpatype As UID = New UID
            Try
                'Data Type For cpatype
                cpatype.Value = "{FE536E23-775F-11D4-90B1-00A024B9DAF9}"

                'Array for parameters
                Dim array As IArray = New ESRI.ArcGIS.esriSystem.Array
                'Paramter for Project  Name
                Dim parameter As IGPParameterEdit = New GPParameter

                'Data Type for Input  Name
                parameter.DataType = New GPFeatureLayerType

                'Value for Input  Name
                parameter.Value = New GPFeatureLayer

                'Direction of Input  Name
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput


                'Display name for Input  Name
                parameter.DisplayName = "Input ET Project FeatureLayer"

                'Name for Input  Name
                parameter.Name = "inpETFeatureLayer"
                parameter.Enabled = True
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                array.Add(parameter)

                'Paramter for Output
                parameter = New GPParameter


                'Data Type for Output
                parameter.DataType = New DEFeatureClassType

                'Value for Output
                parameter.Value = New DEFeatureClass

                'Direction of Output
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput

                'Display name for Output
                parameter.DisplayName = "Output TIN Feature Class"
                parameter.Enabled = True


                'Name for Output
                parameter.Name = "outTIN"
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                array.Add(parameter)

                'Paramter for Project  TIN Field
                parameter = New GPParameter

                'Data Type for Input  TIN Field
                parameter.DataType = New FieldType
                ' The domain limits the field picker to small integer, integer, single and double
                ' fields, so only numeric fields can be picked as the height.
                Dim fieldDomain As IGPFieldDomain = New GPFieldDomain
                fieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                fieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                fieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                fieldDomain.AddType(esriFieldType.esriFieldTypeDouble)
                parameter.Domain = fieldDomain


                'Dependency between Input to Output
                'Value for Input  TIN Field
                parameter.Value = New Field

                'Direction of Input  TIN Field
                parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput


                'Display name for Input  TIN Field
                parameter.DisplayName = "Input ET field to use as height"
                parameter.Enabled = True
                ' The dependency fills the field list from the chosen input layer; the string must
                ' match the Name given to the first parameter exactly.
                parameter.AddDependency("inpETFeatureLayer")


                'Name for Input  TIN Field
                parameter.Name = "ET_field"
                parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameter.ControlCLSID = cpatype
                array.Add(parameter)

                ' The order here (0 input layer, 1 output, 2 height field) is relied on by index
                ' in both Validate and Execute.
                Return array

            Catch

                ' Any failure while building the definitions yields Nothing instead of a partial
                ' parameter list.
                Return Nothing

            End Try
        End Get
    End Property


    ''' <summary>
    ''' Framework callback that runs while parameters are edited; returns one message per parameter
    ''' and may replace the output value with one carrying the expected schema.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim i As Integer
        Dim outMessages As IGPMessages

        outMessages = New GPMessages
        Dim param2, param As IGPParameter
        Dim dirtyField As String = String.Empty
        Try
            Dim cleanfields As IArray = Me.pParameters
            ' Definitions are built lazily on the first validation and then kept for later calls.
            If cleanfields Is Nothing Then
                pParameters = Me.ParameterInfo
            End If


            ' InternalValidate performs the standard type and existence checks; the loop below
            ' only adjusts the messages and values it returns.
            outMessages = Me.pGPutil.InternalValidate(Me.pParameters, paramvalues, updateValues, True, envMgr)

            For i = 0 To Me.pParameters.Count - 1

                param = CType(Me.pParameters.Element(i), IGPParameter)
                param2 = CType(paramvalues.Element(i), IGPParameter)
                Me.pValue = pGPutil.UnpackGPValue(param2)

                Dim valueMessage As IGPMessage

                valueMessage = outMessages.GetMessage(i)

                ' Empty values are skipped, leaving whatever message InternalValidate produced.
                If Me.pValue.IsEmpty Then
                ElseIf i = 0 Then
                    If Not Me.pGPutil.Exists(Me.pValue) Then
                    Else
                        dirtyField = Me.pValue.GetAsText

                        ' For a semicolon-separated multi-value text, only the first name is kept
                        ' and written back into the value; the message returned by SetAsText is
                        ' not used.
                        If dirtyField.Contains(";") Then
                            dirtyField = FileTypeResolver.GetFirstName(dirtyField)
                            Dim NewMessage As IGPMessage = Me.pValue.SetAsText(dirtyField)
                        End If

                    End If
                ElseIf i = 1 Then
                    dirtyField = Me.pValue.GetAsText

                    If dirtyField.Contains(";") Then
                        dirtyField = FileTypeResolver.GetFirstName(dirtyField)
                    End If

                    ' The feature class name taken from the output path decides which Z field is
                    ' added; an empty name skips schema building.
                    Dim pField As String = FileTypeResolver.ET_GetFeatureClassNameFromPath(dirtyField)

                    If pField = String.Empty Then
                    Else
                        Dim inputparam As IGPParameter = paramvalues.Element(0)
                        Dim inputValue As IGPValue = Me.pGPutil.UnpackGPValue(inputparam)
                        ' Without an input layer there is no schema to copy, so this parameter is
                        ' left as is.
                        If inputValue.IsEmpty() Then Continue For
                        Dim inDetable As IDETable = Me.pGPutil.DecodeDETable(inputValue)
                        Dim inputIDE As IDEFeatureClass = CType(inDetable, ESRI.ArcGIS.Geodatabase.IDEFeatureClass)
                        Dim inFields As IFieldsEdit = CType(inDetable.Fields, ESRI.ArcGIS.Geodatabase.IFieldsEdit)
                        Dim iclone As IClone = CType(inFields, ESRI.ArcGIS.esriSystem.IClone)
                        ' The input fields are cloned so that adding a Z field does not alter the
                        ' input layer's own schema.
                        Dim outFields As IFieldsEdit = CType(iclone.Clone, ESRI.ArcGIS.Geodatabase.IFieldsEdit)
                        Dim newFields As IFields

                        newFields = Nothing

                        ' The output name must equal one of the two enETSFields names; any other
                        ' name puts an error on this parameter and ends the loop, so the height
                        ' field keeps its InternalValidate message.
                        If pField = enETSFields.ETmaxZ Then

                            newFields = FileTypeResolver.AddET_Max_Z_Field(CType(outFields, IFields))


                        ElseIf pField = enETSFields.ETminZ Then

                            newFields = FileTypeResolver.AddET_Min_Z_Field(CType(outFields, IFields))


                        Else
                            outMessages.ReplaceError(i, 2, param.DisplayName & " must be of Field Name.")

                            Exit For
                        End If

                        If Not newFields Is Nothing Then
                            outFields = CType(newFields, ESRI.ArcGIS.Geodatabase.IFieldsEdit)
                        End If


                        ' A clone of the output value is forced to polygon shape, given the
                        ' extended fields and packed back into the caller's parameter, so the
                        ' output schema is known before Execute runs.
                        iclone = CType(Me.pValue, ESRI.ArcGIS.esriSystem.IClone)


                        Dim outValue As IGPValue = CType(iclone.Clone, ESRI.ArcGIS.Geodatabase.IGPValue)
                        Dim input_featureClass As IDEFeatureClass = CType(outValue, ESRI.ArcGIS.Geodatabase.IDEFeatureClass)
                        input_featureClass.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon
                        inDetable = CType(input_featureClass, IDETable)
                        inDetable.Fields = outFields
                        outValue = CType(inDetable, ESRI.ArcGIS.Geodatabase.IGPValue)
                        pGPutil.PackGPValue(outValue, param2)

                    End If
                ElseIf i = 2 Then


                End If

            Next

            Return outMessages
        Catch
            ' Exceptions are turned into one error message carrying Err.Description instead of
            ' leaving the method.
            outMessages.AddError(2, "An error occured while checking the geoprocessing object parameters" & vbNewLine & Err.Description & vbNewLine)
            Return outMessages
        End Try

    End Function

    ''' <summary>
    ''' Method Execute.
    ''' </summary>
    ''' <param name="paramvalues">An IArray type variable.</param>
    ''' <param name="TrackCancel">A ITrackCancel type variable.</param>
    ''' <param name="envMgr">A IGPEnvironmentManager type variable.</param>
    ''' <param name="message">A IGPMessages type variable.</param>
    ''' <remarks></remarks>
    Private Sub Execute(ByVal paramvalues As IArray, ByVal TrackCancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim inputFeatureLayer As IFeatureClass = Nothing 'IFeatureLayer
        Dim outputFeatureClass As IFeatureClass
        Dim param As IGPParameter
        Dim sPath As String
        Dim sName As String
        Dim qfilter As IQueryFilter = Nothing

        Dim outString As String

        Try

            ' The core engine is created on first use and shared through WindowInterop.
            If WindowInterop.CoreEngine Is Nothing Then
                WindowInterop.CoreEngine = New ETS_Core
            End If
            ' From here on the cached parameters are the runtime values, replacing the definitions
            ' Validate stored.
            Me.pParameters = paramvalues
            'Get input layer
            param = Me.pParameters.Element(0)
            Me.pValue = param.Value
            Dim var As IGPVariable = TryCast(Me.pValue, IGPVariable)
            ' Values supplied as variables are unpacked to their underlying value before they are
            ' decoded.
            If var Is Nothing = False Then Me.pValue = pGPutil.UnpackGPValue(Me.pValue)
            ' DecodeFeatureLayer fills the feature class and query filter by reference; only the
            ' feature class is passed on to BuildETTin.
            pGPutil.DecodeFeatureLayer(Me.pValue, inputFeatureLayer, qfilter)

            'Get Output name information and clean it for processing
            param = Me.pParameters.Element(1)
            Me.pValue = param.Value
            var = TryCast(Me.pValue, IGPVariable)
            If var Is Nothing = False Then Me.pValue = pGPutil.UnpackGPValue(Me.pValue)

            ' The full text of the output value is used both in messages and as the name handed to
            ' BuildETTin.
            sName = Me.pValue.GetAsText

            ' The environment manager is cast to IGeoProcessorSettings to read the overwrite
            ' option.
            Dim ytest = CType(envMgr, IGeoProcessorSettings)
            If pGPutil.Exists(Me.pValue) Then
                If ytest.OverwriteOutput = True Then
                    message.AddWarning(sName & " Output feature class name already exists and will be overwritten.")
                    ' An existing output is deleted before the build when overwrite is on;
                    ' otherwise the method reports an error and returns without building.
                    pGPutil.Delete(Me.pValue)
                Else
                    message.AddError(2, sName & " Output feature class name already exists and this object does not allow overwrite.")
                    Exit Sub
                End If
            End If

            'get ET_Field name to use as Z height
            param = Me.pParameters.Element(2)
            Me.pValue = param.Value
            var = TryCast(Me.pValue, IGPVariable)
            If var Is Nothing = False Then Me.pValue = pGPutil.UnpackGPValue(Me.pValue)
            ' sPath receives the height field's text, which is passed as the third argument to
            ' BuildETTin.
            sPath = Me.pValue.GetAsText
            outString = String.Empty

            'Run the generate TIN
            Call LogFile.ET_WriteLogEntry(preMsg_, Me.displayname, True)
            ' BuildETTin returns Nothing on failure and puts the reason in outString, which is
            ' appended to the error below.
            outputFeatureClass = WindowInterop.CoreEngine.BuildETTin(inputFeatureLayer, sName, sPath, outString)

            If outputFeatureClass Is Nothing Then
                message.AddError(2, preMsg_ & Me.displayname & outString)
                Call LogFile.ET_WriteLogEntry(preMsg_, Me.displayname, True)
                Call LogFile.ET_WriteLogEntry(postMsg_, postTailMsg_, False)
                Exit Sub
            End If

            ' A successful run writes the same pair of log entries as the failure path, only
            ' without an error message.
            Call LogFile.ET_WriteLogEntry(preMsg_, Me.displayname, True)
            Call LogFile.ET_WriteLogEntry(postMsg_, postTailMsg_, False)


        Catch
            ' Any exception during execution becomes an error message with Err.Description and
            ' ends the run.
            message.AddError(2, Me.displayname & " An error occured while checking Project Name paramter" & Err.Description)
            Exit Sub
        End Try

    End Sub

#End Region

End Class
