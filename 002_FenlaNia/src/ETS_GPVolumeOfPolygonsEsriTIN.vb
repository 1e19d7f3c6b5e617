' Defines a geoprocessing tool that takes a polygon feature layer and a TIN, and has a shared core
' engine build an output feature class from them through its VolumeOfPolygonsEsriTin routine, with
' an optional numeric field of the polygons and an optional base value. ParameterInfo builds five
' parameter definitions in a fixed order, and Validate and Execute read values by the same indices
' 0 to 4. Validate normalises input paths, checks the TIN value's type and, once an output path
' with a recognised postfix is given, packs an output schema made from a copy of the input fields
' plus four double fields. Execute decodes the values, handles an existing output according to the
' overwrite setting, calls the engine and logs the result.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ETS30_100
Imports App


''' <summary>
''' Exposes the tool to the geoprocessing framework through IGPFunction; the framework calls
''' ParameterInfo, Validate and Execute, and this class keeps no state between them other than the
''' three fields below.
''' </summary>
Public Class ETS_GPVolumeOfPolygonsEsriTIN
    Implements IGPFunction

#Region "Class - private member variables"
    ''' <summary>
    ''' Scratch value reused for every parameter in turn, in both Validate and Execute, not only for
    ''' the polygon input; after either method it holds whichever parameter was handled last.
    ''' </summary>
    Private inParamPolygon As IGPValue
    ''' <summary>
    ''' Parameter definitions cached on the first Validate call and reused after that; Execute
    ''' declares its own local of the same name and does not use this field.
    ''' </summary>
    Private paramArr As IArray
    ''' <summary>
    ''' Created once in the constructor and shared by Validate and Execute for unpacking, decoding,
    ''' existence checks and packing values.
    ''' </summary>
    Private gpUtils As IGPUtilities
#End Region

#Region "Class - constructors"
    Public Sub New()
        ' Instantiate my local IGPUtilities class member for the major overload functions like .DecodeFeatureLayer
        gpUtils = New GPUtilities
    End Sub
#End Region

#Region "IGPFunction interface implementations"

    Private ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return StringTable.GetString(40226)
        End Get
    End Property
    Private ReadOnly Property FullName() As IName Implements IGPFunction.FullName
        Get
            Return CType(NameFactory.bd(43), IName)
        End Get
    End Property
    Private ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            ' Return the help file context ID to access a specific topic in the help file
            HelpContext = 5020
        End Get
    End Property
    Private ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The table string is appended directly to the application directory with no separator
            ' added between them.
            Return My.Application.Info.DirectoryPath & StringTable.GetString(28457)
        End Get
    End Property
    Private ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            ' Return the name of the XML file with the function's metadata.
            Return StringTable.GetString(40285)
        End Get
    End Property
    Private ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Return StringTable.GetString(4496)
        End Get
    End Property
    Private ReadOnly Property DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            ' No custom dialog class is supplied for this tool.
            Return Nothing
        End Get
    End Property
    Private Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function
    ''' <summary>
    ''' Reports the tool as licensed only when the generator form's IsLicensed call returns True;
    ''' any other result gives False.
    ''' </summary>
    Private Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ' The generator form is a shared object created here on first use, so the licence check
        ' works even before anything else has set it up.
        If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New STE_GenFRClass
        ' Return true if at least one of the toolboxes is licensed
        Dim sOptStr As String = String.Empty
        ' Both strings start empty and are only handed to the licence check; their contents are
        ' not read afterwards.
        Dim sIdentLicz As String = String.Empty
        If WindowInterop.GeneratorForm.IsLicensed(sOptStr, sIdentLicz) = True Then Return True

        Return False
    End Function
    Private ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            ' Builds the five parameters in the order Validate and Execute depend on: 0 polygon
            ' layer, 1 TIN, 2 output feature class, 3 optional field, 4 optional double.
            Dim outArr As IArray
            Dim InParam As IGPParameterEdit
            Dim domainFC As IGPFeatureClassDomain
            Dim pUID As New ESRI.ArcGIS.esriSystem.UID
            Dim outFlds As IGPFieldDomain
            Try

                ' The optional field parameter requires a specific Control ID to work properly
                pUID.Value = StringTable.GetString(31016)
                outArr = New ESRI.ArcGIS.esriSystem.Array

                InParam = New GPParameter
                domainFC = New GPFeatureClassDomain
                ' Restricts the first parameter to polygon geometry, so line and point layers are
                ' rejected before Validate runs.
                domainFC.AddType(esriGeometryType.esriGeometryPolygon)
                InParam.DataType = New GPFeatureLayerType
                InParam.Domain = domainFC
                InParam.Value = New GPFeatureLayer
                InParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                InParam.DisplayName = StringTable.GetString(29521)
                InParam.Name = StringTable.GetString(29548)
                InParam.Enabled = True
                InParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                outArr.Add(InParam)

                '   in_tin             TIN layer
                InParam = New GPParameter
                Dim vTINFileDS = New DETinType
                InParam.DataType = vTINFileDS
                InParam.DataType = New GPTinLayerType
                InParam.Value = New DETin
                InParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                InParam.DisplayName = StringTable.GetString(28531)
                InParam.Enabled = True
                InParam.Name = StringTable.GetString(28550)
                InParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                outArr.Add(InParam)

                ' out_polygons_feature_class        Global Feature Class Type
                InParam = New GPParameter
                ' The output is declared as a feature class data element, which is what Validate
                ' later clones and fills with a schema.
                InParam.DataType = New DEFeatureClassType
                InParam.Value = New DEFeatureClass
                InParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                InParam.DisplayName = StringTable.GetString(28569)
                InParam.Enabled = True
                InParam.Name = StringTable.GetString(28610)
                InParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                outArr.Add(InParam)

                InParam = New GPParameter
                InParam.DataType = New FieldType
                outFlds = New GPFieldDomain
                ' Restricts the optional field to the four numeric types, so text and date fields
                ' of the polygon layer cannot be chosen.
                outFlds.AddType(esriFieldType.esriFieldTypeSmallInteger)
                outFlds.AddType(esriFieldType.esriFieldTypeInteger)
                outFlds.AddType(esriFieldType.esriFieldTypeSingle)
                outFlds.AddType(esriFieldType.esriFieldTypeDouble)
                InParam.Domain = outFlds
                InParam.Value = New Field
                InParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                InParam.DisplayName = StringTable.GetString(37679)
                InParam.Enabled = True
                ' The dependency uses string 29548, the same name given to parameter 0, so the
                ' field choices come from the selected polygon layer.
                InParam.AddDependency(StringTable.GetString(29548))
                InParam.Name = StringTable.GetString(37702)
                InParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                ' Uses the control ID set at the top of this property; the existing note says the
                ' field parameter needs it to work.
                InParam.ControlCLSID = pUID

                outArr.Add(InParam)

                ' Initial surface value
                InParam = New GPParameter
                InParam.DataType = New GPDoubleType
                InParam.Value = New GPDouble
                InParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                InParam.DisplayName = StringTable.GetString(38755)
                InParam.Enabled = True
                InParam.Name = StringTable.GetString(37864)
                ' Left optional; when empty, Execute uses 0 as the base value.
                InParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                outArr.Add(InParam)

                Return outArr
            Catch

                ' Any failure while building the list gives Nothing instead of a partial array, so
                ' Validate leaves its cached definitions unset and builds them again on its next
                ' call.
                Return Nothing
            End Try

        End Get
    End Property
    ''' <summary>
    ''' Runs the framework's standard type checks first and then adds tool-specific checks for
    ''' parameters 0 to 2; parameters 3 and 4 only receive the standard checks.
    ''' </summary>
    Private Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim iPar As Integer
        Dim pFeatClass As IFeatureClass = Nothing
        Dim pGPMsg As IGPMessage
        Dim pGPMsgs As IGPMessages = New GPMessages
        Dim pParam, pInParam As IGPParameter
        Dim sSource, sParName, sPostfix, sZType As String

        Try
            ' Definitions are built once and kept, since the loop below indexes them in parallel
            ' with paramvalues.
            If paramArr Is Nothing Then paramArr = ParameterInfo

            ' Let the utilities class internally validate for the correct parameter data types
            pGPMsgs = gpUtils.InternalValidate(paramArr, paramvalues, updateValues, True, envMgr)

            ' Index iPar addresses the definition, the user value and the message of one
            ' parameter, so all three arrays must share the order set by ParameterInfo.
            For iPar = 0 To paramArr.Count - 1     ' Loop thru parameters
                pParam = paramArr.Element(iPar)        ' Element 0 parameter definitions
                pInParam = paramvalues.Element(iPar)   ' Element 1 parameter user entries
                inParamPolygon = gpUtils.UnpackGPValue(pInParam)
                pGPMsg = pGPMsgs.GetMessage(iPar)     ' Element 2 output message

                ' Value required for the parameter.
                If inParamPolygon.IsEmpty = False Then

                    Select Case iPar
                        Case 0

                            If gpUtils.Exists(inParamPolygon) Then
                                sSource = inParamPolygon.GetAsText
                                ' A path holding this token is brought to the form the tools open
                                ' before being written back into the value.
                                If sSource.Contains(StringTable.GetString(28454)) = True Then
                                    sSource = FileTypeResolver.ETG_ConvertPathToETSFormat(sSource)
                                    pGPMsg = inParamPolygon.SetAsText(sSource)
                                End If

                                ' Only decodes the layer when it exists; a missing layer is left
                                ' to the message from the standard checks.
                                gpUtils.DecodeFeatureLayer(inParamPolygon, pFeatClass, Nothing)
                            End If

                        Case 1
                            If gpUtils.Exists(inParamPolygon) Then
                                sSource = inParamPolygon.GetAsText
                                If sSource.Contains(StringTable.GetString(28454)) = True Then
                                    sSource = FileTypeResolver.ETG_ConvertPathToETSFormat(sSource)
                                    pGPMsg = inParamPolygon.SetAsText(sSource)
                                End If

                                sZType = inParamPolygon.DataType.Name
                                ' Accepted when the type name equals either of the two table
                                ' strings; any other type replaces this parameter's message with
                                ' an error. Execute branches on the same two strings.
                                If sZType = StringTable.GetString(28783) Or sZType = StringTable.GetString(28804) Then
                                Else
                                    pGPMsgs.ReplaceError(iPar, 2, pParam.Name & StringTable.GetString(28815))
                                End If
                            End If

                        ' The output path is brought to the same form as the inputs before its
                        ' postfix is split off.
                        Case 2              ' out_feature_class
                            ' Unlike parameters 0 and 1, the output is not required to exist,
                            ' because it names the feature class about to be created.
                            sSource = inParamPolygon.GetAsText
                            If sSource.Contains(StringTable.GetString(28454)) = True Then sSource = FileTypeResolver.ETG_ConvertPathToETSFormat(sSource)
                            sPostfix = FileTypeResolver.ETG_GetFileType(sSource)
                            ' An empty postfix skips the whole schema step, so no output schema is
                            ' packed until a recognised path is given.
                            If sPostfix <> String.Empty Then     ' No check needed
                                Dim pInputDE As IGPValue = gpUtils.UnpackGPValue(paramvalues.Element(0))
                                ' Without an input layer there is no schema to copy, so the output
                                ' value is left unchanged this round.
                                If pInputDE.IsEmpty() Then Continue For
                                Dim inDETable As IDETable = gpUtils.DecodeDETable(pInputDE)
                                '  C a s t   t o  ==IDEFeatureClass==
                                Dim pInput_DEFeatureClass As IDEFeatureClass = inDETable
                                '  C a s t   t o   ==IDEFields==
                                Dim pInDEFields As IFieldsEdit = inDETable.Fields
                                '  G e t   a   C o p y   F I E L D   P R O P E R T Y ( ies ) ==IDEFields==
                                Dim pInDEFields_Copy As IFieldsEdit = CType(pInDEFields, IClone).Clone

                                Dim pOutputFields As IFields = Nothing
                                ' The postfix picks which generator builds the output fields; an
                                ' unrecognised postfix replaces the output message with an error.
                                Select Case sPostfix
                                    Case StringTable.GetString(27872)
                                        pOutputFields = FileTypeResolver.GenVolField(pInDEFields_Copy)
                                    Case StringTable.GetString(27891)
                                        pOutputFields = FileTypeResolver.GenAreaField(pInDEFields_Copy)
                                    Case Else
                                        pGPMsgs.ReplaceError(iPar, 2, pParam.DisplayName & StringTable.GetString(30458))
                                        ' Exit For also ends the parameter loop, so the remaining
                                        ' parameters get no further tool checks on this pass.
                                        Exit For
                                End Select
                                ' If the chosen generator returns Nothing, the plain copy of the
                                ' input fields is kept.
                                If Not pOutputFields Is Nothing Then pInDEFields_Copy = pOutputFields
                                '  Add Z range fields
                                Dim pFldEd As IFieldEdit
                                ' FindField returns -1 when the name is absent, so each of the
                                ' four fields is added only once; for example, if the input
                                ' already has field 40352, only the other three are added, and
                                ' running Validate again adds none.
                                Dim lIndex As Long = pInDEFields_Copy.FindField(StringTable.GetString(40352))
                                If lIndex = -1 Then
                                    pFldEd = New Field
                                    pFldEd.Name = StringTable.GetString(40352)
                                    pFldEd.Type = esriFieldType.esriFieldTypeDouble
                                    pInDEFields_Copy.AddField(pFldEd)
                                End If
                                lIndex = pInDEFields_Copy.FindField(StringTable.GetString(40371))
                                If lIndex = -1 Then
                                    pFldEd = New Field
                                    pFldEd.Name = StringTable.GetString(40371)
                                    pFldEd.Type = esriFieldType.esriFieldTypeDouble
                                    pInDEFields_Copy.AddField(pFldEd)
                                End If
                                lIndex = pInDEFields_Copy.FindField(StringTable.GetString(38895))
                                If lIndex = -1 Then
                                    pFldEd = New Field
                                    pFldEd.Name = StringTable.GetString(38895)
                                    pFldEd.Type = esriFieldType.esriFieldTypeDouble
                                    pInDEFields_Copy.AddField(pFldEd)
                                End If
                                lIndex = pInDEFields_Copy.FindField(StringTable.GetString(31375))
                                If lIndex = -1 Then
                                    pFldEd = New Field
                                    pFldEd.Name = StringTable.GetString(31375)
                                    pFldEd.Type = esriFieldType.esriFieldTypeDouble
                                    pInDEFields_Copy.AddField(pFldEd)
                                End If
                                '   M a k e   a   n e w   V a l u e   f o r   O U T P U T
                                Dim pCopyInput As IClone = inParamPolygon
                                ' Works on a clone of the user's output value, so the original is
                                ' only replaced when the finished element is packed back in.
                                Dim pOutputDE As IGPValue = pCopyInput.Clone()
                                Dim pOutput_DEFeatureClass As IDEFeatureClass = pOutputDE
                                ' The output takes the input's shape type, so it is created as a
                                ' polygon feature class like the input.
                                pOutput_DEFeatureClass.ShapeType = pInput_DEFeatureClass.ShapeType
                                inDETable = pOutput_DEFeatureClass
                                inDETable.Fields = pInDEFields_Copy
                                pOutputDE = inDETable
                                ' Writes the finished output element back into parameter 2, so its
                                ' schema, with the copied and added fields, is part of the output
                                ' value.
                                gpUtils.PackGPValue(pOutputDE, pInParam)
                            End If
                    End Select
                End If
            Next

            Return pGPMsgs

        Catch ex As Exception
            ' Err.Description holds the message of the caught exception; the error is added to the
            ' messages from the standard checks, which are still returned.
            pGPMsgs.AddError(2, StringTable.GetString(28942) & Err.Description & StringTable.GetString(28949))
            Return pGPMsgs
        End Try
    End Function
    ''' <summary>
    ''' Decodes the five parameter values in the order ParameterInfo defines, passes them to the
    ''' core engine and reports failure through message; every error path returns early without
    ''' throwing.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute

        Dim pFeatClass1 As IFeatureClass = Nothing
        Dim pOutputFC As IFeatureClass
        Dim pTin As ITin = Nothing
        Dim pParam As IGPParameter
        Dim sOutFC, sZField, sOutTypeField As String
        Dim fSrcVal As Double

        Try
            ' The core engine is a shared object created on first use and kept for later runs.
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass

            Dim paramArr As IArray = paramvalues
            ' Get the Input layer

            pParam = paramArr.Element(0)
            inParamPolygon = pParam.Value

            ' Get the Input GFC
            ' get the data element from the value table
            If TypeOf inParamPolygon Is IGPVariable Then inParamPolygon = gpUtils.UnpackGPValue(inParamPolygon)

            Call gpUtils.DecodeFeatureLayer(inParamPolygon, pFeatClass1, Nothing)
            '  Get the Input DTM/TIN Layer.
            pParam = paramArr.Element(1)
            inParamPolygon = pParam.Value
            If TypeOf inParamPolygon Is IGPVariable Then inParamPolygon = gpUtils.UnpackGPValue(inParamPolygon)
            ' A dataset type is opened only when it exists. A layer type is decoded and its
            ' dataset is taken. Anything else adds an error and the run stops.
            If inParamPolygon.DataType.Name = StringTable.GetString(28804) Then ' EsriTIN
                If gpUtils.Exists(inParamPolygon) Then
                    pTin = gpUtils.OpenDataset(inParamPolygon)
                Else
                    message.AddError(2, pParam.Name & StringTable.GetString(29011))
                    Exit Sub
                End If
            ElseIf inParamPolygon.DataType.Name = StringTable.GetString(28783) Then  ' TIN
                ' This branch does not check existence; the TIN comes from the decoded layer's
                ' dataset.
                Dim pTinLy As ITinLayer = gpUtils.DecodeLayer(inParamPolygon)
                pTin = pTinLy.Dataset
            Else
                message.AddError(2, pParam.Name & StringTable.GetString(29011))
                Exit Sub
            End If
            '  Get the Output 
            ' get the data element from the value table
            pParam = paramArr.Element(2)
            inParamPolygon = pParam.Value
            If TypeOf inParamPolygon Is IGPVariable Then inParamPolygon = gpUtils.UnpackGPValue(inParamPolygon)
            ' Get the Output SHP or GDB
            sOutFC = inParamPolygon.GetAsText
            ' The environment manager is read as processor settings to get the overwrite flag.
            Dim gpEnvMgr As IGeoProcessorSettings = envMgr
            If gpUtils.Exists(inParamPolygon) = True Then
                If gpEnvMgr.OverwriteOutput = True Then
                    message.AddWarning(sOutFC & StringTable.GetString(29070))
                    ' With overwrite on, the existing output is deleted before the engine runs, so
                    ' the engine always writes to a free path; with it off, the run stops with an
                    ' error.
                    gpUtils.Delete(inParamPolygon)
                Else
                    message.AddError(2, sOutFC & StringTable.GetString(29133))
                    Exit Sub
                End If

            End If

            ' Input Z field
            pParam = paramArr.Element(3)
            inParamPolygon = pParam.Value
            If TypeOf inParamPolygon Is IGPVariable Then inParamPolygon = gpUtils.UnpackGPValue(inParamPolygon)
            ' The field name is passed to the engine as text whether or not the optional parameter
            ' was set.
            sZField = inParamPolygon.GetAsText
            ' Input fSrcVal
            pParam = paramArr.Element(4)
            inParamPolygon = pParam.Value
            If TypeOf inParamPolygon Is IGPVariable Then inParamPolygon = gpUtils.UnpackGPValue(inParamPolygon)

            If inParamPolygon.IsEmpty = True Then
                fSrcVal = 0
            Else
                ' The text is converted implicitly to Double; text that cannot be converted throws
                ' and is reported by the catch at the end.
                fSrcVal = inParamPolygon.GetAsText
            End If

            ' Starts empty and is appended to the failure message below, so the message shows only
            ' whatever text the engine call leaves in it.
            sOutTypeField = String.Empty

            Call LogFile.ET_WriteLogEntry(StringTable.GetString(29319), DisplayName, True)
            ' The engine builds the output at sOutFC; a Nothing result is the only failure signal
            ' checked here.
            pOutputFC = WindowInterop.CoreEngine.VolumeOfPolygonsEsriTin(pFeatClass1, pTin, sOutFC, fSrcVal, sZField, sOutTypeField)

            If pOutputFC Is Nothing Then
                message.AddError(2, StringTable.GetString(29330) & DisplayName & sOutTypeField)
                ' Both the failure path and the success path end with the same closing log entry,
                ' so the log shows one start entry and one end entry per run.
                Call LogFile.ET_WriteLogEntry(StringTable.GetString(29365), DisplayName, True)
                Call LogFile.ET_WriteLogEntry(StringTable.GetString(29376), StringTable.GetString(29445), False)
                Exit Sub
            End If

            Call LogFile.ET_WriteLogEntry(StringTable.GetString(29448), DisplayName, True)
            Call LogFile.ET_WriteLogEntry(StringTable.GetString(29376), StringTable.GetString(29445), False)

        Catch
            ' Reports unexpected exceptions, including conversion and decoding failures above, as
            ' a single error that includes the tool's display name.
            message.AddError(2, DisplayName & StringTable.GetString(30517) & Err.Description)
        End Try

    End Sub
#End Region

End Class
