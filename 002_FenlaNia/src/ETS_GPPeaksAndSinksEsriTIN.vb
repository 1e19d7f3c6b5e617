' Registers a geoprocessing tool that reads an Esri TIN, given as a dataset or a TIN layer, and
' hands it to WindowInterop.CoreEngine.PeaksAndSinksFromEsriTin to write a point feature class.
' ParameterInfo defines four parameters in a fixed order: TIN input, output feature class, and two
' optional booleans. Validate and Execute address them only by index 0 to 3, so that order must
' stay in step across all three members. Validate rewrites the output parameter into a point
' feature class template carrying a string field AreaClass. Execute resolves the TIN, applies the
' overwrite setting, reads both flags and logs around the engine call. m_inValue is scratch state
' reused by every step, and m_paramarray is shared between Validate and Execute.
Imports System.Configuration.Install
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports stdole

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports App
<Assembly: CLSCompliant(False)> 

''' <summary>
''' The Guid fixes the COM identity under which the geoprocessing framework creates this function,
''' so changing it breaks existing registrations.
''' </summary>
<Guid("A0EA723C-C660-4a4f-A2CB-2DFAAA4E7A8C")> _
Public Class ETS_GPPeaksAndSinksEsriTIN
	Implements IGPFunction

#Region "Class Members"
	''' <summary>
	''' Scratch value overwritten for each parameter in turn, so it only holds the last parameter
	''' touched.
	''' </summary>
	Private m_inValue As IGPValue
	''' <summary>
	''' Holds the parameter definitions during Validate, but Execute replaces it with the runtime
	''' values, so a later Validate uses those values as its template instead of reloading
	''' ParameterInfo.
	''' </summary>
	Private m_paramarray As IArray
	Private m_gpUtilities As GPUtilities = New GPUtilities
#End Region
#Region "IGPFunction Members"
	Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
		Get
			Return "Get Esri TIN Peaks and Sinks"
		End Get
	End Property

	Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
		Get
			Return CType(NameFactory.bd(16), ESRI.ArcGIS.esriSystem.IName)
		End Get
	End Property

	Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
		Get
			Return 6140
		End Get
	End Property

	Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
		Get
			' Resolved against the application's directory path on every call, not cached.
			Return My.Application.Info.DirectoryPath & "\ET_ArcGIS_help.chm"
		End Get
	End Property

	Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
		Get
			Return "PeaksAndSinksFromEsriTinSum.xml"
		End Get
	End Property

	Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
		Get
			Return "ETS_GPPeaksAndSinksEsriTIN"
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
		' GeneratorForm is created lazily and then shared through WindowInterop, so later calls
		' reuse the same instance.
		If WindowInterop.GeneratorForm Is Nothing Then
			WindowInterop.GeneratorForm = New ETS30_100.STE_GenFRClass
		End If
		Dim TPath As String = String.Empty
		Dim TFolder As String = String.Empty
		' The answer is exactly what GeneratorForm.IsLicensed returns; TPath and TFolder start
		' empty before the call.
		If WindowInterop.GeneratorForm.IsLicensed(TPath, TFolder) = True Then
			Return True
		Else
			Return False
		End If
	End Function

	Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
		Get
			Try

				' Elements are added in the order Validate and Execute expect: 0 TIN, 1 output, 2
				' maintain count, 3 UTF-8.
				Dim [paramArray] As IArray = New ESRI.ArcGIS.esriSystem.Array
				Dim parameter As IGPParameterEdit

				' First parameter
				parameter = New GPParameterClass()
				parameter.DataType = New DETinType()
				parameter.DataType = New GPTinLayerType
				parameter.Value = New DETin
				parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
				parameter.DisplayName = "Esri TIN"
				parameter.Enabled = True
				parameter.Name = "In_TIN"
				parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
				[paramArray].Add(parameter)

				' Second parameter
				parameter = New GPParameterClass()
				parameter.DataType = New DEFeatureClassType
				parameter.Value = New DEFeatureClass
				parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
				parameter.DisplayName = "Output TIN Peaks and Sinks"
				parameter.Enabled = True
				parameter.Name = "Out_Peaks_Sinks"
				parameter.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
				[paramArray].Add(parameter)

				' create a new Boolean
				parameter = New GPParameterClass()
				parameter.DataType = New GPBooleanType()
				parameter.Value = New GPBoolean()
				parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
				parameter.DisplayName = "Maintain Feature Count"
				parameter.Enabled = True
				parameter.Name = "Maintain_Feature_Count"
				' Both optional flags start as a fresh GPBoolean, so Execute can read a value even
				' when the user leaves them unset.
				parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
				[paramArray].Add(parameter)

				' create a new Boolean
				parameter = New GPParameterClass()
				parameter.DataType = New GPBooleanType()
				parameter.Value = New GPBoolean()
				parameter.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
				parameter.DisplayName = "UTF-8 Encoding"
				parameter.Enabled = True
				parameter.Name = "UTF8_Encoding"
				parameter.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
				[paramArray].Add(parameter)

				' Finished
				Return [paramArray]
			Catch
				' Any failure while building the list yields Nothing rather than a partial array.
				Return Nothing
			End Try
		End Get
	End Property

	Private Function IGPFunction_Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
		Dim TIndex As Integer
		Dim aFClass As IFeatureClass = Nothing
		Dim aField As IField = Nothing
		Dim aFields As IFieldsEdit = Nothing
		Dim aTable As IDETable = Nothing
		Dim aMessage As IGPMessage
		Dim pMsgs As IGPMessages = New GPMessages

		Try
			' Set up the simple inputs
			' Populate a message array
			If m_paramarray Is Nothing Then
				' Built only once per instance; see m_paramarray for when it is not rebuilt.
				m_paramarray = IGPFunction_ParameterInfo
			End If
			' InternalValidate returns one message per parameter, which is why ReplaceError and
			' GetMessage can use the same TIndex as the parameter arrays.
			pMsgs = m_gpUtilities.InternalValidate(m_paramarray, paramvalues, updateValues, True, envMgr)

			For TIndex = 0 To (m_paramarray.Count - 1)
				' Limit the parameters to test for an empty and to make sure the parameter is required
				Dim pParam As IGPParameter = m_paramarray.Element(TIndex)
				Dim pGPParam As IGPParameter = paramvalues.Element(TIndex)
				m_inValue = m_gpUtilities.UnpackGPValue(pGPParam)
				aMessage = pMsgs.GetMessage(TIndex)

					' Empty values get no extra checks, leaving only what InternalValidate
					' reported.
					If m_inValue.IsEmpty() Then Continue For
					If TIndex = 0 Then
						' A TIN that does not exist skips the type test here; Execute then rejects
						' it because the TIN stays Nothing.
						If Not m_gpUtilities.Exists(m_inValue) Then Continue For
						Dim pTinPath As String = m_inValue.GetAsText()
						If pTinPath.Contains(ETShared.SmartFilePrefix) Then
							pTinPath = FileTypeResolver.ETG_ConvertPathToETSFormat(pTinPath)
							' The converted path is written back into the value, so later steps
							' see the converted form.
							m_inValue.SetAsText(pTinPath)
						End If
						' Only GPTinLayer or DETin pass; any other type has its message at index 0
						' replaced by an error.
						If m_inValue.DataType.Name = "GPTinLayer" Or m_inValue.DataType.Name = "DETin" Then
						Else
							pMsgs.ReplaceError(TIndex, 2, pParam.Name & ": Requires a valid Esri TIN file as input.")
						End If
						Continue For
					ElseIf TIndex = 1 Then
						' Test for overwrite of the output feature class
						Dim sOutTable As String = m_inValue.GetAsText()
						If sOutTable.Contains(ETShared.SmartFilePrefix) Then sOutTable = FileTypeResolver.ETG_ConvertPathToETSFormat(sOutTable)
						Dim sOutPathName As String = FileTypeResolver.ET_GP_GetParentPath(sOutTable)
						' Without a parent path no template is built and the output value is left
						' as entered.
						If sOutPathName = String.Empty Then Continue For

						aFields = Nothing
						' A fresh Fields object is empty, so FindField returns -1 and AreaClass is
						' added on every pass.
						aFields = New Fields
						Dim index As Long = aFields.FindField("AreaClass")
						If index = -1 Then
							' Didn't find it so add it
							aField = New Field
							CType(aField, IFieldEdit).Name = "AreaClass"
							CType(aField, IFieldEdit).Type = esriFieldType.esriFieldTypeString
							aFields.AddField(aField)
						End If
						' Set up the output FC with the table template
						' Cast the GPValue by cloning it
						Dim pEditClone As IClone
						pEditClone = CType(m_inValue, IClone)
						' Editing a clone leaves m_inValue itself unchanged; only the clone is
						' shaped into the template.
						Dim pGPValueOut As IGPValue = CType(pEditClone.Clone(), IGPValue)
						Dim pDEForm As IDEFeatureClass = CType(pGPValueOut, IDEFeatureClass)
						pDEForm.ShapeType = esriGeometryType.esriGeometryPoint
						aTable = CType(pDEForm, IDETable)
						aTable.Fields = CType(aFields, IFields)
						pGPValueOut = CType(aTable, IGPValue)

						' Put it back in the 2nd parameter variable
						m_gpUtilities.PackGPValue(pGPValueOut, pGPParam)
						Continue For
					ElseIf TIndex = 2 Then
						Continue For ' Boolean
					ElseIf TIndex = 3 Then
						Continue For ' Boolean
					End If
			Next
			Return pMsgs
		Catch
			' Err.Description carries the text of whatever exception reached this handler.
			pMsgs.AddError(2, "An error occurred using ET_GeoWizards validate function. Error Message: " & Err.Description & ".")
			Return pMsgs
		End Try
	End Function

	Private Sub IGPFunction_Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
		Dim aHnaFClass As IFeatureClass = Nothing
		Dim TIN As ITin = Nothing
		Dim aFClass As IFeatureClass = Nothing
		Dim aGpTinLayer As ITinLayer = Nothing
		Dim aGpVariable As IGPVariable = Nothing
		Dim pInPt As IGPParameter
		Dim sErrorMessage As String = "Unknown Error."
		Dim bMaintainCount As Boolean ' Contains the method to use
		Dim bUTF8Encoding As Boolean

		Try
			If WindowInterop.CoreEngine Is Nothing Then
				WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass
			End If
			' From here on m_paramarray holds runtime values, not definitions.
			m_paramarray = paramvalues
			pInPt = m_paramarray.Element(0)
			' Get the Tin reference
			m_inValue = pInPt.Value
			' Unpack the variable if needed
			aGpVariable = TryCast(m_inValue, IGPVariable)
			' Model variables wrap the real value, so they are unpacked before the type name is
			' read.
			If Not aGpVariable Is Nothing Then m_inValue = m_gpUtilities.UnpackGPValue(m_inValue)

			' A DETin is opened as a dataset, while a GPTinLayer yields its TIN through the
			' decoded layer.
			If m_inValue.DataType.Name = "DETin" Then
				If m_gpUtilities.Exists(m_inValue) Then
					' Get the TIN
					Dim TinNname As IDataset = CType(m_gpUtilities.OpenDataset(m_inValue), IDataset)
					TIN = CType(TinNname, ITin)
				End If
			Else
				If m_inValue.DataType.Name = "GPTinLayer" Then
					' Get the layer
					aGpTinLayer = CType(m_gpUtilities.DecodeLayer(m_inValue), ITinLayer)
					TIN = aGpTinLayer.Dataset()
				Else
					message.AddError(2, pInPt.Name & ": Requires a valid Esri TIN file as input.")
					Return
				End If
			End If
			' Covers a DETin that does not exist as well as a layer that returns no dataset.
			If TIN Is Nothing Then
				message.AddError(2, pInPt.Name & ": Requires a valid Esri TIN file as input.")
				Return
			End If

			' Set up the output feature class
			pInPt = m_paramarray.Element(1)
			m_inValue = pInPt.Value
			' Unpack the variable if needed
			If TypeOf m_inValue Is IGPVariable Then
				m_inValue = m_gpUtilities.UnpackGPValue(m_inValue)
			End If

			Dim sTempOut As String = m_inValue.GetAsText()
			Dim pGPEnvM As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)
			' Check the overwrite environment state
			If m_gpUtilities.Exists(m_inValue) Then
				If pGPEnvM.OverwriteOutput Then
					message.AddWarning(sTempOut & ": Overwritting existing dataset.")
					m_gpUtilities.Delete(m_inValue)
				Else
					message.AddError(2, sTempOut & ": Output dataset already exists.")
					Return
				End If
			End If

			' Get the maintain count parameter and define if needed
			Dim pGPOut As IGPParameter = m_paramarray.Element(2)
			m_inValue = pGPOut.Value
			Dim aGPVar As IGPVariable = TryCast(m_inValue, IGPVariable)
			If aGPVar IsNot Nothing Then
				m_inValue = m_gpUtilities.UnpackGPValue(m_inValue)
			End If
			' DirectCast throws if the unpacked value is not a boolean, which sends control to the
			' Catch block.
			Dim aBoolean As IGPBoolean = DirectCast(m_inValue, IGPBoolean)
			bMaintainCount = aBoolean.Value

			' Get the UTF-8 encoding parameter 
			pGPOut = m_paramarray.Element(3)
			m_inValue = pGPOut.Value
			aGPVar = TryCast(m_inValue, IGPVariable)
			If aGPVar IsNot Nothing Then
				m_inValue = m_gpUtilities.UnpackGPValue(m_inValue)
			End If
			aBoolean = DirectCast(m_inValue, IGPBoolean)
			bUTF8Encoding = aBoolean.Value

			' Write to the log file if it is active
			Dim sLogFile As String = String.Empty
			LogFile.ET_WriteLogEntry("Start", Me.IGPFunction_DisplayName, True)
			' Execute the conversion function
			aFClass = WindowInterop.CoreEngine.PeaksAndSinksFromEsriTin(TIN, sTempOut, bMaintainCount, bUTF8Encoding, sLogFile)
			If aFClass Is Nothing Then
				message.AddError(2, "Conversion tool execution failed." & Me.IGPFunction_DisplayName & sLogFile)
				' Failure still writes the matching End entry, so start and end entries stay
				' paired in the log.
				LogFile.ET_WriteLogEntry("End", Me.IGPFunction_DisplayName, True)
				LogFile.ET_WriteLogEntry("End", "Conversion failed", False)
				Return
			End If
			' Done, write to the log file if it is active
			LogFile.ET_WriteLogEntry("End", Me.IGPFunction_DisplayName, True)
			LogFile.ET_WriteLogEntry("End", "Conversion successful", False)
		Catch
			' Any exception, including invalid casts of parameter values, ends as a single error
			' message and no rethrow.
			message.AddError(2, Me.IGPFunction_DisplayName & " ET_GeoWizards error: " & Err.Description)
		End Try
	End Sub
#End Region
End Class
