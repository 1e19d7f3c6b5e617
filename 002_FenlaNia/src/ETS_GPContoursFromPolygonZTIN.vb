#Region "Imports"
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ETS30_100

Imports App

#End Region

Public Class ETS_GPContoursFromPolygonZTIN
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

    '''//defines an object hidden from the user
    Private m_FenlaNiaParam_LyrInputTIN As IGPValue
    Private m_FenlaNiaParamInfo As IArray
    Private m_gpUtilities As GPUtilities
    '''//constructor for the class
    Public Sub New()
        ' One GPUtilities instance per tool object. It handles validation, unpacking, existence
        ' checks and deletion.
        m_gpUtilities = New GPUtilities
    End Sub

    '''//returns the name of the function as it is to appear within ArcCatalog or ArcMap’s 
    '''//Geoprocessing dialog
    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "Contours From Polygon ET TIN"
        End Get
    End Property

    '''//returns the unique object name name for the function
    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get

            Return NameFactory.bd(3)
        End Get
    End Property

    '''//returns the name of the HTML help file for the function. The help file should be 
    '''//included within the distribution either in English or in all languages supported.
    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            ' Topic id inside the help file named below.
            Return 5030
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is expected in the application's own directory.
            Return My.Application.Info.DirectoryPath & "\ETTools.chm"
        End Get
    End Property

    '''//returns the name of the XML file that defines the default metadata for the function. 
    '''//The XML file is defined according to the metadata schema used by the ArcGIS. 
    '''//If MetadataFile is an empty string, nor additional metadata will be available.
    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return ""
        End Get
    End Property

    '''//returns the name to appear within the ArcCatalog or ArcMap’s Geoprocessing dialog. 
    '''//This is the name of the function displayed within ArcToolbox.
    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            ' This is the tool's scripting name, and it differs from the display name shown in
            ' dialogs.
            Return "ET_InterpolateContoursETTin"
        End Get
    End Property


    '''//returns UID of a custom dialog to appear when running the tool within the ArcCatalog 
    '''//or ArcMap’s Geoprocessing dialog. If the value is Nothing, the default dialog will be 
    '''//used. Similarly, if the custom Dialog does not appear, the default dialog will be used.
    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    '''// returns the default Renderer used to draw the output of a parameter data type GPLayer 
    '''// featureclass, GPRasterBand, GPRasterDataset, or GPRasterLayer.
    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    '''// returns whether the function can be executed
    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' The generator form is created on first use and kept in WindowInterop. Empty product and
        ' extension codes are passed, and its result is returned unchanged.
        If (WindowInterop.GeneratorForm Is Nothing) Then WindowInterop.GeneratorForm = New STE_GenFR
        Dim strProductCode As String = String.Empty
        Dim strEXTCode As String = String.Empty

        If WindowInterop.GeneratorForm.IsLicensed(strProductCode, strEXTCode) Then
            Return True
        Else
            Return False
        End If
    End Function

    '''//returns the interface array that list all the parameters to the function. 
    '''//All data types must be resolved to a concrete data type as listed in ESRI Data types. 
    '''//The order of the array is important as it represents the order in which the parameters 
    '''//appear within a tool dialog.
    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' Parameter order is positional. Validate and Execute read values by index: 0
            ' boundary, 1 output, 2 interval, 3 base contour, 4 index flag. Reordering or
            ' inserting parameters means updating both methods.
            Try
                Dim [paramArray] As IArray
                [paramArray] = New Array
                '----------------------------------------------
                Dim FenlaNiaParam_LyrInputPoly As IGPParameterEdit
                ' The domain limits the boundary to polygon feature layers.
                Dim InputFeatureClassDomain As IGPFeatureClassDomain = New GPFeatureClassDomainClass
                InputFeatureClassDomain.AddType(esriGeometryType.esriGeometryPolygon)
                FenlaNiaParam_LyrInputPoly = New GPParameterClass
                FenlaNiaParam_LyrInputPoly.DataType = New GPFeatureLayerType
                FenlaNiaParam_LyrInputPoly.Domain = InputFeatureClassDomain
                FenlaNiaParam_LyrInputPoly.Value = New GPFeatureLayer
                FenlaNiaParam_LyrInputPoly.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                FenlaNiaParam_LyrInputPoly.DisplayName = "Input Boundary"
                FenlaNiaParam_LyrInputPoly.Name = "PolygonBoundary"
                FenlaNiaParam_LyrInputPoly.Enabled = True
                FenlaNiaParam_LyrInputPoly.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(FenlaNiaParam_LyrInputPoly)
                '----------------------------------------------
                Dim FenlaNiaParam_OutContours As IGPParameterEdit

                FenlaNiaParam_OutContours = New GPParameterClass
                FenlaNiaParam_OutContours.DataType = New DEFeatureClassType
                FenlaNiaParam_OutContours.Value = New DEFeatureClass
                FenlaNiaParam_OutContours.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                FenlaNiaParam_OutContours.DisplayName = "Output Contours"
                FenlaNiaParam_OutContours.Enabled = True
                FenlaNiaParam_OutContours.Name = "Output_Contours"
                FenlaNiaParam_OutContours.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(FenlaNiaParam_OutContours)
                '----------------------------------------------
                Dim FenlaNiaParam_Int As IGPParameterEdit

                FenlaNiaParam_Int = New GPParameterClass
                FenlaNiaParam_Int.DataType = New GPDoubleType
                FenlaNiaParam_Int.Value = New GPDouble
                FenlaNiaParam_Int.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                FenlaNiaParam_Int.DisplayName = "Interval"
                FenlaNiaParam_Int.Enabled = True
                FenlaNiaParam_Int.Name = "cint"
                FenlaNiaParam_Int.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(FenlaNiaParam_Int)
                '----------------------------------------------
                Dim FenlaNiaParam_ContAttr As IGPParameterEdit

                FenlaNiaParam_ContAttr = New GPParameterClass
                FenlaNiaParam_ContAttr.DataType = New GPDoubleType
                FenlaNiaParam_ContAttr.Value = New GPDouble
                FenlaNiaParam_ContAttr.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                FenlaNiaParam_ContAttr.DisplayName = "Base Contour"
                FenlaNiaParam_ContAttr.Enabled = True
                FenlaNiaParam_ContAttr.Name = "cbase"
                FenlaNiaParam_ContAttr.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(FenlaNiaParam_ContAttr)
                '-----------------------------------------------
                Dim FenlaNiaParameter_Index As IGPParameterEdit = New GPParameterClass
                FenlaNiaParameter_Index.DataType = New GPBooleanType
                FenlaNiaParameter_Index.Value = New GPBoolean
                FenlaNiaParameter_Index.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                FenlaNiaParameter_Index.DisplayName = "Index Contours"
                FenlaNiaParameter_Index.Enabled = True
                FenlaNiaParameter_Index.Name = "index"
                ' Optional in the dialog, but Execute still reads this value by index.
                FenlaNiaParameter_Index.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                [paramArray].Add(FenlaNiaParameter_Index)
                '----------------------------------------------

                Return [paramArray]

            Catch
                Return Nothing
            End Try
        End Get
    End Property


    '''//Before execution, validates the values for the parameters passed by the tool dialog. 
    '''//A message will appear under a parameter within the tool dialog if it contains an error, 
    '''//or if the parameter has the same data type as that of a parameter that contains an 
    '''//error.
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, _
                                         ByVal updateValues As Boolean, _
                                         ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim i As Integer
        Dim inFeatCls As IFeatureClass = Nothing
        Dim propG_Message As IGPMessage
        Dim propG_Messages As IGPMessages = New GPMessages
        Try
            'Check the argument array to ensure that there are the correct number of parameters
            If (m_FenlaNiaParamInfo Is Nothing) Then
                ' The parameter info is built once and cached for later Validate calls.
                m_FenlaNiaParamInfo = Me.IGPFunction_ParameterInfo
            End If

            'This will do basic validation (array size, data types, etc.)
            propG_Messages = m_gpUtilities.InternalValidate(m_FenlaNiaParamInfo, paramvalues, updateValues, True, envMgr)

            'Handle Domains
            For i = 0 To m_FenlaNiaParamInfo.Count - 1
                Dim m_FenlaNiaParam_Info_Parameter As IGPParameter = m_FenlaNiaParamInfo.Element(i)
                Dim m_FenlaNiaParam_Parameter As IGPParameter = paramvalues.Element(i)
                ' This field is reused for every parameter in turn, so it always holds the most
                ' recently unpacked value, not necessarily the input boundary.
                m_FenlaNiaParam_LyrInputTIN = m_gpUtilities.UnpackGPValue(m_FenlaNiaParam_Parameter)

                ' -- Get the corresponding GPMessage
                propG_Message = propG_Messages.GetMessage(i)

                'First Time through this may not        
                If Not (m_FenlaNiaParam_LyrInputTIN.IsEmpty) Then

                    'now check for a valid data layer
                    Select Case i

                        Case 0
                            If (m_gpUtilities.Exists(m_FenlaNiaParam_LyrInputTIN)) Then
                                Dim inFeatName As String = m_FenlaNiaParam_LyrInputTIN.GetAsText()

                                'Check for layers
                                If inFeatName.Contains(StringTable.GetString(28454)) Then
                                    inFeatName = FileTypeResolver.ETG_ConvertPathToETSFormat(inFeatName)
                                    ' The layer string is rewritten to the resolved name before
                                    ' DecodeFeatureLayer reads it.
                                    propG_Message = m_FenlaNiaParam_LyrInputTIN.SetAsText(inFeatName)
                                End If

                                'get the corresponding feature layer
                                Dim queryFilter As IQueryFilter = Nothing
                                m_gpUtilities.DecodeFeatureLayer(m_FenlaNiaParam_LyrInputTIN, inFeatCls, queryFilter)
                                ' Contours are built from the polygon's Z values, so an input
                                ' without Z is an error on parameter 0. Exit For stops checking
                                ' the remaining parameters in this pass.
                                If Not (SpatialFunctions.ET_FCHasZ(inFeatCls)) Then
                                    propG_Messages.ReplaceError(i, 2, _
                                                                m_FenlaNiaParam_Info_Parameter.DisplayName & " has no Z Values.")
                                    Exit For
                                End If
                            Else
                                ' A boundary that does not exist skips the Z check entirely.
                                Exit Select
                            End If

                            'Handle Output File
                        Case 1 'WorkspaceName
                            Dim outputworkspace As String = m_FenlaNiaParam_LyrInputTIN.GetAsText()

                            If outputworkspace.Contains(StringTable.GetString(28454)) Then
                                outputworkspace = FileTypeResolver.ETG_ConvertPathToETSFormat(outputworkspace)
                            End If
                            'strip the path from the name
                            Dim WorkspaceName As String = FileTypeResolver.ET_GetFeatureClassNameFromPath(outputworkspace)
                            ' With no usable short name, no output description is packed.
                            If WorkspaceName = String.Empty Then Exit Select

                            'create a fields object and define its fields
                            Dim fields As IFields = Nothing
                            Dim fieldsEdit As IFieldsEdit

                            'create a new fields object
                            fields = New Fields
                            'make its editable interface early bound so we can call addField
                            fieldsEdit = fields
                            ' The Fields object was just created empty, so FindField returns -1
                            ' and OBJECTID is always added.
                            Dim lngFieldIndex As Long = fieldsEdit.FindField("OBJECTID")
                            If (lngFieldIndex = -1) Then
                                'Add a few fields to the Fields collection
                                Dim fieldOID As IFieldEdit = New Field
                                fieldOID.Name = "OBJECTID"
                                fieldOID.Type = esriFieldType.esriFieldTypeDouble
                                fieldsEdit.AddField(fieldOID)
                            End If

                            'create a featureclass description object and set 
                            'its relevant parameters, including the output fields
                            'we want to create in the contour output
                            Dim pClone As IClone = m_FenlaNiaParam_LyrInputTIN
                            ' The clone is edited instead of the value read from the parameter.
                            ' The result is then packed back into the output parameter.
                            Dim FCDescription As IGPValue = pClone.Clone()
                            Dim deFeatureClass As IDEFeatureClass = FCDescription
                            deFeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline
                            Dim deTable As IDETable = deFeatureClass
                            deTable.Fields = fieldsEdit
                            FCDescription = deTable
                            ' Packing writes the described schema into the output parameter, so
                            ' the dialog and later tools can see it before Execute runs.
                            m_gpUtilities.PackGPValue(FCDescription, m_FenlaNiaParam_Parameter)
                        ' No range check is applied to the base contour, which may be zero or
                        ' below.
                        Case 3

                        Case Else
                            If (i = 2) Then
                                ' CDbl parses with the current culture. Text that does not parse
                                ' throws into the Catch below, which reports it as a general
                                ' Validate error.
                                Dim zfactor As Double = CDbl(m_FenlaNiaParam_LyrInputTIN.GetAsText())
                                ' For the contour interval, zero and negative values are
                                ' rejected. For example, 0 fails and 0.5 passes.
                                If zfactor <= 0 Then
                                    propG_Messages.ReplaceError(i, 2, m_FenlaNiaParam_Info_Parameter.DisplayName & " is too small.")
                                End If
                            End If
                    End Select


                End If
            Next i

            Return propG_Messages
        Catch
            ' The messages gathered before the exception are returned together with this error.
            propG_Messages.AddError(2, "Error in Validate function of ET_InterpolateContoursET_TIN Co: " & Err.Description)
            Return propG_Messages
        End Try
    End Function

    '''//executes the function given the interface array of parameters and provides the output 
    '''//parameter as output.
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, _
                                  ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, _
                                  ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, _
                                  ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        '------------------------------------------------------------------------------------------------------
        'get our input parameters
        '------------------------------------------------------------------------------------------------------

        Dim InputTIN As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
        Dim OutputContours As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim ETSParameter As IGPParameter
        Dim OutputFeatureClass As IFeatureClass = Nothing

        Try
            ' The core engine is shared through WindowInterop and is created only on first use.
            If (WindowInterop.CoreEngine Is Nothing) Then WindowInterop.CoreEngine = New ETS_Core

            ETSParameter = paramvalues.Element(0)
            m_FenlaNiaParam_LyrInputTIN = ETSParameter.Value
            ' When a value arrives as a GP variable, for example inside a model, it is unpacked to
            ' reach the underlying value. The same pattern repeats for each parameter below.
            If (TypeOf m_FenlaNiaParam_LyrInputTIN Is IGPVariable) Then
                m_FenlaNiaParam_LyrInputTIN = m_gpUtilities.UnpackGPValue(m_FenlaNiaParam_LyrInputTIN)
            End If
            'get the corresponding feature layer
            Dim queryFilter As IQueryFilter = Nothing
            m_gpUtilities.DecodeFeatureLayer(m_FenlaNiaParam_LyrInputTIN, InputTIN, queryFilter)

            'make sure the output doesn't already exist
            ETSParameter = paramvalues.Element(1)
            m_FenlaNiaParam_LyrInputTIN = ETSParameter.Value
            If (TypeOf m_FenlaNiaParam_LyrInputTIN Is IGPVariable) Then
                m_FenlaNiaParam_LyrInputTIN = m_gpUtilities.UnpackGPValue(m_FenlaNiaParam_LyrInputTIN)
            End If
            Dim strOutputContoursName As String = m_FenlaNiaParam_LyrInputTIN.GetAsText()
            ' The environment manager is cast to IGeoProcessorSettings to read the OverwriteOutput
            ' setting.
            Dim gpSettings As IGeoProcessorSettings = envMgr
            If (m_gpUtilities.Exists(m_FenlaNiaParam_LyrInputTIN)) Then
                If (gpSettings.OverwriteOutput = True) Then
                    message.AddWarning(strOutputContoursName & " already exists. It will be deleted." & vbCrLf)
                    ' The existing output is deleted before the engine creates it again under the
                    ' same name.
                    m_gpUtilities.Delete(m_FenlaNiaParam_LyrInputTIN)
                Else
                    ' An existing output with overwriting disabled is reported as an error, and the
                    ' tool stops.
                    message.AddError(2, strOutputContoursName & " already exists. Cannot overwrite.")
                    Exit Sub
                End If
            End If

            ETSParameter = paramvalues.Element(2)
            m_FenlaNiaParam_LyrInputTIN = ETSParameter.Value
            If (TypeOf m_FenlaNiaParam_LyrInputTIN Is IGPVariable) Then
                m_FenlaNiaParam_LyrInputTIN = m_gpUtilities.UnpackGPValue(m_FenlaNiaParam_LyrInputTIN)
            End If
            ' The interval and base contour are parsed from their text form, so they are subject
            ' to the current culture's decimal separator.
            Dim dInterval As Double = CDbl(m_FenlaNiaParam_LyrInputTIN.GetAsText)

            ETSParameter = paramvalues.Element(3)
            m_FenlaNiaParam_LyrInputTIN = ETSParameter.Value
            If (TypeOf m_FenlaNiaParam_LyrInputTIN Is IGPVariable) Then
                m_FenlaNiaParam_LyrInputTIN = m_gpUtilities.UnpackGPValue(m_FenlaNiaParam_LyrInputTIN)
            End If
            Dim dContAttr As Double = CDbl(m_FenlaNiaParam_LyrInputTIN.GetAsText)


            ' Element 4 is read unconditionally even though the parameter is optional. It must
            ' stay in the parameter array.
            ETSParameter = paramvalues.Element(4)
            m_FenlaNiaParam_LyrInputTIN = ETSParameter.Value
            If (TypeOf m_FenlaNiaParam_LyrInputTIN Is IGPVariable) Then
                m_FenlaNiaParam_LyrInputTIN = m_gpUtilities.UnpackGPValue(m_FenlaNiaParam_LyrInputTIN)
            End If
            ' The value is cast to IGPBoolean, so the index parameter's data type must remain
            ' GPBooleanType.
            Dim Boolean_Index As IGPBoolean = m_FenlaNiaParam_LyrInputTIN
            Dim bIndex As Boolean = Boolean_Index.Value


            Dim strReturnMessage As String = String.Empty
            LogFile.ET_WriteLogEntry(StringTable.GetString(29319), IGPFunction_DisplayName, True)
            ' The engine returns Nothing on failure and places its reason in strReturnMessage. The
            ' output name is passed as text, and the engine creates the feature class itself.
            OutputFeatureClass = WindowInterop.CoreEngine.InterpolateContoursETTin(InputTIN, _
                                                                               strOutputContoursName, _
                                                                               dInterval, _
                                                                               dContAttr, _
                                                                          eLinearUnitCode.CELLSIZE_AS_IS, _
                                                                          bIndex, _
                                                                          strReturnMessage)

            If (OutputFeatureClass Is Nothing) Then
                ' The error text joins the message prefix, the tool's display name and the
                ' engine's reason with no separators.
                message.AddError(2, StringTable.GetString(29330) & IGPFunction_DisplayName & strReturnMessage)

                LogFile.ET_WriteLogEntry(StringTable.GetString(29365), IGPFunction_DisplayName, True)

                ' Both branches end by writing the same closing log entry.
                LogFile.ET_WriteLogEntry(StringTable.GetString(29376), StringTable.GetString(29445), False)
            Else

                LogFile.ET_WriteLogEntry(StringTable.GetString(29448), IGPFunction_DisplayName, True)

                LogFile.ET_WriteLogEntry(StringTable.GetString(29376), StringTable.GetString(29445), False)
            End If
        Catch
            ' Exceptions are reported to the geoprocessing messages and are not rethrown.
            message.AddError(2, IGPFunction_DisplayName & " Error in Execute function: " & Err.Description)

        End Try
    End Sub
End Class
