' Implements a geoprocessing tool that builds a weighted Voronoi raster from a point feature
' layer. ParameterInfo defines six parameters in a fixed order: input points, output raster,
' weight field, barrier weight field, weight power and optional cell size. Validate and Execute
' both read them by index 0 to 5, so that order must stay in step across all three. Validate
' copies the input's extent and spatial reference onto the output raster description. Execute
' unpacks the values, removes an existing output raster, calls the core engine, then builds
' pyramids and logs the outcome.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ETS30_100
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Carto
Imports FenlaNia.ModFenlaNia
Imports App
Public Class ETS_GPWeightedVoronoi
   Implements IGPFunction
   ''' <summary>
   ''' Scratch holder for the parameter value being handled. Validate and Execute overwrite it at
   ''' every step, so its content only means something inside the current step.
   ''' </summary>
   Private m_value As IGPValue
    'local members
    Private [paramArray] As IArray
    ''' <summary>
    ''' Helper used for the framework's own validation, for packing and unpacking GP values, and for
    ''' resolving feature layers to feature classes.
    ''' </summary>
    Private util As GPUtilities



    Public Sub New()
      util = New GPUtilities
   End Sub

   Private ReadOnly Property IGPFunction_DisplayName() As String Implements IGPFunction.DisplayName
      Get
         IGPFunction_DisplayName = ETS_WEIGHTEDVORONOI_DISPLAY
      End Get
   End Property

   Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements IGPFunction.FullName
      Get
            IGPFunction_FullName = NameFactory.bd(61)

      End Get
   End Property

   Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements IGPFunction.HelpContext
      Get
         Return 2080
      End Get
   End Property

   Private ReadOnly Property IGPFunction_HelpFile() As String Implements IGPFunction.HelpFile
      Get
         IGPFunction_HelpFile = My.Application.Info.DirectoryPath & ETS_HELP_FILE
      End Get
   End Property

   Private ReadOnly Property IGPFunction_MetadataFile() As String Implements IGPFunction.MetadataFile
      Get
         IGPFunction_MetadataFile = ETS_METADATA_WEIGHTEDVORONOI
      End Get
   End Property

   Private ReadOnly Property IGPFunction_Name() As String Implements IGPFunction.Name
      Get
         IGPFunction_Name = ETS_WEIGHTEDVORONOI_NAME
      End Get
   End Property

   Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements IGPFunction.DialogCLSID
      Get
         IGPFunction_DialogCLSID = Nothing
      End Get
   End Property

   Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements IGPFunction.GetRenderer
      IGPFunction_GetRenderer = Nothing
   End Function

    ''' <summary>
    ''' Licensing is delegated to the shared generator form, which is created on first use. The two
    ''' strings are handed to it, but their contents are not read here afterwards.
    ''' </summary>
    Private Function IGPFunction_IsLicensed() As Boolean _
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Used to determine if the function should be licensed to execute.
        If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New STE_GenFRClass

        Dim datasrc As String = String.Empty
        Dim liclevel As String = String.Empty

        If WindowInterop.GeneratorForm.IsLicensed(datasrc, liclevel) Then

            IGPFunction_IsLicensed = True
        Else
            IGPFunction_IsLicensed = False
        End If
    End Function
    ''' <summary>
    ''' A new array is built on every call. Any exception while building it makes the property
    ''' return Nothing instead of a partial list.
    ''' </summary>
    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements IGPFunction.ParameterInfo
        Get
            Dim newItem As UID = New UID
            Try
                ' One UID object serves as the custom control for both field parameters, indexes 2
                ' and 3.
                newItem.Value = "{B2B0C072-2439-4fce-AD29-EB8CC3312CDA}"

                Dim params As IArray
                params = New ESRI.ArcGIS.esriSystem.Array()


                ' Input_Surface_Points
                ' Create a parameter object
                Dim param As IGPParameterEdit
                param = New ESRI.ArcGIS.Geoprocessing.GPParameter

                ' Create a point feature class domain, and add it to the parameter object
                Dim pointDomain As IGPFeatureClassDomain
                pointDomain = New GPFeatureClassDomain

                ' Add the point geometry type
                pointDomain.AddType(esriGeometryType.esriGeometryPoint)

                With param
                    .DataType = New GPFeatureLayerType
                    .Domain = pointDomain
                    .Value = New GPFeatureLayer
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ETS_INPUT_SURFACE_POINT_DISPLAY
                    .Name = ETS_INPUT_SURFACE_POINT_NAME
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With

                ' Add the parameter to the params array
                params.Add(param)


                ' Output voronoi Raster
                ' Create a parameter object
                param = New ESRI.ArcGIS.Geoprocessing.GPParameter
                ' Output raster dataset. Validate replaces its value with a copy that carries the
                ' input extent, the input spatial reference and a single band.
                With param
                    .DataType = New DERasterDatasetType
                    .Value = New DERasterDataset
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    .DisplayName = ETS_OUTPUT_RASTER_VORONOI_DISPLAY
                    .Enabled = True
                    .Name = ETS_OUTPUT_RASTER_VORONOI_NAME
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With

                params.Add(param)


                ' Output Point Weight Field
                ' Create a parameter object
                param = New ESRI.ArcGIS.Geoprocessing.GPParameter
                With param
                    .DataType = New FieldType
                    ' Only short and long integer fields are allowed as weights.
                    Dim fieldDomain As IGPFieldDomain = New GPFieldDomain
                    fieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                    fieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                    .Domain = fieldDomain
                    .Value = New Field
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ETS_OUTPUT_POINT_WEIGHT_FIELD_DISPLAY
                    .Enabled = True
                    ' The dependency on the input points parameter makes the field list come from
                    ' the chosen point layer.
                    .AddDependency(ETS_INPUT_SURFACE_POINT_NAME)
                    .Name = ETS_OUTPUT_POINT_WEIGHT_FIELD_NAME
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    .ControlCLSID = newItem
                End With

                params.Add(param)

                ' Output barrier Point Weight Field
                ' Create a parameter object
                param = New ESRI.ArcGIS.Geoprocessing.GPParameter
                With param
                    .DataType = New FieldType
                    ' The barrier weight field uses the same integer-only domain and the same
                    ' dependency as the weight field above.
                    Dim fieldDomain As IGPFieldDomain = New GPFieldDomain
                    fieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                    fieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                    .Domain = fieldDomain
                    .Value = New Field
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ETS_OUTPUT_BARRIER_POINT_WEIGHT_FIELD_DISPLAY
                    .Enabled = True
                    .AddDependency(ETS_INPUT_SURFACE_POINT_NAME)
                    .Name = ETS_OUTPUT_BARRIER_POINT_WEIGHT_FIELD_NAME
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    .ControlCLSID = newItem
                End With

                params.Add(param)


                ' Weight Power
                ' Create a parameter object
                param = New ESRI.ArcGIS.Geoprocessing.GPParameter
                With param
                    .DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleType
                    .Value = New ESRI.ArcGIS.Geoprocessing.GPDouble
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ETS_OUTPUT_WEIGHT_POWER_DISPLAY
                    .Enabled = True
                    .Name = ETS_OUTPUT_WEIGHT_POWER_NAME
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With

                params.Add(param)


                ' Cell Size
                ' Create a parameter object
                param = New ESRI.ArcGIS.Geoprocessing.GPParameter
                With param
                    .DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleType
                    .Value = New ESRI.ArcGIS.Geoprocessing.GPDouble
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = ETS_OUTPUT_CELL_SIZE_DISPLAY
                    .Enabled = True
                    .Name = ETS_OUTPUT_CELL_SIZE_NAME
                    ' The only optional parameter. Execute turns an empty or non-numeric value
                    ' into a cell size of 0.
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                End With

                params.Add(param)


                IGPFunction_ParameterInfo = params
            Catch
                IGPFunction_ParameterInfo = Nothing
            End Try

        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements IGPFunction.Validate
        Dim gpMessages As IGPMessages = New GPMessages
        Dim newparam As IGPParameter
        Dim param As IGPParameter
        Dim a As Integer
        Dim returnmessage As String = String.Empty

        Dim raster As IRaster = Nothing
        Dim rstrDataset As IRasterDataset2 = Nothing
        Dim rstrLayer As IRasterLayer = Nothing
        Dim dataset As IDataset = Nothing
        Dim env As IEnvelope = Nothing
        Dim obsDataset As IGeoDataset
        Dim xSpRef As ISpatialReference = Nothing
        Dim filtro As IFeatureClass = Nothing
        Dim surface As IDEGeoDataset
        Try

            ' The parameter schema is built only once and reused by later validations.
            If ([paramArray] Is Nothing) Then [paramArray] = IGPFunction_ParameterInfo

            ' The framework's check returns one message per parameter. The checks below overwrite
            ' these messages by position a, so message order must match parameter order.
            gpMessages = util.InternalValidate([paramArray], paramvalues, updateValues, True, envMgr)

            For a = 0 To [paramArray].Count - 1
                param = [paramArray].Element(a)
                newparam = paramvalues.Element(a)

                m_value = util.UnpackGPValue(newparam)
                Dim thePar As IGPMessage
                thePar = gpMessages.GetMessage(a)

                ' An empty value skips the custom checks and keeps whatever message
                ' InternalValidate produced for it.
                If m_value.IsEmpty Then GoTo NEXT_PARAMETER
                Select Case a
                    Case 0
                        'check existence of the input points
                        If util.Exists(m_value) Then
                            Dim observeddata As String = m_value.GetAsText
                            If observeddata.Contains(Chr(34)) Then
                                observeddata = FileTypeResolver.ETG_FileNameWithoutQuotes(observeddata)
                                m_value.SetAsText(observeddata)
                            End If

                            Dim queryFilter As IQueryFilter = Nothing
                            util.DecodeFeatureLayer(m_value, filtro, queryFilter)
                            obsDataset = filtro
                            env = obsDataset.Extent
                            xSpRef = obsDataset.SpatialReference
                            GoTo NEXT_PARAMETER
                        End If

                        ' A value that does not exist yet is read as a geodataset description, and
                        ' its declared extent and spatial reference are used instead.
                        surface = m_value
                        env = surface.Extent
                        xSpRef = surface.SpatialReference

                        GoTo NEXT_PARAMETER

                    ' Depends on case 0 running earlier in the same loop. When the input is empty,
                    ' env and xSpRef stay Nothing and are copied onto the output as they are.
                    Case 1
                        Dim filepath As String = String.Empty
                        Dim filename As String = String.Empty
                        Dim extension As String = String.Empty
                        Dim okext As Boolean = False
                        Dim status As String = m_value.GetAsText

                        If status.Contains(Chr(34)) Then
                            status = FileTypeResolver.ETG_FileNameWithoutQuotes(status)
                            Dim pMSg As IGPMessage = m_value.SetAsText(status)
                        End If
                        ' The name check returns a status string and splits the path into folder,
                        ' file name and extension. Only the status is used here.
                        Dim validName As String = RasterFileUtils.ETG_IsValidRasterName(status, filepath, filename, extension, okext, True)
                        Select Case validName
                            Case "Valid Path" 'path is there but the filename maybe exist
                            Case "Missing Parameter" 'complete path is there
                                gpMessages.ReplaceError(a, 2, "The output raster already exists and will be overwritten")
                            Case Else 'is not a path
                                gpMessages.ReplaceError(a, 2, param.Name & ": " & validName)
                        End Select

                        ' The value is cloned so the extent, spatial reference and band count are
                        ' set on a new description. PackGPValue then writes that description back
                        ' into the parameter.
                        surface = CType(m_value, IClone).Clone()
                        surface.Extent = env
                        surface.SpatialReference = xSpRef

                        Dim demraster As IDERasterDataset = surface
                        demraster.BandCount = 1

                        Dim pDataElement As IDataElement = demraster
                        Dim outGPValue As IGPValue = pDataElement

                        util.PackGPValue(outGPValue, newparam)
                        GoTo NEXT_PARAMETER


                    ' The weight and barrier fields need nothing beyond the framework's check and
                    ' their integer domain.
                    Case 2, 3
                        Exit Select
                    Case 4
                        ' Weight power must parse as a number. For example, "2" or "1.5" passes,
                        ' while "abc" replaces the message with an error.
                        If Not IsNumeric(m_value.GetAsText) Then
                            gpMessages.ReplaceError(a, 2, param.Name & ":  must be a double value")
                        End If
                    Case 5
                        ' Same numeric check for cell size. The check is reached only when a value
                        ' is present, because empty values were skipped above.
                        If Not IsNumeric(m_value.GetAsText) Then
                            gpMessages.ReplaceError(a, 2, param.Name & ":  must be a double value")
                        End If
                End Select

NEXT_PARAMETER:
            Next a

            IGPFunction_Validate = gpMessages

        Catch ex As Exception
            ' Err.Description holds the text of the caught exception. The error is added alongside
            ' any messages already collected.
            gpMessages.AddError(2, ETS_VALIDATE_ERROR_0 & Err.Description & ETS_VALIDATE_ERROR_1)
            IGPFunction_Validate = gpMessages
        End Try

    End Function

    ''' <summary>
    ''' Reads the six values in schema order, unwrapping each one from a variable when needed. It
    ''' then passes everything to the core engine's WeightedVoronoi and finishes the result raster.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements IGPFunction.Execute

        Dim inFeatures As IFeatureClass = Nothing
        Dim weightField As String
        Dim barrierField As String
        Dim weightPow As Double
        Dim cellSize As Double
        Dim outSurface As IRasterDataset2 = Nothing
        Dim inPoints As IFeatureClass = Nothing
        Dim param As IGPParameter
        Dim filePrefix As String
        Dim filePath As String
        Dim filename As String
        Dim extension As String
        Dim okext As Boolean
        Dim returnmessage As String
        Dim output As String
        Dim doDeleteTempRaster As Boolean
        Try

            ' The shared core engine is created on first use and reused on later runs.
            If (WindowInterop.CoreEngine Is Nothing) Then WindowInterop.CoreEngine = New ETS_CoreClass

            ' From here on, the local paramArray holds the run values. The field keeps the
            ' parameter definitions Validate uses.
            Dim [paramArray] As IArray = paramvalues

            ' Specify input points
            param = [paramArray].Element(0)
            m_value = param.Value

            ' Values arriving as GP variables are unwrapped to the underlying value before they
            ' are read.
            If TypeOf m_value Is IGPVariable Then
                m_value = util.UnpackGPValue(m_value)
            End If
            Dim queryFilter As IQueryFilter = Nothing
            ' Resolves the input layer to the point feature class handed to the engine.
            util.DecodeFeatureLayer(m_value, inPoints, queryFilter)

            ' Specify voronoi raster output filter
            param = [paramArray].Element(1)
            m_value = param.Value
            If TypeOf m_value Is IGPVariable Then
                m_value = util.UnpackGPValue(m_value)
            End If
            returnmessage = m_value.GetAsText
            filePath = String.Empty
            filename = String.Empty
            extension = String.Empty
            okext = False
            ' Besides the status, this call fills filePath, filename and extension. These three
            ' values later tell the engine where to write the raster.
            output = RasterFileUtils.ETG_IsValidRasterName(returnmessage, filePath, filename, extension, okext, True)
            Select Case output
                Case "Valid Path" 'path is there but the filename maybe exist
                Case "Missing Parameter" 'complete path is there
                    ' The existing raster must be opened before it can be deleted. If it cannot be
                    ' opened, the run stops before the delete.
                    Dim demraster As IRasterDataset = RasterHelpers.ETG_OpenRasterDataset(filePath, filename)
                    ' When the existing raster cannot be opened, one error naming the path is
                    ' added and the run stops without computing anything.
                    If demraster Is Nothing Then
                        output = ETS_SRFC_OUTFILES & returnmessage
                        message.AddError(2, output)
                        Exit Sub
                    End If
                    'the file exist we need to delete it.
                    doDeleteTempRaster = RasterFileUtils.ETG_DeleteTempRaster(demraster)
                    ' A failed delete also stops the run, so an old raster is never silently kept
                    ' under the output name.
                    If doDeleteTempRaster = False Then
                        output = ETS_SRFC_OUTFILES & returnmessage
                        message.AddError(2, output)
                        Exit Sub
                    Else
                        output = ETS_VALID_PATH
                    End If
                Case Else
                    message.AddError(2, output)
            End Select

NEXT_FILTER:

            ' Specify output point weight field
            param = [paramArray].Element(2)
            m_value = param.Value
            If TypeOf m_value Is IGPVariable Then
                m_value = util.UnpackGPValue(m_value)
            End If
            ' Only the field name as text is passed on. The engine resolves it against the point
            ' class.
            weightField = m_value.GetAsText

            ' Specify output barrier point weight field
            param = [paramArray].Element(3)
            m_value = param.Value
            If TypeOf m_value Is IGPVariable Then
                m_value = util.UnpackGPValue(m_value)
            End If
            barrierField = m_value.GetAsText

            ' Weight Power
            param = [paramArray].Element(4)
            m_value = param.Value
            If TypeOf m_value Is IGPVariable Then
                m_value = util.UnpackGPValue(m_value)
            End If
            ' CDbl throws on non-numeric text. Validate normally catches that earlier, and if it
            ' does not, the outer Catch reports it.
            weightPow = CDbl(m_value.GetAsText)

            ' Cell Size is null, Double is set to default 0 , checking for not double.
            param = [paramArray].Element(5)
            m_value = param.Value

            If TypeOf m_value Is IGPVariable Then
                m_value = util.UnpackGPValue(m_value)
            End If
            ' Example: an empty cell size text fails IsNumeric and gives 0, while "25" gives 25.0.
            If IsNumeric(m_value.GetAsText) Then
                cellSize = CDbl(m_value.GetAsText)
            Else
                cellSize = 0
            End If

            ' Starts empty and is passed to the engine. Whatever it holds afterwards is appended
            ' to the failure message.
            filePrefix = String.Empty


            ' Logs the start of the run before the engine call, so a failure below still has a
            ' matching start entry.
            LogFile.ET_WriteLogEntry(ETS_ACTION_EXECUTE, IGPFunction_DisplayName, True)

            ' The engine writes the raster at filePath, filename and extension. A Nothing result
            ' is treated as failure.
            outSurface = WindowInterop.CoreEngine.WeightedVoronoi(inPoints, filePath, filename, extension, weightField, barrierField, weightPow, cellSize, filePrefix)

            If outSurface Is Nothing Then

                ' The failure path adds one error, writes a failure entry and an end-of-process
                ' entry to the log, and returns without touching pyramids.
                message.AddError(2, ETS_SPACE_RCLC_ERROR & IGPFunction_DisplayName & filePrefix)

                LogFile.ET_WriteLogEntry(ETS_ACTION_EXECUTE_NOK, IGPFunction_DisplayName, True)
                LogFile.ET_WriteLogEntry("End of process", "-", False)

                Exit Sub

            Else
                'create the pyramid

                If Left(SpatialFunctions.ET_GetArcGISVersion, 2) = "10" Then ' for now I keep this in order to be avoid possible problems from the release 3.0 post-processing (verification)
                    Dim pPyramid2 As IRasterPyramid2
                    pPyramid2 = outSurface
                    ' Pyramids are built only when none exist yet, so a raster that already has
                    ' them is left as it is.
                    If Not pPyramid2.Present Then pPyramid2.Create()
                Else
                    Dim pPyramid As IRasterPyramid
                    pPyramid = outSurface
                    If Not pPyramid.Present Then pPyramid.Create()
                End If

                ' Success is logged only after the pyramid step has finished.
                LogFile.ET_WriteLogEntry(ETS_ACTION_EXECUTE_OK, IGPFunction_DisplayName, True)
                LogFile.ET_WriteLogEntry("End of process", "-", False)
            End If

        Catch ex As Exception

            ' Any exception in the run becomes a single error that combines the tool's display
            ' name with the exception text.
            message.AddError(2, IGPFunction_DisplayName & ETS_EXEC_TERMINATE & Err.Description)
        End Try

    End Sub
End Class
