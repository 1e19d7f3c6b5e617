' Defines a geoprocessing tool that takes two point layers, a polygon surface layer with Z values,
' two numeric field names, a boolean and two optional factors, and hands them to the shared core
' engine's VisibilityETTin call to write a polygon output feature class. The framework reads
' ParameterInfo to build the nine parameters, calls Validate while the user edits them, and calls
' Execute to run the analysis. Validate and Execute both address parameters by position, so the
' order built in ParameterInfo binds all three together. Validate rewrites backslash paths with
' FileTypeResolver, checks the surface for Z values and predicts the output schema from the first
' layer's fields. The fields pValue and pParameters are scratch state shared by these calls, and
' Execute replaces pParameters with the values it receives.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesGDB
Imports System.Xml
Imports System.IO
Imports ETS30_100
Imports App

''' <summary>
''' Registered as the geoprocessing function named VisibilityPolygonZ_ETS; one instance holds a
''' GPUtilities helper and two scratch fields, so every call on the same instance shares that state.
''' </summary>
Public Class ETS_GPVisibilityPolygonZTIN
    Implements IGPFunction

    ''' <summary>
    ''' Scratch slot for the unpacked value of whichever parameter is being read; Validate and
    ''' Execute overwrite it at each step, so it carries no meaning between calls.
    ''' </summary>
    Dim pValue As IGPValue
    ''' <summary>
    ''' Parameter definitions used by Validate, filled lazily from ParameterInfo on the first
    ''' validation; Execute assigns the incoming value array to it, and after that Validate on this
    ''' instance iterates that array instead.
    ''' </summary>
    Dim pParameters As IArray
    Dim pGPUtil As GPUtilities
    ''' <summary>
    ''' The helper is created once per instance and reused for unpacking, decoding, existence checks
    ''' and deletes in both Validate and Execute.
    ''' </summary>
    Public Sub New()
        pGPUtil = New GPUtilities
    End Sub

    ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "Visibility Polygon Z"
        End Get
    End Property

    ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(NameFactory.bd(48), IName)
        End Get
    End Property

    ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 5020
        End Get
    End Property

    ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' Built from the application's directory on every call, so the help file is expected
            ' to sit beside the running application.
            Return My.Application.Info.DirectoryPath & "\FenlaNia.chm"
        End Get
    End Property

    ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "GPFunctionVisPolZ.xml"
        End Get
    End Property

    ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "VisibilityPolygonZ_ETS"
        End Get
    End Property

    ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' Returning Nothing for every parameter leaves the rendering of outputs to the framework.
        Return Nothing
    End Function

    Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' The license form is created lazily and kept in the shared WindowInterop slot, so later
        ' calls find it and reuse it.
        If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New STE_GenFRClass
        Dim errMsg As String = String.Empty
        Dim respDate As String = String.Empty
        ' The error message and response date returned through the two strings are discarded; only
        ' the Boolean result decides licensing.
        If WindowInterop.GeneratorForm.IsLicensed(errMsg, respDate) Then
            Return True
        Else
            Return False
        End If
    End Function

    ReadOnly Property ParameterInfo() As IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' A single UID serves both field parameters, so both get the same field-picker
            ' control.
            Dim pUID As UID = New UIDClass
            Try
                Dim [paramArray] As IArray
                Dim pGPParam As IGPParameterEdit
                Dim pParam As IGPParameterEdit3
                ' ProgID of the field editor control that is assigned below as the ControlCLSID of
                ' the two field parameters.
                pUID.Value = "esriGeoDatabaseUI.FieldEditor_Getter"
                [paramArray] = New ESRI.ArcGIS.esriSystem.ArrayClass

                ' First parameter observer
                pGPParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                Dim pGPFtLayerType As IGPFeatureLayerType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerTypeClass
                Dim pGPFtClassDom As IGPFeatureClassDomain = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomainClass
                ' Restricting the domain to points means the tool dialog accepts only point layers
                ' here.
                pGPFtClassDom.AddType(esriGeometryType.esriGeometryPoint)
                pGPParam.DataType = pGPFtLayerType
                pGPParam.Domain = pGPFtClassDom
                pGPParam.Value = CType(New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerClass, IGPValue)
                pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParam.DisplayName = "Observer Feature class."
                ' This name is the dependency key of the to_field parameter, so renaming it also
                ' requires changing that AddDependency call.
                pGPParam.Name = "from_point_feature_class"
                pGPParam.Enabled = True
                pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(pGPParam)

                ' 2nd parameter target feature class
                pGPParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                ' No domain is set here, so this layer is not restricted by geometry type, unlike
                ' the first and third parameters.
                pGPParam.DataType = CType(New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerTypeClass, IGPFeatureLayerType)
                pGPParam.Value = CType(New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerClass, IGPValue)
                pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParam.DisplayName = "To Point Feature Layer"
                ' This name is the dependency key used by the from_field parameter.
                pGPParam.Name = "to_point_feature_class"
                pGPParam.Enabled = True
                pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(pGPParam)

                'Third parameter is the elevation surface.
                pGPParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pGPFtClassDom = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomainClass
                ' The domain allows polygons only; Validate additionally requires this layer to
                ' carry Z values.
                pGPFtClassDom.AddType(esriGeometryType.esriGeometryPolygon)
                pGPParam.DataType = CType(New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerTypeClass, IGPFeatureLayerType)
                pGPParam.Domain = pGPFtClassDom
                pGPParam.Value = CType(New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerClass, IGPValue)
                pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParam.DisplayName = "Terrain Surface feature class."
                pGPParam.Name = "in_surface_feature_class"
                pGPParam.Enabled = True
                pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(pGPParam)

                ' 4th is (out feature layer) visibility polygon
                pGPParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                ' An output DEFeatureClass value is what Validate clones and fills with a
                ' predicted schema at index 3.
                pGPParam.DataType = CType(New ESRI.ArcGIS.Geodatabase.DEFeatureClassTypeClass, IGPDataType)
                pGPParam.Value = CType(New ESRI.ArcGIS.Geodatabase.DEFeatureClassClass, IGPValue)
                pGPParam.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                pGPParam.DisplayName = "Visibility Polygon Output feature Class."
                pGPParam.Enabled = True
                pGPParam.Name = "visibility_poly_filename"
                pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(pGPParam)

                ' 5th is field from point layer
                pGPParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pGPParam.DataType = CType(New ESRI.ArcGIS.Geodatabase.FieldTypeClass, IGPDataType)
                Dim pGPFldDom As IGPFieldDomain = New ESRI.ArcGIS.Geoprocessing.GPFieldDomainClass
                ' Only the four numeric field types are offered, so text or date fields cannot be
                ' picked.
                pGPFldDom.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pGPFldDom.AddType(esriFieldType.esriFieldTypeInteger)
                pGPFldDom.AddType(esriFieldType.esriFieldTypeSingle)
                pGPFldDom.AddType(esriFieldType.esriFieldTypeDouble)
                pGPParam.Domain = pGPFldDom
                pGPParam.Value = CType(New ESRI.ArcGIS.Geodatabase.FieldClass, IGPValue)
                pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParam.DisplayName = "Field from the 'to' feature Layer."
                pGPParam.Enabled = True
                ' Candidate fields are listed from the layer at index 0, which is the parameter
                ' named from_point_feature_class.
                pGPParam.AddDependency("from_point_feature_class")
                pGPParam.Name = "to_field"
                pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                ' The IGPParameterEdit3 view is needed only to set ControlCLSID.
                pParam = pGPParam
                pParam.ControlCLSID = pUID
                [paramArray].Add(pParam)

                ' 6th is field from point layer
                pGPParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pGPParam.DataType = CType(New ESRI.ArcGIS.Geodatabase.FieldTypeClass, IGPDataType)
                pGPFldDom = New ESRI.ArcGIS.Geoprocessing.GPFieldDomainClass
                pGPFldDom.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pGPFldDom.AddType(esriFieldType.esriFieldTypeInteger)
                pGPFldDom.AddType(esriFieldType.esriFieldTypeSingle)
                pGPFldDom.AddType(esriFieldType.esriFieldTypeDouble)
                pGPParam.Domain = pGPFldDom
                pGPParam.Value = CType(New ESRI.ArcGIS.Geodatabase.FieldClass, IGPValue)
                pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParam.DisplayName = "Field from the from Feature Layer."
                pGPParam.Enabled = True
                ' Candidate fields for this parameter come from the layer at index 1.
                pGPParam.AddDependency("to_point_feature_class")
                pGPParam.Name = "from_field"
                pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParam = pGPParam
                pParam.ControlCLSID = pUID
                [paramArray].Add(pGPParam)

                ' full hemisphere fov project boolean
                pGPParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pGPParam.DataType = New ESRI.ArcGIS.Geoprocessing.GPBooleanTypeClass
                pGPParam.Value = CType(New ESRI.ArcGIS.Geoprocessing.GPBooleanClass, IGPValue)
                pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParam.DisplayName = "Full Hemsphere Field of View."
                pGPParam.Enabled = True
                pGPParam.Name = "full_hemisphere_fov_project"
                ' Optional; Execute casts its value to IGPBoolean and uses Value directly.
                pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                [paramArray].Add(pGPParam)

                ' 8th is fi, the Angular Spread Factor.
                pGPParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pGPParam.DataType = CType(New ESRI.ArcGIS.Geoprocessing.GPDoubleTypeClass, IGPDataType)
                pGPParam.Value = CType(New ESRI.ArcGIS.Geoprocessing.GPDoubleClass, IGPValue)
                pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParam.DisplayName = "Angular Spread Factor"
                pGPParam.Enabled = True
                pGPParam.Name = "FI"
                ' Optional; when it is left empty, Execute substitutes 0.13.
                pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                [paramArray].Add(pGPParam)

                ' 9th is SearchRadiusFactor. see help file.
                pGPParam = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                pGPParam.DataType = CType(New ESRI.ArcGIS.Geoprocessing.GPDoubleTypeClass, IGPDataType)
                pGPParam.Value = CType(New ESRI.ArcGIS.Geoprocessing.GPDoubleClass, IGPValue)
                pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParam.DisplayName = "Search Radius Factor."
                pGPParam.Enabled = True
                pGPParam.Name = "SearchRadiusFactor"
                ' Optional; when it is left empty, Execute substitutes 1.333333.
                pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                [paramArray].Add(pGPParam)

                ' Assigning to the property name sets the return value; the array holds nine
                ' parameters at indices 0 to 8, which Validate and Execute read by position.
                ParameterInfo = [paramArray]
            Catch ex As Exception
                ' Any failure while building the parameters yields Nothing rather than a partial
                ' array.
                Return Nothing
            End Try
        End Get
    End Property


    ''' <summary>
    ''' Runs the framework's standard checks first, then applies tool-specific rules to each
    ''' non-empty parameter, replacing the message at the same index so that errors appear against
    ''' the right control.
    ''' </summary>
    Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim paramIndex As Integer
        Dim pInFC As IFeatureClass = Nothing
        Dim pOutFC As IFeatureClass = Nothing
        Dim pMsg As IGPMessage
        Dim pGPMsgs As IGPMessages = New GPMessagesClass
        Dim pGPParam As IGPParameter

        Dim pQueryFilter As IQueryFilter
        Dim flString As String = String.Empty
        Try


            ' The definitions are built only once per instance; later calls reuse whatever array
            ' is cached.
            If pParameters Is Nothing Then
                pParameters = ParameterInfo
            End If
            ' InternalValidate returns one message per parameter in index order, which is why the
            ' later ReplaceError calls can use paramIndex as the message index.
            pGPMsgs = CType(pGPUtil.InternalValidate(pParameters, paramvalues, updateValues, True, envMgr), IGPMessages)

            ' The loop bound comes from the definitions while the elements are read from
            ' paramvalues, so both arrays are expected to have the same length and order.
            For paramIndex = 0 To pParameters.Count - 1 Step 1

                pGPParam = CType(pParameters.Element(paramIndex), IGPParameter)
                ' This value-side parameter is the one that is unpacked, reported on and, at index
                ' 3, repacked; the definition fetched just above is not used further.
                pGPParam = CType(paramvalues.Element(paramIndex), IGPParameter)
                pValue = pGPUtil.UnpackGPValue(pGPParam)
                pMsg = pGPMsgs.GetMessage(paramIndex)
                ' Empty parameters skip all custom checks and keep the message from
                ' InternalValidate.
                If pValue.IsEmpty = False Then

                    Select Case paramIndex
                        ' For an existing layer, a path containing a backslash is rewritten with
                        ' ETG_ConvertPathToETSFormat and written back into the value before the
                        ' layer is decoded; a layer that does not exist falls through with no
                        ' custom message.
                        Case 0 ' infc  (input TO point feature class)  
                            If pGPUtil.Exists(pValue) Then
                                flString = pValue.GetAsText
                                If flString.Contains("\"c) Then
                                    flString = FileTypeResolver.ETG_ConvertPathToETSFormat(flString)
                                    Dim result As IGPMessage = pValue.SetAsText(flString)
                                End If
                                pGPUtil.DecodeFeatureLayer(pValue, pInFC, pQueryFilter)
                                Exit Select
                            End If
                        Case 1 ' outfc   
                            If pGPUtil.Exists(pValue) Then
                                flString = pValue.GetAsText
                                If flString.Contains("\"c) Then
                                    flString = FileTypeResolver.ETG_ConvertPathToETSFormat(flString)
                                    Dim result As IGPMessage = pValue.SetAsText(flString)
                                End If
                                pGPUtil.DecodeFeatureLayer(pValue, pOutFC, pQueryFilter)
                                Exit Select
                            End If
                        Case 2 ' the terrain mult patch..
                            If pGPUtil.Exists(pValue) Then
                                flString = pValue.GetAsText
                                If flString.Contains("\"c) Then
                                    flString = FileTypeResolver.ETG_ConvertPathToETSFormat(flString)
                                    Dim result As IGPMessage = pValue.SetAsText(flString)
                                End If
                                pGPUtil.DecodeFeatureLayer(pValue, pInFC, pQueryFilter)
                                ' A surface without Z values gets an error of severity 2 on its
                                ' own message, so the dialog shows "Terrain Surface feature class.
                                ' must have Z values."
                                If (SpatialFunctions.ET_FCHasZ(pInFC)) = False Then
                                    pGPMsgs.ReplaceError(paramIndex, 2, pGPParam.DisplayName & " must have Z values.")
                                    Exit Select
                                End If
                            End If

                        Case 3 'outfc
                            ' Here the normalised path is used only to read the feature class
                            ' name.
                            flString = pValue.GetAsText()
                            If flString.Contains("\"c) Then
                                flString = FileTypeResolver.ETG_ConvertPathToETSFormat(flString)
                            End If

                            ' The feature class name taken from the output path selects which
                            ' schema builder shapes the predicted output fields.
                            Dim fieldName As String = FileTypeResolver.ET_GetFeatureClassNameFromPath(flString)
                            If (fieldName <> String.Empty) Then
                                ' The schema is based on the layer at index 0; while that layer is
                                ' empty, no schema is predicted.
                                Dim pParam As IGPParameter = CType(paramvalues.Element(0), IGPParameter)
                                Dim pGpValue As IGPValue = pGPUtil.UnpackGPValue(pParam)
                                If pGpValue.IsEmpty() Then Exit Select
                                Dim pDetab As IDETable = pGPUtil.DecodeDETable(pGpValue)
                                Dim pDeFeatClass As IDEFeatureClass = CType(pDetab, IDEFeatureClass)
                                Dim pFieldsEdit As IFieldsEdit = CType(pDetab.Fields, IFieldsEdit)

                                ' Cloning the field collection keeps the edits below off the
                                ' fields of the decoded input table.
                                Dim pClone As IClone = CType(pFieldsEdit, IClone)
                                Dim pCloneField As IFieldsEdit = CType(pClone.Clone, IFieldsEdit)
                                Dim pField As IFields = Nothing

                                ' Only the names c_Header and cc_Header are accepted; any other
                                ' name, for example an output called Result, gets an error on this
                                ' parameter and no predicted schema.
                                Select Case fieldName
                                    Case "c_Header"
                                        pField = FileTypeResolver.ET_GPSetFieldsAsHeader(CType(pCloneField, IFields))
                                    Case "cc_Header"
                                        pField = FileTypeResolver.ET_GPSetFieldsAsCcHeader(CType(pCloneField, IFields))
                                    Case Else
                                        pGPMsgs.ReplaceError(paramIndex, 2, pGPParam.DisplayName & " Invalid parameter field name for Output with Observers data.")
                                        ' This Exit Select leaves only the inner Select; pField is
                                        ' still Nothing, so the check below then leaves the outer
                                        ' Select.
                                        Exit Select
                                End Select

                                If (IsNothing(pField) = False) Then
                                    pCloneField = CType(pField, IFieldsEdit)
                                Else
                                    Exit Select
                                End If

                                ' FindField returns -1 when the name is absent; the builders'
                                ' field sets may lack Shape_Area, so a Double field of that name
                                ' is appended to keep it in the predicted schema.
                                Dim lx As Int64 = pCloneField.FindField("Shape_Area")
                                If (lx = -1) Then

                                    'if this it then we have lost the Shape_area field in the's field type collection above.
                                    Dim pPolygonField As IFieldEdit = New Field
                                    pPolygonField.Name = "Shape_Area"
                                    pPolygonField.Type = esriFieldType.esriFieldTypeDouble
                                    pCloneField.AddField(pPolygonField)
                                End If

                                ' The output value is cloned so the parameter's current value
                                ' object is not edited in place; the clone then receives the shape
                                ' type of the index 0 input and the adjusted fields.
                                pClone = CType(pValue, IClone)
                                Dim pNewObject As IGPValue = CType(pClone.Clone, IGPValue)
                                Dim pDeFeatClass2 As IDEFeatureClass = CType(pNewObject, IDEFeatureClass)
                                pDeFeatClass2.ShapeType = pDeFeatClass.ShapeType ' this is so that they havem teh same shape type.
                                pDetab = pDeFeatClass2
                                pDetab.Fields = CType(pCloneField, IFields)

                                pNewObject = CType(pDetab, IGPValue)
                                ' Packing the modified clone back into the value-side parameter
                                ' makes the predicted schema the output parameter's value.
                                pGPUtil.PackGPValue(pNewObject, pGPParam)
                            End If
                            Exit Select


                    End Select
                End If
            Next
            Validate = pGPMsgs


        Catch ex As Exception
            ' An exception is appended as a new error rather than replacing a per-parameter
            ' message, and the messages gathered so far are still returned.
            pGPMsgs.AddError(2, "VisibilityPolyZ Validate Error: " & Err.Description & ".")
            Validate = pGPMsgs
        End Try
    End Function


    ''' <summary>
    ''' Reads all nine parameters by position, resolves the layers and options, checks whether the
    ''' output may be overwritten, then calls VisibilityETTin once; failures are reported through
    ''' message rather than thrown.
    ''' </summary>
    Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pToPointFC As IFeatureClass = Nothing
        Dim pFromPointFC As IFeatureClass = Nothing
        Dim pInFC As ITin = Nothing
        Dim pOutFC As IFeatureClass = Nothing
        Dim pfcBuffer As IFeatureClass = Nothing
        Dim pQueryFilter As IQueryFilter = Nothing

        Dim ToBasefieldName As String
        Dim FromBasefieldName As String
        Dim bo1 As Boolean
        Dim pParam As IGPParameter
        Dim ds As Double
        Dim dsFactor As Double
        Dim oname As String
        Dim pGPBool As IGPBoolean

        Try
            ' The core engine is created lazily in a shared slot and reused across tool runs.
            If (WindowInterop.CoreEngine Is Nothing) Then WindowInterop.CoreEngine = New ETS_CoreClass
            ' From here on pParameters holds this run's values, which also replaces the cached
            ' definitions that Validate uses.
            pParameters = paramvalues

            pParam = CType(pParameters.Element(0), IGPParameter)
            pValue = pParam.Value
            ' Inside a model a parameter value may be a variable, and unpacking it yields the
            ' underlying value; the same pattern repeats for every parameter below.
            Dim pVariable = TryCast(pValue, IGPVariable)
            If Not pVariable Is Nothing Then pValue = pGPUtil.UnpackGPValue(pValue)
            ' The layer at index 0, named from_point_feature_class in ParameterInfo, is decoded
            ' into pToPointFC and passed to the engine in that slot.
            pGPUtil.DecodeFeatureLayer(pValue, pToPointFC, pQueryFilter)

            pParam = CType(pParameters.Element(1), IGPParameter)
            pValue = pParam.Value
            pVariable = TryCast(pValue, IGPVariable)
            If Not pVariable Is Nothing Then pValue = pGPUtil.UnpackGPValue(pValue)
            ' The filter is reset before each decode so that a filter filled for an earlier layer
            ' is not passed into this call.
            pQueryFilter = Nothing
            ' The layer at index 1, named to_point_feature_class, is decoded into pFromPointFC.
            pGPUtil.DecodeFeatureLayer(pValue, pFromPointFC, pQueryFilter)

            pParam = CType(pParameters.Element(2), IGPParameter)
            pValue = pParam.Value
            pVariable = TryCast(pValue, IGPVariable)
            If Not pVariable Is Nothing Then pValue = pGPUtil.UnpackGPValue(pValue)
            pQueryFilter = Nothing
            ' The Z polygon surface from index 2 is passed to the engine as pfcBuffer.
            pGPUtil.DecodeFeatureLayer(pValue, pfcBuffer, pQueryFilter)

            pParam = CType(pParameters.Element(3), IGPParameter)
            pValue = pParam.Value
            pVariable = TryCast(pValue, IGPVariable)
            If Not pVariable Is Nothing Then pValue = pGPUtil.UnpackGPValue(pValue)
            ' The output path text is passed unchanged to the engine as the target name.
            Dim lyrOutput As String = pValue.GetAsText
            Dim pSettings As IGeoProcessorSettings2 = envMgr
            ' An existing output is deleted only when the environment's overwrite setting is on;
            ' otherwise the run stops with an error before any analysis starts.
            If (pGPUtil.Exists(pValue)) Then
                If (pSettings.OverwriteOutput = True) Then
                    message.AddWarning(lyrOutput & " Already exists and will be deleted.")
                    pGPUtil.Delete(pValue)
                Else
                    message.AddError(2, lyrOutput & " already exists in the output workspace.")
                    Exit Sub
                End If
            End If

            pParam = CType(pParameters.Element(4), IGPParameter)
            pValue = pParam.Value
            pVariable = TryCast(pValue, IGPVariable)
            If Not pVariable Is Nothing Then pValue = pGPUtil.UnpackGPValue(pValue)
            ' Field names are passed as text, meaning the name picked in the field control.
            ToBasefieldName = pValue.GetAsText

            pParam = CType(pParameters.Element(5), IGPParameter)
            pValue = pParam.Value
            pVariable = TryCast(pValue, IGPVariable)
            If Not pVariable Is Nothing Then pValue = pGPUtil.UnpackGPValue(pValue)
            FromBasefieldName = pValue.GetAsText

            pParam = CType(pParameters.Element(6), IGPParameter)
            pValue = pParam.Value
            pVariable = TryCast(pValue, IGPVariable)
            If Not pVariable Is Nothing Then pValue = pGPUtil.UnpackGPValue(pValue)
            pGPBool = CType(pValue, IGPBoolean)
            ' bo1 is handed to the engine as the full hemisphere option.
            bo1 = pGPBool.Value

            pParam = CType(pParameters.Element(7), IGPParameter)
            pValue = pParam.Value
            pVariable = TryCast(pValue, IGPVariable)
            If Not pVariable Is Nothing Then pValue = pGPUtil.UnpackGPValue(pValue)
            ' The default is 0.13 when the value is empty; otherwise CDbl parses the text using
            ' the current culture, so "0.25" gives 0.25 where a period is the decimal separator.
            If pValue.IsEmpty Then
                ds = 0.13
            Else
                ds = CDbl(pValue.GetAsText)
            End If

            pParam = CType(pParameters.Element(8), IGPParameter)
            pValue = pParam.Value
            pVariable = TryCast(pValue, IGPVariable)
            If Not pVariable Is Nothing Then pValue = pGPUtil.UnpackGPValue(pValue)
            If pValue.IsEmpty Then
                ' The default is 1.333333 when the value is empty; entering 2, for example, passes
                ' dsFactor = 2.
                dsFactor = 1.333333
            Else
                dsFactor = CDbl(pValue.GetAsText)
            End If

            ' Starts empty; whatever it holds after the engine call is appended to the failure
            ' message.
            oname = String.Empty
            LogFile.ET_WriteLogEntry("Executing: ", DisplayName, True)

            ' Arguments in order: the surface, the index 0 layer, the index 1 layer, the output
            ' path, the two field names, the boolean and the two factors.
            pOutFC = WindowInterop.CoreEngine.VisibilityETTin(pfcBuffer, pToPointFC, pFromPointFC, lyrOutput, ToBasefieldName, FromBasefieldName, bo1, ds, dsFactor, oname)
            ' A Nothing result counts as failure: an error is reported, both log entries are still
            ' written, and the sub returns.
            If pOutFC Is Nothing Then
                message.AddError(2, "Unable to create " & DisplayName & oname)
                LogFile.ET_WriteLogEntry("Completed: ", DisplayName, True)
                LogFile.ET_WriteLogEntry("", profhead, False)
                Exit Sub
            End If

            LogFile.ET_WriteLogEntry("Completed: ", DisplayName, True)
            LogFile.ET_WriteLogEntry("", profhead, False)
        Catch ex As Exception
            ' Exceptions from decoding, from parsing (such as non-numeric factor text) or from the
            ' engine are reported as an error message instead of propagating to the framework.
            message.AddError(2, DisplayName & " Execution Error: " & Err.Description)
        End Try
    End Sub

End Class
