' Releases the product license through STE_GenFR as an ArcGIS geoprocessing tool. ArcGIS reads the
' tool's properties to name it and find its help. IsLicensed asks a new STE_GenFR whether the tool
' may run. Validate caches the parameter list from ParameterInfo on its first call and runs the
' standard check against it. Execute creates another STE_GenFR and calls its release, reporting a
' failure or any exception as an error message.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports parserClass
Imports ETS30_100

Public Class ET_GPReleaseLicense
	Implements IGPFunction
	Dim m_app As IGPValue
	''' <summary>
	''' Parameter definitions, built from ParameterInfo on the first Validate call and reused by
	''' every later call.
	''' </summary>
	Dim m_arParamInfo As IArray
	Dim m_GP As GPUtilities
	''' <summary>
	''' License object, replaced by a new instance on each IsLicensed and Execute call, so no
	''' license state carries between calls.
	''' </summary>
	Dim m_stcLicense As STE_GenFR

	Sub New()
		m_GP = New GPUtilities
	End Sub
	Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
		Get
			DisplayName = "Release License"
		End Get
	End Property
	Public ReadOnly Property FullName() As IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName

		Get
			' The fixed index selects this tool's name from App.NameFactory; CType throws if the
			' returned object cannot be converted to IName.
			Dim toolIndex As Integer = 68
			Return CType(App.NameFactory.bd(toolIndex), IName)
		End Get
	End Property
	Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
		Get
			Return 2050
		End Get
	End Property

	Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
		Get
			' The path is joined from the application directory and constants, with c_stSlash as
			' the separator.
			HelpFile = My.Application.Info.DirectoryPath & c_stSlash & c_ETxtDirNameGPResources & c_stHelpFilesHUUGridAssigner
		End Get
	End Property

	Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
		Get
			MetadataFile = c_ETxtDirNameMetadataGP & c_strNameMetadataReleaseLicense
		End Get
	End Property

	Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
		Get
			Name = c_stGPTREELICENSE
		End Get
	End Property
	Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
		Get
			' Returning Nothing makes ArcGIS show its default parameter dialog.
			Return Nothing
		End Get
	End Property

	Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
		'//just return Nothing in the case of no renderer
		GetRenderer = Nothing
	End Function

	'IS LICENSED ------------------------------------------------------

	Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
		Dim licPKey, licStatus As String
		' Both strings start empty; the status and key that IsLicensed receives are not read
		' afterwards, only its Boolean result.
		licPKey = String.Empty : licStatus = String.Empty
		m_stcLicense = New STE_GenFR
		If m_stcLicense.IsLicensed(licStatus, licPKey) Then
			Return True
		Else
			Return False
		End If
	End Function


	Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
		Get
			Dim iA_njetzt As IArray
			Try
				' Builds a one-element array; Validate pairs these definitions with the incoming
				' values by position, so their order must match the values ArcGIS supplies.
				Dim iA As IArray = New Array
				Dim ogpPrm As IGPParameterEdit

				ogpPrm = New GPParameter
				ogpPrm.DataType = New GPFeatureLayerType
				ogpPrm.Value = New GPFeatureLayer
				ogpPrm.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
				ogpPrm.DisplayName = "Output LisenznummerAnfordern"
				' The parameter's internal name comes from a shared constant in ET_ExTrArc.
				ogpPrm.Name = ET_ExTrArc.c_ETGPTreeOUT
				ogpPrm.Enabled = True
				ogpPrm.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
				iA.Add(ogpPrm)

				iA_njetzt = iA
			Catch
				iA_njetzt = Nothing
				' On any exception the getter gives Nothing, and Validate then fails inside its
				' own Try and reports an error.
				Exit Property
			End Try
			Return iA_njetzt
		End Get
	End Property

	Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
		Dim m_arParamInfoNow_cou As Integer
		Dim m_gpNew As IGPParameter
		Dim m_gpOld As IGPParameter
		Dim m_gpMessages As IGPMessages = New GPMessages
		Dim tmpValue As IGPValue

		Dim m_fcFeatureClass As IFeatureClass = Nothing

		Dim m_strGPToolName As String = String.Empty
		Try
			'//first call the standard validate, which checks all of the parameters
			If m_arParamInfo Is Nothing Then
				m_arParamInfo = ParameterInfo
			End If
			' InternalValidate checks the values against the cached definitions and returns
			' messages indexed by parameter, which the loop below reads by the same index.
			m_gpMessages = m_GP.InternalValidate(m_arParamInfo, paramvalues, updateValues, True, envMgr)
			'//get the param values
			For m_arParamInfoNow_cou = 0 To (m_arParamInfo.Count - 1)
				'//get this param
				m_gpNew = m_arParamInfo.Element(m_arParamInfoNow_cou)
				'//get the old param
				m_gpOld = paramvalues.Element(m_arParamInfoNow_cou)
				'//get the values for each parameter
				tmpValue = m_GP.UnpackGPValue(m_gpOld)
				'//get the current message
				Dim m_gpMes As IGPMessage = m_gpMessages.GetMessage(m_arParamInfoNow_cou)
				If (tmpValue.IsEmpty = False) Then
					If m_arParamInfoNow_cou = 0 Then
					End If
				End If
			Next
			Return m_gpMessages
		Catch
			' Any exception becomes error message 2 with translated text, so Validate returns
			' messages rather than throwing to the framework.
			m_gpMessages.AddError(2, ETtranslater.ET_Translater("Error in Validate function") & vbNewLine &
								   ETtranslater.ET_Translater("The error is: ") & Err.Description & ETtranslater.ET_Translater(". Inform the software developer."))
			Return m_gpMessages
		End Try
	End Function


	Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

		Dim retLicense As Boolean
		Dim m_fcFeatureClass As IFeatureClass = Nothing
		Try
			m_stcLicense = New STE_GenFR
			Dim licPKey As String = String.Empty
			' ETFReleaseLicense reports success as a Boolean; on False the tool records an error
			' and stops.
			retLicense = m_stcLicense.ETFReleaseLicense()
			If retLicense = False Then
				message.AddError(2, "Progress interrupt because of release new license. Reason:" & licPKey)
				Exit Sub
			End If

		Catch
			' Exceptions from creating the license object or releasing it are turned into error
			' message 2 and not rethrown.
			message.AddError(2, "Error in Execute function" & vbNewLine &
							  "The error is: " & Err.Description)
			Exit Sub
		End Try
	End Sub

End Class
