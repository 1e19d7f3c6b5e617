' Registers a geoprocessing tool that passes a point feature layer and a cell size to the shared
' core engine's EUCDistance routine, which produces a raster dataset. ParameterInfo defines three
' parameters in a fixed order: input layer, output raster, cell size. Validate and Execute both
' address them by index 0, 1 and 2, so all three places must change together. Validate copies the
' input's extent and spatial reference onto a clone of the output so the framework sees a derived
' single-band raster. Execute re-reads the values, clears an existing output, calls the engine,
' then builds pyramids and writes log entries. Shared objects on WindowInterop are created lazily
' on first use, and m_pParam and m_pParameters are overwritten as scratch state by each call.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports System.IO
Imports App
Imports ETS30_100

Public Class ETS_GPEUCDistance
    Implements IGPFunction
#Region "Private Members..."
    ''' <summary>
    ''' Holds the parameter value currently being examined; Validate and Execute overwrite it once
    ''' per parameter, so it carries no meaning between calls.
    ''' </summary>
    Private m_pParam As IGPValue
    ''' <summary>
    ''' Validate fills this lazily with the parameter definitions from ParameterInfo, but Execute
    ''' replaces it with the runtime values, so its contents depend on which call ran last.
    ''' </summary>
    Private m_pParameters As IArray
    ''' <summary>
    ''' Used for unpacking, packing, decoding and validating parameter values; created once per
    ''' instance in the constructor.
    ''' </summary>
    Private m_pGPUtilities As GPUtilities

#End Region

    Public Sub New()
        m_pGPUtilities = New GPUtilities
    End Sub

#Region "IGPFunction Implementations..."

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "Euclidian Distance"
        End Get
    End Property
    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(NameFactory.bd(56), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 2080
        End Get
    End Property
    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is resolved relative to the application's install directory, so it has
            ' to be deployed next to the assembly.
            Return Path.Combine(My.Application.Info.DirectoryPath, "surface.chm")
        End Get
    End Property
    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "EUCDistance.xml"
        End Get
    End Property
    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return STE_MEDistance
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the framework to show its default parameter dialog.
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed

        ' The generator form is shared through WindowInterop, so it is created on the first
        ' license check and reused afterwards; only the Boolean result of IsLicensed is used here,
        ' and sError and sMess are not passed on.
        If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New STE_GenFR

        Dim sMess As String
        Dim sError As String = String.Empty
        sMess = String.Empty

        Dim bOut As Boolean

        bOut = WindowInterop.GeneratorForm.IsLicensed(sError, sMess)

        If bOut Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Each read builds new parameter objects; their order sets the indexes that Validate's Select
    ''' Case and Execute's Element calls depend on. If construction throws, Nothing is returned, and
    ''' Validate then fails on m_pParameters.Count and reports this through its Catch.
    ''' </summary>
    Private ReadOnly Property IGPFunction_ParameterInfo() As IArray Implements IGPFunction.ParameterInfo
        Get
            Dim pUID As UID = New UID

            Try
                pUID.Value = "{65CAD1EA-6D63-48BC-AC35-7AE322229517}"

                Dim pParameters As IArray = New ESRI.ArcGIS.esriSystem.Array

                Dim pParam As IGPParameterEdit
                ' input feature class
                pParam = New GPParameter
                pParam.DataType = New GPFeatureLayerType
                pParam.Value = New GPFeatureLayer
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Observation points"
                pParam.Name = "in_data"
                pParam.Enabled = True
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParameters.Add(pParam)

                ' output: raster layer
                pParam = New GPParameter
                ' Validate later fills this output element's extent, spatial reference and band
                ' count as derived metadata.
                pParam.DataType = New DERasterDatasetType
                pParam.Value = New DERasterDataset
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                pParam.DisplayName = "Outputraster"
                pParam.Enabled = True
                pParam.Name = "outputraster"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParameters.Add(pParam)

                ' Cell size 
                pParam = New GPParameter
                ' Execute converts this value's text to Double, and Validate only checks that the
                ' text is numeric.
                pParam.DataType = New GPDoubleType
                pParam.Value = New GPDouble
                pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParam.DisplayName = "Cellsize (m)"
                pParam.Enabled = True
                pParam.Name = "cellsize"
                pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParameters.Add(pParam)

                Return pParameters
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        ' The framework uses the message list returned here to mark each parameter as valid or in
        ' error.
        Dim pMessages As IGPMessages = New GPMessages
        Dim pTmpParam As IGPParameter, pParam As IGPParameter
        Dim sTableName As String
        Dim pRasterDataset As IRasterDataset2
        Dim pOutLayer As IRasterLayer
        Dim pRaster As IRaster

        sTableName = String.Empty
        pRasterDataset = Nothing
        pOutLayer = Nothing
        pRaster = Nothing
        Dim pGxDataset As IDataset = Nothing
        Dim pGeoDataset As IGeoDataset
        Dim pDEGeoDataset As IDEGeoDataset
        Dim pEnvelope As IEnvelope = Nothing
        Dim pSpatialReference As ISpatialReference = Nothing
        Dim pFeatureClass As IFeatureClass = Nothing

        Try
            ' Initialize the parameter array
            If m_pParameters Is Nothing Then
                ' The definitions are built only once per instance and then reused by later
                ' Validate calls.
                m_pParameters = IGPFunction_ParameterInfo
            End If
            ' InternalValidate returns one message per parameter, and GetMessage(i) and
            ' ReplaceError(i, ...) below rely on that one-to-one order.
            pMessages = m_pGPUtilities.InternalValidate(m_pParameters, paramvalues, updateValues, True, envMgr)

            Dim i As Integer
            ' Set the output derived data for the output raster
            For i = 0 To m_pParameters.Count - 1
                pTmpParam = m_pParameters.Element(i)
                pParam = paramvalues.Element(i)
                ' Unpacking resolves variables to their underlying values so that IsEmpty and
                ' GetAsText see the actual data.
                m_pParam = m_pGPUtilities.UnpackGPValue(pParam)


                Dim pMessage As IGPMessage = pMessages.GetMessage(i)

                ' Empty parameters are skipped, so derived output metadata is only set once an
                ' output path has been entered.
                If Not m_pParam.IsEmpty Then

                    Select Case i
                        Case 0
                            ' When the input data exists, it is decoded into a feature class to
                            ' read its extent and spatial reference; otherwise the value itself is
                            ' cast to IDEGeoDataset, and a failed cast ends in the Catch below.
                            If m_pGPUtilities.Exists(m_pParam) = True Then

                                Dim sVal As String
                                sVal = m_pParam.GetAsText
                                ' Paths that contain the in-memory prefix are converted and
                                ' written back into the value, so the following steps use the
                                ' converted form; the message returned by SetAsText is not
                                ' examined.
                                If sVal.Contains(LocalData.STE_InMemPrefix) Then
                                    sVal = FileTypeResolver.ETG_ConvertPathToETSFormat(sVal)
                                    Dim pGxParam As IGPMessage = m_pParam.SetAsText(sVal)
                                End If

                                m_pGPUtilities.DecodeFeatureLayer(m_pParam, pFeatureClass, Nothing)
                                pGeoDataset = pFeatureClass
                                pEnvelope = pGeoDataset.Extent
                                pSpatialReference = pGeoDataset.SpatialReference
                            Else
                                pDEGeoDataset = m_pParam
                                pEnvelope = pDEGeoDataset.Extent
                                pSpatialReference = pDEGeoDataset.SpatialReference
                            End If
                        Case 1
                            ' This case uses pEnvelope and pSpatialReference set in Case 0 of the
                            ' same loop; if the input is empty they stay Nothing and the output
                            ' receives no extent.
                            Dim sRasterName As String = String.Empty
                            Dim sGDBName As String = String.Empty
                            Dim sRasterPath As String = String.Empty
                            Dim bOutput As Boolean = False
                            Dim sOutput As String

                            Dim sVal As String
                            sVal = m_pParam.GetAsText
                            If sVal.Contains(LocalData.STE_InMemPrefix) Then
                                sVal = FileTypeResolver.ETG_ConvertPathToETSFormat(sVal)
                                Dim pGxParam As IGPMessage = m_pParam.SetAsText(sVal)
                            End If

                            ' check for a valid output layername
                            sOutput = RasterFileUtils.ETG_IsValidRasterName(sVal, sGDBName, sRasterPath, sRasterName, bOutput, True)
                            Select Case sOutput
                                Case LocalData.STE_RasterOK
                                    Exit Select
                                ' At validation time an existing output dataset is reported as an
                                ' error on this parameter, whereas Execute deletes such a dataset
                                ' and continues.
                                Case LocalData.STE_TempDatasetExists
                                    pMessages.ReplaceError(i, 2, StringTable.sw(30102))
                                Case Else
                                    pMessages.ReplaceError(i, 2, pTmpParam.Name & StringTable.sw(30201) & sOutput)

                            End Select

                            ' transfer values
                            Dim pClone As IClone = m_pParam
                            ' The value is cloned and the copy is given the input's extent,
                            ' spatial reference and one band; PackGPValue then writes it back into
                            ' the parameter so later tools see the derived raster description.
                            pDEGeoDataset = pClone.Clone
                            pDEGeoDataset.Extent = pEnvelope
                            pDEGeoDataset.SpatialReference = pSpatialReference
                            Dim pOutDataset As IDERasterDataset = pDEGeoDataset
                            pOutDataset.BandCount = 1

                            Dim pData As IDataElement = pOutDataset
                            ' Set the derived output 
                            Dim pDEData As IGPValue = pData
                            m_pGPUtilities.PackGPValue(pDEData, pParam)

                        Case 2

                            ' Any text that IsNumeric rejects is flagged here, so Execute's
                            ' conversion to Double only receives values that passed this check.
                            If Not IsNumeric(m_pParam.GetAsText) Then
                                pMessages.ReplaceError(i, 2, pTmpParam.Name & "Cellsize is no valid value")

                            End If
                    End Select

                End If

            Next i

            Return pMessages

        Catch
            ' Any exception in the loop, including a failed cast or a Nothing feature class,
            ' becomes one generic error carrying Err.Description.
            pMessages.AddError(2, "Validation of Function failed: " & Err.Description & ".")
            Return pMessages

        End Try


    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        ' Reads the three values by index, prepares the output location, runs the core engine,
        ' builds pyramids and logs. Every failure ends the method after adding an error to
        ' message, and no exception reaches the framework.
        Dim bRasterRemoved As Boolean

        Dim pFeatureClass As IFeatureClass = Nothing
        Dim pRasterDataset As IRasterDataset2
        Dim pParamInfo As IGPParameter

        pRasterDataset = Nothing

        Try
            ' The core engine is created lazily and shared through WindowInterop, like the
            ' generator form.
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS_Core

            ' From this point m_pParameters holds runtime values rather than definitions, so a
            ' later Validate on this instance sees values.
            Me.m_pParameters = paramvalues
            pParamInfo = m_pParameters.Element(0)
            m_pParam = pParamInfo.Value
            ' A value may arrive as a variable, and it is unpacked first so DecodeFeatureLayer and
            ' GetAsText work on the real data.
            If TypeOf m_pParam Is IGPVariable Then
                m_pParam = m_pGPUtilities.UnpackGPValue(m_pParam)
            End If
            ' DecodeFeatureLayer fills pFeatureClass by reference, and that feature class is the
            ' input later passed to the engine.
            m_pGPUtilities.DecodeFeatureLayer(m_pParam, pFeatureClass, Nothing)

            pParamInfo = m_pParameters.Element(1)
            m_pParam = pParamInfo.Value
            If TypeOf m_pParam Is IGPVariable Then
                m_pParam = m_pGPUtilities.UnpackGPValue(m_pParam)
            End If

            Dim sOutRaster As String
            Dim sRasterName As String
            Dim sGDBName As String
            Dim sRasterPath As String
            Dim bOutput As Boolean
            Dim sProjRaster As String
            Dim pRasterDS As IRasterDataset

            sOutRaster = m_pParam.GetAsText
            sGDBName = String.Empty
            sRasterPath = String.Empty
            sRasterName = String.Empty
            bOutput = False

            sProjRaster = RasterFileUtils.ETG_IsValidRasterName(sOutRaster, sGDBName, sRasterPath, sRasterName, bOutput, True)

            Select Case sProjRaster

                Case LocalData.STE_RasterOK

                ' An existing dataset is opened and deleted; the status is reset to STE_RasterOK
                ' only when the deletion succeeds, and only then does the run continue.
                Case LocalData.STE_TempDatasetExists
                    ' existing raster will be overwritten
                    pRasterDS = RasterHelpers.ETG_OpenRasterDataset(sGDBName, sRasterPath)
                    If pRasterDS Is Nothing Then
                        sProjRaster = LocalData.STE_OpenExistingRasterFailed & sOutRaster
                        message.AddError(2, sProjRaster)
                    Else
                        bRasterRemoved = RasterFileUtils.ETG_DeleteTempRaster(pRasterDS)

                        If bRasterRemoved = False Then
                            sProjRaster = LocalData.STE_OpenExistingRasterFailed & sOutRaster
                            message.AddError(2, sProjRaster)

                        Else
                            sProjRaster = LocalData.STE_RasterOK
                        End If
                    End If

                Case Else
                    message.AddError(2, sProjRaster)

            End Select

            ' Any status other than OK stops the run here, because the matching error has already
            ' been added to message.
            If sProjRaster <> LocalData.STE_RasterOK Then Exit Sub

            pParamInfo = m_pParameters.Element(2)
            m_pParam = pParamInfo.Value
            If TypeOf m_pParam Is IGPVariable Then
                m_pParam = m_pGPUtilities.UnpackGPValue(m_pParam)
            End If
            Dim dCellSize As Double
            ' The text is converted implicitly using the current culture, and non-numeric text
            ' throws into the Catch below.
            dCellSize = m_pParam.GetAsText


            Dim sFailMessage As String
            sFailMessage = String.Empty

            LogFile.ET_WriteLogEntry(StringTable.sw(29319), IGPFunction_DisplayName, True)

            ' The engine writes to the location given by the by-reference outputs of the name
            ' check; Nothing means failure, and sFailMessage holds the reason.
            pRasterDataset = WindowInterop.CoreEngine.EUCDistance(pFeatureClass, sGDBName, sRasterPath, sRasterName, dCellSize, sFailMessage)

            If pRasterDataset Is Nothing Then
                message.AddError(2, LocalData.STE_GDB_Function_Failed & IGPFunction_DisplayName & sFailMessage)
                Call LogFile.ET_WriteLogEntry(StringTable.sw(29365), IGPFunction_DisplayName, True)
                Call LogFile.ET_WriteLogEntry(StringTable.sw(29376), StringTable.sw(29445), False)
                Exit Sub
            End If

            ' The first two characters of the version string are compared with the version
            ' constant, and the branch comments mark version 10 and 9.3. Both branches build
            ' pyramids only when Present is False, so an existing pyramid is kept.
            If Left(SpatialFunctions.ET_GetArcGISVersion, 2) = LocalData.STE_ArcMapVersion_10 Then
                ' V 10
                Dim pRasterPyramid As IRasterPyramid2 = pRasterDataset
                If pRasterPyramid.Present = False Then
                    pRasterPyramid.Create()
                End If
            Else
                ' V 9.3

                Dim pRasterPyramid As IRasterPyramid = pRasterDataset
                If pRasterPyramid.Present = False Then
                    pRasterPyramid.Create()
                End If
            End If


            Call LogFile.ET_WriteLogEntry(LocalData.STE_GDB_Function_OK, IGPFunction_DisplayName, True)
            Call LogFile.ET_WriteLogEntry(StringTable.sw(29376), StringTable.sw(29445), False)

            Exit Sub

        Catch e As Exception
            ' Any exception, including a failed cast or conversion, becomes a single error
            ' prefixed with the tool's display name.
            message.AddError(2, IGPFunction_DisplayName & " failed: " & Err.Description)
        End Try

    End Sub

#End Region


End Class
