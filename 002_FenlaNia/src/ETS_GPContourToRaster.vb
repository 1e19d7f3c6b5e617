' Registers a geoprocessing tool that takes a polyline feature layer, a numeric Z field and a
' pixel size, asks the shared core engine to build a raster from them, and then builds pyramids on
' the result. ParameterInfo defines four parameters in a fixed order: input layer, output raster,
' Z field and pixel size. Validate and Execute both address those parameters by position 0 to 3,
' so the order must stay the same in all three. The fields m_cash and m_paramvarray are shared by
' these calls and overwritten as they run. Execute replaces m_paramvarray with the values it
' receives, so a later Validate reuses that array instead of calling ParameterInfo again.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI

Imports ETS30_100

Imports Microsoft.Win32
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesRaster
Imports System.Configuration.Install

Imports App

Public Class ETS_GPContourToRaster
   Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

   ''' <summary>
   ''' Holds whichever parameter value is being processed at the moment. Validate and Execute
   ''' reassign it for each parameter in turn, so it is only meaningful right after it is set.
   ''' </summary>
   Dim m_cash As IGPValue
   ''' <summary>
   ''' Validate fills this lazily from ParameterInfo, and Execute overwrites it with its
   ''' paramvalues.
   ''' </summary>
   Dim m_paramvarray As IArray
   ''' <summary>
   ''' A single helper instance handles unpacking, packing, existence checks and base validation for
   ''' every call on this object.
   ''' </summary>
   Dim m_gpUtilities As GPUtilities = New GPUtilities

#Region "IGPFunction Interface"
   Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
      Get
         Return "Contours To Raster"
      End Get
   End Property

   Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
      Get
         Dim arg_error As Integer = 13
         Return CType(NameFactory.bd(arg_error), IName)
      End Get
   End Property

   Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
      Get
         Return 2080
      End Get
   End Property

   Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
      Get
         ' The help file is found relative to the folder the application runs from, not the
         ' current directory.
         Return My.Application.Info.DirectoryPath & "\Help\RevisorHelp.chm"
      End Get
   End Property

   Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
      Get
         Return "\Functions\xml\ETS_GPToolSets.xml"
      End Get
   End Property

   Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
      Get
         Return "FenlaNia.ETS_GPContourToRaster"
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

   Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
      ' Creates the shared generator form on first use, so the licence check works even when
      ' nothing else has created it yet. The instance is kept in WindowInterop for later calls.
      If WindowInterop.GeneratorForm Is Nothing Then
         WindowInterop.GeneratorForm = New STE_GenFR
      End If

      Dim pLicensePath As String = String.Empty
      Dim pErrStr As String = String.Empty
      ' The licence path and error text come back by reference but are ignored, so only the
      ' Boolean result decides.
      If WindowInterop.GeneratorForm.IsLicensed(pLicensePath, pErrStr) = True Then
         Return True
      End If
      Return False
   End Function

   Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
      Get
         ' This UID is assigned as the control for the Z field parameter further down.
         Dim uNewClassID As New UID
         Try
            With uNewClassID
               .Value = "esriGeoDatabaseUI.RasterDatasetPropertyPage"
            End With
            Dim pNewarrayE As IArray

            pNewarrayE = New ESRI.ArcGIS.esriSystem.Array

            Dim pParamEn As IGPParameterEdit
            pParamEn = New GPParameter

            Dim VTD1 As IGPFeatureClassDomain
            VTD1 = New GPFeatureClassDomain
            ' The domain limits the input layer to polyline geometry, so layers of any other
            ' geometry type are not accepted for index 0.
            VTD1.AddType(esriGeometryType.esriGeometryPolyline)

            pParamEn.DataType = New GPFeatureLayerType
            pParamEn.Domain = VTD1
            pParamEn.Value = New GPFeatureLayer
            pParamEn.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
            pParamEn.DisplayName = "Point Layer to Rasterize"
            pParamEn.Name = "Point_Layer_to_Rasterize"
            pParamEn.Enabled = True
            pParamEn.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
            pNewarrayE.Add(pParamEn)

            pParamEn = New GPParameter

            ' Index 1 is the required output raster dataset; Validate later stamps the input's
            ' extent and spatial reference onto it.
            pParamEn.DataType = New DERasterDatasetType
            pParamEn.Value = New DERasterDataset
            pParamEn.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
            pParamEn.DisplayName = "Output Raster"
            pParamEn.Enabled = True
            pParamEn.Name = "Output_Raster"
            pParamEn.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
            pNewarrayE.Add(pParamEn)

            pParamEn = New GPParameter

            pParamEn.DataType = New FieldType

            Dim AMFT As IGPFieldDomain
            AMFT = New GPFieldDomain
            ' Only these four numeric field types are allowed, so text, date and other non-numeric
            ' fields are filtered out of the Z field choices.
            AMFT.AddType(esriFieldType.esriFieldTypeSmallInteger)
            AMFT.AddType(esriFieldType.esriFieldTypeInteger)
            AMFT.AddType(esriFieldType.esriFieldTypeSingle)
            AMFT.AddType(esriFieldType.esriFieldTypeDouble)

            pParamEn.Domain = AMFT
            pParamEn.Value = New Field
            pParamEn.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
            pParamEn.DisplayName = "Z Values Field"
            pParamEn.Enabled = True
            ' The field list is taken from the layer chosen for the input parameter. This string
            ' must match the input parameter's Name exactly, or the dependency will not resolve.
            pParamEn.AddDependency("Point_Layer_to_Rasterize")
            pParamEn.Name = "Z_Values_Field"
            pParamEn.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
            pParamEn.ControlCLSID = uNewClassID
            pNewarrayE.Add(pParamEn)

            pParamEn = New GPParameter
            ' Index 3 is the pixel size, a single value used for the cell size.
            pParamEn.DataType = New GPDoubleType
            pParamEn.Value = New GPDouble
            pParamEn.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
            pParamEn.DisplayName = "Pixel Size"
            pParamEn.Enabled = True
            pParamEn.Name = "Pixel_Size_x_/_Pixel_Size_y"
            pParamEn.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
            pNewarrayE.Add(pParamEn)

            Return pNewarrayE
         Catch
            ' Any failure while building the list returns Nothing instead of raising an error to
            ' the caller.
            Return Nothing
         End Try
      End Get
   End Property

   Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
      Dim retMessages As IGPMessages = New GPMessages
      Dim pParam As IGPParameter
      Dim pGPParam As IGPParameter
      Dim pRasterDatasetEdit As IDEGeoDataset
      Dim strOutRaster As String = String.Empty
      Dim pRasterDataset As IRasterDataset2 = Nothing
      Dim pRasterLayer1 As IRasterLayer = Nothing
      Dim pRaster1 As IRaster = Nothing
      Dim pDataset1 As IDataset = Nothing
      Dim extentIn As IEnvelope = Nothing
      Dim pSpatialRef As ISpatialReference = Nothing
      Dim pFeatureClass As IFeatureClass = Nothing

      Try
         If (m_paramvarray Is Nothing) Then
            m_paramvarray = IGPFunction_ParameterInfo
         End If

         ' The loop below reads one message per parameter by index, so it relies on this result
         ' lining up with the parameter order.
         retMessages = m_gpUtilities.InternalValidate(m_paramvarray, paramvalues, updateValues, True, envMgr)

         Dim index As Integer
         ' Index 0 is handled before index 1, so the input's extent and spatial reference are
         ' already known when the output value is built. If the input is empty, both stay Nothing
         ' and are assigned to the output as Nothing.
         For index = 0 To m_paramvarray.Count - 1
            pParam = CType(m_paramvarray.Element(index), IGPParameter)
            pGPParam = CType(paramvalues.Element(index), IGPParameter)
            m_cash = m_gpUtilities.UnpackGPValue(pGPParam)

            Dim pMessage As IGPMessage = retMessages.GetMessage(index)

            ' Empty values are skipped entirely, so an unset output or pixel size produces no
            ' extra error here.
            If (Not m_cash.IsEmpty()) Then
               If (index = 0) Then
                  ' For existing data, the feature class is opened to read its extent and spatial
                  ' reference. Otherwise the value is cast to a data element and its own Extent
                  ' and SpatialReference are used.
                  If (m_gpUtilities.Exists(m_cash) = True) Then
                     Dim tmpVal As String = m_cash.GetAsText
                     ' A value containing ":" is passed through
                     ' FileTypeResolver.ETG_ConvertPathToETSFormat, and the result is written back into
                     ' the value.
                     If tmpVal.Contains(":") = True Then
                        tmpVal = FileTypeResolver.ETG_ConvertPathToETSFormat(tmpVal)
                        Dim argMsg As IGPMessage = m_cash.SetAsText(tmpVal)
                     End If
                     m_gpUtilities.DecodeFeatureLayer(m_cash, pFeatureClass, Nothing)
                     Dim pGeoDataset As IGeoDataset = CType(pFeatureClass, IGeoDataset)
                     extentIn = pGeoDataset.Extent
                     pSpatialRef = pGeoDataset.SpatialReference
                  Else
                     Dim parClass As IDEGeoDataset = CType(m_cash, IDEGeoDataset)
                     extentIn = parClass.Extent
                     pSpatialRef = parClass.SpatialReference
                  End If
               ElseIf (index = 1) Then
                  Dim strRaster As String = String.Empty
                  Dim strpath As String = String.Empty
                  Dim strname As String = String.Empty
                  Dim bisgrid As Boolean = False
                  Dim tmppath As String = m_cash.GetAsText

                  ' The output path gets the same ":" conversion as the input, and the converted
                  ' text is written back into the parameter value.
                  If (tmppath.Contains(":") = True) Then
                     tmppath = FileTypeResolver.ETG_ConvertPathToETSFormat(tmppath)
                     Dim argMsg As IGPMessage = m_cash.SetAsText(tmppath)
                  End If

                  ' The name check returns "Valid", "GRID" or some other text. A "GRID" result
                  ' gets a fixed error message, while any other non-Valid text is added after the
                  ' parameter name.
                  Dim strValidOutputRaster As String = RasterFileUtils.ETG_IsValidRasterName(tmppath, strpath, strRaster, strname, bisgrid, True)

                  Select Case strValidOutputRaster
                     Case "Valid"
                     ' In validation a "GRID" result is an error, whereas Execute handles the same
                     ' result by deleting the existing dataset.
                     Case "GRID"
                        retMessages.ReplaceError(index, 2, "Invalid raster name for output raster")
                     Case Else
                        retMessages.ReplaceError(index, 2, pParam.Name & " is invalid.  " & strValidOutputRaster)
                  End Select

                  ' The edits are made on a clone of the output value, which then gets the input's
                  ' extent, the spatial reference and one band. The clone is packed back into the
                  ' parameter, so the output description carries that schema.
                  Dim pClone As IClone = CType(m_cash, IClone)
                  pRasterDatasetEdit = CType(pClone.Clone, IDEGeoDataset)

                  pRasterDatasetEdit.Extent = extentIn
                  pRasterDatasetEdit.SpatialReference = pSpatialRef

                  Dim pForm As IDERasterDataset = CType(pRasterDatasetEdit, IDERasterDataset)
                  pForm.BandCount = 1

                  Dim pDataEle As IDataElement = CType(pForm, IDataElement)
                  Dim pGPVal As IGPValue = CType(pDataEle, IGPValue)

                  m_gpUtilities.PackGPValue(pGPVal, pGPParam)

               ElseIf (index = 2) Then
               ElseIf (index = 3) Then
                  ' IsNumeric accepts text such as "2.5" or "-1", so zero and negative pixel sizes
                  ' pass this check.
                  If Not (IsNumeric(m_cash.GetAsText())) Then
                     retMessages.ReplaceError(index, 2, pParam.Name() & " must be a numeric value.")
                  End If
               End If
            End If
         Next

         Return retMessages
      Catch
         ' Any exception inside validation is reduced to a single error carrying Err.Description,
         ' added to whatever messages were already collected.
         retMessages.AddError(2, "Unexpected Error: " & Err.Description & "")
         Return retMessages
      End Try
   End Function

   Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

      Dim strOutRaster As String
      Dim pRasterDataset As IRasterDataset2 = Nothing
      Dim pFeatureClass As IFeatureClass = Nothing
      Dim pParam As IGPParameter
      Dim strZValuesField As String
      Dim dPixelSize As Double

      Try
         ' The core engine is created on first use and kept in WindowInterop for later runs.
         If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS_Core

         'Get the parameters from the parameter array
         m_paramvarray = paramvalues
         pParam = m_paramvarray.Element(0)
         m_cash = pParam.Value

         ' Each parameter is read by position, and any value that is a geoprocessing variable is
         ' unpacked to its underlying value before use. The same steps repeat for indexes 1 to 3.
         Dim pVar As IGPVariable = TryCast(m_cash, IGPVariable)

         If (Not pVar Is Nothing) Then
            m_cash = m_gpUtilities.UnpackGPValue(m_cash)
         End If

         Dim p_pt_FC As IFeatureClass = Nothing
         m_gpUtilities.DecodeFeatureLayer(m_cash, pFeatureClass, Nothing)

         pParam = m_paramvarray.Element(1)
         m_cash = pParam.Value

         Dim pVarC As IGPVariable = TryCast(m_cash, IGPVariable)

         If (Not pVarC Is Nothing) Then
            m_cash = m_gpUtilities.UnpackGPValue(m_cash)
         End If

         Dim strRaster As String
         Dim strpath As String
         Dim strDataset As String
         Dim strname As String
         Dim bisRaster As Boolean

         strRaster = m_cash.GetAsText

         strpath = String.Empty
         strDataset = String.Empty
         strname = String.Empty
         bisRaster = False

         ' The output text is split by reference into strpath, strDataset and strname, which are
         ' passed on to the engine call below.
         Dim strValidOutputRaster As String = RasterFileUtils.ETG_IsValidRasterName(strRaster, strpath, strDataset, strname, bisRaster, True)

         ' A "GRID" result leads to opening the dataset at that path and deleting it before the
         ' run. If either step fails, the tool reports "Could not open raster" and stops.
         If strValidOutputRaster = "GRID" Then
            Dim pRasterDataset11 As IRasterDataset
            pRasterDataset11 = RasterHelpers.ETG_OpenRasterDataset(strpath, strDataset)
            If (pRasterDataset11 Is Nothing) Then
               strValidOutputRaster = "Could not open raster: " & strRaster
               message.AddError(2, strValidOutputRaster)
            Else
               If (Not RasterFileUtils.ETG_DeleteTempRaster(pRasterDataset11)) Then
                  strValidOutputRaster = "Could not open raster: " & strRaster
                  message.AddError(2, strValidOutputRaster)
               Else
                  strValidOutputRaster = "Valid"
               End If
            End If
         ElseIf Not strValidOutputRaster = "Valid" Then
            message.AddError(2, strValidOutputRaster)
         End If
         ' Returning without an exception leaves the errors already added to message as the tool's
         ' only output.
         If Not strValidOutputRaster = "Valid" Then Exit Sub

         pParam = m_paramvarray.Element(2)
         m_cash = pParam.Value

         Dim pVarF As IGPVariable = TryCast(m_cash, IGPVariable)
         If (Not pVarF Is Nothing) Then
            m_cash = m_gpUtilities.UnpackGPValue(m_cash)
         End If

         strZValuesField = m_cash.GetAsText

         pParam = m_paramvarray.Element(3)
         m_cash = pParam.Value

         Dim pVarPS As IGPVariable = TryCast(m_cash, IGPVariable)

         If (Not pVarPS Is Nothing) Then
            m_cash = m_gpUtilities.UnpackGPValue(m_cash)
         End If

         ' CDbl raises an error on non-numeric text, which the Catch below turns into a failure
         ' message. Validation's IsNumeric check normally stops such values earlier.
         dPixelSize = CDbl(m_cash.GetAsText)

         ' strOutRaster starts empty and is passed to the engine. Whatever text comes back in it
         ' is appended directly after the display name in the failure message.
         strOutRaster = String.Empty

         LogFile.ET_WriteLogEntry("STARTING", IGPFunction_DisplayName, True)

         pRasterDataset = WindowInterop.CoreEngine.ContoursToRaster(pFeatureClass, strpath, strDataset, strname, strZValuesField, dPixelSize, strOutRaster)

         If pRasterDataset Is Nothing Then
            ' On failure the FAILED and TOOL END log entries are written before leaving, so the
            ' log shows how the tool ended.
            message.AddError(2, "Failed when performing " & IGPFunction_DisplayName & strOutRaster)
            LogFile.ET_WriteLogEntry("FAILED", IGPFunction_DisplayName, True)
            LogFile.ET_WriteLogEntry("TOOL END", "", False)
            Exit Sub
         End If

         ' The first two characters of the version string choose the interface. For example,
         ' "10.1" gives "10" and uses IRasterPyramid2, while any other prefix uses IRasterPyramid.
         ' Either way, pyramids are built only when none are present.
         If Left(SpatialFunctions.ET_GetArcGISVersion(), 2) = "10" Then
            Dim pPyramid As IRasterPyramid2 = CType(pRasterDataset, IRasterPyramid2)
            If Not pPyramid.Present Then
               pPyramid.Create()
            End If
         Else
            Dim pPyramid As IRasterPyramid = CType(pRasterDataset, IRasterPyramid)
            If Not pPyramid.Present Then
               pPyramid.Create()
            End If
         End If

         LogFile.ET_WriteLogEntry("COMPLETED", IGPFunction_DisplayName, True)
         LogFile.ET_WriteLogEntry("TOOL END", "", False)
      Catch
         ' Any exception during the run, including a failed cast or conversion, is reported as one
         ' error with Err.Description appended after the display name.
         message.AddError(2, IGPFunction_DisplayName & " failed.  " & Err.Description)
      End Try
   End Sub
#End Region

End Class
