' Exposes a geoprocessing tool that traces contour polylines from a raster surface and writes them
' to a new feature class. ParameterInfo defines five positional parameters: input raster, output
' contours, interval, base contour and smoothing. Validate and Execute both read them by those
' index positions. Validate opens the input raster to check its pixel type, then describes the
' output with the input's extent and spatial reference, polyline shape and a double CONTOURHEIGHT
' field. Execute reopens the input, handles an existing output, may swap in a 64-bit temporary
' copy of the raster, and passes the values to the shared core engine's contour interpolation.
Imports System.IO
Imports System.Runtime.InteropServices

Imports ESRI
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto

Imports ETS30_100
Imports App

''' <summary>
''' Provides an interface for users to create map linework by interpolating raster grids.
''' </summary>
Public Class ETS_GPContoursFromRaster
    Implements IGPFunction

#Region "Class level declarations"
    ''' <summary>
    ''' Scratch value reused by Validate and Execute; each step overwrites it with the unpacked
    ''' value of the parameter it is reading, so it carries no meaning from one step to the next.
    ''' </summary>
    Dim m_value As IGPValue
    ''' <summary>
    ''' Parameter definitions cached the first time Validate runs; InternalValidate compares the
    ''' caller's values against these.
    ''' </summary>
    Dim m_paramvalues As IArray
    ''' <summary>
    ''' Helper for unpacking, opening, checking and deleting geoprocessing values, created once per
    ''' instance and used by both Validate and Execute.
    ''' </summary>
    Dim m_gpUtilities As GPUtilities

#End Region

#Region "Constructor"
    Sub New()
        m_gpUtilities = New GPUtilities
    End Sub
#End Region

#Region "IGPFunction Implementations"
    Private ReadOnly Property iGPFunction2_DisplayName() As String Implements IGPFunction.DisplayName
        Get
            Return "Create Contours From Raster"
        End Get
    End Property
    Private ReadOnly Property iGPFunction2_FullName() As IName Implements IGPFunction.FullName
        Get
            Return CType(NameFactory.bd(52), IName)
        End Get
    End Property
    Private ReadOnly Property iGPFunction2_HelpContext() As Integer Implements IGPFunction.HelpContext
        Get
            Return 5030
        End Get
    End Property
    Private ReadOnly Property iGPFunction2_HelpFile() As String Implements IGPFunction.HelpFile
        Get
            ' The help file is looked up in a Resources folder under the running application's
            ' directory, so it follows the install location.
            Return My.Application.Info.DirectoryPath + "\Resources\ETS.chm"
        End Get
    End Property
    Private ReadOnly Property iGPFunction2_MetadataFile() As String Implements IGPFunction.MetadataFile
        Get
            Return "contoursfromraster.xml"
        End Get
    End Property
    Private ReadOnly Property iGPFunction2_Name() As String Implements IGPFunction.Name
        Get
            Return "FromRasterCreateContours"
        End Get
    End Property
    Private ReadOnly Property iGPFunction2_DialogCLSID() As UID Implements IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function iGPFunction2_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function
    ''' <summary>
    ''' Licensing is delegated to the generator form held in WindowInterop, which is created here on
    ''' first use so later calls reuse it; the product and message text it fills in are discarded
    ''' and only the Boolean result is passed on.
    ''' </summary>
    Private Function iGPFunction2_IsLicensed() As Boolean Implements IGPFunction.IsLicensed
        If WindowInterop.GeneratorForm Is Nothing Then
            WindowInterop.GeneratorForm = New STE_GenFR
        End If
        Dim strProduct As String = String.Empty
        Dim strMsg As String = String.Empty
        If CType(WindowInterop.GeneratorForm, _STE_GenFR).IsLicensed(strProduct, strMsg) = True Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds a fresh parameter list on each call. The order is the contract: Validate and Execute
    ''' address the parameters as elements 0 to 4, so inserting or reordering one shifts every index
    ''' in both. Any exception while building yields Nothing rather than a partial list.
    ''' </summary>
    Private ReadOnly Property iGPFunction2_ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            Try
                Dim params As IArray = New esriSystem.Array

                'Parameter 0: Raster
                Dim param As IGPParameterEdit = New GPParameter
                param.DataType = New DERasterDatasetType
                param.DataType = New GPRasterLayerType
                param.Value = New DERasterDataset
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = "Input Raster"
                param.Enabled = True
                param.Name = "inputraster"
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                params.Add(param)

                'Parameter 1: Output Contours
                param = New GPParameter
                param.DataType = New DEFeatureClassType
                param.Value = New DEFeatureClass
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                param.DisplayName = "Output Contours"
                param.Enabled = True
                param.Name = "outputcontours"
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                params.Add(param)

                'Parameter 2: Contour Interval
                param = New GPParameter
                param.DataType = New GPDoubleType
                param.Value = New GPDouble
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = "Contour Interval"
                param.Enabled = True
                param.Name = "contourinterval"
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                params.Add(param)

                'Parameter 3: Base Contour
                param = New GPParameter
                param.DataType = New GPDoubleType
                param.Value = New GPDouble
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = "Base Contour"
                param.Enabled = True
                param.Name = "basecontour"
                param.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                params.Add(param)

                'Parameters 4: Smooth Contours?
                param = New GPParameter
                param.DataType = New GPBooleanType
                param.Value = New GPBoolean
                param.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param.DisplayName = "Smooth Contour Line"
                param.Enabled = True
                param.Name = "smoothcontours"
                ' Only smoothing is optional; the four parameters above it are required.
                param.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                params.Add(param)

                'OUTPUT
                Return params
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the framework's internal validation first, then adds tool-specific checks per
    ''' parameter. For the output parameter it writes a described schema back into the caller's
    ''' value, so that schema is available before Execute runs. Errors replace the message at the
    ''' parameter's own index, so each error appears against that parameter.
    ''' </summary>
    Private Function iGPFunction2_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As IGPEnvironmentManager) As IGPMessages Implements IGPFunction.Validate
        Dim pMessages As IGPMessages = New GPMessages
        Try
            Dim pGPParam As IGPParameter
            Dim pEditVar As IGPParameter
            Dim pBasicVal As IGPValue

            Dim pRaster As IRaster = Nothing
            Dim pRasterDataset As IRasterDataset2 = Nothing
            Dim pRLayer As IRasterLayer = Nothing
            Dim iPixelType As Short

            Dim strMsg As String = String.Empty

            Dim aoi As IDEGeoDataset

            'Set properties
            If m_paramvalues Is Nothing Then
                ' The definitions are fetched on first validation and reused by later ones.
                m_paramvalues = Me.iGPFunction2_ParameterInfo
            End If

            'Internal Validate
            pMessages = m_gpUtilities.InternalValidate(m_paramvalues, paramvalues, updateValues, True, envMgr)

            ' Extent and spatial reference are filled while handling the input (index 0) and read
            ' while handling the output (index 1); this depends on the loop visiting indices in
            ' ascending order. If the input is empty they stay Nothing and are assigned to the
            ' output as Nothing.
            Dim pTempDS As IDataset = Nothing
            Dim pOutputExtent As IEnvelope = Nothing
            Dim pOutputSpatialReference As ISpatialReference = Nothing

            'Find Output parameter
            Dim i As Integer = 0
            ' Each definition is paired with the caller's value at the same index, so both arrays
            ' must share order and length.
            For i = 0 To m_paramvalues.Count - 1
                pGPParam = m_paramvalues.Element(i)
                pEditVar = paramvalues.Element(i)
                m_value = m_gpUtilities.UnpackGPValue(pEditVar)

                Dim pEditMessage As IGPMessage = pMessages.GetMessage(i)
                ' Empty values get no tool-specific checks; errors for missing required values
                ' come from InternalValidate.
                If (m_value.IsEmpty()) Then
                    Continue For
                End If

                Dim strInput As String
                Dim dDataset As IGeoDataset

                Select Case i
                    Case 0
                        strInput = m_value.GetAsText

                        'check for existence
                        If m_gpUtilities.Exists(m_value) = True Then
                            ' Paths containing this marker are rewritten to the format the
                            ' application's helpers expect, and the rewritten text is stored back
                            ' into the value before the dataset is opened.
                            If strInput.Contains(StringTable.sw(28454)) Then
                                strInput = FileTypeResolver.ETG_ConvertPathToETSFormat(strInput)
                                Dim junk As IGPMessage = m_value.SetAsText(strInput)
                            End If

                            ' A raster is opened only for the "GPRasterLayer" and "DERasterDataset" type names.
                            Select Case m_value.DataType.Name
                                Case "GPRasterLayer"
                                    pRLayer = m_gpUtilities.OpenDataset(m_value)
                                    pRaster = RasterHelpers.ETG_OpenRasterFromLayer(pRLayer)

                                Case "DERasterDataset"
                                    pRasterDataset = m_gpUtilities.OpenDataset(m_value)
                                    pRaster = pRasterDataset.CreateFullRaster

                            End Select

                            ' The opened raster supplies the extent and spatial reference later
                            ' copied onto the output description.
                            dDataset = pRaster
                            pOutputExtent = dDataset.Extent
                            pOutputSpatialReference = dDataset.SpatialReference

                            Dim strGridType As String = RasterHelpers.ETG_GetPixelType(pRaster, iPixelType)
                            ' Pixel type codes up to 9, plus the code 99, are accepted; any other
                            ' code replaces this parameter's message with an error. For example, a
                            ' code of 9 passes and 10 fails.
                            If (iPixelType <= 9) Or (iPixelType = 99) Then
                                'Proper grid type
                            Else
                                pMessages.ReplaceError(i, 2, pGPParam.Name + ") must have integer pixel type")
                            End If


                        Else
                            'Doesn't exist now
                            aoi = m_value
                            ' An input that does not exist yet is read as a dataset description,
                            ' which still carries an extent and spatial reference for the output.
                            pOutputExtent = aoi.Extent
                            pOutputSpatialReference = aoi.SpatialReference

                        End If

                    Case 1
                        'ouput 
                        strInput = m_value.GetAsText

                        ' The same path conversion as for the input is applied, but only to the
                        ' local text used to extract the name; the stored value is not changed.
                        If strInput.Contains(StringTable.sw(28454)) Then
                            strInput = FileTypeResolver.ETG_ConvertPathToETSFormat(strInput)
                        End If
                        Dim strParam As String
                        strParam = FileTypeResolver.ET_GetFeatureClassNameFromPath(strInput)

                        ' When no feature class name can be resolved from the path, the output
                        ' description is left unchanged.
                        If Not strParam = String.Empty Then

                            ' A new, empty field collection is built each time, so the lookup
                            ' finds nothing and CONTOURHEIGHT is added as its single double field.
                            Dim pFields As IFields = New Fields
                            Dim pFieldsEdit As IFieldsEdit = pFields
                            Dim iHeightIndex As Long = pFieldsEdit.FindField("CONTOURHEIGHT")
                            If iHeightIndex = -1 Then
                                Dim pField As IFieldEdit = New Field
                                pField.Name = "CONTOURHEIGHT"
                                pField.Type = esriFieldType.esriFieldTypeDouble
                                pFieldsEdit.AddField(pField)
                            End If

                            ' The output value is cloned before editing, and the edited clone, not
                            ' the original, is packed back into the caller's parameter.
                            Dim pTempGPValue As IClone = m_value
                            pBasicVal = pTempGPValue.Clone()
                            aoi = pBasicVal
                            aoi.Extent = pOutputExtent
                            aoi.SpatialReference = pOutputSpatialReference

                            'Cast as IDEFeatureClass
                            Dim pFeatureClass As IDEFeatureClass = CType(aoi, IDEFeatureClass)
                            ' Contours are lines, so the description declares polyline geometry.
                            pFeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline

                            'Cast as IDETable
                            Dim pTable As IDETable
                            pTable = CType(pFeatureClass, IDETable)
                            pTable.Fields = pFields

                            pBasicVal = pTable
                            ' Packing into pEditVar is what makes the described extent, spatial
                            ' reference, shape and fields visible to the caller.
                            m_gpUtilities.PackGPValue(CType(pBasicVal, IGPValue), pEditVar)
                        End If

                    ' The base contour accepts any number, including zero and negatives, so it
                    ' gets no check.
                    Case 3
                        'base contour

                    Case 2
                        'contour interval
                        Dim dvalue As Double = CDbl(m_value.GetAsText)
                        ' Intervals of zero or less are rejected; for example 0 or -5 produce an
                        ' error and 0.5 passes. Text that CDbl cannot convert raises an exception,
                        ' which the outer handler reports as a general validation error.
                        If dvalue <= 0 Then
                            pMessages.ReplaceError(i, 2, pGPParam.DisplayName + " must be greater than 0.")
                        End If

                End Select

            Next

            Return pMessages

        Catch
            ' Any exception during the checks is added as one general error alongside the messages
            ' already gathered.
            pMessages.AddError(2, "Error in validate function: " + Err.Description + ". Contact software vendor!")
            Return pMessages
        End Try

    End Function

    ''' <summary>
    ''' Reads the five parameters by index, unpacking any that arrive as variables, then builds the
    ''' contours. Each failure path adds an error to message and returns without throwing, and
    ''' exceptions are caught and reported the same way.
    ''' </summary>
    Private Sub iGPFunction2_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As IGPEnvironmentManager, ByVal message As IGPMessages) Implements IGPFunction.Execute
        Dim pRaster As IRaster = Nothing
        Dim pRLayer As IRasterLayer = Nothing
        Dim pRasterDataset As IRasterDataset2 = Nothing
        Try

            ' The core engine is shared through WindowInterop and created here only if no earlier
            ' call has done so.
            If WindowInterop.CoreEngine Is Nothing Then
                WindowInterop.CoreEngine = New ETS_Core
            End If

            'A local holds this run's values, so the definitions Validate uses stay in the field
            Dim m_paramvalues As IArray = paramvalues
            Dim pGPParam As IGPParameter = m_paramvalues.Element(0)
            m_value = pGPParam.Value

            'Initialize the variable
            If TypeOf (m_value) Is IGPVariable Then m_value = m_gpUtilities.UnpackGPValue(m_value)

            ' As in Validate, only these two data type names can be opened; any other type stops
            ' the run with an error before the output is touched.
            If m_value.DataType.Name = "GPRasterLayer" Then
                pRLayer = m_gpUtilities.OpenDataset(m_value)
                pRaster = RasterHelpers.ETG_OpenRasterFromLayer(pRLayer)
            ElseIf m_value.DataType.Name = "DERasterDataset" Then
                pRasterDataset = m_gpUtilities.OpenDataset(m_value)
                pRaster = pRasterDataset.CreateFullRaster()

            Else
                message.AddError(2, pGPParam.Name + " is not a recognized raster surface at 10.0.")
                Exit Sub
            End If

            '1. Set output variable
            pGPParam = m_paramvalues.Element(1)
            m_value = pGPParam.Value
            If TypeOf (m_value) Is IGPVariable Then m_value = m_gpUtilities.UnpackGPValue(m_value)
            Dim strOutputContours As String = m_value.GetAsText

            'Check Overwrite
            Dim pGPProcessEnv As IGeoProcessorSettings
            pGPProcessEnv = envMgr
            ' An existing output is deleted, with a warning, only when the environment's overwrite
            ' setting is on; otherwise the run stops with an error.
            If m_gpUtilities.Exists(m_value) = True Then
                If pGPProcessEnv.OverwriteOutput Then
                    message.AddWarning(strOutputContours + StringTable.sw(29070))
                    m_gpUtilities.Delete(m_value)
                Else
                    message.AddError(2, strOutputContours + " already exists")
                    Exit Sub
                End If
            End If

            '2. Set Contour Interval
            pGPParam = m_paramvalues.Element(2)
            m_value = pGPParam.Value
            If TypeOf (m_value) Is IGPVariable Then m_value = m_gpUtilities.UnpackGPValue(m_value)
            ' Converted without a range check here; intervals of zero or less are rejected in
            ' Validate.
            Dim dContourIntervalInput As Double = CDbl(m_value.GetAsText)

            '3. Set base contour
            pGPParam = m_paramvalues.Element(3)
            m_value = pGPParam.Value
            If TypeOf (m_value) Is IGPVariable Then m_value = m_gpUtilities.UnpackGPValue(m_value)
            Dim dBaseContourInput As Double = CDbl(m_value.GetAsText)

            '4. Set smooth setting
            pGPParam = m_paramvalues.Element(4)
            m_value = pGPParam.Value
            If TypeOf (m_value) Is IGPVariable Then m_value = m_gpUtilities.UnpackGPValue(m_value)
            ' The smoothing value is read as a Boolean value object and unwrapped to a plain
            ' Boolean for the engine.
            Dim bSmoothContourMults As IGPBoolean = m_value
            Dim bSmoothContours As Boolean = bSmoothContourMults.Value

            Dim strMsg As String = String.Empty

            ' A start entry is logged here, and both the success and failure paths below log a
            ' result entry followed by an END entry.
            LogFile.ET_WriteLogEntry("STA-", Me.iGPFunction2_DisplayName, True)

            Dim pNewRaster As IRasterDataset2 = Nothing
            ' The raster is replaced only when the grid helpers report that its type needs
            ' changing and that it can be converted to 64-bit. The replacement is built from a
            ' converted temporary copy. If conversion is not possible, the original raster is used
            ' unchanged.
            If (GridUtilities.ETG_NeedToChangeType(pRaster)) = True Then
                Dim strTempRaster As String = LicenseChecks.cc()
                Dim strTempRaster2 As String = RasterFileUtils.ETG_GetTempRasterName("raa", "")

                Dim bCanConvert As Boolean
                Dim iMinPix As Double = 0
                Dim iMaxPix As Double = 0

                If (GridUtilities.ETG_CanChangeType(pRaster, 0, "64_BIT", iMinPix, iMaxPix) = True) Then
                    pNewRaster = GridUtilities.ETG_ChangeDataType(pRaster, strTempRaster, strTempRaster2, "raa", "64_BIT", False, False, Me.iGPFunction2_DisplayName, "Preparing Input Raster...")
                    pRaster = Nothing
                    ' The full raster is created from the converted copy, which is deleted once
                    ' the contours have been built.
                    pRaster = pNewRaster.CreateFullRaster
                End If
            End If

            Dim contours As IFeatureClass
            ' The engine returns the created feature class, or Nothing on failure with a reason in
            ' strMsg, which is appended to the error below.
            contours = CType(WindowInterop.CoreEngine, _ETS_Core).InterpolateContoursRaster(pRaster, strOutputContours, dContourIntervalInput, dBaseContourInput, 0, bSmoothContours, strMsg)
            ' The temporary converted raster is removed right after interpolation and before the
            ' result is checked, so it is deleted on both success and failure.
            If Not pNewRaster Is Nothing Then RasterFileUtils.ETG_DeleteTempRaster(pNewRaster)
            If contours Is Nothing Then
                message.AddError(2, "Create Contours From Raster function failed. " + Me.iGPFunction2_DisplayName + strMsg)
                LogFile.ET_WriteLogEntry(StringTable.sw(29365), Me.iGPFunction2_DisplayName, True)
                LogFile.ET_WriteLogEntry("END", StringTable.sw(29445), False)
                Exit Sub
            Else
                LogFile.ET_WriteLogEntry(StringTable.sw(29448), Me.iGPFunction2_DisplayName, True)
                LogFile.ET_WriteLogEntry("END", StringTable.sw(29445), False)
            End If
        Catch
            ' An exception anywhere in the run becomes a single error naming the tool, followed by
            ' the error description.
            message.AddError(2, Me.iGPFunction2_DisplayName + ": " + Err.Description)
        End Try
    End Sub

#End Region

End Class
