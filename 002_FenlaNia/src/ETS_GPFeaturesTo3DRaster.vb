' Implements an ArcGIS geoprocessing tool that reads a feature layer and a raster, then writes an
' output feature class through the core engine's FeaturesTo3DRaster call. The framework reads
' ParameterInfo to get four positional parameters: input features, input raster, output feature
' class and an optional default double. It calls Validate as values change, then calls Execute
' once. Validate keeps the parameter definitions in m_pArguments, checks the raster's pixel type
' and derives the output's field schema from the output file type. Execute unpacks the values in
' index order, handles overwriting, may convert the raster to a temporary Int16 copy, runs the
' engine, removes the temporary raster and writes log entries.
Imports System.Runtime.InteropServices
Imports System.Xml
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesFile
Imports App

Public Class ETS_GPFeaturesTo3DRaster
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

    ''' <summary>
    ''' Scratch slot for the most recently unpacked parameter value. Validate and Execute both
    ''' overwrite it for each parameter, so it only holds meaning just after the step that set it.
    ''' </summary>
    Private m_ParamValues As ESRI.ArcGIS.Geodatabase.IGPValue
    ''' <summary>
    ''' Parameter definitions, filled on the first Validate call. Loop index i addresses the same
    ''' position here, in the incoming values and in the message list.
    ''' </summary>
    Private m_pArguments As IArray
    ''' <summary>
    ''' One GPUtilities instance, reused for unpacking, existence checks, opening, deleting and
    ''' packing values.
    ''' </summary>
    Private m_Utilities As ESRI.ArcGIS.Geoprocessing.GPUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilities

    Private ReadOnly Property DisplayName As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "Features to 3D Raster (ET Geowizards)"
        End Get
    End Property

    Private ReadOnly Property FullName As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Dim functionIndex As Integer = 29
            Return CType(NameFactory.bd(functionIndex), IName)
        End Get
    End Property

    Private ReadOnly Property HelpContext As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 5020
        End Get
    End Property

    Private ReadOnly Property HelpFile As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' No separator is inserted between the application directory and the string table
            ' entry, so the path is usable only if that entry starts with one.
            Return My.Application.Info.DirectoryPath & StringTable.GetString(28457)
        End Get
    End Property

    Private ReadOnly Property MetadataFile As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "ConvertFeaturesTo3DRaster.xml"
        End Get
    End Property

    Private ReadOnly Property Name As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "ConvertFeaturesTo3DRaster_ET"
        End Get
    End Property

    Private ReadOnly Property DialogCLSID As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function GetRenderer(pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the Boolean from the STE_GenFR IsLicensed call unchanged. The message and App
    ''' strings that the call may fill are discarded.
    ''' </summary>
    Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        'Check a license out and return true if checkout succeeded
        Dim pScriptLic As New ETS30_100.STE_GenFR
        Dim strMessage As String = String.Empty
        Dim bLicensed As Boolean
        Dim App As String = String.Empty
        bLicensed = pScriptLic.IsLicensed(strMessage, App)
        If bLicensed Then
            'license was checked out successfully
            Return True
        Else
            Return False
        End If
    End Function

    Private ReadOnly Property ParameterInfo As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' A new array is built on every read. The order of the Add calls fixes indexes 0 to 3,
            ' and both Validate and Execute read parameters by those positions, so reordering them
            ' breaks both. Any exception here yields Nothing.
            Try

                Dim pParameters As IArray = New ESRI.ArcGIS.esriSystem.Array

                'input features
                Dim pParamInFeats As IGPParameterEdit = New GPParameter
                With pParamInFeats
                    .DataType = New GPFeatureLayerType
                    .Value = New GPFeatureLayer
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = "Input Features"
                    .Name = "in_features"
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                pParameters.Add(pParamInFeats)

                'input 3D Raster
                Dim paramIn3DRaster As IGPParameterEdit = New GPParameter
                With paramIn3DRaster
                    .DataType = New DERasterDatasetType
                    .DataType = New GPRasterLayerType
                    .Value = New DERasterDataset
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = "Input 3D Raster"
                    .Enabled = True
                    .Name = "in_3d_raster"
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                End With
                pParameters.Add(paramIn3DRaster)

                'output feature class
                Dim pParamOutFC As IGPParameterEdit = New GPParameter
                With pParamOutFC
                    .DataType = New DEFeatureClassType
                    .Value = New DEFeatureClass
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    .DisplayName = "Output Feature Class"
                    .Enabled = True
                    .Name = "out_feature_class"
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                pParameters.Add(pParamOutFC)

                'default value
                Dim pDefaultVal As IGPParameterEdit = New GPParameter
                With pDefaultVal
                    .DataType = New GPDoubleType
                    .Value = New GPDouble
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = "Default Value"
                    .Enabled = True
                    .Name = "default_out"
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                End With
                pParameters.Add(pDefaultVal)


                Return pParameters
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the framework's InternalValidate first, then adds checks for each parameter by index.
    ''' Inputs 0 and 1 get quotes stripped, the raster's pixel type is checked, and for the output a
    ''' schema is built from the input features. ReplaceError(i, ...) relies on the message list
    ''' lining up with the parameters.
    ''' </summary>
    Private Function Validate(paramvalues As IArray, updateValues As Boolean, envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim pMessages As IGPMessages = New GPMessages
        Try
            Dim pParamName As IGPParameter
            Dim pParamValue As IGPParameter
            Dim pInputFeatures As IFeatureClass = Nothing
            Dim pRaster As IRaster = Nothing
            Dim pRasterDS As IRasterDataset2 = Nothing
            Dim pRasterLayerOld As IRasterLayer = Nothing
            Dim pGeoDS As IDEGeoDataset
            Dim aDataset As IDataset = Nothing
            Dim pEnv As IEnvelope = Nothing
            Dim pInSpatRef As ISpatialReference = Nothing
            Dim pBandSpatRef As ISpatialReference = Nothing

            Dim strResultPixelType As String
            Dim strLayerName As String = String.Empty

            'call base tool dialog box internal validate
            If m_pArguments Is Nothing Then
                m_pArguments = Me.ParameterInfo
            End If
            ' The returned message list replaces the empty one created above, and all later errors
            ' are written into it.
            pMessages = m_Utilities.InternalValidate(m_pArguments, paramvalues, updateValues, True, envMgr)


            Dim i As Integer

            For i = 0 To m_pArguments.Count - 1
                pParamName = m_pArguments.Element(i)
                pParamValue = paramvalues.Element(i)
                m_ParamValues = m_Utilities.UnpackGPValue(pParamValue)

                Dim pMsg As IGPMessage = pMessages.GetMessage(i)
                ' Empty values get no tool-specific checks.
                If m_ParamValues.IsEmpty Then

                Else


                    If i = 0 Then

                        If m_Utilities.Exists(m_ParamValues) Then
                            Dim strFeatText As String = m_ParamValues.GetAsText

                            'remove quotes if there are any
                            If strFeatText.Contains("""") Then
                                strFeatText = FileTypeResolver.ETG_FileNameWithoutQuotes(strFeatText)
                                m_ParamValues.SetAsText(strFeatText)
                            End If

                            Dim pQueryFilter As IQueryFilter = Nothing
                            ' DecodeFeatureLayer fills pInputFeatures and pQueryFilter through its
                            ' arguments. The filter is not read afterwards.
                            m_Utilities.DecodeFeatureLayer(m_ParamValues, pInputFeatures, pQueryFilter)
                        Else
                            'do nothing
                        End If
                    ElseIf i = 1 Then
                        Dim strRasterText As String = m_ParamValues.GetAsText

                        If m_Utilities.Exists(m_ParamValues) Then
                            'remove quotes if there are any
                            If strRasterText.Contains("""") Then
                                strRasterText = FileTypeResolver.ETG_FileNameWithoutQuotes(strRasterText)
                                m_ParamValues.SetAsText(strRasterText)
                            End If

                            ' Chooses the open path by data type name. A layer is resolved to an
                            ' IRaster through the helper, and a dataset creates a full raster. If
                            ' neither name matches, pRaster stays Nothing when it reaches
                            ' ETG_GetPixelType.
                            If m_ParamValues.DataType.Name = "GPRasterLayer" Then
                                pRasterLayerOld = m_Utilities.OpenDataset(m_ParamValues)
                                pRaster = RasterHelpers.ETG_OpenRasterFromLayer(pRasterLayerOld)
                            ElseIf m_ParamValues.DataType.Name = "DERasterDataset" Then
                                pRasterDS = m_Utilities.OpenDataset(m_ParamValues)
                                pRaster = pRasterDS.CreateFullRaster
                            End If

                            'chek raster pixel type
                            Dim pPixType As Short
                            ' ETG_GetPixelType returns a text and sets pPixType through its second
                            ' argument. Only the code 99 raises an error, with severity 2 on this
                            ' parameter.
                            strResultPixelType = RasterHelpers.ETG_GetPixelType(pRaster, pPixType)
                            If pPixType <> 99 Then
                                'all is well
                            Else
                                pMessages.ReplaceError(i, 2, pParamName.Name & ": Input Raster Pixel Type should be Double")
                            End If
                        Else
                            ' When the raster does not exist yet, the value is used as an
                            ' IDEGeoDataset to read its extent and spatial reference. If the value
                            ' is not one, the cast throws and the Catch below reports it.
                            pGeoDS = m_ParamValues
                            pEnv = pGeoDS.Extent
                            pInSpatRef = pGeoDS.SpatialReference
                        End If
                    ElseIf i = 2 Then
                        ' Quotes are stripped only from this local text. Unlike the inputs, the
                        ' output value itself is not rewritten.
                        Dim strParamText As String = m_ParamValues.GetAsText

                        'remove quotes if there are any
                        If strParamText.Contains("""") Then
                            strParamText = FileTypeResolver.ETG_FileNameWithoutQuotes(strParamText)
                        End If

                        ' An empty result from ETG_GetFileType means the format was not
                        ' recognised, and the output gets no schema work.
                        Dim strOutputFormat As String = FileTypeResolver.ETG_GetFileType(strParamText)
                        If strOutputFormat <> String.Empty Then
                            'format is ok
                            Dim pParamFeatureClass As IGPParameter = paramvalues.Element(0)
                            Dim pParamFC As IGPValue = m_Utilities.UnpackGPValue(pParamFeatureClass)
                            ' With no input features there is nothing to derive fields from, so
                            ' Continue For moves on to parameter 3.
                            If pParamFC.IsEmpty() Then Continue For

                            ' The input's fields are cloned, so the adaptations below change the
                            ' copy and not the input's field set.
                            Dim pOutputFC As IDETable = m_Utilities.DecodeDETable(pParamFC)
                            Dim pDeFC As IDEFeatureClass = pOutputFC
                            Dim pFlds As IFieldsEdit = pOutputFC.Fields
                            Dim pClonedFields As ESRI.ArcGIS.esriSystem.IClone = pFlds
                            Dim pClonedOutFields As IFieldsEdit = pClonedFields.Clone
                            Dim pOutFields As IFields = Nothing

                            ' The output extension picks the helper that adapts the fields. Any
                            ' other non-empty type reports an error and returns at once, skipping
                            ' checks on later parameters.
                            If strOutputFormat = ".shp" Then

                                pOutFields = FileTypeResolver.ETG_CreateFeatFields(pClonedOutFields)
                            ElseIf strOutputFormat = ".gdb" Then
                                pOutFields = FileTypeResolver.ETG_CreateGDBFeatFields(pClonedOutFields)
                            Else
                                pMessages.ReplaceError(i, 2, pParamName.DisplayName & ": the Type of the output feature class is unknown")
                                Return pMessages
                            End If

                            ' If the helper returns Nothing, the cloned fields are kept without
                            ' adaptation.
                            If Not pOutFields Is Nothing Then
                                pClonedOutFields = pOutFields
                            End If

                            Dim pWorkspaceGPVals As IGPValue
                            ' The output value is cloned and treated as a feature class element.
                            ' It gets the input's shape type and the adapted fields, then is
                            ' packed back into the parameter so the framework sees the derived
                            ' schema.
                            Dim pClonedGPVal As ESRI.ArcGIS.esriSystem.IClone = m_ParamValues
                            Dim pOutputFields As IGPValue = pClonedGPVal.Clone
                            Dim pOutputFeatureClass As IDEFeatureClass = pOutputFields

                            pOutputFeatureClass.ShapeType = pDeFC.ShapeType

                            pOutputFC = pOutputFeatureClass
                            pOutputFC.Fields = pClonedOutFields

                            pWorkspaceGPVals = pOutputFC
                            m_Utilities.PackGPValue(pWorkspaceGPVals, pParamValue)
                        End If
                    End If
                End If
            Next
            Return pMessages
        Catch
            ' Any exception becomes a single severity-2 error built from Err.Description.
            pMessages.AddError(2, "Error occured in : " & Err.Description & vbNewLine)
            Return pMessages

        End Try

    End Function

    ''' <summary>
    ''' Reads the four values in index order and unpacks each one that is an IGPVariable. It stops
    ''' early with an error if the raster is neither a layer nor a dataset, or if the output exists
    ''' and overwriting is off.
    ''' </summary>
    Private Sub Execute(paramvalues As IArray, trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, envMgr As IGPEnvironmentManager, message As IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Try

            'Setup the ETS_Core component object
            If WindowInterop.CoreEngine Is Nothing Then
                WindowInterop.CoreEngine = New ETS30_100.ETS_Core
            End If

            Dim pInputFeatures As IFeatureClass = Nothing
            Dim pInputRaster As IRaster = Nothing
            Dim pParam As IGPParameter
            Dim pInputRasterDS As IRasterDataset2 = Nothing
            Dim pInputRasterLayer As IRasterLayer = Nothing
            Dim pOutputFC As IFeatureClass = Nothing
            ' From here the local m_pArguments holds the run's parameter values; the definitions
            ' Validate uses stay in the field.
            Dim m_pArguments As IArray = paramvalues
            pParam = m_pArguments.Element(0)
            m_ParamValues = pParam.Value

            ' Unpack the value if an IGPVariable is passed in
            If TypeOf m_ParamValues Is IGPVariable Then
                m_ParamValues = m_Utilities.UnpackGPValue(m_ParamValues)
            End If
            Dim pQueryFilter As IQueryFilter = Nothing
            ' Fills pInputFeatures for the engine call. The query filter is ignored.
            m_Utilities.DecodeFeatureLayer(m_ParamValues, pInputFeatures, pQueryFilter)

            pParam = m_pArguments.Element(1)
            m_ParamValues = pParam.Value


            If TypeOf m_ParamValues Is IGPVariable Then
                m_ParamValues = m_Utilities.UnpackGPValue(m_ParamValues)
            End If

            ' Same branching as in Validate, but here an unmatched data type is a hard error and
            ' nothing runs.
            If m_ParamValues.DataType.Name = "GPRasterLayer" Then
                pInputRasterLayer = m_Utilities.OpenDataset(m_ParamValues)
                pInputRaster = RasterHelpers.ETG_OpenRasterFromLayer(pInputRasterLayer)
            ElseIf m_ParamValues.DataType.Name = "DERasterDataset" Then
                pInputRasterDS = m_Utilities.OpenDataset(m_ParamValues)
                pInputRaster = pInputRasterDS.CreateFullRaster
            Else
                message.AddError(2, pParam.Name & ": Invalid Input Raster (Dataset or Layer)")
                Return
            End If

            pParam = m_pArguments.Element(2)
            m_ParamValues = pParam.Value

            ' TryCast followed by a Nothing test has the same effect as the TypeOf checks used for
            ' the other parameters.
            Dim pGPVariable As IGPVariable = TryCast(m_ParamValues, IGPVariable)

            If Not pGPVariable Is Nothing Then
                m_ParamValues = m_Utilities.UnpackGPValue(m_ParamValues)
            End If

            Dim strOutFeat As String = m_ParamValues.GetAsText
            ' The environment manager is cast to IGeoProcessorSettings to read the OverwriteOutput
            ' setting.
            Dim pGPEnvDoOverwrite As IGeoProcessorSettings = envMgr
            If Not m_Utilities.Exists(m_ParamValues) Then
                'all is well
            Else
                'shape exists, check overwrite outputs setting
                If pGPEnvDoOverwrite.OverwriteOutput = True Then
                    'all is well
                    message.AddWarning(strOutFeat & ": Output Feature already exists, it will be overwritten")
                    ' The existing output is removed first, so the engine can write to the same
                    ' path.
                    m_Utilities.Delete(m_ParamValues) 'delete the shapefile
                Else
                    message.AddError(2, strOutFeat & ": Output Feature already exists")
                    Return
                End If
            End If

            pParam = m_pArguments.Element(3)
            m_ParamValues = pParam.Value
            Dim dDefRasterValue As Double

            If TypeOf m_ParamValues Is IGPVariable Then
                m_ParamValues = m_Utilities.UnpackGPValue(m_ParamValues)
            End If

            ' Numeric text is converted implicitly to Double. For example "12.5" gives 12.5, while
            ' empty or non-numeric text such as "abc" gives 0.
            If IsNumeric(m_ParamValues.GetAsText) Then
                dDefRasterValue = m_ParamValues.GetAsText
            Else
                dDefRasterValue = 0
            End If


            ' The engine fills this value. On failure it is appended directly after the display
            ' name in the error message.
            Dim strOutRasterUsed As String = String.Empty


            'write log entry
            LogFile.ET_WriteLogEntry("Features to 3D Raster", DisplayName, True)

            Dim aTempGPRaster As IRasterDataset2 = Nothing
            Dim finished As Boolean

            ' If the raster needs a type change and can be changed to Int16, a temporary Int16
            ' copy is written and replaces pInputRaster. Otherwise the original raster goes to the
            ' engine unchanged.
            If GridUtilities.ETG_NeedToChangeType(pInputRaster) = True Then
                Dim dMinInput As Double
                Dim dMaxInput As Double
                Dim strOutTempWorkspace As String = LicenseChecks.cc() 'get temp workspace
                Dim strOutTempRasterName As String = RasterFileUtils.ETG_GetTempRasterName("dummy", "")
                If GridUtilities.ETG_CanChangeType(pInputRaster, 0, "Int16", dMinInput, dMaxInput) = True Then

                    'change datatype
                    aTempGPRaster = GridUtilities.ETG_ChangeDataType(pInputRaster, strOutTempWorkspace, strOutTempRasterName, "dummy", "Int16", False, False, DisplayName, StringTable.GetString(30932))
                    ' The original reference is released before the full raster of the temporary
                    ' copy takes its place.
                    pInputRaster = Nothing
                    pInputRaster = aTempGPRaster.CreateFullRaster
                End If

            End If


            ' The engine returns the new feature class, or Nothing when it fails.
            pOutputFC = WindowInterop.CoreEngine.FeaturesTo3DRaster(pInputFeatures, pInputRaster, strOutFeat, dDefRasterValue, strOutRasterUsed)

            ' The temporary raster is deleted after the engine call, whether or not the call
            ' succeeded.
            If Not aTempGPRaster Is Nothing Then
                finished = RasterFileUtils.ETG_DeleteTempRaster(aTempGPRaster)
            End If

            ' A Nothing result is the only failure signal here. It adds an error and writes two
            ' log entries before returning.
            If pOutputFC Is Nothing Then
                message.AddError(2, "An error has occurred in when running: " & DisplayName & strOutRasterUsed)
                'write log entry

                LogFile.ET_WriteLogEntry(StringTable.GetString(29365), DisplayName, True)
                LogFile.ET_WriteLogEntry(StringTable.GetString(29376), StringTable.GetString(29445), False)

                Return
            Else
                'write log entry
                LogFile.ET_WriteLogEntry("Completed running: ", DisplayName, True)
                LogFile.ET_WriteLogEntry(StringTable.GetString(29376), StringTable.GetString(29445), False)

            End If


        Catch
            ' Any exception in the run becomes one severity-2 error showing the display name and
            ' Err.Description.
            message.AddError(2, DisplayName & vbNewLine & "Error Message:" & Err.Description)
        End Try
    End Sub

End Class
