' Provides a geoprocessing tool that builds a hillshade raster from an input elevation raster
' through an external core engine. ParameterInfo defines four parameters by position (input
' raster, output raster, azimuth, altitude), and both Validate and Execute read them by those
' positions, so reordering them breaks both. Validate copies the input's extent and spatial
' reference into the output descriptor and checks the input pixel type and the output name.
' Execute resolves the input to a full raster, clears an existing output, reads the angles with
' defaults, converts the pixel type through a temporary raster when needed, runs the hillshade,
' then builds pyramids and logs. IsLicensed and Execute lazily create shared objects held in
' WindowInterop, and m_Value and m_GPUtilities are per-instance state reused by every call.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesRaster
Imports App

''' <summary>
''' Implements the geoprocessing function contract, so all members are reached through IGPFunction
''' rather than called directly by other code.
''' </summary>
Public Class ETS_GPRasterHillshade
    Implements IGPFunction

    ''' <summary>
    ''' Holds whichever parameter value is being examined; Validate and Execute each overwrite it
    ''' per parameter, so what it holds between calls has no meaning.
    ''' </summary>
    Private m_Value As IGPValue
    ''' <summary>
    ''' Validate fills this from ParameterInfo on first use. Execute reads its values from a
    ''' local of the same name and leaves this alone.
    ''' </summary>
    Dim m_Parameters As IArray
    ''' <summary>
    ''' One utilities object per tool instance, used by both Validate and Execute to unpack, pack,
    ''' open and check existence of parameter values.
    ''' </summary>
    Dim m_GPUtilities As GPUtilities = New GPUtilitiesClass

#Region "IGPFunction Members"
    ''' <summary>
    ''' Besides naming the tool, this text is the source name for Execute's log entries and the
    ''' prefix of its error messages.
    ''' </summary>
    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return StringTable.sw(20047)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get

            Return CType(NameFactory.bd(51), IName)

        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 5030
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The application directory is joined to the table text with no separator added, so
            ' the table entry must supply any separator itself.
            Return My.Application.Info.DirectoryPath & StringTable.sw(28457)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return StringTable.sw(37725)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return StringTable.sw(4886)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' The generator form is created once and kept in WindowInterop, so later calls reuse the
        ' same instance.
        If WindowInterop.GeneratorForm Is Nothing Then
            WindowInterop.GeneratorForm = New ETS30_100.STE_GenFRClass
        End If
        Dim strLicensePath As String
        ' Both strings start empty and are passed to IsLicensed; only its Boolean result decides
        ' the answer.
        Dim strProductCode As String = String.Empty
        strLicensePath = String.Empty
        If CType(WindowInterop.GeneratorForm, ETS30_100._STE_GenFR).IsLicensed(strProductCode, strLicensePath) = True Then
            Return True
        End If
        Return False
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                ' Parameters are added in a fixed order: index 0 input raster, 1 output raster, 2
                ' azimuth, 3 altitude; Validate's Select Case and Execute's Element calls rely on
                ' these indexes.
                Dim [paramArray] As IArray = New ESRI.ArcGIS.esriSystem.ArrayClass

                'DEM raster
                Dim paramEdit As IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                paramEdit.DataType = New ESRI.ArcGIS.Geodatabase.DERasterDatasetTypeClass
                paramEdit.DataType = New ESRI.ArcGIS.Geoprocessing.GPRasterLayerTypeClass
                paramEdit.Value = New ESRI.ArcGIS.Geodatabase.DERasterDatasetClass
                paramEdit.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                paramEdit.DisplayName = StringTable.sw(37149)
                paramEdit.Enabled = True
                paramEdit.Name = StringTable.sw(30692)
                paramEdit.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(paramEdit)

                'New raster name
                paramEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                paramEdit.DataType = New ESRI.ArcGIS.Geodatabase.DERasterDatasetTypeClass
                paramEdit.Value = New ESRI.ArcGIS.Geodatabase.DERasterDatasetClass
                ' Output direction marks this as the dataset the tool creates; Validate later
                ' fills its extent, spatial reference and band count from the input.
                paramEdit.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionOutput
                paramEdit.DisplayName = StringTable.sw(29998)
                paramEdit.Enabled = True
                paramEdit.Name = StringTable.sw(30025)
                paramEdit.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(paramEdit)

                'Azimuth
                paramEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                paramEdit.DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleTypeClass
                paramEdit.Value = New ESRI.ArcGIS.Geoprocessing.GPDoubleClass
                paramEdit.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                paramEdit.DisplayName = StringTable.sw(29669)
                paramEdit.Enabled = True
                paramEdit.Name = StringTable.sw(29714)
                ' Optional, and the domain below allows empty, so a blank azimuth passes
                ' validation and Execute then uses 315.
                paramEdit.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                Dim azimuthDomain As IGPNumericDomain = New ESRI.ArcGIS.Geoprocessing.GPNumericDomainClass
                azimuthDomain.AllowEmpty = True
                azimuthDomain.LowLimit = 0
                azimuthDomain.LowLimitInclusive = True
                ' Both limits are inclusive, so 0 and 360 pass while 360.5 or -1 are rejected by
                ' the domain check.
                azimuthDomain.SetHighLimit(True, 360)
                paramEdit.Domain = CType(azimuthDomain, IGPDomain)
                [paramArray].Add(paramEdit)

                'Altitude
                paramEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass
                paramEdit.DataType = New ESRI.ArcGIS.Geoprocessing.GPDoubleTypeClass
                paramEdit.Value = New ESRI.ArcGIS.Geoprocessing.GPDoubleClass
                paramEdit.Direction = ESRI.ArcGIS.Geoprocessing.esriGPParameterDirection.esriGPParameterDirectionInput
                paramEdit.DisplayName = StringTable.sw(29741)
                paramEdit.Enabled = True
                paramEdit.Name = StringTable.sw(29786)
                paramEdit.ParameterType = ESRI.ArcGIS.Geoprocessing.esriGPParameterType.esriGPParameterTypeOptional
                Dim altitudeDomain As IGPNumericDomain = New ESRI.ArcGIS.Geoprocessing.GPNumericDomainClass
                altitudeDomain.AllowEmpty = True
                altitudeDomain.LowLimit = 0
                altitudeDomain.LowLimitInclusive = True
                ' Inclusive range 0 to 90; a blank value is allowed and Execute then uses 45.
                altitudeDomain.SetHighLimit(True, 90)
                paramEdit.Domain = CType(altitudeDomain, IGPDomain)
                [paramArray].Add(paramEdit)

                Return [paramArray]
            Catch

            End Try
            ' Any exception while building the list discards every parameter and returns Nothing
            ' instead of a partial array.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

        Dim pPixelType As Short
        Dim loc As IDEGeoDataset
        Dim envelope As IEnvelope = Nothing
        Dim geoDataset As IGeoDataset
        Dim spatialRef As ISpatialReference = Nothing
        Dim messages As IGPMessages = New GPMessagesClass
        Dim raster As IRaster = Nothing
        Dim rasterDataset As IRasterDataset2 = Nothing
        Dim pRasterLayer As IRasterLayer = Nothing
        Try

            'Validate the parameters
            If m_Parameters Is Nothing Then
                ' Built on the first Validate call and reused afterwards, so parameter definitions
                ' are created once per tool instance.
                m_Parameters = IGPFunction_ParameterInfo
            End If
            ' InternalValidate returns one message per parameter in the same order, which is why
            ' GetMessage and ReplaceError below use the loop index i1.
            messages = CType(m_GPUtilities, IGPUtilities).InternalValidate(m_Parameters, paramvalues, updateValues, True, envMgr)
            Dim dataElement As IDataElement
            Dim gpValue As IGPValue
            ' The loop runs in ascending order, so index 0 sets envelope and spatialRef before
            ' index 1 copies them into the output; if the input is empty they stay Nothing and the
            ' output receives no extent or spatial reference.
            For i1 As Integer = 0 To m_Parameters.Count - 1

                Dim parameter As IGPParameter = CType(m_Parameters.Element(i1), IGPParameter)
                Dim paramValue As IGPParameter = CType(paramvalues.Element(i1), IGPParameter)
                m_Value = CType(m_GPUtilities, IGPUtilities).UnpackGPValue(paramValue)
                Dim gpMessage As IGPMessage = messages.GetMessage(i1)
                ' Empty values are skipped, leaving InternalValidate's message for that parameter
                ' unchanged.
                If m_Value.IsEmpty = False Then
                    Dim val1 As Integer = i1
                    Select Case val1
                        Case 0
                            Dim ins As String
                            ins = m_Value.GetAsText
                            ' An existing input is opened to read its real extent, spatial
                            ' reference and pixel type; otherwise the value is treated as a
                            ' dataset descriptor and only its declared extent and spatial
                            ' reference are taken.
                            If CType(m_GPUtilities, IGPUtilities).Exists(m_Value) Then
                                ' Text containing this marker is rewritten by FileTypeResolver.ETG_ConvertPathToETSFormat
                                ' and stored back, so later steps see the rewritten path.
                                If ins.Contains(StringTable.sw(28454)) Then
                                    ins = FileTypeResolver.ETG_ConvertPathToETSFormat(ins)
                                    m_Value.SetAsText(ins)
                                End If
                                ' Layer values reach their raster through RasterHelpers, while
                                ' dataset values give their full raster directly.
                                Select Case m_Value.DataType.Name
                                    Case StringTable.sw(30779) 'Raster layer data type
                                        pRasterLayer = CType(CType(m_GPUtilities, IGPUtilities).OpenDataset(m_Value), IRasterLayer)
                                        raster = RasterHelpers.ETG_OpenRasterFromLayer(pRasterLayer)
                                    Case StringTable.sw(30806) 'Raster dataset data type
                                        rasterDataset = CType(CType(m_GPUtilities, IGPUtilities).OpenDataset(m_Value), IRasterDataset2)
                                        raster = rasterDataset.CreateFullRaster
                                End Select
                                geoDataset = CType(raster, IGeoDataset)
                                envelope = geoDataset.Extent
                                spatialRef = geoDataset.SpatialReference
                                Dim pType As String
                                ' pPixelType is filled through the by-reference argument and
                                ' tested on the following lines.
                                pType = RasterHelpers.ETG_GetPixelType(raster, pPixelType)
                                ' Floating-point codes (above 9, not 99) leave the Select here.
                                ' Codes up to 9, and 99, reach the error on the next line.
                                If Not (pPixelType <= 9 Or pPixelType = 99) Then Exit Select
                                messages.ReplaceError(i1, 2, parameter.Name & StringTable.sw(34167))
                            Else
                                ' For an input that does not exist yet, the descriptor's own
                                ' extent and spatial reference become the values passed to the
                                ' output.
                                loc = CType(m_Value, IDEGeoDataset)
                                envelope = loc.Extent
                                spatialRef = loc.SpatialReference
                            End If
                        Case 1
                            Dim rasterName As String = String.Empty
                            Dim rasterLocation As String = String.Empty
                            Dim workspaceName As String = String.Empty
                            Dim rasterExists As Boolean = False
                            Dim validation As String
                            'Check if the input raster is valid
                            Dim ins As String
                            ins = m_Value.GetAsText
                            ' Same path rewrite as for the input, so the name check below sees the
                            ' converted text.
                            If ins.Contains(StringTable.sw(28454)) Then
                                ins = FileTypeResolver.ETG_ConvertPathToETSFormat(ins)
                                Dim rep As IGPMessage = m_Value.SetAsText(ins)
                            End If

                            ' ETG_IsValidRasterName splits the text into name, location and
                            ' workspace and reports whether the raster exists; here only its
                            ' returned code chooses the message, while Execute repeats the call
                            ' and uses the split parts.
                            validation = RasterFileUtils.ETG_IsValidRasterName(ins, rasterName, rasterLocation, workspaceName, rasterExists, True)
                            ' The first code is accepted silently, the second replaces the
                            ' parameter's message with a fixed error, and any other code is shown
                            ' after the parameter name; Execute handles the second code by
                            ' deleting the existing raster.
                            Select Case validation
                                Case StringTable.sw(30084)
                                Case StringTable.sw(30089)
                                    messages.ReplaceError(i1, 2, StringTable.sw(30102))
                                Case Else
                                    messages.ReplaceError(i1, 2, parameter.Name & StringTable.sw(30201) & validation)
                            End Select
                            ' The clone is edited so the unpacked value itself stays as it was;
                            ' PackGPValue then writes the edited copy back into paramValue for the
                            ' framework to see.
                            Dim cloneSource As IClone = CType(m_Value, IClone)
                            loc = CType(cloneSource.Clone, IDEGeoDataset)
                            loc.Extent = envelope
                            loc.SpatialReference = spatialRef
                            Dim gdb As IDERasterDataset = CType(loc, IDERasterDataset)
                            ' The output descriptor declares one band, matching the single-band
                            ' hillshade result.
                            gdb.BandCount = 1
                            dataElement = CType(gdb, IDataElement)
                            gpValue = CType(dataElement, IGPValue)
                            CType(m_GPUtilities, IGPUtilities).PackGPValue(gpValue, paramValue)
                        Case Else
                    End Select
                Else
                End If
            Next i1

            Return messages
        Catch
            ' Any exception adds one general error around Err.Description, and the messages
            ' gathered so far are still returned, keeping earlier per-parameter results.
            messages.AddError(2, StringTable.sw(28942) & Err.Description & StringTable.sw(28949))
            Return messages
        End Try
    End Function

    ''' <summary>
    ''' Reads the four parameters by position, stops early when the output name cannot be cleared,
    ''' and reports failures through message instead of throwing.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim pDeleted As Boolean
        Dim dblAltitude As Double
        Dim dblAzimuth As Double
        Dim prRaster As IRasterDataset2
        Dim param As IGPParameter
        Dim inputRaster As IRaster = Nothing
        Dim rasterDataset As IRasterDataset2 = Nothing
        Dim rasterLayer As IRasterLayer = Nothing
        Try

            'Make sure the core is loaded
            If WindowInterop.CoreEngine Is Nothing Then
                ' Created once and kept in WindowInterop; HillshadeRaster below is called on this
                ' shared instance.
                WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass
            End If

            'obtain the parameter values
            'The internal DEM raster
            Dim m_Parameters As IArray = paramvalues
            param = CType(m_Parameters.Element(0), IGPParameter)
            m_Value = param.Value
            ' A model variable wraps the real value; unpacking gives the dataset value whose
            ' DataType.Name selects the branch below.
            Dim variable As IGPVariable = TryCast(m_Value, IGPVariable)
            If Not variable Is Nothing Then
                m_Value = CType(m_GPUtilities, IGPUtilities).UnpackGPValue(m_Value)
            End If
            'Get the raster from the raster layer 
            Select Case m_Value.DataType.Name
                Case StringTable.sw(30779) 'Raster layer data type
                    'Open the internal raster from the raster layer file. Get the full raster
                    rasterLayer = CType(CType(m_GPUtilities, IGPUtilities).OpenDataset(m_Value), IRasterLayer)
                    inputRaster = RasterHelpers.ETG_OpenRasterFromLayer(rasterLayer)
                Case StringTable.sw(30806) 'Raster dataset data type
                    'Open the internal raster from the raster dataset. Get the full raster
                    rasterDataset = CType(CType(m_GPUtilities, IGPUtilities).OpenDataset(m_Value), IRasterDataset2)
                    inputRaster = rasterDataset.CreateFullRaster
                Case Else
                    ' For any other data type an error is added and inputRaster remains Nothing.
                    message.AddError(2, param.Name & StringTable.sw(29011))
            End Select

            'The new raster name
            param = CType(m_Parameters.Element(1), IGPParameter)
            m_Value = param.Value
            If TypeOf m_Value Is IGPVariable Then
                m_Value = CType(m_GPUtilities, IGPUtilities).UnpackGPValue(m_Value)
            End If

            Dim datasetName As String = m_Value.GetAsText
            Dim pExists As Boolean
            Dim pInRaster As IRasterDataset2
            Dim wksname As String
            Dim ctf3 As String
            Dim pATLocation As String
            Dim pName As String = String.Empty
            pATLocation = String.Empty
            wksname = String.Empty
            pExists = False
            ' Same name check as in Validate; here the by-reference outputs pName, pATLocation and
            ' wksname are kept and passed to HillshadeRaster.
            Dim locDomain As String = RasterFileUtils.ETG_IsValidRasterName(datasetName, pName, pATLocation, wksname, pExists, True)
            Dim prdataset As IRasterDataset
            ' The first code means the name can be used as is; the second opens the existing
            ' raster and deletes it, and only a successful delete resets locDomain to the first
            ' code so the test after this Select passes.
            Select Case locDomain
                Case StringTable.sw(30084)
                Case StringTable.sw(30089)
                    prdataset = RasterHelpers.ETG_OpenRasterDataset(pName, pATLocation)
                    If prdataset Is Nothing Then
                        locDomain = StringTable.sw(30255) & datasetName
                        message.AddError(2, locDomain)
                        Exit Select
                    End If
                    pDeleted = RasterFileUtils.ETG_DeleteTempRaster(prdataset)
                    If pDeleted = False Then
                        locDomain = StringTable.sw(30255) & datasetName
                        message.AddError(2, locDomain)
                    Else
                        locDomain = StringTable.sw(30084)
                    End If
                Case Else
                    message.AddError(2, locDomain)
            End Select
            ' Every outcome other than the first code has already added an error, so the tool
            ' returns without running the hillshade.
            If locDomain <> StringTable.sw(30084) Then Exit Sub

            'The azimuth
            param = CType(m_Parameters.Element(2), IGPParameter)
            m_Value = param.Value
            Dim varDevice As IGPVariable = TryCast(m_Value, IGPVariable)
            If varDevice IsNot Nothing Then
                m_Value = CType(m_GPUtilities, IGPUtilities).UnpackGPValue(m_Value)
            End If

            ' A blank azimuth, allowed by the parameter's domain, falls back to 315.
            If m_Value.IsEmpty = False Then
                If IsNumeric(CDbl(m_Value.GetAsText)) Then
                    dblAzimuth = CDbl(m_Value.GetAsText)
                Else
                    dblAzimuth = 315
                End If
            Else
                dblAzimuth = 315
            End If

            'The altitude
            param = CType(m_Parameters.Element(3), IGPParameter)
            m_Value = param.Value
            Dim varAltitude As IGPVariable = TryCast(m_Value, IGPVariable)
            If varAltitude IsNot Nothing Then
                m_Value = CType(m_GPUtilities, IGPUtilities).UnpackGPValue(m_Value)
            End If

            ' A blank altitude, allowed by the parameter's domain, falls back to 45.
            If m_Value.IsEmpty = False Then
                If IsNumeric(CDbl(m_Value.GetAsText)) Then
                    dblAltitude = CDbl(m_Value.GetAsText)
                Else
                    dblAltitude = 45
                End If
            Else
                dblAltitude = 45
            End If

            ' ctf3 starts empty, is passed to HillshadeRaster, and is appended to the failure
            ' message when no raster comes back.
            ctf3 = String.Empty
            Dim pFilePath As String
            Dim pTempName As String
            Dim pTempDeleted As Boolean
            Dim prPyramid2 As IRasterPyramid2
            Dim prPyramid As IRasterPyramid
            'Run the Hillshade function
            Dim logMsg As String = StringTable.sw(29319)
            LogFile.ET_WriteLogEntry(logMsg, IGPFunction_DisplayName, True)
            pInRaster = Nothing
            ' When the input's type has to change, it is copied to a temporary raster of the new
            ' type. The full raster is taken from that copy, and the temporary dataset is
            ' deleted once the hillshade has run.
            If GridUtilities.ETG_NeedToChangeType(inputRaster) Then
                pFilePath = LicenseChecks.cc()
                pTempName = RasterFileUtils.ETG_GetTempRasterName(StringTable.sw(30896), "")
                ' The conversion runs only when ETG_CanChangeType agrees; otherwise inputRaster is
                ' used unchanged and pInRaster stays Nothing, so no temporary delete happens
                ' later.
                If GridUtilities.ETG_CanChangeType(inputRaster, CShort(0), StringTable.sw(35737), 0, 0) = True Then
                    pInRaster = GridUtilities.ETG_ChangeDataType(inputRaster, pFilePath, pTempName, StringTable.sw(30896), StringTable.sw(35737), False, False, IGPFunction_DisplayName, StringTable.sw(30932))
                    inputRaster = Nothing
                    inputRaster = pInRaster.CreateFullRaster
                End If
            End If
            ' The output name, location and workspace come from the name check above; a result of
            ' Nothing is treated as failure below.
            prRaster = CType(WindowInterop.CoreEngine, ETS30_100._ETS_Core).HillshadeRaster(inputRaster, pName, pATLocation, wksname, dblAzimuth, dblAltitude, ctf3)
            If pInRaster IsNot Nothing Then
                ' The temporary copy is deleted before prRaster is tested, so it is removed on
                ' failure as well as success.
                pTempDeleted = RasterFileUtils.ETG_DeleteTempRaster(pInRaster)
            End If
            If prRaster Is Nothing Then
                ' On failure one error and two log entries are written, and Exit Sub skips pyramid
                ' building and the success log.
                message.AddError(2, StringTable.sw(29330) & IGPFunction_DisplayName & ctf3)
                logMsg = StringTable.sw(29365)
                LogFile.ET_WriteLogEntry(logMsg, IGPFunction_DisplayName, True)
                logMsg = StringTable.sw(29376)
                LogFile.ET_WriteLogEntry(logMsg, StringTable.sw(29445), False)
                Exit Sub
            End If
            'build the pyramid(s)
            If Left(SpatialFunctions.ET_GetArcGISVersion, 2) = StringTable.sw(30290) Then
                prPyramid2 = CType(prRaster, IRasterPyramid2)
                If prPyramid2.Present = False Then
                    prPyramid2.Create()
                End If
            Else
                prPyramid = CType(prRaster, IRasterPyramid)
                If prPyramid.Present = False Then
                    prPyramid.Create()
                End If
            End If

            ' These success log entries mirror the two failure entries, with the same second
            ' source name and False flag.
            logMsg = StringTable.sw(29448)
            LogFile.ET_WriteLogEntry(logMsg, IGPFunction_DisplayName, True)
            logMsg = StringTable.sw(29376)
            LogFile.ET_WriteLogEntry(logMsg, StringTable.sw(29445), False)

        Catch ex As Exception
            ' Any exception becomes a single error built from the display name and
            ' Err.Description; steps already done before the exception, such as writing the output
            ' raster, stay done.
            message.AddError(2, IGPFunction_DisplayName & StringTable.sw(29463) & Err.Description)
        End Try
    End Sub

#End Region

End Class
