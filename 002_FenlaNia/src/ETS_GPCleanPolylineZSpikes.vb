' A geoprocessing tool that removes Z spikes from a polyline feature layer that has Z values and
' writes the result to a new feature class. The framework first asks ParameterInfo for five
' parameters: input layer, output feature class, criterion text, depth and an optional distance.
' Validate checks those values and builds the output schema from the input's fields. Execute then
' hands the values to the shared core engine's CleanSpikes. All three methods address the
' parameters by position (0 to 4), so adding or reordering a parameter means changing the Select
' Case in Validate and every Element(n) in Execute.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports App


''' <summary>
''' Implements IGPFunction, so the geoprocessing framework, not other code here, calls these
''' members.
''' </summary>
Public Class ETS_GPCleanPolylineZSpikes
  Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

  'Class members
  Private pGPValue As IGPValue
  ''' <summary>
  ''' Parameter definitions that Validate builds from ParameterInfo on its first call and then
  ''' reuses. Their indices line up with the indices of the paramvalues array passed in.
  ''' </summary>
  Private m_pParamArray As IArray
  ''' <summary>
  ''' Helper for unpacking and packing values, decoding layers, and checking or deleting outputs. It
  ''' is created in the constructor because no method checks it for Nothing.
  ''' </summary>
  Private m_pGPUtils As GPUtilities
  '**********************************************************************
  '* Name: New
  '* Abstract: Basic constructor that instanciate classmember
  '* Parameters: 
  '* Returns: Void
  '**********************************************************************
  Public Sub New()
    m_pGPUtils = New GPUtilities
  End Sub


#Region "IGPFunction Implementieren"

  ''' <summary>
  ''' Execute also uses this text in its log entries and error messages.
  ''' </summary>
  Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
    Get
      Return "Clean Polyline ZSpikes"
    End Get
  End Property

  Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
    Get
      Return CType(NameFactory.bd(34), ESRI.ArcGIS.esriSystem.IName)
    End Get
  End Property

  Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
    Get
      Return 5020
    End Get
  End Property

  Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
    Get
      ' The help file is looked up in a help subfolder of the application's install directory.
      Return My.Application.Info.DirectoryPath & "\help\FenlaNia.chm"
    End Get
  End Property

  Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
    Get
      Return "ETS_GPCleanPolylineZSpikes.xml"
    End Get
  End Property

  Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
    Get
      Return "ETS_GPCleanPolylineZSpikes"
    End Get
  End Property


  Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
    Get
      ' Returning Nothing leaves the framework's standard tool dialog in use.
      Return Nothing
    End Get
  End Property

  Private Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
    ' No custom renderer is supplied for any parameter.
    Return Nothing
  End Function


  ' Is Licensed
  Private Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed

    Dim bRueckgabeWert As Boolean
    Dim bIsUp, bIsEx As Boolean
    Dim sBack As String = String.Empty
    Dim sMessage As String = String.Empty

    ' The license form is created once and shared through WindowInterop, so later calls reuse the
    ' same instance.
    If WindowInterop.GeneratorForm Is Nothing Then _
    WindowInterop.GeneratorForm = New ETS30_100.STE_GenFR
    ' The message and return text filled in by the license check are not used here; only the
    ' Boolean decides.
    bRueckgabeWert = WindowInterop.GeneratorForm.IsLicensed(sMessage, sBack)

    If bRueckgabeWert = True Then
      Return True
    Else
      Return False
    End If

  End Function

  ' Parameterinfo
  Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
    Get
      Dim pParam As IGPParameterEdit

      ' If building any parameter throws, Nothing is returned instead of a partial array.
      Try
        Dim pParameterArray As IArray = New ESRI.ArcGIS.esriSystem.Array
        Dim pDomainInPolylineFC As IGPFeatureClassDomain

        ' 0 InputFC
        pParam = New GPParameter
        ' The domain only allows polyline feature classes. Whether the input has Z values is
        ' checked later, in Validate.
        pDomainInPolylineFC = New GPFeatureClassDomain
        pDomainInPolylineFC.AddType(esriGeometryType.esriGeometryPolyline)

        pParam.DataType = New GPFeatureLayerType
        pParam.Domain = pDomainInPolylineFC
        pParam.Value = New GPFeatureLayer
        pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
        pParam.DisplayName = My.Resources.strInputClipLine
        pParam.Name = My.Resources.strInputClipLineID
        pParam.Enabled = True
        pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
        pParameterArray.Add(pParam)

        ' 1 OutputFC
        pParam = New GPParameter
        ' Index 1 is the output. Its shape type and fields are filled in by Validate, not here.
        pParam.DataType = New DEFeatureClassType
        pParam.Value = New DEFeatureClass
        pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
        pParam.DisplayName = My.Resources.strOutputFeatureClass
        pParam.Enabled = True
        pParam.Name = My.Resources.strOutputFeatureClassID
        pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

        pParameterArray.Add(pParam)

        ' 2 ZSpikekriterium
        pParam = New GPParameter
        pParam.DataType = New GPStringType
        pParam.Value = New GPString
        pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
        pParam.DisplayName = My.Resources.strFCZSpikeCriterion
        pParam.Enabled = True
        pParam.Name = My.Resources.strFCZSpikeCriterionID
        pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

        Dim pCVDomainObjclass As IGPCodedValueDomain
        ' The criterion can only take these two texts. Execute checks only for strDescriptive, so
        ' any other value is treated as the tolerance mode.
        pCVDomainObjclass = New GPCodedValueDomain
        pCVDomainObjclass.AddStringCode(My.Resources.strDescriptive, My.Resources.strDescriptive)
        pCVDomainObjclass.AddStringCode(My.Resources.strTolerance, My.Resources.strTolerance)

        pParam.Domain = pCVDomainObjclass

        pParameterArray.Add(pParam)

        ' 3 Tiefe
        pParam = New GPParameter
        ' Index 3 is required. Validate rejects values below zero.
        pParam.DataType = New GPDoubleType
        pParam.Value = New GPDouble
        pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
        pParam.DisplayName = My.Resources.strFCZSpikeCriterionDepth
        pParam.Enabled = True
        pParam.Name = My.Resources.strFCZSpikeCriterionDepthID
        pParam.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
        pParameterArray.Add(pParam)

        ' 4 Ausdehnungslimit, -1 endlos
        pParam = New GPParameter
        ' Index 4 is optional. If its text is empty or not numeric, Execute replaces it with
        ' -1000000000.
        pParam.DataType = New GPDoubleType
        pParam.Value = New GPDouble
        pParam.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
        pParam.DisplayName = My.Resources.strFCZSpikeCriterionDistance
        pParam.Enabled = True
        pParam.Name = My.Resources.strFCZSpikeCriterionDistanceID
        pParam.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
        pParameterArray.Add(pParam)

        Return pParameterArray

      Catch ex As Exception
        Return Nothing
      End Try

    End Get

  End Property

  ''' <summary>
  ''' The framework can call this repeatedly while the user edits the tool. It runs the standard
  ''' validation first, then per-index checks, and returns one message per parameter.
  ''' </summary>
  Private Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate

    Dim iParamNr As Integer
    Dim pFeatureClass As IFeatureClass = Nothing
    Dim pSearchField As IFieldEdit
    Dim pFieldstoFind As IFieldsEdit
    Dim pError As IGPMessage

    'declare parameter variables
    Dim pMessages As IGPMessages
    Dim pParameter As IGPParameter
    Dim pGPParam As IGPParameter
    Dim pInputWS As String = String.Empty

    ' Create the messages conainer that will be returned and populated
    ' by errors encountered inside this method.
    pMessages = New GPMessages
    pFieldstoFind = Nothing
    pSearchField = Nothing

    Try

      ' InternalValidate performs basic validation including updating parameters with initial information.
      If (m_pParamArray Is Nothing) Then
        m_pParamArray = Me.ParameterInfo
      End If
      ' The custom checks below read and replace messages by parameter index, so pMessages must
      ' hold one entry per parameter, in parameter order.
      pMessages = m_pGPUtils.InternalValidate(m_pParamArray, paramvalues, updateValues, True, envMgr)

      Dim paramName As String
      Dim pClone As IClone
      Dim pDETable As IDETable
      Dim pInputFields As IFieldsEdit ' The fields of the input table.
      Dim pOutputFields As IFields
      Dim pOutDEFeatureClass As IDEFeatureClass
      Dim pDEFeatureClass As IDEFeatureClass
      Dim pValue As IGPValue
      Dim pOutValue As IGPValue
      Dim pFirstParam As IGPParameter

      'do custom validate
      ' Wiederhole für jede der möglichen Parameter
      For iParamNr = 0 To m_pParamArray.Count - 1
        pParameter = m_pParamArray.Element(iParamNr)
        pGPParam = paramvalues.Element(iParamNr)

        ' Hole das GPValue für diesen Parameter
        pGPValue = m_pGPUtils.UnpackGPValue(pGPParam)

        ' Hole den Fehler
        pError = pMessages.GetMessage(iParamNr)

        If Not pGPValue.IsEmpty Then

          ' Führe die Spezialcodes für jeden Parameter aus
          Select Case iParamNr

            Case 0 ' FC Polylinie, die aufgelockert Werden soll. Z-Wert erforderlich
              ' If the input does not exist, the message from the standard validation is left as
              ' it is.
              If Not m_pGPUtils.Exists(pGPValue) Then Exit Select

              pInputWS = pGPValue.GetAsText

              ' Der Pfad kann von der GP-Komponente
              ' mit 'CATALOGPATH:' vorangestellt werden.
              ' Dies entfernen, der aktive Catalog enthält das intern.
              If pInputWS.Contains(My.Resources.strCatalogPath) Then
                ' The converted path is written back into the value so that DecodeFeatureLayer
                ' below reads the cleaned form. The message that SetAsText returns is ignored.
                pInputWS = FileTypeResolver.ETG_ConvertPathToETSFormat(pInputWS)
                Dim pOutPut As IGPMessage = pGPValue.SetAsText(pInputWS)
              End If

              ' Falls keine Änderung erfolgte, darstellungsinformation aus GPValue
              Dim pQueryFilter As IQueryFilter = Nothing
              ' pFeatureClass is filled by reference and is then tested for Z values.
              m_pGPUtils.DecodeFeatureLayer(pGPValue, pFeatureClass, pQueryFilter)
              ' Hat der Eingabe Featurelayer einen z Wert?
              If Not SpatialFunctions.ET_FCHasZ(pFeatureClass) Then
                ' Exit For stops the loop, so no output schema is built while the input is
                ' unusable.
                pMessages.ReplaceError(iParamNr, 2, pParameter.DisplayName & My.Resources.strHasNoZ)
                Exit For
              End If


            Case 1 ' Hier wird nur sichergestellt, das eine gültige Feldangabe gemacht wurde

              ' An dieser Stelle ist eine Überprüfung der Parameter möglich,
              ' z.B ob der Wert leer ist, in einem Wertebereich liegt etc...
              pInputWS = pGPValue.GetAsText

              ' Der Pfad kann von der GP-Komponente
              ' mit 'CATALOGPATH:' vorangestellt werden.
              ' Dies entfernen, der aktive Catalog enthält das intern.
              If pInputWS.Contains(My.Resources.strCatalogPath) Then
                pInputWS = FileTypeResolver.ETG_ConvertPathToETSFormat(pInputWS)
              End If

              ' The output's name chooses the field set below. If no name can be taken from the
              ' path, the output is left unchanged.
              paramName = FileTypeResolver.ET_GetFeatureClassNameFromPath(pInputWS)

              If paramName = String.Empty Then
                Exit Select
              End If

              ' Hole die Tabelle des ersten Parameters, um die Korrektheit der ausgegebenen Feldnamen sicherzustellen.
              pFirstParam = paramvalues.Element(0)
              pValue = m_pGPUtils.UnpackGPValue(pFirstParam)
              If pValue.IsEmpty() Then Exit Select

              ' Ermittle die Felder der Ausgabetabellen als gemeinsamen Fieldset.
              ' http://forums.esri.com/Thread.asp?c=8&f=89&t=108648
              pDETable = m_pGPUtils.DecodeDETable(pValue)
              pDEFeatureClass = pDETable
              pInputFields = pDETable.Fields
              pClone = pInputFields
              ' The fields are cloned so that narrowing them for the output never changes the
              ' input layer's own field set.
              pFieldstoFind = pClone.Clone
              pOutputFields = Nothing

              ' Only the two names strObjclass and strSeparator are accepted. Any other output
              ' name gets an error and ends validation.
              Select Case paramName
                Case My.Resources.strObjclass
                  pOutputFields = FileTypeResolver.GetFieldFromTableFields(pFieldstoFind)

                Case My.Resources.strSeparator
                  pOutputFields = FileTypeResolver.GetSeparatorFieldFromTableFields(pFieldstoFind)

                Case Else
                  pMessages.ReplaceError(iParamNr, 2, pParameter.DisplayName & My.Resources.strHasnocheckbox)
                  Exit For
              End Select

              ' If the helper returns Nothing, the output keeps the full copy of the input fields.
              If pOutputFields IsNot Nothing Then
                pFieldstoFind = pOutputFields
              End If

              'Clone for new output value
              pClone = pGPValue
              ' The output value is cloned, set to polyline shape with the chosen fields, and
              ' packed back into the parameter. This lets the framework show the output schema
              ' before Execute runs.
              pOutValue = pClone.Clone
              pOutDEFeatureClass = pOutValue
              pOutDEFeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline
              pDETable = pOutDEFeatureClass
              pDETable.Fields = pFieldstoFind
              pOutValue = pDETable
              ' Gebe das bis hierher bearbeitete Feld wieder in den Parametersatz zurück.
              m_pGPUtils.PackGPValue(pOutValue, pGPParam)

            ' No custom check is needed here, because the coded value domain already limits the
            ' text.
            Case 2

            Case 3

              ' For example, "-0.5" gets an error, while "0" and "3.2" pass. Text that is not
              ' numeric makes CDbl throw, and that is reported by the Catch below.
              If CDbl(pGPValue.GetAsText) < 0 Then
                pMessages.ReplaceError(iParamNr, 2, pParameter.DisplayName & My.Resources.strMustBeGreaterOrEqual0)
              End If

          End Select

        End If

      Next iParamNr

      Return pMessages

    Catch

      ' Any exception adds one generic error with Err.Description and returns the messages
      ' gathered up to that point.
      pMessages.AddError(2, "The Message: " & _
          Err.Description & " in:")
      Return pMessages

    End Try

  End Function

  ''' <summary>
  ''' Reads the five parameters by index and unpacks model variables. It deletes the existing output
  ''' or refuses to run, then lets CleanSpikes create the output at sOutputPath. Failures are
  ''' reported only through message.
  ''' </summary>
  Private Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

    Dim ZSpikeDistance As Double
    Dim pFCInUnsplinedLine As IFeatureClass = Nothing
    Dim pOutFC As IFeatureClass
    Dim pParameter As IGPParameter
    Dim pResultFC As IFeatureClass = Nothing

    Try
      ' Instanciate Core
      If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_Core

      ' Get Parameter (a local, so the definitions Validate uses stay in the field)
      Dim m_pParamArray As IArray = paramvalues
      pParameter = m_pParamArray.Element(0)
      pGPValue = pParameter.Value

      ' Unpack Value if variable
      If TypeOf pGPValue Is IGPVariable Then
        pGPValue = m_pGPUtils.UnpackGPValue(pGPValue)
      End If

      Dim sOutputPath As String
      Dim DescriptiveCriterion As Boolean
      Dim ZSpikeHeight As Double
      Dim fc As IFeatureClass
      Dim pGPSettings As IGeoProcessorSettings
      Dim sMessage As String
      Dim sCriterion As String
      Dim pQueryFilter As IQueryFilter = Nothing

      ' Get FC to be cleaned
      m_pGPUtils.DecodeFeatureLayer(pGPValue, pFCInUnsplinedLine, pQueryFilter)

      ' ''''''''''''''''''''''
      ' Validate Output Parameter one after another
      ''''''''''''''''''''''''

      ' Get Path of the output fc
      pParameter = m_pParamArray.Element(1)
      pGPValue = pParameter.Value
      ' Unbox
      If TypeOf pGPValue Is IGPVariable Then pGPValue = m_pGPUtils.UnpackGPValue(pGPValue)
      sOutputPath = pGPValue.GetAsText
      ' The environment manager is used as IGeoProcessorSettings to read the overwrite option.
      pGPSettings = envMgr

      ' Ist die Ausgabetabelle bereits vorhanden?
      If m_pGPUtils.Exists(pGPValue) Then
        If pGPSettings.OverwriteOutput Then
          message.AddWarning(sOutputPath & My.Resources.strWillBeDeleted)
          m_pGPUtils.Delete(pGPValue)
        Else
          message.AddError(2, sOutputPath & My.Resources.strAlreadyExistsOverwriteOption)
          Exit Sub
        End If
      End If


      ' Deletion Criterion: Tolerance or Descriptive?
      pParameter = m_pParamArray.Element(2)
      pGPValue = pParameter.Value
      ' Unbox
      If TypeOf pGPValue Is IGPVariable Then pGPValue = m_pGPUtils.UnpackGPValue(pGPValue)

      sCriterion = pGPValue.GetAsText

      ' This is an exact text comparison. Only strDescriptive sets the flag; every other text,
      ' including strTolerance, clears it.
      If sCriterion = My.Resources.strDescriptive Then ' Index 0
        DescriptiveCriterion = True
      Else
        DescriptiveCriterion = False
      End If


      ' ZSpike Criterion: "Tolerance" Distance
      pParameter = m_pParamArray.Element(3)
      pGPValue = pParameter.Value
      ' Unbox
      If TypeOf pGPValue Is IGPVariable Then pGPValue = m_pGPUtils.UnpackGPValue(pGPValue)
      ' Text that is not numeric makes CDbl throw. The outer Catch turns that into a processing
      ' error.
      ZSpikeHeight = CDbl(pGPValue.GetAsText)

      ' ZSpikeDistance Criterion
      pParameter = m_pParamArray.Element(4)
      pGPValue = pParameter.Value
      ' Unbox
      If TypeOf pGPValue Is IGPVariable Then pGPValue = m_pGPUtils.UnpackGPValue(pGPValue)
      ' For example, "25" gives 25, while an empty optional value fails IsNumeric and gives
      ' -1000000000.
      If IsNumeric(pGPValue.GetAsText) Then
        ZSpikeDistance = CDbl(pGPValue.GetAsText)
      Else
        ZSpikeDistance = -1000000000
      End If 'Criterion is Null

      ' Do processing    
      fc = Nothing
      sMessage = String.Empty
      '
      LogFile.ET_WriteLogEntry(My.Resources.strET_Begin_execution_of, DisplayName, True)
      '
      pOutFC = WindowInterop.CoreEngine.CleanSpikes(pFCInUnsplinedLine, sOutputPath, ZSpikeHeight, DescriptiveCriterion, ZSpikeDistance, sMessage)
      '
      If pOutFC Is Nothing Then
        ' On failure an error is added and the end of execution is still logged, so every start
        ' entry gets a closing entry.
        message.AddError(2, My.Resources.strErrDuringExecution & DisplayName & sMessage)
        LogFile.ET_WriteLogEntry(My.Resources.strET_Ended_execution_of, DisplayName, True)
        LogFile.ET_WriteLogEntry(My.Resources.strParameter, My.Resources.strParameter, False)
        Return
      End If
      '
      LogFile.ET_WriteLogEntry(My.Resources.strET_Finished_execution_of, DisplayName, True)
      LogFile.ET_WriteLogEntry(My.Resources.strParameter, My.Resources.strParameter, False)
      Return

    Catch ex As Exception
      ' Any exception is reduced to a single error message. No log entry is written on this path.
      message.AddError(2, DisplayName & " catched a processing error: " & Err.Description)

    End Try

  End Sub

#End Region


End Class
