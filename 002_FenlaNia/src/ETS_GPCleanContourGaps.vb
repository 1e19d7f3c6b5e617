' Defines a geoprocessing tool that takes a polyline contour layer, an output feature class, a
' non-negative interval and a numeric field, and passes them to CleanContours on the shared
' CoreEngine object. ParameterInfo declares the four parameters in a fixed order, and Validate and
' Execute both read them by position 0 to 3, so reordering them breaks both. Validate runs the
' framework's standard checks, rewrites backslash paths with FileTypeResolver, and gives the
' output a schema cloned from the input fields and reshaped according to the output name. Execute
' unpacks the same values, handles an existing output using the overwrite setting, and reports an
' error when CleanContours returns Nothing. The fields gp and esriFcs are shared across these
' calls and overwritten by each.
Imports System
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geometry
Imports App

Public Class ETS_GPCleanContourGaps
    Implements IGPFunction

    ' Members
    Private gp As IGPValue
    ''' <summary>
    ''' Parameter definitions used by Validate; built from ParameterInfo only while it is Nothing,
    ''' and replaced by the incoming values whenever Execute runs, so a later Validate compares
    ''' against those.
    ''' </summary>
    Private esriFcs As IArray
    ''' <summary>
    ''' One utilities instance serves every unpack, pack, decode, exists and delete call in both
    ''' Validate and Execute.
    ''' </summary>
    Private m_gpUtilities As GPUtilities = New GPUtilitiesClass()

    Private ReadOnly Property IGPFunction_DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "ETS Clean Contour Gaps"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Return CType(NameFactory.bd(32), IName)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return (6240)
        End Get
    End Property

    Private ReadOnly Property IGPFunction_HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is looked up in the running application's directory, not in a fixed
            ' install path.
            Return My.Application.Info.DirectoryPath & "\FenlaNiaFunctions.chm"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "CleanContourGaps_1.xml"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "CleanContourGaps"
        End Get
    End Property

    Private ReadOnly Property IGPFunction_DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Private Function IGPFunction_IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' GeneratorForm is created on first use and kept in WindowInterop, so later licence checks
        ' reuse the same instance.
        If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New ETS30_100.STE_GenFRClass
        Dim e1 As String = String.Empty
        Dim s2 As String = String.Empty
        ' The tool is licensed only when IsLicensed on that form returns True; e1 and s2 start
        ' empty before the call.
        If CType(WindowInterop.GeneratorForm, ETS30_100._STE_GenFR).IsLicensed(e1, s2) Then Return True
        Return False
    End Function

    Private ReadOnly Property IGPFunction_ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Dim iVLArray As IArray, pParArray As IArray
            Dim featDom As IGPFeatureClassDomain
            Dim multiField As IGPFieldDomain
            Dim paramDEdit As IGPParameterEdit
            Dim clsidField As UID
            clsidField = New UIDClass

            Try
                ' Custom control for the field parameter, assigned at the end of this getter.
                clsidField.Value = "{27CAACB8-5B7E-48ea-A41C-9A26EA7DF814}"

                'Set an input and output workspace for all function tools
                pParArray = New ESRI.ArcGIS.esriSystem.Array

                ' Index 0: the input layer, limited by the domain to polyline geometry; Validate
                ' and Execute both read it as element 0.
                paramDEdit = New GPParameter()
                featDom = New GPFeatureClassDomain
                featDom.AddType(esriGeometryType.esriGeometryPolyline)

                paramDEdit.DataType = New GPFeatureLayerType
                paramDEdit.Domain = featDom
                paramDEdit.Value = New GPFeatureLayer
                paramDEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                paramDEdit.DisplayName = "Contour Feature Class"
                paramDEdit.Name = "ContourFeatureClass"
                paramDEdit.Enabled = True
                paramDEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParArray.Add(paramDEdit)

                ' Index 1: the output feature class; Validate fills in its schema before the tool
                ' runs.
                paramDEdit = New GPParameter
                paramDEdit.DataType = New DEFeatureClassType
                paramDEdit.Value = New DEFeatureClass
                paramDEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                paramDEdit.DisplayName = "Output Feature Class"
                paramDEdit.Name = "OutputFeatureClass"
                paramDEdit.Enabled = True
                paramDEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParArray.Add(paramDEdit)

                'Contour Distance
                paramDEdit = New GPParameter
                ' Index 2: the interval, read as a Double; Validate rejects values below zero.
                paramDEdit.DataType = New GPDoubleType
                paramDEdit.Value = New GPDouble()
                paramDEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                paramDEdit.DisplayName = "Contour Data Interval"
                paramDEdit.Enabled = True
                paramDEdit.Name = "ContourDataInterval"
                paramDEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pParArray.Add(paramDEdit)

                'Data Precision Method
                paramDEdit = New GPParameter
                ' Index 3: a field whose type must be one of the four numeric types added to the
                ' domain below.
                paramDEdit.DataType = New FieldType
                multiField = New GPFieldDomain
                multiField.AddType(esriFieldType.esriFieldTypeSmallInteger)
                multiField.AddType(esriFieldType.esriFieldTypeInteger)
                multiField.AddType(esriFieldType.esriFieldTypeSingle)
                multiField.AddType(esriFieldType.esriFieldTypeDouble)
                paramDEdit.Domain = multiField
                paramDEdit.Value = New [Field]()
                paramDEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                paramDEdit.DisplayName = "Data Precision Method"
                paramDEdit.Enabled = True
                ' The dependency makes the field list come from the layer chosen in
                ' ContourFeatureClass, so this parameter has no choices until index 0 is set.
                paramDEdit.AddDependency("ContourFeatureClass")
                paramDEdit.Name = "DataPrecisionMethod"
                paramDEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                paramDEdit.ControlCLSID = clsidField
                pParArray.Add(paramDEdit)

                iVLArray = pParArray
            Catch
                ' Any failure while building the array makes the property return Nothing rather
                ' than a partly filled array.
                iVLArray = Nothing
            End Try

            Return iVLArray
        End Get
    End Property

    Private Function IGPFunction_Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal pEnvMgr As IGPEnvironmentManager) As IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim pMsgArray As IGPMessages
        Dim pMsg As IGPMessage
        Dim pGPParam As IGPParameter
        Dim pEditParam As IGPParameter
        Dim pGPVal As IGPMessage
        Dim sErrString As String
        Dim i As Integer

        pMsgArray = New GPMessagesClass

        Try
            'Check for a null ParamInfo - updates it if necessary
            If esriFcs Is Nothing Then
                ' A fresh array is built on each property call, so it is cached here for later
                ' validations.
                esriFcs = IGPFunction_ParameterInfo
            End If

            ' Standard checks come first and return one message per parameter; the loop below
            ' replaces individual messages by the same index.
            pMsgArray = m_gpUtilities.InternalValidate(esriFcs, paramvalues, _
                updateValues, True, pEnvMgr)

            'Check parameters sequentially from left to right
            For i = 0 To esriFcs.Count - 1
                pGPParam = CType(esriFcs.Element(i), IGPParameter)
                pEditParam = CType(paramvalues.Element(i), IGPParameter)
                ' gp is overwritten on every pass, so it holds the current parameter's value only
                ' within this iteration.
                gp = m_gpUtilities.UnpackGPValue(pEditParam)

                pMsg = pMsgArray.GetMessage(i)
                'Only proceed if the current string is not empty
                If (gp.IsEmpty = False) Then
                    Select Case i
                        Case 0
                            'Check to see if the input table exists...
                            If (m_gpUtilities.Exists(gp) = True) Then
                                ' Only an existing input is touched; a path with a backslash is
                                ' converted and written back so the dialog shows the converted
                                ' form.
                                sErrString = gp.GetAsText()
                                'Check to see if a valid table name was supplied by the user.
                                If sErrString.Contains("\") = True Then
                                    sErrString = FileTypeResolver.ETG_ConvertPathToETSFormat(sErrString)
                                    pGPVal = gp.SetAsText(sErrString)      'Update the display string
                                End If
                            End If
                        Case 1
                            ' The output is converted without any existence check, since it
                            ' normally does not exist yet.
                            sErrString = gp.GetAsText()
                            'Check to see if a valid table name was supplied by the user.
                            If sErrString.Contains("\") = True Then sErrString = FileTypeResolver.ETG_ConvertPathToETSFormat(sErrString)
                            Dim outputDataset As String = FileTypeResolver.ET_GetFeatureClassNameFromPath(sErrString)

                            ' An empty name leaves the output schema alone and raises no error.
                            If outputDataset = String.Empty Then Exit Select

                            Dim pGPVal1 As IGPValue = m_gpUtilities.UnpackGPValue(CType(paramvalues.Element(0), IGPParameter))
                            ' Without an input layer there are no fields to copy, so the schema is
                            ' left unset until index 0 is filled.
                            If pGPVal1.IsEmpty() Then Exit Select
                            Dim pFlayer As IDETable = m_gpUtilities.DecodeDETable(pGPVal1)
                            Dim pInFeatClass As IDEFeatureClass = CType(pFlayer, IDEFeatureClass)
                            Dim pFields As IFieldsEdit = CType(pFlayer.Fields, IFieldsEdit)
                            Dim pVal As IClone = CType(pFields, IClone)
                            ' The input's fields are cloned so that reshaping them for the output
                            ' cannot alter the input layer's own field set.
                            Dim ipField As IFieldsEdit = CType(pVal.Clone, IFieldsEdit)

                            Dim outputFields As IFields = Nothing
                            ' The exact text returned by ET_GetFeatureClassNameFromPath picks which field layout the
                            ' output gets.
                            If outputDataset = "POINTS" Then
                                ' For example, a name resolving to "POINTS" gets the field layout
                                ' from mConfigureFields, "NODES" gets the dangling-node layout,
                                ' and any other text flags an invalid name.
                                outputFields = FileTypeResolver.mConfigureFields(CType(ipField, IFields))
                            ElseIf outputDataset = "NODES" Then
                                outputFields = FileTypeResolver.mConfigureDanglingNodeFields(CType(ipField, IFields))
                            Else
                                pMsgArray.ReplaceError(i, 2, pGPParam.DisplayName + " has invalid name.")
                                ' Exit For stops the loop here, so the interval and field
                                ' parameters are not checked in this pass.
                                Exit For
                            End If
                            ' When the configure call returns Nothing, the unchanged clone of the
                            ' input fields is used.
                            If Not outputFields Is Nothing Then ipField = CType(outputFields, IFieldsEdit)

                            'Create and set the output feature class to the param
                            Dim pFClass As IDEFeatureClass

                            pVal = CType(gp, IClone)
                            ' The output value is cloned before editing, so the parameter's
                            ' current value is modified only through the PackGPValue call below.
                            Dim pOut As IGPValue = CType(pVal.Clone, IGPValue)
                            pFClass = CType(pOut, IDEFeatureClass)
                            ' The output is always set to polyline, whichever layout was chosen.
                            pFClass.ShapeType = esriGeometryType.esriGeometryPolyline

                            pFlayer = CType(pFClass, IDETable)
                            pFlayer.Fields = CType(ipField, IFields)
                            pOut = CType(pFlayer, IGPValue)
                            ' Packing the edited value back into the parameter exposes the new
                            ' schema to the dialog and to tools chained after this one.
                            m_gpUtilities.PackGPValue(pOut, pEditParam)
                        Case 2
                            'Test for invalid Number
                            Dim dValue As Double
                            ' Implicit conversion from text; non-numeric text throws and ends in
                            ' the Catch below, which reports a failed validation.
                            dValue = gp.GetAsText

                            ' For example, -5 is rejected, while 0 and any positive value pass.
                            If dValue < 0.0 Then
                                pMsgArray.ReplaceError(i, 2, pGPParam.DisplayName + " is invalid.")
                            End If

                        Case 3

                    End Select
                End If
            Next i

            Return pMsgArray
        Catch
            'Unable to access value properly - set an error for the parameter
            pMsgArray.AddError(2, "Standard Validate failed: " + Err.Description() + ".")
            ' One general error is added for the whole tool, not an error tied to a specific
            ' parameter.
            Return pMsgArray
        End Try
    End Function

    Private Sub IGPFunction_Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal pEnvMgr As IGPEnvironmentManager, ByVal pGPMessages As IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim contourFeatureClassName As IFeatureClass = Nothing, contourFeatureClass As IFeatureClass, _
            contourDistance As Double, dataPrecisionMethod As String = String.Empty
        Dim pGPParam As IGPParameter
        Dim pQFilt As IQueryFilter = Nothing
        Dim pGPProcessSettings As IGeoProcessorSettings
        Dim outputFeaturesName As String

        Try
            ' CoreEngine is created on first use and shared through WindowInterop, like
            ' GeneratorForm in IsLicensed.
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass
            '
            'define the esriFcs global variable for the Execute procedure as well
            '
            esriFcs = paramvalues
            pGPParam = CType(esriFcs.Element(0), IGPParameter) 'Get feature class for ETS
            gp = pGPParam.Value
            If TypeOf gp Is IGPVariable Then gp = m_gpUtilities.UnpackGPValue(gp)
            ' DecodeFeatureLayer fills both contourFeatureClassName and pQFilt from the layer
            ' value.
            m_gpUtilities.DecodeFeatureLayer(gp, contourFeatureClassName, pQFilt)
            '
            'Get the output feature class
            pGPParam = CType(esriFcs.Element(1), IGPParameter)
            gp = pGPParam.Value
            If TypeOf gp Is IGPVariable Then gp = m_gpUtilities.UnpackGPValue(gp)
            outputFeaturesName = gp.GetAsText
            pGPProcessSettings = CType(pEnvMgr, IGeoProcessorSettings) 'Reference the env manager for this specific instance
            '
            If m_gpUtilities.Exists(gp) Then
                ' With overwrite on, the existing output is deleted and a warning is logged; with
                ' it off the tool stops with an error and CleanContours is never called.
                If pGPProcessSettings.OverwriteOutput Then
                    pGPMessages.AddWarning(outputFeaturesName + " already exists - will be overwritten.")
                    m_gpUtilities.Delete(gp) 'Delete it
                Else
                    pGPMessages.AddError(2, outputFeaturesName & " already exists.")
                    Exit Sub
                End If
            End If
            'Get the contour distance
            pGPParam = CType(esriFcs.Element(2), IGPParameter)
            gp = pGPParam.Value
            If TypeOf gp Is IGPVariable Then gp = m_gpUtilities.UnpackGPValue(gp)
            ' Implicit conversion of the interval text; a non-numeric value throws and is reported
            ' by the Catch.
            contourDistance = gp.GetAsText
            'Get the precision method
            pGPParam = CType(esriFcs.Element(3), IGPParameter)
            gp = pGPParam.Value
            If TypeOf gp Is IGPVariable Then gp = m_gpUtilities.UnpackGPValue(gp)
            ' The chosen field is passed on as its name text.
            dataPrecisionMethod = gp.GetAsText
            '
            Dim dataPrecisionMethodString As String = String.Empty
            ' dataPrecisionMethodString starts empty and is the text added to the error message
            ' when CleanContours returns Nothing.
            contourFeatureClass = CType(WindowInterop.CoreEngine, ETS30_100._ETS_Core).CleanContours(contourFeatureClassName, outputFeaturesName, dataPrecisionMethod, _
            contourDistance, dataPrecisionMethodString)
            '
            If contourFeatureClass Is Nothing Then
                pGPMessages.AddError(2, "ETS_GPCleanContourGaps failed: " + dataPrecisionMethodString)
                Exit Sub
            End If
            '
        Catch
            ' Any exception in the steps above is reported as an error that carries the tool's
            ' display name.
            pGPMessages.AddError(2, IGPFunction_DisplayName + " Procedure failed with errors: " + Err.Description)
        End Try
    End Sub
End Class
