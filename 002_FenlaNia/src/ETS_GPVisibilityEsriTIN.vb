' Publishes a TIN-based visibility analysis as a geoprocessing tool. The host reads ParameterInfo
' to build nine parameters: observer points, target features, TIN, output feature class, two
' elevation fields, a boolean and two refraction numbers. It calls Validate as the user edits them
' and Execute to run. Validate strips double quotes from input paths, checks the TIN's data type
' and gives the output parameter a field schema derived from the observer feature class. Execute
' unpacks the values by position, opens the TIN, resolves defaults and an existing output, then
' hands everything to the core engine's VisibilityEsriTin. Validate and Execute read values by
' fixed index 0 to 8, so the order of the Add calls in ParameterInfo binds all three.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.DataSourcesFile 'tin, triangulated irregular network
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ETS30_100
Imports ESRI.ArcGIS.Carto
Imports App

''' <summary>
''' Implements IGPFunction so a geoprocessing host can list, validate and run the tool; the two data
''' members below carry values between calls.
''' </summary>
Public Class ETS_GPVisibilityEsriTIN
    Implements IGPFunction

    '// Data Members //
    Dim gpVar As IGPValue = Nothing
    ''' <summary>
    ''' Validate fills this from ParameterInfo only when it is Nothing, while Execute assigns the
    ''' runtime value array to it, so which array a later Validate iterates depends on whether
    ''' Execute ran first; gpVar likewise only holds the most recently unpacked value.
    ''' </summary>
    Dim gpParamArray As IArray = Nothing
    ''' <summary>
    ''' One helper instance serves every unpack, decode, existence check, delete and pack call in
    ''' this class.
    ''' </summary>
    Dim m_GPUtils As IGPUtilities = New GPUtilities
    '// End of Data Members // 

#Region "IGPFunction Members"

    ''' <summary>
    ''' Also used as the log label and inside the error messages Execute writes.
    ''' </summary>
    Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "Visibility Analysis using TIN"
        End Get
    End Property

    Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' The factory result is cast to IName; an object of any other type would make this
            ' getter throw.
            Return CType(NameFactory.bd(47), IName)
        End Get
    End Property

    Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            ' Topic number inside the compiled help file returned by HelpFile.
            Return 5020
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is looked for in the running application's folder, so it has to be
            ' deployed beside it.
            Return My.Application.Info.DirectoryPath & "\FenlaNia.chm"
        End Get
    End Property

    Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "VisibilityEsriTin.xml"
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            ' Script-facing identifier, separate from the DisplayName shown in dialogs.
            Return "VisibilityEsriTin"
        End Get
    End Property

    Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Nothing tells the host to build its standard parameter dialog.
            Return Nothing
        End Get
    End Property

    Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No parameter gets a custom renderer, so the host's defaults apply.
        Return Nothing
    End Function

    Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' The licence form is created on first need and kept in WindowInterop, so later checks
        ' reuse the same instance.
        If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New STE_GenFRClass

        Dim ExpireDate As String = String.Empty
        Dim Status As String = String.Empty

        ' The expiry and status strings handed to the check are not read afterwards; only the
        ' Boolean result decides whether the tool is available.
        If WindowInterop.GeneratorForm.IsLicensed(ExpireDate, Status) Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Builds a new array on every read; the position of each Add is the index Validate and Execute
    ''' use later.
    ''' </summary>
    Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            'This function builds the parameter information for this GP function

            Dim FieldUID As New UID
            ' Any failure while building returns Nothing instead of a partial list.
            Try
                ' Field picker control shared by both elevation-field parameters through
                ' ControlCLSID.
                FieldUID.Value = "esriGeoDatabaseUI.FieldEditor_Getter"

                'create the array to hold the parameters
                Dim [paramArray] As IArray = New ESRI.ArcGIS.esriSystem.Array 'set up the array to hold the parameters

                '0
                'make a parameter
                Dim pParameter As IGPParameterEdit2 = New GPParameter
                Dim gpFeatureLayerDomain As IGPFeatureClassDomain = New GPFeatureClassDomain
                ' Limits observers to point feature classes; the target parameter gets no domain,
                ' so any geometry type passes here.
                gpFeatureLayerDomain.AddType(esriGeometryType.esriGeometryPoint) 'only allow point featureclasses

                'fill in the parameter info
                pParameter.DataType = New GPFeatureLayerType
                pParameter.Domain = gpFeatureLayerDomain
                pParameter.Value = New GPFeatureLayer
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Observer features"
                pParameter.Name = "pt_fc"
                pParameter.Enabled = True
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                'add it to the parm array
                [paramArray].Add(pParameter)

                '1
                'make a parameter
                pParameter = New GPParameter
                'fill in the parameter info
                pParameter.DataType = New GPFeatureLayerType
                pParameter.Value = New GPFeatureLayer
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput 'input
                pParameter.DisplayName = "Target features"
                pParameter.Name = "target_fc"
                pParameter.Enabled = True
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                'add it to the parm array
                [paramArray].Add(pParameter)

                '2
                'make a parameter
                pParameter = New GPParameter
                'fill in the parameter info
                pParameter.DataType = New DETinTypeClass
                ' This later assignment is the data type in effect; Validate and Execute still
                ' accept both a DETin and a GPTinLayer value.
                pParameter.DataType = New GPTinLayerType
                pParameter.Value = New DETin
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Input TIN"
                pParameter.Enabled = True
                pParameter.Name = "InTIN"
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                'add it to the parm array
                [paramArray].Add(pParameter)


                '3
                'make a parameter
                pParameter = New GPParameter
                pParameter.DataType = New DEFeatureClassType
                pParameter.Value = New DEFeatureClass
                ' Output direction lets the host check the path and treat it as a result; Execute
                ' passes the path on and does not create the class itself.
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParameter.DisplayName = "Output Visibility Feature Class"
                pParameter.Enabled = True
                pParameter.Name = "vis_fc"
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                'add it to the parm array
                [paramArray].Add(pParameter)
                '4
                'Make the parameter
                pParameter = New GPParameter
                Dim pFieldDomain As IGPFieldDomain = New GPFieldDomainClass
                ' Only the four numeric field types are offered for the observer elevation field.
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeSingle)
                pFieldDomain.AddType(esriFieldType.esriFieldTypeDouble)

                pParameter.DataType = New FieldType
                pParameter.Domain = pFieldDomain
                pParameter.Value = New ESRI.ArcGIS.Geodatabase.Field
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Observer Elevation Field Name"
                pParameter.Enabled = True
                ' The dependency fills the field list from the layer chosen at index 0, so the
                ' string must match that parameter's Name exactly.
                pParameter.AddDependency("pt_fc")
                pParameter.Name = "Obs_field"
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParameter.ControlCLSID = FieldUID

                'Add it the parm array
                [paramArray].Add(pParameter)

                '5
                'Make the parameter
                pParameter = New GPParameter
                Dim pFieldDomain2 As IGPFieldDomain = New GPFieldDomainClass
                pFieldDomain2.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pFieldDomain2.AddType(esriFieldType.esriFieldTypeInteger)
                pFieldDomain2.AddType(esriFieldType.esriFieldTypeSingle)
                pFieldDomain2.AddType(esriFieldType.esriFieldTypeDouble)

                pParameter.DataType = New FieldType
                pParameter.Domain = pFieldDomain2
                pParameter.Value = New ESRI.ArcGIS.Geodatabase.Field
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Target Elevation Field Name"
                pParameter.Enabled = True
                ' Same rule as the observer field, tied to the target layer at index 1 by its
                ' name.
                pParameter.AddDependency("target_fc")
                pParameter.Name = "target_field"
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParameter.ControlCLSID = FieldUID

                'Add it the parm array
                [paramArray].Add(pParameter)


                '6
                'make a parameter
                pParameter = New GPParameter

                'fill in the parameter info
                pParameter.DataType = New GPBooleanType
                pParameter.Value = New GPBoolean
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Output Target Features"
                pParameter.Enabled = True
                pParameter.Name = "tar_pts"
                ' Optional flag; Execute casts it directly to IGPBoolean and passes its Value on
                ' as outtargP.
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                'add it to the parm array
                [paramArray].Add(pParameter)

                '7
                'make a parameter
                pParameter = New GPParameter

                'fill in the parameter info
                pParameter.DataType = New GPDoubleType
                pParameter.Value = New GPDouble
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Refractivity"
                pParameter.Enabled = True
                pParameter.Name = "refractivity"
                ' Optional; an empty value makes Execute use 0.13.
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                'add it to the parm array
                [paramArray].Add(pParameter)


                '8
                'make a parameter
                pParameter = New GPParameter

                'fill in the parameter info
                pParameter.DataType = New GPDoubleType
                pParameter.Value = New GPDouble
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Refraction Factor"
                pParameter.Enabled = True
                pParameter.Name = "refraction_factor"
                ' Optional; an empty value makes Execute use 4/3, about 1.3333.
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                'add it to the parm array
                [paramArray].Add(pParameter)

                ' Nine parameters are returned, indexes 0 to 8 in the order added.
                Return [paramArray]

            Catch ex As Exception

                ' On failure the host receives no definitions at all.
                Return Nothing

            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the host's generic checks first, then adds checks by index: quote stripping at 0 to 2,
    ''' a TIN type check at 2, and output schema derivation at 3. Errors replace the message slot of
    ''' the offending parameter, so they appear beside that field.
    ''' </summary>
    Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim i As Integer, gpmsgs As IGPMessages = New GPMessages
        Dim pvar As IGPParameter, porigpval As IGPParameter, pMessages As IGPMessage, pMessage As IGPMessage
        Dim pfromFC As IFeatureClass = Nothing, ptoFC As IFeatureClass = Nothing
        Dim pQueryFilter As IQueryFilter = Nothing
        Dim srcRef As String = String.Empty
        Dim returnMessages As IGPMessages
        Try
            ' Definitions are needed for parameter names and for the loop count, so they are built
            ' once and cached.
            If gpParamArray Is Nothing Then
                gpParamArray = ParameterInfo
            End If
            ' Returns one message per parameter covering types, required values and dependencies;
            ' the loop below only overrides entries.
            gpmsgs = m_GPUtils.InternalValidate(gpParamArray, paramvalues, updateValues, True, envMgr) '// Parameter Check, Types, ect //
            ' The loop bound comes from the definitions, so paramvalues is expected to hold at
            ' least as many elements.
            For i = 0 To gpParamArray.Count - 1
                pvar = TryCast(gpParamArray.Element(i), IGPParameter)
                porigpval = TryCast(paramvalues.Element(i), IGPParameter)

                ' Unpacking means model variables are checked by their actual value, not by the
                ' variable wrapper.
                gpVar = m_GPUtils.UnpackGPValue(porigpval)
                pMessages = gpmsgs.GetMessage(i)

                ' Empty values are skipped, so the required-value message from InternalValidate
                ' stays as it is.
                If Not gpVar.IsEmpty Then
                    If i = 0 Then
                        ' Unpacking and decoding are attempted only for inputs that exist on disk
                        ' or in the map.
                        If m_GPUtils.Exists(gpVar) Then
                            Dim sourcename As String = gpVar.GetAsText
                            ' //check for out quotes
                            If sourcename.Contains(Chr(34)) Then
                                ' A path typed with surrounding quotes is cleaned and written back
                                ' with SetAsText, so later checks and Execute see the bare path;
                                ' the returned message is not inspected.
                                sourcename = FileTypeResolver.ETG_FileNameWithoutQuotes(sourcename)
                                pMessage = gpVar.SetAsText(sourcename)
                            End If

                            ' Cleared so the decode call does not receive a filter left over from
                            ' an earlier parameter.
                            pQueryFilter = Nothing
                            m_GPUtils.DecodeFeatureLayer(gpVar, pfromFC, pQueryFilter)
                        End If
                    ElseIf i = 1 Then
                        If m_GPUtils.Exists(gpVar) Then
                            Dim sourcename As String = gpVar.GetAsText
                            ' //check for out quotes
                            If sourcename.Contains(Chr(34)) Then
                                sourcename = FileTypeResolver.ETG_FileNameWithoutQuotes(sourcename)
                                pMessage = gpVar.SetAsText(sourcename)
                            End If

                            pQueryFilter = Nothing
                            m_GPUtils.DecodeFeatureLayer(gpVar, ptoFC, pQueryFilter)
                        End If
                    ElseIf i = 2 Then
                        If m_GPUtils.Exists(gpVar) Then
                            Dim sourcename As String = gpVar.GetAsText
                            ' //check for out quotes
                            If sourcename.Contains(Chr(34)) Then
                                sourcename = FileTypeResolver.ETG_FileNameWithoutQuotes(sourcename)
                                pMessage = gpVar.SetAsText(sourcename)
                            End If

                            ' Accepts exactly the two type names Execute branches on; anything
                            ' else puts an error of code 2 into this parameter's message slot.
                            If (gpVar.DataType.Name = "GPTinLayer" Or gpVar.DataType.Name = "DETin") Then
                                'OK
                            Else : gpmsgs.ReplaceError(i, 2, pvar.Name & "- DataType is not a Tin or Tin Layer")
                            End If 'datasette type
                        End If
                    ElseIf i = 3 Then
                        ' The output path is processed whether or not it exists yet, since its
                        ' schema must be described before the run.
                        Dim tempStr As String = gpVar.GetAsText
                        If tempStr.Contains(Chr(34)) Then tempStr = FileTypeResolver.ETG_FileNameWithoutQuotes(tempStr)

                        ' Resolves the class name from the path; an empty result skips the whole
                        ' schema step for this parameter.
                        Dim srcCheck As String = FileTypeResolver.ET_GetFeatureClassNameFromPath(tempStr)

                        If Not srcCheck = String.Empty Then

                            'get the input feature class for it srcrefid
                            Dim prependParam As IGPParameter = paramvalues.Element(0)
                            Dim pPrependvalue As IGPValue = m_GPUtils.UnpackGPValue(prependParam)
                            ' Without an observer input there is nothing to derive fields from, so
                            ' the loop moves to the next index.
                            If pPrependvalue.IsEmpty() Then Continue For
                            Dim pinDE As IDETable = m_GPUtils.DecodeDETable(pPrependvalue)
                            Dim pinFC As IDEFeatureClass = CType(pinDE, IDEFeatureClass)
                            Dim outfieldsEdit As IFieldsEdit = CType(pinDE.Fields, IFieldsEdit)
                            Dim pClone As IClone = CType(outfieldsEdit, IClone)
                            ' Fields are cloned so the deletions and additions below change a
                            ' copy, not the observer input's schema.
                            Dim copyFieldsEdit As IFieldsEdit = CType(pClone.Clone, IFieldsEdit)
                            ' The resolved name is compared with two fixed codes to choose which
                            ' field-removal helper runs; any other name adds an error to the
                            ' output parameter, and the remaining schema steps still run with
                            ' every cloned field.
                            Dim outFields As IFields = Nothing

                            'parse srcref
                            If srcCheck = "FECEGGZYWJQ" Then
                                outFields = FileTypeResolver.DeleteXYZFields(CType(copyFieldsEdit, IFields))
                            ElseIf srcCheck = "URJEGUYR" Then
                                outFields = FileTypeResolver.DeleteMZFields(CType(copyFieldsEdit, IFields))
                            Else 'error
                                gpmsgs.ReplaceError(i, 2, pvar.DisplayName & "- Input Shapefile Name not ET Geo Wizards compatible")
                            End If


                            ' Only a non-null helper result replaces the copy; on the error branch
                            ' copyFieldsEdit keeps all cloned fields.
                            If Not outFields Is Nothing Then copyFieldsEdit = CType(outFields, IFieldsEdit)

                            ' //sdeAlter some fields
                            Dim foundfieldloc As Long = copyFieldsEdit.FindField("SrcDbase")

                            ' A SrcDbase text field is added once; if the copy already has one,
                            ' FindField returns its index and nothing is added.
                            If foundfieldloc = -1 Then
                                Dim fieldEdit As IFieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass
                                fieldEdit.Name = "SrcDbase"
                                fieldEdit.Type = esriFieldType.esriFieldTypeString
                                copyFieldsEdit.AddField(fieldEdit)
                                '// End of adding a Src Field //
                            End If

                            'path has been cleared the codes for for alter
                            'the SrcDbase field.. has geometry type added
                            Dim tempDE As IGPValue
                            Dim pdeFC As IDEFeatureClass
                            ' The output value is cloned so shape type and fields are set on a
                            ' copy, which is then packed back into the parameter.
                            pClone = CType(gpVar, IClone)
                            tempDE = CType(pClone.Clone, IGPValue)
                            pdeFC = CType(tempDE, IDEFeatureClass)
                            ' Output geometry follows the observer class, which the index 0 domain
                            ' limits to points.
                            pdeFC.ShapeType = pinFC.ShapeType
                            Dim pDE As IDETable = CType(pdeFC, IDETable)
                            pDE.Fields = copyFieldsEdit

                            'pack it into the Gpvalue
                            tempDE = CType(pDE, IGPValue)


                            ' Writing the described value back into paramvalues lets the host and
                            ' chained tools see the output's fields before it exists.
                            m_GPUtils.PackGPValue(tempDE, porigpval)

                        End If


                    End If

                End If


            Next

            returnMessages = gpmsgs

        Catch
            ' Any exception adds one general error; per-parameter messages gathered before the
            ' failure are still returned.
            gpmsgs.AddError(2, "Error on validate: " & Err.Description)
            returnMessages = gpmsgs
        End Try
        Return returnMessages
    End Function

    ''' <summary>
    ''' Reads the nine values in ParameterInfo order and stops early with an error for an
    ''' unsupported TIN type or for an existing output when overwriting is off. Otherwise it hands
    ''' all values to the core engine, which returns the new feature class. Failures are reported
    ''' through message rather than thrown to the host.
    ''' </summary>
    Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        '// This is the main entry point to the function

        Try

            ' The core engine is created on first run and kept in WindowInterop for reuse.
            If WindowInterop.CoreEngine Is Nothing Then
                WindowInterop.CoreEngine = New ETS30_100.ETS_Core
            End If

            '// get the input parameter values
            gpParamArray = paramvalues

            Dim porigpval As IGPParameter
            Dim pInPtsFC As IFeatureClass = Nothing, pInTargetFC As IFeatureClass = Nothing, pOutVishFC As IFeatureClass = Nothing
            Dim pinTin As ITin = Nothing
            Dim pQueryFilter As IQueryFilter = Nothing

            'get the value of the parameter
            porigpval = paramvalues.Element(0)
            ' Each value is read from the parameter, then unpacked only if it is a variable, so
            ' model variables and direct values both work.
            gpVar = porigpval.Value
            '// check to see if we have to unpack
            Dim pGPVariable As IGPVariable = TryCast(gpVar, IGPVariable)
            If Not pGPVariable Is Nothing Then
                gpVar = m_GPUtils.UnpackGPValue(gpVar)
            End If
            ' Fills pInPtsFC with the observer feature class behind the layer or path.
            m_GPUtils.DecodeFeatureLayer(gpVar, pInPtsFC, pQueryFilter)


            'get the value of the parameter
            porigpval = paramvalues.Element(1)
            gpVar = porigpval.Value
            '// check to see if we have to unpack
            Dim pGPVariable2 As IGPVariable = TryCast(gpVar, IGPVariable)
            If Not pGPVariable2 Is Nothing Then
                gpVar = m_GPUtils.UnpackGPValue(gpVar)
            End If
            ' Reset so the target decode starts without the observer's filter.
            pQueryFilter = Nothing
            m_GPUtils.DecodeFeatureLayer(gpVar, pInTargetFC, pQueryFilter)

            'get the value of the parameter
            porigpval = paramvalues.Element(2)
            gpVar = porigpval.Value
            '// check to see if we have to unpack
            Dim pGPVariable3 As IGPVariable = TryCast(gpVar, IGPVariable)
            If Not pGPVariable3 Is Nothing Then
                gpVar = m_GPUtils.UnpackGPValue(gpVar)
            End If
            ' A TIN dataset is opened only when it exists; if it does not, pinTin stays Nothing
            ' and is passed on as it is.
            If (gpVar.DataType.Name = "DETin") Then
                If m_GPUtils.Exists(gpVar) Then
                    Dim pDataset As IDataset = m_GPUtils.OpenDataset(gpVar)
                    pinTin = CType(pDataset, ITin)
                End If
            ElseIf (gpVar.DataType.Name = "GPTinLayer") Then
                ' For a TIN layer the TIN comes from the layer's own dataset.
                Dim pTinLayer As ITinLayer = CType(m_GPUtils.DecodeLayer(gpVar), ITinLayer)

                pinTin = pTinLayer.Dataset 'cast to Tin
            Else : message.AddError(2, porigpval.Name & "- DataType is not a Tin or Tin Layer")
                Exit Sub
            End If

            'get the value of the parameter
            porigpval = paramvalues.Element(3)
            gpVar = porigpval.Value
            '// check to see if we have to unpack
            Dim pGPVariable4 As IGPVariable = TryCast(gpVar, IGPVariable)
            If Not pGPVariable4 Is Nothing Then
                gpVar = m_GPUtils.UnpackGPValue(gpVar)
            End If
            '// now we have the variable.
            Dim outputName As String = gpVar.GetAsText
            Dim pSettings As IGeoProcessorSettings
            pSettings = CType(envMgr, IGeoProcessorSettings)
            ' An existing output is deleted with a warning when the environment allows
            ' overwriting; otherwise the run ends before any analysis.
            If m_GPUtils.Exists(gpVar) Then
                If pSettings.OverwriteOutput = True Then
                    message.AddWarning(outputName & "- Overwriting existing feature class")
                    m_GPUtils.Delete(gpVar)
                Else
                    message.AddError(2, outputName & "- Output feature class already exists")
                    Exit Sub
                End If
            End If

            'get the value of the parameter
            porigpval = paramvalues.Element(4)
            gpVar = porigpval.Value
            '// check to see if we have to unpack
            Dim pGPVariable5 As IGPVariable = TryCast(gpVar, IGPVariable)
            If Not pGPVariable5 Is Nothing Then
                gpVar = m_GPUtils.UnpackGPValue(gpVar)
            End If
            ' Only the field names travel on as text; the fields themselves are not opened here.
            Dim obsFieldName As String = gpVar.GetAsText


            'get the value of the parameter
            porigpval = paramvalues.Element(5)
            gpVar = porigpval.Value
            '// check to see if we have to unpack
            Dim pGPVariable6 As IGPVariable = TryCast(gpVar, IGPVariable)
            If Not pGPVariable6 Is Nothing Then
                gpVar = m_GPUtils.UnpackGPValue(gpVar)
            End If
            Dim tarFieldName As String = gpVar.GetAsText

            'get the value of the parameter
            porigpval = paramvalues.Element(6)
            gpVar = porigpval.Value
            '// check to see if we have to unpack
            Dim pGPVariable7 As IGPVariable = TryCast(gpVar, IGPVariable)
            If Not pGPVariable7 Is Nothing Then
                gpVar = m_GPUtils.UnpackGPValue(gpVar)
            End If

            Dim lpGpVar As IGPBoolean
            Dim outtargP As Boolean
            ' Cast without an emptiness check, so the unpacked value has to be a GPBoolean.
            lpGpVar = CType(gpVar, IGPBoolean)
            outtargP = lpGpVar.Value


            'get the value of the parameter
            porigpval = paramvalues.Element(7)
            gpVar = porigpval.Value
            '// check to see if we have to unpack
            Dim pGPVariable8 As IGPVariable = TryCast(gpVar, IGPVariable)
            If Not pGPVariable8 Is Nothing Then
                gpVar = m_GPUtils.UnpackGPValue(gpVar)
            End If

            Dim refractConst As Double
            ' Empty refractivity becomes 0.13; text such as "0.2" is converted by CDbl, which
            ' follows the current culture's decimal separator.
            If (gpVar.IsEmpty) Then
                refractConst = 0.13
            Else : refractConst = CDbl(gpVar.GetAsText)
            End If

            'get the value of the parameter
            porigpval = paramvalues.Element(8)
            gpVar = porigpval.Value
            '// check to see if we have to unpack
            If TypeOf gpVar Is IGPVariable Then
                ' TypeOf has the same effect as the TryCast checks used for the earlier
                ' parameters.
                gpVar = m_GPUtils.UnpackGPValue(gpVar)
            End If
            Dim refractfactor As Double
            If (gpVar.IsEmpty) Then
                ' Empty factor becomes 4/3, about 1.3333.
                refractfactor = 4 / 3
            Else : refractfactor = CDbl(gpVar.GetAsText)
            End If

            '// call the function
            Dim srcRef As String = String.Empty  'srcRef is an emty string for guide line creation


            '// Write to The Log File //
            LogFile.ET_WriteLogEntry("Debug Info", DisplayName, True)

            ' Returns the created feature class or Nothing; srcRef starts empty and is appended to
            ' the failure message below.
            pOutVishFC = WindowInterop.CoreEngine.VisibilityEsriTin(pinTin, pInPtsFC, pInTargetFC, outputName, obsFieldName, tarFieldName, _
                                                outtargP, refractConst, refractfactor, srcRef)

            ' Nothing from the engine is treated as failure, reported as an error of code 2 and
            ' logged before leaving.
            If pOutVishFC Is Nothing Then
                '// Post a warning message and exit this tool.
                message.AddError(2, "Failed to run the tool " & DisplayName & srcRef)
                LogFile.ET_WriteLogEntry("Error Message", "Exit Function", False)
                Exit Sub
            Else : LogFile.ET_WriteLogEntry("Returned", "Function completed extraction successfully.", True)
                LogFile.ET_WriteLogEntry("Exit Function", DisplayName, False)
            End If


        Catch
            ' Any exception ends the run with one error carrying Err.Description.
            message.AddError(2, DisplayName & " Failed - " & Err.Description)
        End Try
    End Sub

#End Region

End Class
