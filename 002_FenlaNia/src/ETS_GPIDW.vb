' Registers an inverse-distance-weighted interpolation tool with the ArcGIS geoprocessing
' framework: it turns a point feature layer and a numeric field into an output raster dataset.
' ParameterInfo defines seven parameters in a fixed order, and both Validate and Execute read
' values by that position, so reordering the array breaks both. Validate takes the extent and
' spatial reference from the input layer and stamps them onto the output raster description; it
' also checks that the output name is acceptable and that the numeric inputs are numbers. Execute
' reads the values, clears an existing output dataset when the name check reports that case, then
' hands everything to the shared CoreEngine.IDW call and builds pyramids on the returned raster.
' The pParamArray field and the WindowInterop engine objects are state shared between calls.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Carto
Imports App

Public Class ETS_GPIDW
    Implements IGPFunction

    ''' <summary>
    ''' Holds the value currently being checked by Validate; each loop pass overwrites it, so it
    ''' only means something inside that loop.
    ''' </summary>
    Dim pInputObj As IGPValue
    ''' <summary>
    ''' Shared by Validate and Execute: Validate fills it from ParameterInfo only while it is
    ''' Nothing, and Execute replaces it with the run's parameter values.
    ''' </summary>
    Dim pParamArray As IArray
    Dim pGPUtilities As GPUtilities

    Public Sub New()
        pGPUtilities = New GPUtilities
    End Sub

    Private ReadOnly Property DisplayName() As String Implements IGPFunction.DisplayName
        Get
            ' Also used as the tool label in Execute's log entries and error messages.
            DisplayName = StringTable.ETS_GetLocString(10063)
        End Get
    End Property

    Private ReadOnly Property FullName() As IName Implements IGPFunction.FullName
        Get
            Dim intTempEnum As Integer
            intTempEnum = 14
            FullName = CType(NameFactory.bd(intTempEnum), IName)
        End Get
    End Property
    Private ReadOnly Property HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            HelpContext = 2080
        End Get
    End Property

    Private ReadOnly Property HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The localized string is appended directly to the application directory with no
            ' separator inserted, so any separator has to come from the string itself.
            HelpFile = My.Application.Info.DirectoryPath & StringTable.ETS_GetLocString(28457)
        End Get
    End Property
    Private ReadOnly Property MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            MetadataFile = StringTable.ETS_GetLocString(32194)
        End Get
    End Property
    Private ReadOnly Property Name() As String Implements IGPFunction.Name
        Get
            Name = StringTable.ETS_GetLocString(3097)
        End Get
    End Property
    Private ReadOnly Property DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            ' Returning Nothing means no custom dialog class is supplied for this tool.
            DialogCLSID = Nothing
        End Get
    End Property

    Private Function GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        ' No custom renderer is supplied for any parameter.
        GetRenderer = Nothing
    End Function


    Private Function IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        ' The generator form is created on first use and stored in WindowInterop, so later licence
        ' checks reuse the same instance.
        If WindowInterop.GeneratorForm Is Nothing Then _
          WindowInterop.GeneratorForm = New ETS30_100.STE_GenFRClass
        Dim sLicRes As String = String.Empty
        Dim sExpDate As String = String.Empty
        ' Only the Boolean result is used; the licence result and expiry text it fills are
        ' discarded.
        If WindowInterop.GeneratorForm.IsLicensed(sLicRes, sExpDate) Then
            IsLicensed = True
        Else
            IsLicensed = False
        End If
    End Function
    Private ReadOnly Property ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            Dim pArr As IArray
            Dim pGPParam As IGPParameterEdit
            Dim pGPDomain As IGPFieldDomain

            ' This UID becomes the ControlCLSID of the value-field parameter further down.
            Dim pUID = New UID
            Try
                pUID.Value = StringTable.ETS_GetLocString(31016)
                ' Positions in this array are fixed: 0 input layer, 1 output raster, 2 value
                ' field, 3 cell size, 4 search radius, 5 number of points, 6 power.
                pArr = New ESRI.ArcGIS.esriSystem.Array

                'Please specify the input feature layer.
                pGPParam = New GPParameter
                pGPParam.DataType = New GPFeatureLayerType
                pGPParam.Value = New GPFeatureLayer
                pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParam.DisplayName = StringTable.ETS_GetLocString(29521)
                pGPParam.Name = StringTable.ETS_GetLocString(29548)
                pGPParam.Enabled = True
                pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArr.Add(pGPParam)

                'Name of output raster layer.
                pGPParam = New GPParameter
                pGPParam.DataType = New DERasterDatasetType
                pGPParam.Value = New DERasterDataset
                pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pGPParam.DisplayName = StringTable.ETS_GetLocString(29998)
                pGPParam.Enabled = True
                pGPParam.Name = StringTable.ETS_GetLocString(30025)
                pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArr.Add(pGPParam)

                'Select the observed value field.
                pGPParam = New GPParameter
                ' The domain limits the field choice to the four numeric field types, so Validate
                ' performs no separate type check on this parameter.
                pGPParam.DataType = New FieldType
                pGPDomain = New GPFieldDomain
                pGPDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                pGPDomain.AddType(esriFieldType.esriFieldTypeInteger)
                pGPDomain.AddType(esriFieldType.esriFieldTypeSingle)
                pGPDomain.AddType(esriFieldType.esriFieldTypeDouble)
                pGPParam.Domain = pGPDomain
                pGPParam.Value = New Field
                pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParam.DisplayName = StringTable.ETS_GetLocString(31679)
                pGPParam.Enabled = True
                ' The dependency names the input-layer parameter, so the field list is filled from
                ' whichever layer is chosen in position 0.
                pGPParam.AddDependency(StringTable.ETS_GetLocString(29548)) 'input features
                pGPParam.Name = StringTable.ETS_GetLocString(31710)
                pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pGPParam.ControlCLSID = pUID
                pArr.Add(pGPParam)


                'Input cell size.
                pGPParam = New GPParameter
                pGPParam.DataType = New GPDoubleType
                pGPParam.Value = New GPDouble
                pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParam.DisplayName = StringTable.ETS_GetLocString(30046)
                pGPParam.Enabled = True
                pGPParam.Name = StringTable.ETS_GetLocString(30065)
                pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArr.Add(pGPParam)

                'Input search radius.
                pGPParam = New GPParameter
                pGPParam.DataType = New GPDoubleType
                pGPParam.Value = New GPDouble
                pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParam.DisplayName = StringTable.ETS_GetLocString(32221)
                pGPParam.Enabled = True
                ' The same localized string serves as both the display name and the internal name
                ' of this parameter.
                pGPParam.Name = StringTable.ETS_GetLocString(32221)
                pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArr.Add(pGPParam)

                'Input number of points.
                pGPParam = New GPParameter
                pGPParam.DataType = New GPLongType
                pGPParam.Value = New GPLong
                pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParam.DisplayName = StringTable.ETS_GetLocString(32232)
                pGPParam.Enabled = True
                pGPParam.Name = StringTable.ETS_GetLocString(32267)
                pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArr.Add(pGPParam)

                'Input Power.
                pGPParam = New GPParameter
                pGPParam.DataType = New GPDoubleType
                pGPParam.Value = New GPDouble
                pGPParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pGPParam.DisplayName = StringTable.ETS_GetLocString(32302)
                pGPParam.Enabled = True
                pGPParam.Name = StringTable.ETS_GetLocString(32333)
                ' Power is the only optional parameter; Execute uses 0 when its text is not
                ' numeric.
                pGPParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pArr.Add(pGPParam)

                ParameterInfo = pArr
            Catch
                ' On any failure the tool reports no parameters, and Validate's loop over
                ' pParamArray then fails into its own Catch.
                ParameterInfo = Nothing
            End Try
        End Get
    End Property


    Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, _
                      ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) _
                      As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pMessages As IGPMessages = New GPMessages
        Dim i As Integer
        Dim pGPParam, pParamSource As IGPParameter
        Dim pMsg As IGPMessage
        Dim pDataset As IDataset
        Dim sCellSize As String
        Dim sRasDataset As String
        Dim sLongDatasetName As String
        Dim sFilename As String
        Dim pGeodata As IGeoDataset
        Dim pDEGeoDataset As IDEGeoDataset
        Dim pRaster As IRaster
        Dim pEnvelope As IEnvelope
        Dim pInitialRaster As IRasterLayer
        Dim pRasterDataset As IRasterDataset2
        Dim sOutValue As String = String.Empty
        pRaster = Nothing
        pInitialRaster = Nothing
        pRasterDataset = Nothing
        pDataset = Nothing
        pEnvelope = Nothing
        Dim pInSpatialRef As ISpatialReference = Nothing
        Dim pInputFeatureClass As IFeatureClass = Nothing

        Try
            'Internal Validations
            If pParamArray Is Nothing Then pParamArray = ParameterInfo
            ' InternalValidate returns one message per parameter, so ReplaceError(i, …) later
            ' overwrites the message of exactly the parameter at index i.
            pMessages = pGPUtilities.InternalValidate(pParamArray, paramvalues, updateValues, True, envMgr)
            For i = 0 To pParamArray.Count - 1
                pGPParam = pParamArray.Element(i) 'define parameter
                pParamSource = paramvalues.Element(i)
                pInputObj = pGPUtilities.UnpackGPValue(pParamSource) 'gets val from user
                pMsg = pMessages.GetMessage(i)
                ' Empty values get no further checks; if position 0 is empty, pEnvelope and
                ' pInSpatialRef stay Nothing and are written that way onto the output in the i = 1
                ' branch.
                If (pInputObj.IsEmpty()) Then
                    'Skip the rest of the validation for empty objects. Escape code must come first in every Validate() subroutine
                ElseIf i = 0 Then
                    ' An existing layer is opened as a feature class; otherwise the value is read
                    ' as a data element that already carries its own extent and spatial reference.
                    If pGPUtilities.Exists(pInputObj) = True Then
                        sFilename = pInputObj.GetAsText
                        ' Text containing string 28454 is passed through ETG_ConvertPathToETSFormat and
                        ' written back into the value, so later steps and the packed parameter see
                        ' the parsed form.
                        If sFilename.Contains(StringTable.ETS_GetLocString(28454)) Then
                            sFilename = FileTypeResolver.ETG_ConvertPathToETSFormat(sFilename)
                            pInputObj.SetAsText(sFilename)
                        End If
                        'If input feature layer has a selection set, then create an in memory feature class
                        Call pGPUtilities.DecodeFeatureLayer(pInputObj, pInputFeatureClass, Nothing)
                        pGeodata = CType(pInputFeatureClass, IGeoDataset)
                        'Get extent and spatialreference from original layer
                        pEnvelope = pGeodata.Extent
                        pInSpatialRef = pGeodata.SpatialReference
                    Else
                        'If table is an in memory workspace raster, 
                        'input object is a datasource and not an actual geodb object 
                        pDEGeoDataset = CType(pInputObj, IDEGeoDataset)
                        pEnvelope = pDEGeoDataset.Extent
                        pInSpatialRef = pDEGeoDataset.SpatialReference
                    End If
                ElseIf i = 1 Then
                    sLongDatasetName = String.Empty
                    sRasDataset = String.Empty
                    sFilename = String.Empty
                    Dim bInvalid As Boolean = False
                    ' Despite the variable name, this holds the output raster name from position
                    ' 1.
                    sCellSize = pInputObj.GetAsText
                    ' The output name gets the same ETG_ConvertPathToETSFormat treatment as the input before
                    ' its name is checked.
                    If sCellSize.Contains(StringTable.ETS_GetLocString(28454)) Then
                        sCellSize = FileTypeResolver.ETG_ConvertPathToETSFormat(sCellSize)
                        pInputObj.SetAsText(sCellSize)
                    End If

                    ' The returned text decides the outcome; the three strings and the flag passed
                    ' alongside are only scratch values here.
                    sOutValue = RasterFileUtils.ETG_IsValidRasterName(sCellSize, sLongDatasetName, sRasDataset, sFilename, bInvalid, True)
                    Select Case sOutValue
                        ' The passing outcome leaves the framework's own message untouched.
                        Case StringTable.ETS_GetLocString(30084)
                            'do nothing; test passed
                        Case StringTable.ETS_GetLocString(30089)
                            ' This second outcome is not fatal at run time: Execute handles the
                            ' same result by opening and deleting the named dataset.
                            pMessages.ReplaceError(i, 2, StringTable.ETS_GetLocString(30102))
                        Case Else
                            ' Any other outcome becomes an error that reads parameter name,
                            ' separator text, then the text returned by the name check.
                            pMessages.ReplaceError(i, 2, pGPParam.Name & StringTable.ETS_GetLocString(30201) & sOutValue)
                    End Select

                    Dim pClone As IClone
                    ' The clone is stamped with the input's extent and spatial reference and a
                    ' single band, then packed back into the parameter value so the output
                    ' description reaches the framework; this relies on index 0 being handled
                    ' earlier in the same loop.
                    pClone = CType(pInputObj, IClone)
                    pDEGeoDataset = CType(pClone.Clone, IDEGeoDataset)
                    pDEGeoDataset.Extent = pEnvelope
                    pDEGeoDataset.SpatialReference = pInSpatialRef
                    Dim pDERasterDataset As IDERasterDataset = CType(pDEGeoDataset, IDERasterDataset)
                    pDERasterDataset.BandCount = 1
                    Dim pElem As IDataElement = CType(pDERasterDataset, IDataElement)
                    Dim pValue As IGPValue = CType(pElem, IGPValue)
                    Call pGPUtilities.PackGPValue(pValue, pParamSource)

                    'Verify cell size input parameter is a number
                ElseIf i = 2 Then

                ElseIf i = 3 Then
                    ' IsNumeric accepts text such as "25" or "12.5" and rejects "abc", so
                    ' Execute's conversions of cell size, radius and point count see only numeric
                    ' text once validation has passed.
                    If IsNumeric(pInputObj.GetAsText) = False Then
                        pMessages.ReplaceError(i, 2, pGPParam.Name & StringTable.ETS_GetLocString(30206))
                    End If
                ElseIf i = 4 Then
                    If IsNumeric(pInputObj.GetAsText) = False Then
                        pMessages.ReplaceError(i, 2, pGPParam.Name & StringTable.ETS_GetLocString(30206))
                    End If
                ElseIf i = 5 Then
                    If IsNumeric(pInputObj.GetAsText) = False Then
                        pMessages.ReplaceError(i, 2, pGPParam.Name & StringTable.ETS_GetLocString(30206))
                    End If
                ElseIf i = 6 Then

                End If
            Next i
            Validate = pMessages
        Catch
            ' Any exception during validation is reported as a single general error wrapped around
            ' Err.Description rather than as a per-parameter message.
            pMessages.AddError(2, StringTable.ETS_GetLocString(28942) & Err.Description & StringTable.ETS_GetLocString(28949))
            Validate = pMessages
        End Try
    End Function

    ''' <summary>
    ''' Reads the seven values by position, settles the output name, runs the core interpolation,
    ''' then builds pyramids; any error from these steps is reported through message and stops the
    ''' run.
    ''' </summary>
    Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim pInputFeatureClass As IFeatureClass = Nothing
        Dim pRaster As IRasterDataset2 = Nothing
        Dim pRasterDataset As IRasterDataset

        Dim pGPParam As IGPParameter
        Dim pVal As IGPValue

        Dim sCellSize As String
        Dim sRasDataset As String
        Dim sLongDatasetName As String
        Dim sFilename As String
        Dim sOutput As String
        Dim dCellsize As Double
        Dim dRadius As Double
        Dim dPower As Double
        Dim iPoints As Short
        Dim bRasterExists As Boolean
        Dim sOutValue As String = String.Empty

        Try
            'Call the core to do the work
            If WindowInterop.CoreEngine Is Nothing Then _
                WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass
            ' From here on, pParamArray holds this run's values instead of the definitions from
            ' ParameterInfo.
            pParamArray = paramvalues
            'Get input from user and decode
            pGPParam = pParamArray.Element(0)
            pVal = pGPParam.Value
            ' A value can arrive as a variable wrapper; unpacking yields the underlying value. The
            ' same pattern repeats for every position.
            If TypeOf pVal Is IGPVariable Then
                pVal = pGPUtilities.UnpackGPValue(pVal)
            End If
            Call pGPUtilities.DecodeFeatureLayer(pVal, pInputFeatureClass, Nothing)

            pGPParam = pParamArray.Element(1)
            pVal = pGPParam.Value
            If TypeOf pVal Is IGPVariable Then
                pVal = pGPUtilities.UnpackGPValue(pVal)
            End If
            sRasDataset = pVal.GetAsText

            sLongDatasetName = String.Empty
            sFilename = String.Empty
            sOutput = String.Empty
            bRasterExists = False

            ' The three strings passed after the name are later handed on to CoreEngine.IDW, and
            ' the returned text is evaluated in the Select Case further down.
            sOutValue = RasterFileUtils.ETG_IsValidRasterName(sRasDataset, sLongDatasetName, sFilename, sOutput, bRasterExists, True)
            pGPParam = pParamArray.Element(2)
            pVal = pGPParam.Value
            If TypeOf pVal Is IGPVariable Then
                pVal = pGPUtilities.UnpackGPValue(pVal)
            End If
            ' Position 2 is the value-field parameter; its text is passed to the core through
            ' sCellSize.
            sCellSize = pVal.GetAsText

            pGPParam = pParamArray.Element(3)
            pVal = pGPParam.Value
            If TypeOf pVal Is IGPVariable Then
                pVal = pGPUtilities.UnpackGPValue(pVal)
            End If
            ' Implicit string-to-Double conversion: "12.5" becomes 12.5, while text that is not
            ' numeric throws and ends in the Catch below.
            dCellsize = pVal.GetAsText

            pGPParam = pParamArray.Element(4)
            pVal = pGPParam.Value
            If TypeOf pVal Is IGPVariable Then
                pVal = pGPUtilities.UnpackGPValue(pVal)
            End If
            dRadius = pVal.GetAsText

            pGPParam = pParamArray.Element(5)
            pVal = pGPParam.Value
            If TypeOf pVal Is IGPVariable Then
                pVal = pGPUtilities.UnpackGPValue(pVal)
            End If
            ' iPoints is a Short, so text above 32767, such as "40000", overflows during
            ' conversion and lands in the Catch.
            iPoints = pVal.GetAsText

            pGPParam = pParamArray.Element(6)
            pVal = pGPParam.Value
            If TypeOf pVal Is IGPVariable Then
                pVal = pGPUtilities.UnpackGPValue(pVal)
            End If

            ' An empty or non-numeric optional power becomes 0 and is passed to the core
            ' unchanged.
            If IsNumeric(pVal.GetAsText) = True Then
                dPower = pVal.GetAsText
            Else
                dPower = 0
            End If

            ' Same outcome texts as in Validate; only the passing text lets execution continue
            ' past the guard below.
            Select Case sOutValue
                Case StringTable.ETS_GetLocString(30084)
                    'do nothing; test passed
                Case StringTable.ETS_GetLocString(30089)
                    ' When the name check reports this case, the named dataset is opened and
                    ' deleted; only when both steps succeed is the outcome switched to the passing
                    ' text.
                    pRasterDataset = RasterHelpers.ETG_OpenRasterDataset(sLongDatasetName, sFilename)
                    If pRasterDataset Is Nothing Then
                        sOutValue = StringTable.ETS_GetLocString(30255) & sRasDataset
                        message.AddError(2, sOutValue)
                    Else
                        If RasterFileUtils.ETG_DeleteTempRaster(pRasterDataset) = False Then
                            sOutValue = StringTable.ETS_GetLocString(30255) & sRasDataset
                            message.AddError(2, sOutValue)
                        Else
                            sOutValue = StringTable.ETS_GetLocString(30084)
                        End If
                    End If
                Case Else
                    message.AddError(2, sOutValue)
            End Select
            ' Any outcome other than the passing text has already added an error, so the run stops
            ' before the core is called.
            If sOutValue <> StringTable.ETS_GetLocString(30084) Then Exit Sub

            Dim sErrMsg As String = String.Empty
            ' Logs the start with the tool's display name; matching entries follow on failure and
            ' on success.
            Call LogFile.ET_WriteLogEntry(StringTable.ETS_GetLocString(29319), Me.DisplayName, True)
            ' A Nothing result means the core failed; sErrMsg then carries its reason into the
            ' error below.
            pRaster = WindowInterop.CoreEngine.IDW(pInputFeatureClass, sLongDatasetName, sFilename, sOutput, _
            sCellSize, dCellsize, dRadius, iPoints, dPower, sErrMsg)

            If pRaster Is Nothing Then
                message.AddError(2, StringTable.ETS_GetLocString(29330) & Me.DisplayName & sErrMsg)
                Call LogFile.ET_WriteLogEntry(StringTable.ETS_GetLocString(29365), Me.DisplayName, True)
                Call LogFile.ET_WriteLogEntry(StringTable.ETS_GetLocString(29376), StringTable.ETS_GetLocString(29445), False)
                Exit Sub
            Else
                ' The first two characters of the reported ArcGIS version pick the pyramid
                ' interface; either way, pyramids are built only when none are present.
                If Left(SpatialFunctions.ET_GetArcGISVersion(), 2) = StringTable.ETS_GetLocString(30290) Then
                    Dim pRasterPyramid As IRasterPyramid2
                    pRasterPyramid = pRaster
                    If pRasterPyramid.Present = False Then
                        pRasterPyramid.Create()
                    End If
                Else
                    Dim pAPyramid As IRasterPyramid
                    pAPyramid = pRaster
                    If pAPyramid.Present = False Then
                        pAPyramid.Create()
                    End If
                End If

                'Finished
                Call LogFile.ET_WriteLogEntry(StringTable.ETS_GetLocString(29448), Me.DisplayName, True)
                Call LogFile.ET_WriteLogEntry(StringTable.ETS_GetLocString(29376), StringTable.ETS_GetLocString(29445), False)
            End If
        Catch
            ' Any exception, including failed numeric conversions above, becomes one error that
            ' combines the display name with Err.Description.
            message.AddError(2, Me.DisplayName & StringTable.ETS_GetLocString(29463) & Err.Description)
        End Try
    End Sub

End Class
