' Wraps a raster operation as a geoprocessing tool: a target raster plus either a second raster or
' a single number go to RasterCalculator.ETG_ReplaceNoDataValues, which writes a new raster.
' ParameterInfo fixes four parameters by index, and both Validate and Execute read them by those
' same indices. Validate checks the inputs and builds the output raster description from the
' target raster's extent and spatial reference. Execute opens the inputs, checks the output name
' and may remove an existing raster of that name, runs the replacement, then builds pyramids on
' the result. The class fields are shared state that Validate and Execute both overwrite.
#Region " Imports "
Imports System.Text
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.GeoAnalyst
#End Region


Public Class ETS_GPReplaceNoData
  Implements IGPFunction

#Region "Class wide Variables"
  ''' <summary>
  ''' Scratch value reused for every parameter in both Validate and Execute, so it only holds the
  ''' unpacked value of the parameter most recently handled.
  ''' </summary>
  Dim m_InValue As IGPValue
  ''' <summary>
  ''' Cached parameter definitions, filled on the first call to Validate and reused by every later
  ''' call.
  ''' </summary>
  Dim m_ParameterInfo As IArray
  ''' <summary>
  ''' Single utilities instance used for unpacking, existence checks, opening datasets and packing
  ''' the derived output value.
  ''' </summary>
  Dim m_GPUtilities As GPUtilities = New GPUtilities
  ''' <summary>
  ''' Set only inside IsLicensed, from the current decimal sign.
  ''' </summary>
  Dim m_parser As muWrapper.Parser
  '
#End Region

#Region "Geoprocessor Function - Basic Members"
  ''#define Default Values
  Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
    Get
      ' Display text is looked up in StringTable rather than written here, and Execute also uses
      ' it in its log and error messages.
      Return StringTable.GetString(27443)
    End Get
  End Property
  '
  Private ReadOnly Property FullName() As IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
    Get
      ' The tool's name object comes from NameFactory instead of being built in this class.
      Return CType(NameFactory.bd(67), IName)
    End Get
  End Property
  '
  Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
    Get
      Return 6140
    End Get
  End Property
  '
  Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
    Get
      ' The help file path is the application's own directory followed by a file name taken from
      ' StringTable.
      Return My.Application.Info.DirectoryPath & StringTable.GetString(28457)
    End Get
  End Property
  '
  Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
    Get
      Return StringTable.GetString(35091)
    End Get
  End Property
  '
  Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
    Get
      Return StringTable.GetString(5544)
    End Get
  End Property
  '
  Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
    Get
      ' No custom dialog class is supplied.
      Return Nothing
    End Get
  End Property
  '
  Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
    ' No custom renderer is supplied for any parameter.
    Return Nothing
  End Function
  '
  Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
    'check for a valid licence
    Dim strDecimalSign As String = SpatialFunctions.ET_GetDecimalSign()
    ' The expression parser is set up here as a side effect of the licence check, using the
    ' decimal sign of the current settings.
    m_parser = ExpressionEvaluator.ETG_InitParser(strDecimalSign)
    If WindowInterop.GeneratorForm Is Nothing Then
      ' The generator form is created only once and kept in WindowInterop, so later calls reuse
      ' the same instance.
      WindowInterop.GeneratorForm = New ETS30_100.STE_GenFR
    End If
    ' These two strings receive the licensee details from the form and are not used afterwards.
    Dim strLicensee As String = String.Empty
    Dim strLicenseeInfo As String
    strLicenseeInfo = String.Empty
    '
    If Not WindowInterop.GeneratorForm.IsLicensed(strLicensee, strLicenseeInfo) Then
      ' The result simply follows the form's own licence check.
      Return False
    End If
    '
    Return True
  End Function
  '
  Private ReadOnly Property ParameterInfo() As IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
    Get
      ' Any failure while building the definitions makes the property return Nothing instead of
      ' throwing.
      Try
        Dim cParameters As IArray = New ESRI.ArcGIS.esriSystem.Array
        ' A single parameter variable is filled, added to the array, then replaced with a new
        ' GPParameter before the next one is defined.
        Dim cParameter As IGPParameterEdit = New GPParameter
        '
        'Define the input FROM surface parameter
        cParameter.DataType = New DERasterDatasetType
        ' The second DataType assignment replaces the first, so this parameter keeps the raster
        ' layer type.
        cParameter.DataType = New GPRasterLayerType
        cParameter.Value = New DERasterDataset
        cParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
        cParameter.DisplayName = StringTable.GetString(30667)
        cParameter.Enabled = True
        ' Index 0 (this target raster) is required, and Validate and Execute both depend on it
        ' being first.
        cParameter.Name = StringTable.GetString(35138)
        cParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
        '
        'Define the parameter output surface
        cParameters.Add(cParameter)
        ' Index 1 is the output raster, defined with the raster dataset type only.
        cParameter = New GPParameter
        cParameter.DataType = New DERasterDatasetType
        cParameter.Value = New DERasterDataset
        cParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
        cParameter.DisplayName = StringTable.GetString(29998)
        cParameter.Enabled = True
        cParameter.Name = StringTable.GetString(30025)
        cParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
        '
        'Define the input surface to take the replacing values from
        cParameters.Add(cParameter)
        ' Index 2 is the optional raster that supplies the replacement values.
        cParameter = New GPParameter
        cParameter.DataType = New DERasterDatasetType
        ' As with index 0, the layer type set here is the one that remains.
        cParameter.DataType = New GPRasterLayerType
        cParameter.Value = New DERasterDataset
        cParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
        cParameter.DisplayName = StringTable.GetString(35163)
        cParameter.Enabled = True
        cParameter.Name = StringTable.GetString(35192)
        cParameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
        '
        'Define the replace value parameter
        cParameters.Add(cParameter)
        ' Index 3 is the optional number, used when no replacement raster is given or passed
        ' alongside one.
        cParameter = New GPParameter
        cParameter.DataType = New GPDoubleType
        cParameter.Value = New GPDouble
        cParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
        cParameter.DisplayName = StringTable.GetString(35221)
        cParameter.Enabled = True
        cParameter.Name = StringTable.GetString(35248)
        ' Both index 2 and index 3 are optional, so this definition allows both to be left empty;
        ' Execute is what rejects that case.
        cParameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
        '
        'Append the last parameter and give back the parameters
        cParameters.Add(cParameter)
        '
        Return cParameters
      Catch
        Return Nothing
      End Try
    End Get
  End Property
  '
  Private Function Validate(ByVal paramvalues As IArray, _
                   ByVal updateValues As Boolean, _
                   ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
    ' The corner flags, the feature class and several raster and envelope variables are declared
    ' but never given a role in the checks below.
    Dim bXminOK, bYminOK, bXmaxOK, bYmaxOK As Boolean
    Dim cFeatureClass As IFeatureClass = Nothing
    Dim cParameter, cParameterTarget As IGPParameter
    Dim cGPMessages As IGPMessages = New GPMessages
    Dim cDataset As IGeoDataset
    '
    Dim cTargetImage As IDERasterDataset
    Dim cTargetDEMDataset As IDEGeoDataset
    Dim cDataElement As IDataElement
    Dim cSourceGPValue As IGPValue
    '
    Dim cRaster As IRaster
    Dim cRasterDataset As IRasterDataset2 = Nothing
    Dim cRasterLayer As IRasterLayer = Nothing
    Dim cSourceRasterDataset As IDEGeoDataset
    Dim strPixelType, strFilename As String
    Dim cClone As IClone
    Dim nPixelType As Short
    '
    Dim cSourceRaster As IRaster = Nothing
    Dim cTargetRaster As IRaster = Nothing
    Dim cSourceFromRaster As IRaster = Nothing
    Dim cTargetFromRaster As IRaster = Nothing
    Dim cSourceSpatRef As ISpatialReference = Nothing
    Dim cTargetSpatRef As ISpatialReference = Nothing
    Dim cSourceReplaceSpatRef As ISpatialReference = Nothing
    Dim cTargetReplaceSpatRef As ISpatialReference = Nothing
    Dim bHasSource, bHasSourceFrom As Boolean
    Dim bHasTarget, bHasTargetReplace As Boolean
    Dim cSourceEnvelope As IEnvelope = Nothing
    Dim cTargetEnvelope As IEnvelope = Nothing
    Dim cSourceFromEnvelope As IEnvelope = Nothing
    Dim cTargetFromEnvelope As IEnvelope = Nothing
    Dim cTargetIntersectEnvelope As IEnvelope = Nothing
    Dim nParameter As Integer

    ' Any exception inside the checks is turned into an error on the parameter being processed
    ' when it occurred.
    Try
        ' Get an array of default parameters
        If m_ParameterInfo Is Nothing Then m_ParameterInfo = ParameterInfo
        '
        'populate result message object with ParameterInfo
        '
        cGPMessages = CType(m_GPUtilities, IGPUtilities).InternalValidate(m_ParameterInfo, paramvalues, updateValues, True, envMgr)
        '
        nParameter = 0
        ' The loop walks the parameters in index order, so the target raster at index 0 is read
        ' before index 1 uses its extent and before index 2 checks overlap against it.
        For nParameter = 0 To m_ParameterInfo.Count - 1
            cParameterTarget = CType(m_ParameterInfo.Element(nParameter), IGPParameter)
            cParameter = CType(paramvalues.Element(nParameter), IGPParameter)
            ' Each parameter is unpacked into the shared m_InValue field, overwriting the previous
            ' parameter's value.
            m_InValue = CType(m_GPUtilities, IGPUtilities).UnpackGPValue(cParameter)
            ' The message for this index is fetched but not used afterwards; errors are written
            ' through ReplaceError instead.
            Dim cGPMessage As IGPMessage = cGPMessages.GetMessage(nParameter)
            '
            'Check for valid value contents
            If m_InValue.IsEmpty Then Continue For
            '
            'Check parameter number. 0 = DEM dataset to be changed
            '                        1 = output dataset
            '                        2 = DEM dataset to take the values from
            Select Case nParameter
                ' When the target exists it is opened and its extent, spatial reference and pixel
                ' type come from the real raster; otherwise only the dataset description's extent
                ' and reference are available.
                Case 0 'Change the target dataset
                  strFilename = m_InValue.GetAsText
                  If CType(m_GPUtilities, IGPUtilities).Exists(m_InValue) Then
                    ' Names containing the StringTable marker are unquoted and written back into
                    ' the value, so the existence check and open calls below see the plain name.
                    If strFilename.Contains(StringTable.GetString(28454)) Then
                      strFilename = FileTypeResolver.ETG_FileNameWithoutQuotes(strFilename)
                      m_InValue.SetAsText(strFilename)

                    End If
                    ' The data type name decides how to open the raster: as a layer through
                    ' RasterHelpers, or as a dataset whose full raster is created.
                    If m_InValue.DataType.Name = StringTable.GetString(30779) Then
                      cRasterLayer = CType(CType(m_GPUtilities, IGPUtilities).OpenDataset(m_InValue), IRasterLayer)
                      cTargetRaster = RasterHelpers.ETG_OpenRasterFromLayer(cRasterLayer)
                    ElseIf m_InValue.DataType.Name = StringTable.GetString(30806) Then
                      cRasterDataset = CType(CType(m_GPUtilities, IGPUtilities).OpenDataset(m_InValue), IRasterDataset2)
                      ' If the type name matches neither branch, cTargetRaster stays Nothing and
                      ' the cast below yields Nothing, so the next line fails and the Catch
                      ' reports the error.
                      cTargetRaster = cRasterDataset.CreateFullRaster
                    End If
                    cDataset = CType(cTargetRaster, IGeoDataset)
                    cTargetEnvelope = CType(cDataset.Extent, IEnvelope)
                    cTargetSpatRef = CType(cDataset.SpatialReference, ISpatialReference)
                    strPixelType = RasterHelpers.ETG_GetPixelType(cTargetRaster, nPixelType)
                    ' When ETG_GetPixelType returns 99 in nPixelType, the parameter is flagged
                    ' with an error but validation goes on.
                    If nPixelType = 99 Then
                      CType(cGPMessages, IGPMessages).ReplaceError(nParameter, 2, (cParameterTarget.Name + StringTable.GetString(34904)))
                    End If
                  Else
                    cTargetDEMDataset = CType(m_InValue, IDEGeoDataset)
                    'is only a dataset description
                    '
                    'See if we have an envelope
                    cTargetEnvelope = CType(cTargetDEMDataset.Extent, IEnvelope)
                    cTargetSpatRef = CType(cTargetDEMDataset.SpatialReference, ISpatialReference)
                  End If
                  'is target dataset
                  bHasTarget = True
                  ' A missing or empty target extent stops validation at once, since the output
                  ' and overlap checks below both need it.
                  If cTargetEnvelope Is Nothing Then
                    CType(cGPMessages, IGPMessages).ReplaceError(nParameter, 2, (cParameterTarget.Name & StringTable.GetString(35275)))
                    Return cGPMessages
                  Else
                    If cTargetEnvelope.IsEmpty Then
                      CType(cGPMessages, IGPMessages).ReplaceError(nParameter, 2, (cParameterTarget.Name & StringTable.GetString(35275)))
                      Return cGPMessages
                    Else
                      ' This is a reference to the same envelope object, not a copy, so the
                      ' Intersect call in case 2 also changes cTargetEnvelope.
                      cTargetIntersectEnvelope = cTargetEnvelope
                    End If
                  End If
                Case 1 'Is the output dataset
                  ' The three empty strings only receive the path parts returned by
                  ' ETG_IsValidRasterName; Validate ignores them.
                  Dim strDummy As String = String.Empty
                  Dim strDummy1 As String = String.Empty
                  Dim strDummy2 As String = String.Empty
                  Dim bAvoidExistenceCheck As Boolean = False
                  Dim strValRes, strPath As String
                  strPath = m_InValue.GetAsText
                  If strPath.Contains(StringTable.GetString(28454)) Then
                    strPath = FileTypeResolver.ETG_FileNameWithoutQuotes(strPath)
                    ' The message returned by SetAsText is kept in a local variable and not
                    ' inspected.
                    Dim cGPMessage1 As IGPMessage = m_InValue.SetAsText(strPath)
                  End If
                  ' Only the first StringTable result code passes silently; the second gets a
                  ' fixed error, and any other result is appended to the parameter name as the
                  ' error text.
                  strValRes = RasterFileUtils.ETG_IsValidRasterName(strPath, strDummy, strDummy1, strDummy2, bAvoidExistenceCheck, True)
                  Select Case strValRes
                    Case StringTable.GetString(30084) 'Is a valid dataset
                    Case StringTable.GetString(30089) 'Invalid filename
                      CType(cGPMessages, IGPMessages).ReplaceError(nParameter, 2, StringTable.GetString(30102))
                    Case Else 'Invalid name
                      CType(cGPMessages, IGPMessages).ReplaceError(nParameter, 2, (cParameterTarget.Name & StringTable.GetString(30201) & strValRes))
                  End Select
                  'Copy the extent and spatial reference of the target dataset
                  ' to the output dataset
                  cClone = CType(m_InValue, IClone)
                  ' A clone of the output value is changed, so the value the framework passed in
                  ' is not altered before it is packed back.
                  cTargetDEMDataset = CType(cClone.Clone(), IDEGeoDataset)
                  'set the limits to the size given as parameter
                  cTargetDEMDataset.Extent = cTargetEnvelope
                  cTargetDEMDataset.SpatialReference = cTargetSpatRef
                  cTargetImage = CType(cTargetDEMDataset, IDERasterDataset)
                  ' The derived output always has exactly one band.
                  cTargetImage.BandCount = 1
                  '
                  'Cast the values given into an IGPValue interface
                  cDataElement = CType(cTargetImage, IDataElement)
                  cSourceGPValue = CType(cDataElement, IGPValue)
                  ' Packing the edited description back into the parameter passes the derived
                  ' extent, spatial reference and band count on to the framework.
                  CType(m_GPUtilities, IGPUtilities).PackGPValue(cSourceGPValue, cParameter)
                ' The replacement raster is opened and checked the same way as the target in case
                ' 0, but its values go into the source variables.
                Case 2
                  strFilename = m_InValue.GetAsText
                  If CType(m_GPUtilities, IGPUtilities).Exists(m_InValue) Then
                    If strFilename.Contains(StringTable.GetString(28454)) Then
                      strFilename = FileTypeResolver.ETG_FileNameWithoutQuotes(strFilename)
                      m_InValue.SetAsText(strFilename)
                    End If
                    If m_InValue.DataType.Name = StringTable.GetString(30779) Then
                      cRasterLayer = CType(CType(m_GPUtilities, IGPUtilities).OpenDataset(m_InValue), IRasterLayer)
                      cSourceRaster = RasterHelpers.ETG_OpenRasterFromLayer(cRasterLayer)
                    ElseIf m_InValue.DataType.Name = StringTable.GetString(30806) Then
                      cRasterDataset = CType(CType(m_GPUtilities, IGPUtilities).OpenDataset(m_InValue), IRasterDataset2)
                      cSourceRaster = cRasterDataset.CreateFullRaster
                    End If
                    cDataset = CType(cSourceRaster, IGeoDataset)
                    cSourceEnvelope = CType(cDataset.Extent, IEnvelope)
                    cSourceSpatRef = CType(cDataset.SpatialReference, ISpatialReference)
                    strPixelType = RasterHelpers.ETG_GetPixelType(cSourceRaster, nPixelType)
                    If nPixelType = 99 Then
                      CType(cGPMessages, IGPMessages).ReplaceError(nParameter, 2, (cParameterTarget.Name + StringTable.GetString(34904)))
                    End If
                  Else
                    cSourceRasterDataset = CType(m_InValue, IDEGeoDataset)
                    'is only a dataset description
                    '
                    'See if we have an envelope
                    cSourceEnvelope = CType(cSourceRasterDataset.Extent, IEnvelope)
                    cSourceSpatRef = CType(cSourceRasterDataset.SpatialReference, ISpatialReference)
                  End If
                  'is source dataset
                  bHasSource = True
                  ' A replacement raster with no extent, or an empty one, ends validation at once
                  ' with its own error text.
                  If cSourceEnvelope Is Nothing Then
                    CType(cGPMessages, IGPMessages).ReplaceError(nParameter, 2, (cParameterTarget.Name & StringTable.GetString(35344)))
                    Return cGPMessages
                  Else
                    If cSourceEnvelope.IsEmpty Then
                      CType(cGPMessages, IGPMessages).ReplaceError(nParameter, 2, (cParameterTarget.Name & StringTable.GetString(35344)))
                      Return cGPMessages
                    End If
                  End If
                  ' See if the replace raster extends to the destination dataset otherwise
                  ' issue an error
                  If cTargetIntersectEnvelope IsNot Nothing Then cTargetIntersectEnvelope.Intersect(cSourceEnvelope)
                  ' The overlap check runs only when a target extent was found, so an empty index
                  ' 0 skips it.
                  If cTargetIntersectEnvelope IsNot Nothing AndAlso cTargetIntersectEnvelope.IsEmpty Then
                    CType(cGPMessages, IGPMessages).ReplaceError(nParameter, 2, (cParameterTarget.Name & StringTable.GetString(35417)))
                  End If
            End Select
        Next
        '
        Return cGPMessages
    Catch
      ' nParameter still holds the index being processed when the exception was raised, so the
      ' error is attached to that parameter.
      CType(cGPMessages, IGPMessages).ReplaceError(nParameter, 2, (StringTable.GetString(28942) & Err.Description & StringTable.GetString(28949)))
      Return cGPMessages
    End Try
  End Function
  '
  Private Sub Execute(ByVal paramvalues As IArray, _
                   ByVal trackcancel As ITrackCancel, _
                   ByVal envMgr As IGPEnvironmentManager, _
                   ByVal message As IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
    ' Receives the result of deleting an existing output raster when the name check leads to that
    ' branch.
    Dim bLog As Boolean
    Dim cOutputSurface As IRasterDataset2
    Dim cParameter As IGPParameter
    Dim cTargetRaster, cSourceRaster As IRaster
    Dim cReplaceSourceRaster As IRaster = Nothing
    Dim cTargetRasterDataset As IRasterDataset2
    '
    Dim cRasterLayer As IRasterLayer = Nothing
    Dim cTargetSourceRaster As IRaster = Nothing
    Dim cReplaceSourceRasterDataset As IRasterDataset2 = Nothing
    Dim cReplaceRaster As IRaster = Nothing
    Dim cSourceRasterDataset As IRasterDataset2 = Nothing
    ' Only one of these two pyramid interfaces is used, depending on the ArcGIS version check near
    ' the end.
    Dim pBuildPyhrOnSource As IRasterPyramid
    Dim pBuildPyhr As IRasterPyramid2
    ' Stays 0 unless index 3 holds numeric text.
    Dim dblReplaceVal As Double
    '
    Try
        ' From here on the local m_ParameterInfo holds this run's values. The definitions
        ' Validate built stay in the field.
        Dim m_ParameterInfo As IArray = paramvalues
        'Get the target surface
        cParameter = CType(m_ParameterInfo.Element(0), IGPParameter)
        ' Values may arrive as geoprocessing variables and are unpacked to the underlying value
        ' before use.
        m_InValue = cParameter.Value
      If TypeOf m_InValue Is IGPVariable Then
        m_InValue = CType(m_GPUtilities, IGPUtilities).UnpackGPValue(m_InValue)
      End If
      ' Only the raster layer and raster dataset type names are accepted; any other type stops
      ' execution with an error on this parameter.
      If m_InValue.DataType.Name = StringTable.GetString(30779) Then
        cRasterLayer = CType(CType(m_GPUtilities, IGPUtilities).OpenDataset(m_InValue), IRasterLayer)
        cTargetSourceRaster = RasterHelpers.ETG_OpenRasterFromLayer(cRasterLayer)
      ElseIf m_InValue.DataType.Name = StringTable.GetString(30806) Then
        cSourceRasterDataset = CType(CType(m_GPUtilities, IGPUtilities).OpenDataset(m_InValue), IRasterDataset2)
        cTargetSourceRaster = cSourceRasterDataset.CreateFullRaster
      Else
        message.AddError(2, (cParameter.Name + StringTable.GetString(29011)))
        Exit Sub
      End If
      'Get the dest surface
      Dim strSurface, strFileName, strPath, strExtension, strValRes As String
      Dim bLayerExists As Boolean
      ' Index 1 gives the output name, which is split into path, file name and extension by the
      ' call below.
      cParameter = CType(m_ParameterInfo.Element(1), IGPParameter)
      m_InValue = cParameter.Value
      If TypeOf m_InValue Is IGPVariable Then
        m_InValue = CType(m_GPUtilities, IGPUtilities).UnpackGPValue(m_InValue)
      End If

      strSurface = m_InValue.GetAsText()
      strPath = String.Empty
      strFileName = String.Empty
      strExtension = String.Empty
      bLayerExists = False
      '
      'splitting name
      strValRes = RasterFileUtils.ETG_IsValidRasterName(strSurface, strPath, strFileName, strExtension, bLayerExists, True)
      Select Case strValRes
        Case StringTable.GetString(30084) 'Is a valid layer name, yet only the filename can be checked
        ' On this result code an existing raster at the parsed path and name is opened and
        ' deleted; if the open or the delete fails, an error is added.
        Case StringTable.GetString(30089)
          Dim rasterDataset As IRasterDataset = RasterHelpers.ETG_OpenRasterDataset(strPath, strFileName)
          If rasterDataset Is Nothing Then
            strValRes = (StringTable.GetString(30255) + strSurface)
            message.AddError(2, strValRes)
          Else
            'worked fine
            bLog = RasterFileUtils.ETG_DeleteTempRaster(rasterDataset)
            If bLog Then
              ' A successful delete sets strValRes to the accepted code, so the check below lets
              ' execution go on.
              strValRes = StringTable.GetString(30084)
            Else
              strValRes = (StringTable.GetString(30255) + strSurface)
              message.AddError(2, strValRes)
            End If
          End If
        Case Else      'Not a valid name
          message.AddError(2, strValRes)
      End Select
      ' Execution stops here unless the name check ended with the accepted code, either directly
      ' or after the delete succeeded.
      If strValRes <> StringTable.GetString(30084) Then Exit Sub
      'Get the replacing surface
      cParameter = CType(m_ParameterInfo.Element(2), IGPParameter)
      m_InValue = cParameter.Value
      ' The replacement raster is optional, so an empty index 2 leaves cReplaceSourceRaster as
      ' Nothing.
      If Not m_InValue.IsEmpty Then
        If TypeOf m_InValue Is IGPVariable Then
          m_InValue = CType(m_GPUtilities, IGPUtilities).UnpackGPValue(m_InValue)
        End If
        If m_InValue.DataType.Name = StringTable.GetString(30779) Then
          cRasterLayer = CType(CType(m_GPUtilities, IGPUtilities).OpenDataset(m_InValue), IRasterLayer)
          cReplaceSourceRaster = RasterHelpers.ETG_OpenRasterFromLayer(cRasterLayer)
        ElseIf m_InValue.DataType.Name = StringTable.GetString(30806) Then
          cReplaceSourceRasterDataset = CType(CType(m_GPUtilities, IGPUtilities).OpenDataset(m_InValue), IRasterDataset2)
          cReplaceSourceRaster = cReplaceSourceRasterDataset.CreateFullRaster
        Else
          message.AddError(2, (cParameter.Name + StringTable.GetString(29011)))
          Exit Sub
        End If
      End If
      'Get the val to replace
      dblReplaceVal = 0
      cParameter = CType(m_ParameterInfo.Element(3), IGPParameter)
      m_InValue = cParameter.Value
      ' Execution needs either a numeric value or a replacement raster; for example, empty text
      ' with no raster is rejected, while empty text with a raster goes on with 0.
      If Not IsNumeric(m_InValue.GetAsText) And cReplaceSourceRaster Is Nothing Then
        message.AddError(2, StringTable.GetString(35488))
        Exit Sub
      End If
      '
      If IsNumeric(m_InValue.GetAsText) Then dblReplaceVal = CDbl(m_InValue.GetAsText)
      'Action Log
      LogFile.ET_WriteLogEntry(StringTable.GetString(29319), Me.DisplayName, True)
      'Now do the replacement
      cOutputSurface = RasterCalculator.ETG_ReplaceNoDataValues(strPath, strFileName, strExtension, cTargetSourceRaster, cReplaceSourceRaster, dblReplaceVal, False, False)
      ' A Nothing result is taken as failure: an error is added, two log entries are written, and
      ' pyramids are not built.
      If cOutputSurface Is Nothing Then
        message.AddError(2, (StringTable.GetString(29330) & Me.DisplayName & StringTable.GetString(35036)))
        'Add in log file
        LogFile.ET_WriteLogEntry(StringTable.GetString(29365), Me.DisplayName, True)
        LogFile.ET_WriteLogEntry(StringTable.GetString(29376), StringTable.GetString(29445), False)
        Exit Sub
      End If
      '
      If Left(SpatialFunctions.ET_GetArcGISVersion(), 2) = StringTable.GetString(30290) Then
        pBuildPyhr = CType(cOutputSurface, IRasterPyramid2)
        ' Pyramids are created only when the output does not already have them, so the step is
        ' skipped when they are present.
        If Not pBuildPyhr.Present Then
          pBuildPyhr.Create()
        End If
      Else
        pBuildPyhrOnSource = CType(cOutputSurface, IRasterPyramid)
        If Not pBuildPyhrOnSource.Present Then
          pBuildPyhrOnSource.Create()
        End If
      End If
      'Action Log
      LogFile.ET_WriteLogEntry(StringTable.GetString(29448), Me.DisplayName, True)
      LogFile.ET_WriteLogEntry(StringTable.GetString(29376), StringTable.GetString(29445), False)
      Exit Sub
    Catch
      ' Any exception in the steps above is reported as one error made of the display name, a
      ' StringTable text and the error description.
      message.AddError(2, Me.DisplayName + StringTable.GetString(29463) + Err.Description)
    End Try
  End Sub
#End Region
End Class
