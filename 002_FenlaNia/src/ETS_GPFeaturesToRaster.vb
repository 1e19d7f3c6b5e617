' Exposes a geoprocessing tool that converts input features to a single-band raster, using a
' numeric value field, a cell size, an optional Z field and an optional snap raster. ParameterInfo
' defines six parameters, and Validate and Execute both read them by index, so their order is a
' contract between all three. Validate checks the output name and cell size, then copies the input
' features' extent and spatial reference into the output raster's description. Execute unpacks the
' same values, clears any existing output, and hands the work to the shared core engine's
' FeaturesToRaster. It then builds pyramids on the result and writes start and end log entries.
Imports System.Xml
Imports System.Configuration.Install
Imports System.Reflection
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Framework
Imports NorlaTro
Imports System.Windows.Forms
Imports System.IO

Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase

Imports ESRI.ArcGIS.ArcMapUI

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports ETS30_100
Imports App

''' <summary>
''' Implements IGPFunction, so the geoprocessing framework creates the instance and calls its
''' members itself.
''' </summary>
Public Class ETS_GPFeaturesToRaster
    Implements IGPFunction

    ''' <summary>
    ''' Scratch holder for the parameter value currently being read. Validate and Execute each
    ''' overwrite it on every step, so it carries nothing between calls.
    ''' </summary>
    Dim m_value As IGPValue
    ''' <summary>
    ''' In Validate this holds the parameter definitions from ParameterInfo, filled on first use.
    ''' Execute replaces it with the runtime values it was given, and a later Validate then compares
    ''' against those.
    ''' </summary>
    Dim inputparamvalues As IArray
    ''' <summary>
    ''' Shared helper for unpacking, packing, decoding and opening geoprocessing values; every step
    ''' that touches a parameter goes through it.
    ''' </summary>
    Dim gpUtil As GPUtilities = New GPUtilities

    ''' <summary>
    ''' Also used as the tool label in log entries and in Execute's error messages.
    ''' </summary>
    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "ETS FeaturesToRaster (ETS Surface)"
        End Get
    End Property

    ''' <summary>
    ''' Builds the tool's name object through NameFactory.bd, passing the fixed identifier 30.
    ''' </summary>
    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Dim LOE_ID As Integer = 30
            Return NameFactory.bd(LOE_ID)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 2080
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' Looks for the help file in a Help folder under the application's install directory,
            ' not the current directory.
            Return My.Application.Info.DirectoryPath & "\Help\ETGeoWizards.chm"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "ET_GPFeaturesToRaster_Help.xml"
        End Get
    End Property

    ''' <summary>
    ''' This is the tool's internal name, separate from the display name shown to users.
    ''' </summary>
    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "ET_FeaturesToRaster_et"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    ''' <summary>
    ''' Reports whether the tool may run, by asking the shared generator form held in WindowInterop.
    ''' </summary>
    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' The form is created once and kept on WindowInterop, so later checks and other tools
        ' reuse the same instance.
        If WindowInterop.GeneratorForm Is Nothing Then
            WindowInterop.GeneratorForm = New STE_GenFR
        End If

        Dim LOE_Msg As String = String.Empty
        Dim LOE_Key As String = String.Empty

        Dim LOE_Licensed As Boolean

        ' The message and key returned through the two out arguments are not used; only the
        ' Boolean result matters.
        LOE_Licensed = WindowInterop.GeneratorForm.IsLicensed(LOE_Msg, LOE_Key)
        If LOE_Licensed = True Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Builds the six parameter definitions in the order Validate and Execute expect: features,
    ''' output raster, value field, cell size, Z field and snap raster. Indexes 0 to 3 are required
    ''' and 4 and 5 are optional. If any step throws, the property returns Nothing instead of a
    ''' partial list.
    ''' </summary>
    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' One UID instance is set as the control CLSID of both field parameters.
            Dim LO_UID As ESRI.ArcGIS.esriSystem.UID = New UIDClass
            Try

                LO_UID.Value = "esriGeoDatabaseUI.DEDatasetUIFilter"

                Dim [paramArray] As IArray = New ESRI.ArcGIS.esriSystem.Array

                Dim param As IGPParameterEdit

                ' Index 0: the input feature layer. Validate takes the output extent and spatial
                ' reference from it.
                param = New GPParameter
                With param
                    .DataType = New GPFeatureLayerType
                    .Value = New GPFeatureLayer
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = "Input Features"
                    .Name = "features"
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With

                [paramArray].Add(param)

                ' Index 1: the output raster. Its direction is output, so Validate may rewrite its
                ' value with a derived description.
                param = New GPParameter
                With param
                    .DataType = New DERasterDatasetType
                    .Value = New DERasterDataset
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    .DisplayName = "Output Raster"
                    .Enabled = True
                    .Name = "outRaster"
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With

                [paramArray].Add(param)

                param = New GPParameter
                With param
                    .DataType = New FieldType

                    ' Limits the field choices to the four numeric field types, so a text or date
                    ' field cannot be picked as the raster value.
                    Dim LO_FieldTyp As IGPFieldDomain = New GPFieldDomain
                    LO_FieldTyp.AddType(esriFieldType.esriFieldTypeSmallInteger)
                    LO_FieldTyp.AddType(esriFieldType.esriFieldTypeInteger)
                    LO_FieldTyp.AddType(esriFieldType.esriFieldTypeSingle)
                    LO_FieldTyp.AddType(esriFieldType.esriFieldTypeDouble)

                    .Domain = LO_FieldTyp
                    .Value = New ESRI.ArcGIS.Geodatabase.Field
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = "Value Field"
                    .Enabled = True
                    ' Ties the field list to the "features" parameter, so the choices come from
                    ' the selected input layer's fields.
                    .AddDependency("features")
                    .Name = "VALUE_FIELD"
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                    .ControlCLSID = LO_UID

                End With

                [paramArray].Add(param)

                ' Index 3: the cell size in map units, checked in Validate to be a number greater
                ' than zero.
                param = New GPParameter
                With param
                    .DataType = New GPDoubleType
                    .Value = New GPDouble
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = "Cell Size"
                    .Enabled = True
                    .Name = "CELL_SIZE"
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With

                [paramArray].Add(param)

                param = New GPParameter
                With param
                    .DataType = New FieldType

                    ' The Z field gets its own domain instance with the same four numeric types as
                    ' the value field.
                    Dim LO_FieldTyp As IGPFieldDomain = New GPFieldDomain
                    LO_FieldTyp.AddType(esriFieldType.esriFieldTypeSmallInteger)
                    LO_FieldTyp.AddType(esriFieldType.esriFieldTypeInteger)
                    LO_FieldTyp.AddType(esriFieldType.esriFieldTypeSingle)
                    LO_FieldTyp.AddType(esriFieldType.esriFieldTypeDouble)

                    .Domain = LO_FieldTyp
                    .Value = New ESRI.ArcGIS.Geodatabase.Field
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = "Z-Value Field"
                    .Enabled = True
                    .AddDependency("features")
                    .Name = "Z_VALUE_FIELD"
                    ' Optional. When it is left empty, Execute still passes its text form to the
                    ' core engine.
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                    .ControlCLSID = LO_UID

                End With

                [paramArray].Add(param)

                param = New GPParameter
                With param

                    .DataType = New DERasterDatasetType
                    .DataType = New GPRasterLayerType
                    .Value = New DERasterDataset
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = "Snap Raster"
                    .Enabled = True
                    .Name = "SNAP_RASTER"
                    ' Optional. Execute accepts either a raster layer or a raster dataset here.
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                End With

                [paramArray].Add(param)

                Return [paramArray]

            Catch
                Return Nothing
            End Try


        End Get
    End Property

    ''' <summary>
    ''' Runs the framework's standard checks first, then adds tool-specific checks for each
    ''' non-empty value in parameter order. Because index 0 is visited before index 1, the input
    ''' extent and spatial reference are already known when the output description is built. If the
    ''' input is empty, both stay Nothing and are copied to the output as Nothing.
    ''' </summary>
    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim GPmessages As IGPMessages = New GPMessages

        Try
            ' Validate can run before Execute, so the definitions are created here on first use.
            If Me.inputparamvalues Is Nothing Then
                Me.inputparamvalues = IGPFunction_ParameterInfo
            End If

            ' InternalValidate produces one message per parameter. The loop below replaces
            ' individual messages by index through ReplaceError.
            GPmessages = Me.gpUtil.InternalValidate(Me.inputparamvalues, paramvalues, updateValues, True, envMgr)
            Dim strDataDesc As String = String.Empty
            Dim strCheckRasterName As String
            Dim pRasterLayer As IRasterLayer = Nothing
            Dim pRaster As IRaster = Nothing
            Dim pRasterdataset As IRasterDataset2 = Nothing
            Dim pDSet As IDataset = Nothing
            Dim pGeoDs As IGeoDataset
            Dim O_Extent As IEnvelope = Nothing
            Dim O_SR As ISpatialReference = Nothing
            Dim pFeatureclass As IFeatureClass = Nothing
            For i As Integer = 0 To Me.inputparamvalues.Count - 1
                Dim pGPParam As IGPParameter = Me.inputparamvalues.Element(i)
                Dim paramvar As IGPParameter = paramvalues.Element(i)
                m_value = Me.gpUtil.UnpackGPValue(paramvar)
                Dim GPMsgFG As IGPMessage = GPmessages.GetMessage(i)

                ' Empty values are skipped, so an optional parameter left blank gets no extra
                ' checks.
                If Not m_value.IsEmpty() Then
                    Select Case i
                        Case 0
                            ' If the input layer exists, its extent and spatial reference come
                            ' from the opened feature class. If not, they are read from the
                            ' value's dataset description instead.
                            If gpUtil.Exists(m_value) Then
                                Dim fgDS As String = m_value.GetAsText()
                                ' A path containing this string-table text is rewritten by
                                ' ETG_ConvertPathToETSFormat and stored back into the parameter value.
                                If fgDS.Contains(StringTable.GetString(28454)) Then
                                    fgDS = FileTypeResolver.ETG_ConvertPathToETSFormat(fgDS)
                                    Dim gpmsg As IGPMessage = m_value.SetAsText(fgDS)
                                End If
                                Dim pFilter As IQueryFilter = Nothing
                                ' DecodeFeatureLayer fills pFeatureclass through its ByRef
                                ' argument; the filter it returns is not used.
                                gpUtil.DecodeFeatureLayer(m_value, pFeatureclass, pFilter)
                                pGeoDs = CType(pFeatureclass, ESRI.ArcGIS.Geodatabase.IGeoDataset)
                                O_Extent = pGeoDs.Extent
                                O_SR = pGeoDs.SpatialReference
                            Else
                                Dim pValDESet As IDEGeoDataset = CType(m_value, IDEGeoDataset)
                                O_Extent = pValDESet.Extent
                                O_SR = pValDESet.SpatialReference
                            End If
                        Case 1
                            strDataDesc = String.Empty
                            Dim strArgDir As String = String.Empty
                            Dim strRasterDesc As String = String.Empty
                            Dim blnMPF As Boolean = False
                            Dim strVal As String = m_value.GetAsText()
                            If strVal.Contains(StringTable.GetString(28454)) Then
                                strVal = FileTypeResolver.ETG_ConvertPathToETSFormat(strVal)
                                m_value.SetAsText(strVal)
                            End If
                            ' ETG_IsValidRasterName returns a status string and fills the
                            ' description, directory and raster-name outputs through its ByRef
                            ' arguments. Execute repeats this call and uses those outputs to
                            ' locate the raster.
                            strCheckRasterName = RasterFileUtils.ETG_IsValidRasterName(strVal, strDataDesc, strArgDir, strRasterDesc, blnMPF, True)

                            ' The 30084 result adds no error. The 30089 result is reported with
                            ' the fixed text 30102. Any other result is reported as the parameter
                            ' name, separator text 30201 and the returned string.
                            Select Case strCheckRasterName
                                Case StringTable.GetString(30084)

                                Case StringTable.GetString(30089)
                                    GPmessages.ReplaceError(i, esriGPMessageType.esriGPMessageTypeError, StringTable.GetString(30102))
                                Case Else
                                    GPmessages.ReplaceError(i, esriGPMessageType.esriGPMessageTypeError, pGPParam.Name & StringTable.GetString(30201) & strCheckRasterName)
                            End Select
                            Dim pDEGeoDS As IDEGeoDataset

                            ' A clone is edited, so the extent and spatial reference are written
                            ' to a copy and then packed back into the output parameter.
                            Dim pP As IClone = CType(m_value, IClone)

                            pDEGeoDS = CType(pP.Clone, IDEGeoDataset)
                            ' The output inherits the input features' extent and spatial
                            ' reference, so tools chained after this one see the expected
                            ' footprint before the raster exists.
                            pDEGeoDS.Extent = O_Extent
                            pDEGeoDS.SpatialReference = O_SR

                            Dim pRDesc As IDERasterDataset = CType(pDEGeoDS, IDERasterDataset)
                            ' The tool writes one value per cell, so the output is described with
                            ' exactly one band.
                            pRDesc.BandCount = 1

                            Dim pDesc As IDataElement = CType(pRDesc, IDataElement)
                            Dim pDEGPVal As IGPValue = CType(pDesc, IGPValue)

                            Me.gpUtil.PackGPValue(pDEGPVal, paramvar)

                        ' Index 2 has no case body and gets no checks beyond InternalValidate; in
                        ' Visual Basic an empty Case does not fall into the next one.
                        Case 2
                        Case 3
                            ' The cell size must parse as a number and be greater than zero.
                            If Not IsNumeric(m_value.GetAsText) Then
                                GPmessages.ReplaceError(i, esriGPMessageType.esriGPMessageTypeError, pGPParam.Name & ":  Must be numeric")
                            ElseIf CDbl(m_value.GetAsText) <= 0 Then
                                GPmessages.ReplaceError(i, esriGPMessageType.esriGPMessageTypeError, pGPParam.Name & ":  Must be greater than zero")
                            End If

                        ' The Z field and snap raster get no checks beyond InternalValidate.
                        Case 4
                        Case 5
                            Exit Select

                    End Select
                End If
            Next

            Return GPmessages
        Catch
            GPmessages.AddError(2, "Cannot validate " & Err.Description & StringTable.GetString(28949))
            Return GPmessages

        End Try

    End Function

    ''' <summary>
    ''' Reads the parameters by index in the same order ParameterInfo defines them. It stops early
    ''' if the output name check does not end in the 30084 status. On success the raster gets
    ''' pyramids, and any exception is reported as an error message instead of being raised.
    ''' </summary>
    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Try
            ' The core engine is created once and shared through WindowInterop.
            If WindowInterop.CoreEngine Is Nothing Then
                WindowInterop.CoreEngine = New ETS_Core
            End If
            Dim pGPParam As IGPParameter
            Dim blnValue As Boolean
            Dim pFeatureClass As IFeatureClass = Nothing
            Dim pOutRaster As IRasterDataset2 = Nothing

            ' From here on, the field holds the runtime values, so every index below refers to a
            ' value rather than a definition.
            Me.inputparamvalues = paramvalues

            pGPParam = Me.inputparamvalues.Element(0)
            m_value = pGPParam.Value
            ' A value may be a geoprocessing variable wrapper, and it is unpacked to the real
            ' value before use; the snap raster at index 5 is read without this step.
            If TypeOf m_value Is IGPVariable Then
                m_value = Me.gpUtil.UnpackGPValue(m_value)
            End If
            Dim pFilter As IQueryFilter = Nothing
            Me.gpUtil.DecodeFeatureLayer(m_value, pFeatureClass, pFilter)

            pGPParam = Me.inputparamvalues.Element(1)
            m_value = pGPParam.Value
            If TypeOf m_value Is IGPVariable Then
                m_value = Me.gpUtil.UnpackGPValue(m_value)
            End If

            Dim strOutrasterName As String = m_value.GetAsText
            Dim strdatadesc As String = String.Empty
            Dim strargdir As String = String.Empty
            Dim strrasterdesc As String = String.Empty
            Dim blnMPF As Boolean = False

            ' The description, directory and raster name returned here become FeaturesToRaster's
            ' output location, so this call must succeed before the engine runs.
            Dim strrastercheck As String = RasterFileUtils.ETG_IsValidRasterName(strOutrasterName, strdatadesc, strargdir, strrasterdesc, blnMPF, True)

            Select Case strrastercheck
                Case StringTable.GetString(30084)

                Case StringTable.GetString(30089)
                    ' An existing output is opened and deleted so the new raster can take its
                    ' name. If opening or deleting fails, an error is added and execution stops
                    ' before FeaturesToRaster.
                    Dim pRasterDS As IRasterDataset = RasterHelpers.ETG_OpenRasterDataset(strdatadesc, strargdir)
                    If pRasterDS Is Nothing Then
                        strrastercheck = "Cannot open output raster:  " & strOutrasterName

                        message.AddError(2, strrastercheck)
                    Else
                        blnValue = RasterFileUtils.ETG_DeleteTempRaster(pRasterDS)
                        If blnValue = False Then
                            strrastercheck = "Cannot open output raster:  " & strOutrasterName

                            message.AddError(2, strrastercheck)
                        Else
                            strrastercheck = StringTable.GetString(30084)
                        End If
                    End If

                Case Else
                    message.AddError(2, strrastercheck)
            End Select
            ' Only the 30084 status continues. This includes the case where an existing output was
            ' deleted and the status was reset above.
            If strrastercheck <> StringTable.GetString(30084) Then
                Exit Sub
            End If

            pGPParam = Me.inputparamvalues.Element(2)
            m_value = pGPParam.Value
            If TypeOf m_value Is IGPVariable Then
                m_value = Me.gpUtil.UnpackGPValue(m_value)
            End If

            Dim strValueField As String = m_value.GetAsText

            pGPParam = Me.inputparamvalues.Element(3)
            m_value = pGPParam.Value
            If TypeOf m_value Is IGPVariable Then
                m_value = Me.gpUtil.UnpackGPValue(m_value)
            End If


            ' CDbl assumes the text is numeric, which Validate checks. A non-numeric value throws
            ' here and is reported by the Catch block.
            Dim dblCellSize As Double = CDbl(m_value.GetAsText)

            pGPParam = Me.inputparamvalues.Element(4)
            m_value = pGPParam.Value
            If TypeOf m_value Is IGPVariable Then
                m_value = Me.gpUtil.UnpackGPValue(m_value)
            End If

            Dim strzValueField As String = m_value.GetAsText


            pGPParam = Me.inputparamvalues.Element(5)
            Dim pInputrasterdataset As IRaster = Nothing
            Dim pRasterLayer As IRasterLayer = Nothing

            m_value = pGPParam.Value

            ' An empty snap raster leaves pInputrasterdataset as Nothing, which is passed to
            ' FeaturesToRaster unchanged.
            If m_value.IsEmpty = False Then

                ' The type name decides how the raster is opened. A layer is opened and its raster
                ' taken from it, while a dataset is opened and turned into a full raster.
                If m_value.DataType.Name = "GPRasterLayer" Then
                    pRasterLayer = Me.gpUtil.OpenDataset(m_value)
                    pInputrasterdataset = RasterHelpers.ETG_OpenRasterFromLayer(pRasterLayer)
                Else
                    If m_value.DataType.Name = "DERasterDataset" Then
                        ' pOutRaster briefly holds the snap dataset here; the FeaturesToRaster
                        ' call below overwrites it with the result.
                        pOutRaster = Me.gpUtil.OpenDataset(m_value)
                        pInputrasterdataset = pOutRaster.CreateFullRaster
                    Else
                        ' For any other type an error is added, but execution goes on with no snap
                        ' raster.
                        message.AddError(2, pGPParam.Name & " Invalid Snap Raster")
                    End If
                End If
            End If

            Dim strOutput As String = String.Empty
            Call LogFile.ET_WriteLogEntry("Start", IGPFunction_DisplayName, True)
            ' strOutput is passed by reference and carries the engine's message, which is appended
            ' to the error text when no raster comes back.
            pOutRaster = WindowInterop.CoreEngine.FeaturesToRaster(pFeatureClass, strdatadesc, strargdir, strrasterdesc, strValueField, dblCellSize, strzValueField, pInputrasterdataset, strOutput)

            ' Nothing means the engine failed. The log gets a Finish entry instead of End,
            ' followed by the same diagnostics entry as a success.
            If pOutRaster Is Nothing Then
                message.AddError(2, "Cannot create output raster in " & IGPFunction_DisplayName & strOutput)
                Call LogFile.ET_WriteLogEntry("Finish", IGPFunction_DisplayName, True)
                Call LogFile.ET_WriteLogEntry("Diagnostics", "ETAbort", False)

                Exit Sub
            End If

            ' When the version string starts with "10", the IRasterPyramid2 interface is used;
            ' otherwise IRasterPyramid is used. In both branches pyramids are built only when they
            ' are not already present.
            If Left(SpatialFunctions.ET_GetArcGISVersion(), 2) = "10" Then
                Dim pPyramid As IRasterPyramid2 = pOutRaster
                'Create pyramids if not present
                If pPyramid.Present = False Then
                    pPyramid.Create()
                End If
            Else
                Dim pPyramid As IRasterPyramid = pOutRaster
                If pPyramid.Present = False Then
                    pPyramid.Create()
                End If
            End If


            Call LogFile.ET_WriteLogEntry("End", IGPFunction_DisplayName, True)
            Call LogFile.ET_WriteLogEntry("Diagnostics", "ETAbort", False)

        Catch
            message.AddError(2, IGPFunction_DisplayName & " Cannot execute " & Err.Description)
        End Try

    End Sub

End Class
