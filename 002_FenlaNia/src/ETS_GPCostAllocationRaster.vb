' Defines a geoprocessing tool that builds a cost allocation raster from a feature layer
' restricted to point geometry, a cell value raster, an integer allocation field and an optional
' noise value. The geoprocessing framework reads ParameterInfo to build five parameters. It calls
' Validate as values change, to check the inputs and to stamp the output raster with the input
' extent and spatial reference. It calls Execute to decode the values by position and pass them to
' the shared core engine. All three use the same parameter order, so indices 0 to 4 must stay
' aligned; the utility object and the cached parameter template persist between calls.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesFile
Imports System.IO
Imports ETS30_100
Imports App

''' <summary>
''' ComVisible exposes the class to COM so the geoprocessing framework can create it through
''' IGPFunction.
''' </summary>
<ComVisible(True)> _
Public Class ETS_GPCostAllocationRaster
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

    'Track the cloned IGPValue, so must keep as class-level variable
    Dim pOutValue As IGPValue

    ''' <summary>
    ''' Template parameter array from ParameterInfo, built on the first Validate and then reused;
    ''' InternalValidate checks incoming values against it.
    ''' </summary>
    Private pArrayEnv As IArray
    ''' <summary>
    ''' Created once per instance in the constructor and shared by Validate and Execute for
    ''' unpacking, decoding, opening and packing parameter values.
    ''' </summary>
    Dim pGPUtilities As IGPUtilities

    Public Sub New()
        pGPUtilities = New GPUtilities
    End Sub

    Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "ETS Cost Allocation Raster Function Generation"
        End Get
    End Property

    Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return DirectCast(NameFactory.bd(62), ESRI.ArcGIS.esriSystem.IName)
        End Get
    End Property


    Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 2080
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is looked up in the running assembly's directory, so the .chm must be
            ' deployed beside it.
            Return My.Application.Info.DirectoryPath & "\FenlaNia.chm"
        End Get
    End Property

    Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "ets_costallocationraster_metadata.xml"
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "ETS_CostAllocationRaster"
        End Get
    End Property

    Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the framework to use its default tool dialog.
            Return Nothing
        End Get
    End Property

    Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed

        ' The license check goes through the generator form shared by WindowInterop; it is created
        ' on first use so later calls reuse the same instance.
        Dim pGenFR As STE_GenFR = WindowInterop.GeneratorForm
        If pGenFR Is Nothing Then WindowInterop.GeneratorForm = New STE_GenFRClass
        Dim sPlatform As String = String.Empty
        Dim sReport As String = String.Empty
        ' Platform and report text are filled by the call but discarded; only the Boolean decides
        ' whether the tool is available.
        If DirectCast(WindowInterop.GeneratorForm, _STE_GenFR).IsLicensed(sPlatform, sReport) Then
            Return True
        Else
            Return False
        End If
    End Function


    Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            'Browse control for the field parameter
            Dim gxdialogEditor As UID = New UIDClass
            ' Any failure while building the parameters returns Nothing instead of a partial
            ' array.
            Try
                gxdialogEditor.Value = "{EDAF4CB4-C292-11D2-8964-0000F8780098}" 'This is the UID of Field Parameter

                'configure variables to hold function parameters
                Dim pParameter As IGPParameterEdit

                'Initialize the output Parameter Array
                Dim parameterArray As IArray = New ESRI.ArcGIS.esriSystem.Array

                'create a feature class domain to restrict the geometry type of the input features
                Dim pGPFeatureClassDomain As IGPFeatureClassDomain


                '************************************
                'Create Parameters for tool
                '************************************

                'Input features (REQUIRED)
                pParameter = New GPParameter
                ' Index 0: the input layer; the domain admits only point geometry, and Validate
                ' and Execute read this parameter as a feature class.
                pGPFeatureClassDomain = New GPFeatureClassDomain
                pGPFeatureClassDomain.AddType(esriGeometryType.esriGeometryPoint)
                pParameter.DataType = New GPFeatureLayerType
                pParameter.Domain = pGPFeatureClassDomain
                pParameter.Value = New GPFeatureLayer
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Input line coverage"
                pParameter.Name = "in_stream_line_coverage"
                pParameter.Enabled = True
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(pParameter)

                ' Index 1: the cell value raster; Validate and Execute branch on whether the value
                ' arrives as a GPRasterLayer or a DERasterDataset.
                pParameter = New GPParameter
                pParameter.DataType = New DERasterDatasetType
                pParameter.DataType = New GPRasterLayerType
                pParameter.Value = New DERasterDataset
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Input cell value raster"
                pParameter.Enabled = True
                pParameter.Name = "in_val_raster"
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                parameterArray.Add(pParameter)

                ' Index 2: the output raster dataset; Validate fills in its extent, spatial
                ' reference and band count so the value is fully described before Execute writes
                ' it.
                pParameter = New GPParameter

                'Define Data Type as a Raster Type
                pParameter.DataType = New DERasterDatasetType
                pParameter.Value = New DERasterDataset

                'Defined the Parameter Direction Value as Required Output
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput

                'Define the Map Display Name
                pParameter.DisplayName = "Output Raster"
                pParameter.Enabled = True

                'Define the Parameter Name - This is the name referenced in the Python Script
                pParameter.Name = "out_raster"

                'Define the Parameter Type as Required
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                parameterArray.Add(pParameter)

                'Input Field
                pParameter = New GPParameter
                pParameter.DataType = New FieldType

                ' Only short and long integer fields are offered; Execute passes on just the
                ' chosen field name as text.
                Dim FieldDomain As IGPFieldDomain = New GPFieldDomain
                FieldDomain.AddType(esriFieldType.esriFieldTypeSmallInteger)
                FieldDomain.AddType(esriFieldType.esriFieldTypeInteger)
                pParameter.Domain = FieldDomain
                pParameter.Value = New Field
                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Input cost allocation field"
                pParameter.Enabled = True
                ' The dependency on index 0 makes the field list come from the chosen input layer,
                ' so that layer has to be set first.
                pParameter.AddDependency("in_stream_line_coverage")
                pParameter.Name = "in_stream_cost_allocation_field"
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                'Add the Browse Control 
                pParameter.ControlCLSID = gxdialogEditor
                parameterArray.Add(pParameter)


                'Input Random noise value
                pParameter = New GPParameter
                pParameter.DataType = New GPDoubleType
                pParameter.Value = New GPDouble

                pParameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                pParameter.DisplayName = "Input Random noise value"
                pParameter.Enabled = True
                pParameter.Name = "in_random_noise_value"
                ' Optional; when it is left blank or is not numeric, Execute uses 0.0.
                pParameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                parameterArray.Add(pParameter)

                ' Array order is the contract with Validate and Execute, which read elements by
                ' position.
                Return parameterArray
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pParamMessages As IGPMessages = New GPMessages
        Dim intIndex As Integer
        Dim pParam As IGPParameter
        Dim pUpdateParam As IGPParameter
        Dim sPath As String = String.Empty
        Dim pInFC As IFeatureClass = Nothing
        Dim pInGeoDataset As IGeoDataset
        Dim pInRD As IDataset = Nothing
        Dim pInDEGeoDataset As IDEGeoDataset
        Dim pInRDE As IDERasterDataset
        Dim pDE As IDataElement
        Dim pOutEnv As IGPValue
        Dim pCloneInRD As ESRI.ArcGIS.esriSystem.IClone
        Dim pRaster As IRaster = Nothing
        Dim pRasterDS As IRasterDataset2 = Nothing
        Dim pRasterLayer As IRasterLayer = Nothing
        Dim pOutExt As IEnvelope = Nothing
        Dim pOutSR As ISpatialReference = Nothing
        Dim pPixelType As Short

        Try
            ' The template is built only once; if ParameterInfo returns Nothing, the Count call
            ' below throws and the catch reports a generic error.
            If pArrayEnv Is Nothing Then pArrayEnv = Me.ParameterInfo

            'Get validation from the utilities class
            pParamMessages = pGPUtilities.InternalValidate(pArrayEnv, paramvalues, _
                                                           updateValues, True, envMgr)

            ' InternalValidate has already produced one message per parameter; this loop adds the
            ' tool-specific checks and replaces a parameter's message with an error where needed.
            For intIndex = 0 To pArrayEnv.Count - 1
                pParam = pArrayEnv.Element(intIndex)
                pUpdateParam = paramvalues.Element(intIndex)
                ' Unpacking resolves variables so each branch works with the concrete value; the
                ' result is kept in the class-level pOutValue.
                pOutValue = pGPUtilities.UnpackGPValue(pUpdateParam)
                Dim pMsg As IGPMessage
                pMsg = pParamMessages.GetMessage(intIndex)

                ' Empty parameters are skipped, so if both inputs are empty, the extent and
                ' spatial reference stay Nothing when index 2 is reached.
                If pOutValue.IsEmpty Then Continue For

                Select Case intIndex
                    Case 0
                        ' An input that does not exist is skipped, so no extent is read from it.
                        If Not pGPUtilities.Exists(pOutValue) Then Continue For

                        sPath = pOutValue.GetAsText
                        ' Paths containing % are rewritten by the path converter and written back
                        ' into the value before the layer is decoded.
                        If sPath.Contains("%") Then
                            sPath = FileTypeResolver.ETG_ConvertPathToETSFormat(sPath)
                            pMsg = pOutValue.SetAsText(sPath)
                        End If

                        ' Extent and spatial reference of the feature class are kept for case 2;
                        ' an existing raster in case 1 overwrites them, so the raster's values win
                        ' when both are set.
                        pGPUtilities.DecodeFeatureLayer(pOutValue, pInFC, Nothing)
                        pInGeoDataset = pInFC
                        pOutExt = pInGeoDataset.Extent
                        pOutSR = pInGeoDataset.SpatialReference
                    Case 1
                        sPath = pOutValue.GetAsText
                        If pGPUtilities.Exists(pOutValue) Then
                            If sPath.Contains("%") Then
                                sPath = FileTypeResolver.ETG_ConvertPathToETSFormat(sPath)
                                pOutValue.SetAsText(sPath)
                            End If

                            ' Layers are opened through the raster helper and datasets by creating
                            ' a full raster; any other type leaves pRaster as Nothing, and reading
                            ' its extent then throws into the catch.
                            If pOutValue.DataType.Name = "GPRasterLayer" Then
                                pRasterLayer = pGPUtilities.OpenDataset(pOutValue)
                                pRaster = RasterHelpers.ETG_OpenRasterFromLayer(pRasterLayer)
                            ElseIf pOutValue.DataType.Name = "DERasterDataset" Then
                                pRasterDS = pGPUtilities.OpenDataset(pOutValue)
                                pRaster = pRasterDS.CreateFullRaster
                            End If

                            pInGeoDataset = pRaster
                            pOutExt = pInGeoDataset.Extent
                            pOutSR = pInGeoDataset.SpatialReference
                            ' The returned error text is not used; only the pixel type code drives
                            ' the check below.
                            Dim sError As String = RasterHelpers.ETG_GetPixelType(pRaster, pPixelType)
                            'Error if there is a problem with the bands
                            If pPixelType > 9 Or pPixelType = 99 Then
                                pParamMessages.ReplaceError(intIndex, 2, pParam.Name & " does not have all integer bands.")
                                Continue For
                            End If
                        Else
                            ' A raster that does not exist yet is read as a data element, so its
                            ' own extent and spatial reference are used.
                            pInDEGeoDataset = pOutValue
                            pOutExt = pInDEGeoDataset.Extent
                            pOutSR = pInDEGeoDataset.SpatialReference
                        End If

                    Case 2
                        Dim sNewPath As String = String.Empty
                        Dim sNewRaster As String = String.Empty
                        Dim sNewName As String = String.Empty
                        Dim bDoesExist As Boolean = False
                        'Try to set the PGDB path
                        sPath = pOutValue.GetAsText
                        If sPath.Contains("%") Then
                            sPath = FileTypeResolver.ETG_ConvertPathToETSFormat(sPath)
                            pOutValue.SetAsText(sPath)
                        End If

                        ' The name check fills the path, raster and name pieces that Execute also
                        ' derives. The result matching sw(30084) is accepted silently, the one
                        ' matching sw(30089) becomes a fixed error, and anything else becomes an
                        ' error prefixed with the parameter name.
                        Dim sOutMessage As String = RasterFileUtils.ETG_IsValidRasterName(sPath, sNewPath, sNewRaster, sNewName, bDoesExist, True)
                        Select Case sOutMessage
                            Case StringTable.sw(30084)
                            Case StringTable.sw(30089)
                                pParamMessages.ReplaceError(intIndex, 2, StringTable.sw(30102))
                            Case Else
                                pParamMessages.ReplaceError(intIndex, 2, pParam.Name & " " & sOutMessage)
                        End Select

                        'Need to set the extent, spatial reference and band count
                        pCloneInRD = pOutValue
                        ' The value is cloned before editing, so the parameter's stored object is
                        ' not changed in place. The copy takes the extent and spatial reference
                        ' gathered earlier in this loop, which is why index 2 must come after
                        ' indices 0 and 1.
                        pInDEGeoDataset = pCloneInRD.Clone
                        pInDEGeoDataset.Extent = pOutExt
                        pInDEGeoDataset.SpatialReference = pOutSR
                        pInRDE = pInDEGeoDataset
                        ' The output is declared single-band.
                        pInRDE.BandCount = 1
                        pDE = pInRDE
                        pOutEnv = pDE
                        ' Packing writes the edited copy back into the caller's parameter so the
                        ' framework sees the derived extent, spatial reference and band count.
                        pGPUtilities.PackGPValue(pOutEnv, pUpdateParam)
                    ' The field and noise values get no checks beyond InternalValidate.
                    Case 3
                    Case 4
                End Select

            Next

            Validate = pParamMessages
        Catch
            ' Any exception, such as a failed cast or a Nothing dataset, is appended as one
            ' generic error to the messages already gathered.
            pParamMessages.AddError(2, "Unexpected Error. " & Err.Description & ". Check your parameter values.")
            Validate = pParamMessages
        End Try
    End Function


    Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim bReturn As Boolean
        Dim pInStreamFC As IFeatureClass = Nothing

        'Init objects to nothing
        Dim pOutDS As IRasterDataset2 = Nothing
        Dim pParam As IGPParameter
        Dim pValuesRaster As IRaster = Nothing
        Dim pInRasterDS As IRasterDataset2 = Nothing
        Dim pValuesRasterLayer As IRasterLayer = Nothing
        Dim pOutPyrBand1 As IRasterPyramid2
        Dim pOutPyrBand12 As IRasterPyramid
        Try
            ' The core engine is shared through WindowInterop and created on first use; the local
            ' pCore is used only for the Nothing test.
            Dim pCore As ETS_Core = WindowInterop.CoreEngine
            If pCore Is Nothing Then WindowInterop.CoreEngine = New ETS_CoreClass

            ' From here on, the local pArrayEnv holds this run's values; the template stays in the
            ' field.
            Dim pArrayEnv As IArray = paramvalues

            'Decode the Input stream FeatureClass 
            pParam = pArrayEnv.Element(0)
            ' Each parameter is read by position from this run's values, and pOutValue is reused
            ' for every one.
            pOutValue = pParam.Value
            'Alternative way read the input stream feature set to get the FC value
            Dim pVar As IGPVariable = TryCast(pOutValue, IGPVariable)
            ' Values that arrive as variables are unpacked to their underlying value before
            ' decoding.
            If Not pVar Is Nothing Then pOutValue = pGPUtilities.UnpackGPValue(pOutValue)
            pGPUtilities.DecodeFeatureLayer(pOutValue, pInStreamFC, Nothing)

            'Decode the cell value raster
            'This can be a dataset or raster.
            pParam = pArrayEnv.Element(1)
            pOutValue = pParam.Value
            'Alternative way read the input stream feature set to get the FC value
            pVar = TryCast(pOutValue, IGPVariable)
            If Not pVar Is Nothing Then pOutValue = pGPUtilities.UnpackGPValue(pOutValue)
            ' Unlike Validate, a value of any other type here stops the run with an error.
            If pOutValue.DataType.Name = "GPRasterLayer" Then
                pValuesRasterLayer = pGPUtilities.OpenDataset(pOutValue)
                pValuesRaster = RasterHelpers.ETG_OpenRasterFromLayer(pValuesRasterLayer)
            ElseIf pOutValue.DataType.Name = "DERasterDataset" Then
                pInRasterDS = pGPUtilities.OpenDataset(pOutValue)
                pValuesRaster = pInRasterDS.CreateFullRaster
            Else
                message.AddError(2, pParam.Name & " is not a raster layer or raster dataset")
                Exit Sub
            End If

            ' Index 2 holds the output raster path.
            pParam = pArrayEnv.Element(2)
            pOutValue = pParam.Value
            'Alternative way read the input stream feature set to get the FC value
            pVar = TryCast(pOutValue, IGPVariable)
            If Not pVar Is Nothing Then pOutValue = pGPUtilities.UnpackGPValue(pOutValue)

            'Try to set the PGDB path
            Dim sPath As String = pOutValue.GetAsText
            Dim sNewPath As String = String.Empty
            Dim sNewRaster As String = String.Empty
            Dim sNewName As String = String.Empty
            Dim bDoesExist As Boolean = False

            ' This is the same name check as in Validate, but here an existing output is opened
            ' and deleted so the new raster can take its place.
            Dim sOutMessage As String = RasterFileUtils.ETG_IsValidRasterName(sPath, sNewPath, sNewRaster, sNewName, bDoesExist, True)
            Select Case sOutMessage
                Case StringTable.sw(30084)
                Case StringTable.sw(30089)
                    Dim pExistingDS As IRasterDataset = RasterHelpers.ETG_OpenRasterDataset(sNewPath, sNewRaster)
                    ' If the existing dataset cannot be opened, it cannot be deleted either, so
                    ' the run stops.
                    If pExistingDS Is Nothing Then
                        sOutMessage = "Failed to delete existing output raster dataset: " & sPath
                        message.AddError(2, sOutMessage)
                        Exit Sub
                    Else
                        ' Output DataSet already exists, delete the dataset
                        bReturn = RasterFileUtils.ETG_DeleteTempRaster(pExistingDS)
                        If Not bReturn Then
                            sOutMessage = "Failed to delete existing output raster dataset: " & sPath
                            message.AddError(2, sOutMessage)
                            Exit Sub
                        Else
                            ' After a successful delete, the message is reset to the accepted
                            ' value so the guard below lets the run continue.
                            sOutMessage = StringTable.sw(30084)
                        End If
                    End If
                Case Else
                    message.AddError(2, sOutMessage)
            End Select
            ' Every result except the accepted one stops the run here, including the Case Else
            ' error added above.
            If sOutMessage <> StringTable.sw(30084) Then Exit Sub

            'Decode the cost allocation field parameter
            pParam = pArrayEnv.Element(3)
            pOutValue = pParam.Value
            'Alternative way read the input stream feature set to get the FC value
            pVar = TryCast(pOutValue, IGPVariable)
            If Not pVar Is Nothing Then pOutValue = pGPUtilities.UnpackGPValue(pOutValue)
            'Get the cost allocation field
            Dim sCostAllocationField As String = pOutValue.GetAsText
            'Decode the random noise value parameter
            pParam = pArrayEnv.Element(4)
            pOutValue = pParam.Value
            'Alternative way read the input stream feature set to get the FC value
            pVar = TryCast(pOutValue, IGPVariable)
            If Not pVar Is Nothing Then pOutValue = pGPUtilities.UnpackGPValue(pOutValue)

            Dim dRandomNoiseValue As Double
            ' Non-numeric or blank text gives 0.0; for example, the text 0.25 gives 0.25, and an
            ' empty optional value gives 0.0.
            If IsNumeric(pOutValue.GetAsText) Then
                dRandomNoiseValue = CDbl(pOutValue.GetAsText)
            Else
                dRandomNoiseValue = 0.0
            End If

            Dim sErrorMessage As String = String.Empty
            ' A start entry is logged before the core call; the failure and success paths below
            ' each log two closing entries, while the catch path logs none.
            Dim bDidWrite As Boolean = LogFile.ET_WriteLogEntry(StringTable.sw(29319), Me.DisplayName, True)
            ' The core engine writes the raster to the path and name resolved by the name check
            ' and returns the dataset, or returns Nothing with error text in sErrorMessage.
            pOutDS = DirectCast(WindowInterop.CoreEngine, _ETS_Core).CostAllocationRaster(pValuesRaster, pInStreamFC, sNewPath, sNewRaster, sNewName, sCostAllocationField, dRandomNoiseValue, sErrorMessage)
            If pOutDS Is Nothing Then
                message.AddError(2, "Failed to GPCostAllocationRaster " & Me.DisplayName & sErrorMessage)
                'Write the log entry for ending
                bDidWrite = LogFile.ET_WriteLogEntry(StringTable.sw(29365), Me.DisplayName, True)
                LogFile.ET_WriteLogEntry(StringTable.sw(29376), StringTable.sw(29445), False)
                Exit Sub
            End If
            ' The first two characters of the ArcGIS version choose the pyramid interface: a
            ' version starting with 9. uses IRasterPyramid2, and any other uses IRasterPyramid. In
            ' both cases, pyramids are built only when none are present.
            If Left(SpatialFunctions.ET_GetArcGISVersion(), 2) = "9." Then
                pOutPyrBand1 = pOutDS
                If Not pOutPyrBand1.Present Then pOutPyrBand1.Create()
            Else
                pOutPyrBand12 = pOutDS
                If Not pOutPyrBand12.Present Then pOutPyrBand12.Create()
            End If

            'Write the log entry for ending
            bDidWrite = LogFile.ET_WriteLogEntry(StringTable.sw(29448), Me.DisplayName, True)
            bDidWrite = LogFile.ET_WriteLogEntry(StringTable.sw(29376), StringTable.sw(29445), False)


        Catch ex As Exception
            ' Any exception becomes a single error built from the display name, a string table
            ' entry and Err.Description.
            message.AddError(2, Me.DisplayName & StringTable.sw(29463) & Err.Description)
        End Try
    End Sub

End Class
