' Implements a geoprocessing tool that takes a TIN, given either as a TIN dataset or as a TIN
' layer, and has the shared core engine turn it into a polygon feature class with lighting inputs.
' ParameterInfo defines four parameters by position, which are the input TIN, the output feature
' class, the azimuth and the vertical angle. Validate and Execute both read the parameters by
' these same indexes. Validate checks the input type and stamps a fixed nine-field polygon schema
' onto the output value. Execute resolves the TIN, clears or refuses an existing output, applies
' defaults of 315 and 45 to the lighting values, and calls EsriTIN2TIN while writing log entries.
Imports System
Imports System.IO
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ETS30_100
Imports App

''' <summary>
''' Holds no conversion logic of its own; each IGPFunction member either returns resource text or
''' forwards to GPUtilities and the shared WindowInterop objects.
''' </summary>
Public Class ETS_GPEsriTINToPolygonZ
    Implements IGPFunction
    ''' <summary>
    ''' Scratch value that Validate and Execute both reuse, reassigned for each parameter they read,
    ''' so it carries no meaning between calls.
    ''' </summary>
    Private pGPval As IGPValue
    ''' <summary>
    ''' Cached parameter definitions, built on the first Validate and then compared by index against
    ''' the incoming values.
    ''' </summary>
    Private pParamArray As IArray
    ''' <summary>
    ''' Created once in the constructor and used for validation, unpacking, existence checks,
    ''' opening, decoding and deleting.
    ''' </summary>
    Private pGPUtil As GPUtilities

    Sub New()
        pGPUtil = New GPUtilities
    End Sub

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return My.Resources.GPT_ESRITinToPolygonZLongName
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(NameFactory.bd(1), IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 6140
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The directory path and the resource name are joined with no separator, so the
            ' resource text must begin with its own path separator.
            Return My.Application.Info.DirectoryPath & My.Resources.GPT_ESRITinToPolygonZHelpFileName
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return My.Resources.GPT_ESRITinToPolygonZMetaFile
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return My.Resources.GPT_ESRITinToPolygonZName
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing supplies no custom dialog class for the tool.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        'don't think we need a render
        Return Nothing
    End Function

    ''' <summary>
    ''' Licensing is delegated to the shared generator form, which is created here on first use and
    ''' then reused by later calls.
    ''' </summary>
    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Return true if everything is OK, false otherwise.
        If WindowInterop.GeneratorForm Is Nothing Then
            WindowInterop.GeneratorForm = New STE_GenFRClass
        End If
        Dim reason As String = String.Empty
        Dim messageText As String = String.Empty
        ' The reason and message text are discarded; only the Boolean result decides the tool's
        ' license state.
        Dim bRes As Boolean = WindowInterop.GeneratorForm.IsLicensed(reason, messageText)
        If bRes = False Then
            GoTo NoRun
        End If
        Return True
' Reached only through the GoTo when the generator form reports the tool as not licensed.
NoRun:
        Return False
    End Function

    ''' <summary>
    ''' The order in which parameters are added fixes their indexes: 0 is the TIN, 1 is the output,
    ''' 2 is the azimuth and 3 is the vertical angle. Validate's Select Case and Execute's Element
    ''' calls depend on this order, so a reorder here must be matched in both places.
    ''' </summary>
    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                'Create the array.
                Dim pParameterArray As IArray = New ESRI.ArcGIS.esriSystem.Array
                'Define input data type for TIN layer 
                Dim pinTIN As IGPParameterEdit = New GPParameter

                pinTIN.DataType = CType(New DETinTypeClass, IGPDataType)
                pinTIN.DataType = CType(New GPTinLayerTypeClass, IGPDataType)

                ' An empty dataset-element value is given so that the framework has a typed
                ' placeholder before the user picks a TIN.
                pinTIN.Value = CType(New DETinClass, IGPValue)
                pinTIN.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pinTIN.DisplayName = My.Resources.GPT_ESRITinToPolygonZIn
                pinTIN.Enabled = True
                pinTIN.Name = My.Resources.GPT_ESRITinToPolygonZIn
                pinTIN.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParameterArray.Add(pinTIN)

                'Define output feature class
                Dim poutFile As IGPParameterEdit = New GPParameter
                poutFile.DataType = CType(New DEFeatureClassType, IGPDataType)
                poutFile.Value = CType(New DEFeatureClass, IGPValue)
                poutFile.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                poutFile.DisplayName = My.Resources.GPT_ESRITinToPolygonZOutFC
                poutFile.Enabled = True
                poutFile.Name = My.Resources.GPT_ESRITinToPolygonZOutFC
                poutFile.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                ' The output is an empty feature-class element; Validate later fills in its shape
                ' type and fields.
                pParameterArray.Add(poutFile)

                'lighting arguments
                Dim pAzimuth As IGPParameterEdit = New GPParameter
                pAzimuth.DataType = CType(New GPDoubleType, IGPDataType)
                pAzimuth.Value = CType(New GPDouble, IGPValue)
                pAzimuth.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pAzimuth.DisplayName = My.Resources.EnumRasTextAzimuth
                pAzimuth.Enabled = True
                pAzimuth.Name = My.Resources.EnumRasTextAzimuth
                pAzimuth.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                ' AllowEmpty lets the optional azimuth be left blank, in which case Execute
                ' substitutes 315 degrees.
                Dim pdomAzimuth As IGPNumericDomain = New GPNumericDomain
                pdomAzimuth.AllowEmpty = True
                pdomAzimuth.LowLimit = 0.0#
                pdomAzimuth.LowLimitInclusive = True
                ' Both ends of the domain are inclusive, so 0 and 360 are both accepted.
                pdomAzimuth.SetHighLimit(True, 360.0#)
                pAzimuth.Domain = CType(pdomAzimuth, IGPDomain)
                pParameterArray.Add(pAzimuth)

                Dim pAngleHorizontal As IGPParameterEdit = New GPParameter
                pAngleHorizontal.DataType = CType(New GPDoubleType, IGPDataType)
                pAngleHorizontal.Value = CType(New GPDouble, IGPValue)
                pAngleHorizontal.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pAngleHorizontal.DisplayName = My.Resources.EnumRasTextAngHorizontal
                pAngleHorizontal.Enabled = True
                pAngleHorizontal.Name = My.Resources.EnumRasTextAngHorizontal
                pAngleHorizontal.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                Dim pdomAngHorizontal As IGPNumericDomain = New GPNumericDomain
                pdomAngHorizontal.AllowEmpty = True
                pdomAngHorizontal.LowLimit = 0.0#
                pdomAngHorizontal.LowLimitInclusive = True
                ' The vertical angle is limited to 0 through 90 inclusive, and an empty value
                ' falls back to 45 in Execute.
                pdomAngHorizontal.SetHighLimit(True, 90.0#)
                pAngleHorizontal.Domain = CType(pdomAngHorizontal, IGPDomain)
                pParameterArray.Add(pAngleHorizontal)

                'return 
                Return pParameterArray

            Catch
                ' Any failure while building the definitions yields Nothing instead of a partial
                ' array.
                Return Nothing

            End Try

        End Get

    End Property

    ''' <summary>
    ''' Runs the framework's internal validation first and then adds tool-specific checks on top of
    ''' that message set, which holds one message per parameter index.
    ''' </summary>
    Private Function IGPFunction_Validate(paramvalues As ESRI.ArcGIS.esriSystem.IArray, updateValues As Boolean, envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim i As Integer
        Dim dName As String
        Dim sExt As String
        Dim pOutfc As IFeatureClass = Nothing
        Dim pFlda As IFieldEdit
        Dim pFldsedit As IFieldsEdit
        Dim pFldIndex As Long
        Dim pGPMessage As IGPMessage
        Dim pgpmessages As IGPMessages = New GPMessages
        Dim pgpParam1, pgpParam2 As IGPParameter
        Dim sPrjFile As String = String.Empty

        Try
            'ensure that parameter variables have the same data type
            If pParamArray Is Nothing Then pParamArray = Me.IGPFunction_ParameterInfo
            ' The same message set is returned at the end, and the code below can replace entries
            ' by parameter index.
            pgpmessages = pGPUtil.InternalValidate(pParamArray, paramvalues, updateValues, True, envMgr)
            For i = 0 To pParamArray.Count - 1
                pgpParam1 = CType(pParamArray.Element(i), IGPParameter)
                pgpParam2 = CType(paramvalues.Element(i), IGPParameter)
                pGPval = pGPUtil.UnpackGPValue(pgpParam2)
                ' The message fetched here is not used further in the loop; errors are written
                ' through pgpmessages directly.
                pGPMessage = pgpmessages.GetMessage(i)

                ' Empty parameters get no extra checks, so an unset optional lighting value passes
                ' straight through.
                If Not pGPval.IsEmpty() Then
                    Select Case i
                        '******************  Input TIN Data  ******************
                        Case Is = 0
                            ' A value that does not exist is left to InternalValidate's own
                            ' messages.
                            If Not pGPUtil.Exists(pGPval) Then Exit Select
                            dName = pGPval.GetAsText()
                            ' For text containing a semicolon, the result of GetFirstName is
                            ' written back into the value, so only that one name goes on to the
                            ' type check.
                            If dName.Contains(";") Then
                                dName = FileTypeResolver.GetFirstName(dName)
                                Dim pGPMessagetmp As IGPMessage = pGPval.SetAsText(dName)
                            End If
                            Dim gg As Boolean
                            ' Only the two resource type names for a TIN layer and a TIN dataset
                            ' are accepted, and Execute branches on exactly these two names.
                            gg = (pGPval.DataType.Name = My.Resources.GPT_ESRITinLayerType) Or (pGPval.DataType.Name = My.Resources.GPT_ESRITinDataSetType)
                            If gg Then
                                'ok 
                            Else
                                ' Overwrites the parameter's message with an error that joins the
                                ' parameter name and the invalid-data text.
                                pgpmessages.ReplaceError(i, 2, pgpParam1.Name & My.Resources.msgInvalidData)
                            End If

                            '****************** Output FC Data  ******************
                        Case Is = 1
                            ' The output path goes through the same semicolon reduction, but here
                            ' it is not written back into the value.
                            dName = pGPval.GetAsText()
                            If dName.Contains(";") Then
                                dName = FileTypeResolver.GetFirstName(dName)
                            End If
                            ' If no file type can be derived from the name, the schema is left
                            ' unset for now and validation goes on.
                            sExt = FileTypeResolver.ETG_GetFileType(dName)
                            If sExt = String.Empty Then Exit Select
                            pFldsedit = Nothing
                            ' A fresh, empty field collection is built on every validation pass,
                            ' so it never keeps fields from an earlier call.
                            Dim pFieldsNEW As Fields = New Fields
                            Dim pfldsnew As IFields
                            pfldsnew = pFieldsNEW
                            If Not pfldsnew Is Nothing Then pFldsedit = CType(pFieldsNEW, IFieldsEdit)

                            'add fields Object ID
                            pFldIndex = pFldsedit.FindField(My.Resources.pObjectGrID)
                            ' On the new empty collection FindField returns -1, so each guarded
                            ' block adds its field; the guards only matter if a field name repeats
                            ' across resources. The resulting order is one integer field followed
                            ' by eight double fields, ending with the angle.
                            If pFldIndex = -1 Then
                                pFlda = New ESRI.ArcGIS.Geodatabase.Field
                                pFlda.Name = My.Resources.pObjectGrID
                                pFlda.Type = esriFieldType.esriFieldTypeInteger
                                pFldsedit.AddField(pFlda)
                            End If
                            'add fields PolyArea
                            pFldIndex = pFldsedit.FindField(My.Resources.pPolyArea)
                            If pFldIndex = -1 Then
                                pFlda = New ESRI.ArcGIS.Geodatabase.Field
                                pFlda.Name = My.Resources.pPolyArea
                                pFlda.Type = esriFieldType.esriFieldTypeDouble
                                pFldsedit.AddField(pFlda)
                            End If
                            'add fields Vrt Exa for Geometry
                            pFldIndex = pFldsedit.FindField(My.Resources.pVRTEX_X)
                            If pFldIndex = -1 Then
                                pFlda = New ESRI.ArcGIS.Geodatabase.Field
                                pFlda.Name = My.Resources.pVRTEX_X
                                pFlda.Type = esriFieldType.esriFieldTypeDouble
                                pFldsedit.AddField(pFlda)
                            End If

                            'add fields Vrt Exa for Geometry
                            pFldIndex = pFldsedit.FindField(My.Resources.pVRTEX_Y)
                            If pFldIndex = -1 Then
                                pFlda = New ESRI.ArcGIS.Geodatabase.Field
                                pFlda.Name = My.Resources.pVRTEX_Y
                                pFlda.Type = esriFieldType.esriFieldTypeDouble
                                pFldsedit.AddField(pFlda)
                            End If

                            'add fields  Vrt Z
                            pFldIndex = pFldsedit.FindField(My.Resources.pVRTEX_Z)
                            If pFldIndex = -1 Then
                                pFlda = New ESRI.ArcGIS.Geodatabase.Field
                                pFlda.Name = My.Resources.pVRTEX_Z
                                pFlda.Type = esriFieldType.esriFieldTypeDouble
                                pFldsedit.AddField(pFlda)
                            End If

                            'add fields NormaL Z for Point Z 
                            pFldIndex = pFldsedit.FindField(My.Resources.pNORMAL_X)
                            If pFldIndex = -1 Then
                                pFlda = New ESRI.ArcGIS.Geodatabase.Field
                                pFlda.Name = My.Resources.pNORMAL_X
                                pFlda.Type = esriFieldType.esriFieldTypeDouble
                                pFldsedit.AddField(pFlda)
                            End If

                            'add fields NormaL Z for Point Z
                            pFldIndex = pFldsedit.FindField(My.Resources.pNORMAL_Y)
                            If pFldIndex = -1 Then
                                pFlda = New ESRI.ArcGIS.Geodatabase.Field
                                pFlda.Name = My.Resources.pNORMAL_Y
                                pFlda.Type = esriFieldType.esriFieldTypeDouble
                                pFldsedit.AddField(pFlda)
                            End If

                            'add fields NormaL Z for Point Z
                            pFldIndex = pFldsedit.FindField(My.Resources.pNORMAL_Z)
                            If pFldIndex = -1 Then
                                pFlda = New ESRI.ArcGIS.Geodatabase.Field
                                pFlda.Name = My.Resources.pNORMAL_Z
                                pFlda.Type = esriFieldType.esriFieldTypeDouble
                                pFldsedit.AddField(pFlda)
                            End If


                            'add fields for Polygon Z angle 
                            pFldIndex = pFldsedit.FindField(My.Resources.pPolyAngle)
                            If pFldIndex = -1 Then
                                pFlda = New ESRI.ArcGIS.Geodatabase.Field
                                pFlda.Name = My.Resources.pPolyAngle
                                pFlda.Type = esriFieldType.esriFieldTypeDouble
                                pFldsedit.AddField(pFlda)
                            End If

                            ' ClassStr Class Name in String Format
                            Dim dcpy As IClone = pGPval
                            ' The value is cloned so that the schema edits do not change the
                            ' element the user supplied; the clone is then packed back into the
                            ' parameter.
                            Dim dcpy1 As IGPValue = dcpy.Clone
                            Dim pGPFCls As IDEFeatureClass = CType(dcpy1, IDEFeatureClass)
                            ' Forces the output geometry to polygon, regardless of what the value
                            ' held before.
                            pGPFCls.ShapeType = esriGeometryType.esriGeometryPolygon
                            Dim pGPTble As IDETable = pGPFCls
                            ' Attaches the nine-field schema, which lets the framework and later
                            ' tools see the output's fields before Execute runs.
                            pGPTble.Fields = pFldsedit
                            dcpy1 = pGPTble
                            ' Writing the edited clone back into paramvalues is what makes the new
                            ' schema visible outside this call.
                            pGPUtil.PackGPValue(dcpy1, pgpParam2)
                            '*********************** for Lighting *****************
                        Case Is = 2
                        ' Azimuth and angle rely entirely on the numeric domains checked by
                        ' InternalValidate.
                        Case Is = 3
                    End Select
                End If
            Next
            Return pgpmessages
        Catch ex As Exception
            ' Any exception becomes a single error message built around Err.Description, and the
            ' messages gathered so far are still returned.
            pgpmessages.AddError(2, My.Resources.ValidateErrorString & Err.Description & My.Resources.ValidateErrorString2)
            Return pgpmessages
        End Try
    End Function

    ''' <summary>
    ''' Works through the steps in a fixed order, and each failing step reports an error and leaves
    ''' early. The steps are: start the core engine, resolve the input TIN, handle an existing
    ''' output, read the lighting values, log the start, then convert and log the result.
    ''' </summary>
    Private Sub IGPFunction_Execute(paramvalues As ESRI.ArcGIS.esriSystem.IArray, trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim vBound, azim As Double
        Dim pOutfc As IFeatureClass = Nothing
        Dim pinTIN As ITin
        Dim pgpPar1 As IGPParameter
        ' The two resource strings are joined into the class string that EsriTIN2TIN receives.
        Dim sclsStr As String = My.Resources.CVT_EsriTIN_TO_ESRIFEATURES & My.Resources.CVT_CLASS_FEATURESET_Z

        Try
            'Load  Core ETS function (service)///////////////////////////////////////////////
            If WindowInterop.CoreEngine Is Nothing Then
                ' The core engine is shared through WindowInterop and created only if nothing has
                ' created it yet.
                WindowInterop.CoreEngine = New ETS_CoreClass
            End If
            'Input Tin Layer Name 
            pgpPar1 = paramvalues.Element(0)
            pGPval = pgpPar1.Value
            ' A model variable is unpacked so that the type name checked below belongs to the real
            ' value.
            If TypeOf pGPval Is IGPVariable Then pGPval = pGPUtil.UnpackGPValue(pGPval)
            ' A dataset value is opened from its path, and a layer value is decoded to reach its
            ' surface; a missing dataset or any other type gets an error message and the tool
            ' stops.
            If pGPval.DataType.Name = My.Resources.GPT_ESRITinDataSetType Then 'this has teh Tin path name 
                If pGPUtil.Exists(pGPval) Then
                    Dim EsriTin As IDataset = pGPUtil.OpenDataset(pGPval)
                    pinTIN = CType(EsriTin, ITin)
                Else
                    message.AddError(2, pgpPar1.Name & My.Resources.BadInputData1)
                    Exit Sub
                End If
            ElseIf pGPval.DataType.Name = My.Resources.GPT_ESRITinLayerType Then 'this has tinlayer name 
                Dim pTINlayer As ITinLayer = CType(pGPUtil.DecodeLayer(pGPval), ITinLayer)
                ' A layer value is decoded to an ITinLayer, and its Dataset is the surface that
                ' gets converted.
                pinTIN = pTINlayer.Dataset
            Else
                message.AddError(2, pgpPar1.Name & My.Resources.BadInputData1)
                Exit Sub
            End If

            'Output Polygon Feature Class Name
            pgpPar1 = paramvalues.Element(1)
            pGPval = pgpPar1.Value
            If TypeOf pGPval Is IGPVariable Then pGPval = pGPUtil.UnpackGPValue(pGPval)
            ' The output is passed to the core engine as text, so the engine receives a path and
            ' not an opened dataset.
            Dim sOutfc As String = pGPval.GetAsText
            Dim gpSettings As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)
            ' An existing output is deleted only when overwrite is allowed; otherwise an error is
            ' reported and the tool stops.
            If pGPUtil.Exists(pGPval) Then
                If gpSettings.OverwriteOutput = True Then
                    message.AddWarning(sOutfc & My.Resources.msgDelOutFile)
                    pGPUtil.Delete(pGPval)
                Else
                    message.AddError(2, sOutfc & My.Resources.msgFileExists)
                    Exit Sub
                End If
            End If
            ''lighting input 
            'azimuth
            pgpPar1 = paramvalues.Element(2)
            pGPval = pgpPar1.Value
            If TypeOf pGPval Is IGPVariable Then pGPval = pGPUtil.UnpackGPValue(pGPval)
            ' For example, a blank azimuth or the text "abc" both give 315, and "90" gives 90.
            If pGPval.IsEmpty() Then
                'a default value of 315 degree(default used by Esri tool)
                azim = 315.0#
            Else
                Dim sText As String = pGPval.GetAsText()
                ' IsNumeric is checked before CType so that non-numeric text falls back to the
                ' default and never throws a conversion error into the outer Catch.
                If (IsNumeric(sText)) Then
                    azim = CType(pGPval.GetAsText, Double)
                Else
                    azim = 315.0#
                End If
            End If

            'vertical shading angle
            pgpPar1 = paramvalues.Element(3)
            pGPval = pgpPar1.Value
            If TypeOf pGPval Is IGPVariable Then pGPval = pGPUtil.UnpackGPValue(pGPval)
            ' The vertical angle follows the same pattern with a default of 45, so an empty value
            ' and a non-numeric one both give 45.
            If Not pGPval.IsEmpty Then
                Dim sText As String = pGPval.GetAsText()
                If (IsNumeric(sText)) Then
                    vBound = CType(pGPval.GetAsText, Double)
                Else
                    vBound = 45.0#
                End If
            Else
                vBound = 45.0#
            End If

            'Calling core function: ///////////////////////////////////
            Dim sLight As String = String.Empty
            ' The start entry is written just before the core call, so any failure that comes
            ' earlier leaves no log entry.
            LogFile.ET_WriteLogEntry(My.Resources.LogDefaultFolder, IGPFunction_DisplayName, True)
            ' sLight starts empty and is appended to the error text below, so whatever the engine
            ' puts in it shows up in the tool's message.
            pOutfc = WindowInterop.CoreEngine.EsriTIN2TIN(pinTIN, sOutfc, sclsStr, True, True, True, True, azim, vBound, True, sLight)

            ' A Nothing result counts as failure: an error with the engine's text is added, and
            ' both a not-OK entry and an end-of-section entry are logged.
            If pOutfc Is Nothing Then
                message.AddError(2, My.Resources.ETPatchTin2No3d_ErrorString & IGPFunction_DisplayName & sLight)
                LogFile.ET_WriteLogEntry(My.Resources.MessageNotOK, IGPFunction_DisplayName, True)
                LogFile.ET_WriteLogEntry(My.Resources.LogEndSection, My.Resources.MessageOK, False)
                Exit Sub
            End If

            ' On success only log entries are written; the result returned by the engine is not
            ' used further here.
            LogFile.ET_WriteLogEntry(My.Resources.ExitingCoreFunc, IGPFunction_DisplayName, True)
            LogFile.ET_WriteLogEntry(My.Resources.LogEndSection, My.Resources.MessageOK, False)
            Exit Sub

        Catch
            ' Any exception in the steps above becomes one error combining the display name, the
            ' resource text and Err.Description.
            message.AddError(2, IGPFunction_DisplayName & My.Resources.ETPatchTin23DByDZLine_ErrorString & Err.Description)
            Exit Sub
        End Try

    End Sub

End Class
