' Defines a geoprocessing function with two parameters: an input multipatch feature layer at index
' 0 and an output feature class at index 1. ParameterInfo declares them, and Validate and Execute
' address them by those indexes. Validate runs the framework's own checks, then builds the output
' schema from a clone of the input's fields plus up to nine extra fields, sets polygon geometry
' and packs it back into the output value. Execute deletes or refuses an existing output,
' depending on the overwrite setting, and then hands the input class and output path to the shared
' core engine, writing log entries around the call. Licensing and the engine both rely on objects
' that are created lazily and kept in WindowInterop.
Imports Microsoft.VisualBasic

Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Editor

Imports App
Imports App.StringTable
Imports App.FileTypeResolver
Imports App.LogFile
Imports App.NameFactory


' ************************************************************************
' defines a class for the ETS Multipatch To Polygon GP function
' ************************************************************************
''' <summary>
''' This is a geoprocessing tool that turns a multipatch layer into a polygon feature class.
''' Validate builds the output schema, and Execute hands the work to the core engine and writes the
''' log.
''' </summary>
Public Class ETS_GPMultipatchToPolygon : Implements ESRI.ArcGIS.Geoprocessing.IGPFunction

#Region "Members"
    ''' <summary>
    ''' Scratch slot shared by Validate and Execute. Each parameter read overwrites it, so it only
    ''' holds the value most recently unpacked and carries no state between calls that either method
    ''' relies on.
    ''' </summary>
    Private m_pGpValue As ESRI.ArcGIS.Geodatabase.IGPValue
    ''' <summary>
    ''' Parameter definitions, filled lazily by the first Validate call from ParameterInfo. Element
    ''' indexes must line up with the values array and with the per-parameter messages from
    ''' InternalValidate.
    ''' </summary>
    Private m_Parameters As ESRI.ArcGIS.esriSystem.IArray
    Private m_gpUtilities As ESRI.ArcGIS.Geoprocessing.GPUtilities
#End Region

#Region "Constructor"
    Public Sub New()
        ' Every value unpack, existence check, decode and pack in this class goes through this one
        ' utilities object.
        m_gpUtilities = New ESRI.ArcGIS.Geoprocessing.GPUtilitiesClass
    End Sub
#End Region

#Region "Name"
    Private ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            DisplayName = StringTable.sw(12480)
        End Get
    End Property

#End Region

#Region "License Property"
    ' metadata
    Private ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            ' The index is passed unchanged to NameFactory.bd, and its result is the tool's name
            ' object.
            Dim idx As Integer = 22
            FullName = NameFactory.bd(idx)
        End Get
    End Property

    Private ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            ' Fixed topic number inside the help file given by HelpFile.
            HelpContext = 5020
        End Get
    End Property


    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help path is the application's install folder with the text from
            ' StringTable.sw(28457) appended directly, so that text must supply its own separator.
            HelpFile = My.Application.Info.DirectoryPath & StringTable.sw(28457)
        End Get
    End Property

    Private ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            MetadataFile = StringTable.sw(31251)
        End Get
    End Property

    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Name = StringTable.sw(3437)
        End Get
    End Property

    Private ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returns Nothing, so the tool supplies no dialog class of its own.
            DialogCLSID = Nothing
        End Get
    End Property

    Private Function IGPFunction_GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        ' No parameter gets a custom renderer; Nothing is returned for every parameter.
        Return Nothing
    End Function

    Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' The generator object is created on first use and then reused from WindowInterop by later
        ' calls.
        If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New ETS30_100.STE_GenFRClass()
        Dim statusmsg As String = String.Empty
        Dim statuscode As String = String.Empty
        ' Only the Boolean result decides licensing; the status message and code it fills are
        ' discarded here.
        If WindowInterop.GeneratorForm.IsLicensed(statusmsg, statuscode) = True Then
            IsLicensed = True
        Else
            IsLicensed = False
        End If
    End Function

#End Region

#Region "Properties"
    Private ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' Parameter order is a contract: Validate and Execute read index 0 as the input and
            ' index 1 as the output. Any exception while building the array makes the property
            ' return Nothing instead of throwing.
            Try
                ' define the parameters of this tool
                Dim [paramArray] As ESRI.ArcGIS.esriSystem.IArray = New ESRI.ArcGIS.esriSystem.ArrayClass()

                ' Input multipatch feature
                Dim param1 As ESRI.ArcGIS.Geoprocessing.IGPParameterEdit = New ESRI.ArcGIS.Geoprocessing.GPParameterClass()
                ' sdfeaCls Domain Definition
                ' add multipatch feature
                Dim sd_eaCls_Domain As ESRI.ArcGIS.Geoprocessing.IGPFeatureClassDomain = New ESRI.ArcGIS.Geoprocessing.GPFeatureClassDomainClass
                ' Restricting the domain to multipatch makes the framework reject layers of any
                ' other geometry type during InternalValidate.
                sd_eaCls_Domain.AddType(esriGeometryType.esriGeometryMultiPatch)
                param1.DataType = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerTypeClass()
                param1.Domain = sd_eaCls_Domain
                ' An empty feature layer value gives the dialog a typed placeholder until the user
                ' picks a layer.
                param1.Value = New ESRI.ArcGIS.Geoprocessing.GPFeatureLayerClass()
                param1.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                param1.DisplayName = StringTable.sw(29521)
                param1.Name = StringTable.sw(29548)
                param1.Enabled = True
                param1.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                [paramArray].Add(param1)

                ' **************************************************************
                '' the output dataset
                ' **************************************************************
                param1 = New ESRI.ArcGIS.Geoprocessing.GPParameterClass()
                param1.DataType = New ESRI.ArcGIS.Geodatabase.DEFeatureClassTypeClass()
                ' The output starts as an empty data-element feature class; Validate later
                ' replaces it with a clone carrying polygon geometry and the built field set.
                param1.Value = New ESRI.ArcGIS.Geodatabase.DEFeatureClassClass()
                param1.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                param1.DisplayName = StringTable.sw(28569)
                param1.Enabled = True
                param1.Name = StringTable.sw(28610)
                param1.ParameterType = esriGPParameterType.esriGPParameterTypeRequired

                [paramArray].Add(param1)

                Return [paramArray]
            Catch
                Return Nothing
            End Try
        End Get
    End Property
#End Region

#Region "Validate"
    Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim fTmp As IFeatureClass = Nothing
        Dim pQueryFilter As IQueryFilter = Nothing
        Dim returnMessages As IGPMessages = New GPMessagesClass()
        Try

            ' Get the GP messages associated with function validation.
            If m_Parameters Is Nothing Then
                ' Definitions are built once and cached in the field, so later validations reuse
                ' the same array instead of rebuilding it.
                m_Parameters = Me.ParameterInfo
            End If
            ' The framework checks each value against its definition and returns one message per
            ' parameter, in the same order as the definitions.
            returnMessages = m_gpUtilities.InternalValidate(m_Parameters, paramvalues, updateValues, True, envMgr)

            ' Extend GP validation with respect to ET Surface.
            Dim idx As Integer
            Dim pGPParam As IGPParameter
            Dim pGPValue As IGPParameter
            Dim pMessage As IGPMessage
            Dim sOut As String
            Dim jxc As Long
            Dim pcityField As IFieldEdit
            ' Walks definitions, values and messages in lockstep by index. With two parameters,
            ' idx 0 handles the input and idx 1 the output.
            For idx = 0 To m_Parameters.Count - 1
                pGPParam = m_Parameters.Element(idx)
                pGPValue = paramvalues.Element(idx)
                ' Unpacking resolves a variable to the value behind it, so the checks below see
                ' the actual layer or path.
                m_pGpValue = m_gpUtilities.UnpackGPValue(pGPValue)
                pMessage = returnMessages.GetMessage(idx)

                ' Empty parameters are skipped entirely, leaving whatever InternalValidate already
                ' reported for them.
                If m_pGpValue.IsEmpty = True Then
                Else
                    Select Case idx
                        Case 0  'input feature
                            ' A path containing the text from StringTable.sw(28454) is converted
                            ' by ETG_ConvertPathToETSFormat and written back into the value before
                            ' the layer is decoded.
                            If m_gpUtilities.Exists(m_pGpValue) Then
                                sOut = m_pGpValue.GetAsText()
                                If sOut.Contains(StringTable.sw(28454)) Then
                                    sOut = FileTypeResolver.ETG_ConvertPathToETSFormat(sOut)
                                    pMessage = m_pGpValue.SetAsText(sOut)
                                End If
                                m_gpUtilities.DecodeFeatureLayer(m_pGpValue, fTmp, pQueryFilter)
                            Else
                            End If
                        Case 1  'output feature
                            Dim fileIn As String = m_pGpValue.GetAsText()
                            If fileIn.Contains(StringTable.sw(28454)) Then
                                fileIn = FileTypeResolver.ETG_ConvertPathToETSFormat(fileIn)
                            End If
                            ' The output's schema is only built once the path yields a feature
                            ' class name; a blank name leaves the output untouched.
                            Dim sName As String = FileTypeResolver.ET_GetFeatureClassNameFromPath(fileIn)
                            ' graue it if left empty -------------------------
                            If sName = String.Empty Then Exit Select
                            ' Get input featurename to copy its structure ----
                            Dim pGPParValue As IGPParameter = paramvalues.Element(0)
                            Dim pInGPValue As IGPValue = m_gpUtilities.UnpackGPValue(pGPParValue)
                            ' The output copies the input's structure, so without an input value
                            ' there is nothing to build and the output stays as entered.
                            If pInGPValue.IsEmpty() Then Exit Select
                            Dim pIoDEtable As IDETable = m_gpUtilities.DecodeDETable(pInGPValue)
                            Dim pOioDEFeatClass As IDEFeatureClass = pIoDEtable
                            Dim pODEFields As IFieldsEdit = pIoDEtable.Fields
                            Dim pOIFieldsEdit As IFieldsEdit 'define a ClonedFields structure
                            ' Cloning keeps the input's own field collection unchanged while
                            ' fields are swapped or added for the output.
                            pOIFieldsEdit = CType(CType(pODEFields, IClone).Clone, IFieldsEdit) 'clone the Fields from input feature

                            Dim pOFields As IFields = Nothing  'as input definition
                            ' The derived name must match one of two fixed names. For the first,
                            ' the cloned fields go through ETS_PointDefinit; for the second,
                            ' through ETS_PolygonDefinit.
                            Select Case sName
                                Case StringTable.sw(27872)
                                    pOFields = ETS_PointDefinit(pOIFieldsEdit)
                                    ' 	point 
                                Case StringTable.sw(27891)
                                    ' 	Polygons
                                    pOFields = ETS_PolygonDefinit(pOIFieldsEdit)
                                Case Else
                                    ' Any other name puts a severity-2 error on the output's
                                    ' message slot. Exit For then ends the loop, so no schema is
                                    ' packed.
                                    returnMessages.ReplaceError(idx, 2, pGPParam.DisplayName & StringTable.sw(30458))
                                    Exit For
                            End Select

                            ' If the chosen definition routine returns Nothing, the plain clone of
                            ' the input fields is kept.
                            If pOFields IsNot Nothing Then
                                pOIFieldsEdit = CType(pOFields, IFieldsEdit)
                            End If

                            ' FindField returns -1 when a name is absent, so each of the nine
                            ' fields is added only once. Rerunning Validate on a schema that
                            ' already has them adds no duplicates.
                            jxc = pOIFieldsEdit.FindField(StringTable.sw(29815))
                            If jxc = -1 Then
                                pcityField = New FieldClass()
                                pcityField.Name = StringTable.sw(29815)
                                ' This first extra field is an Integer; all eight that follow are
                                ' Double.
                                pcityField.Type = esriFieldType.esriFieldTypeInteger
                                pOIFieldsEdit.AddField(pcityField)
                            End If
                            jxc = pOIFieldsEdit.FindField(StringTable.sw(29826))
                            If jxc = -1 Then
                                pcityField = New FieldClass()
                                pcityField.Name = StringTable.sw(29826)
                                pcityField.Type = esriFieldType.esriFieldTypeDouble
                                pOIFieldsEdit.AddField(pcityField)
                            End If
                            jxc = pOIFieldsEdit.FindField(StringTable.sw(29843))
                            If jxc = -1 Then
                                pcityField = New FieldClass()
                                pcityField.Name = StringTable.sw(29843)
                                pcityField.Type = esriFieldType.esriFieldTypeDouble
                                pOIFieldsEdit.AddField(pcityField)
                            End If
                            jxc = pOIFieldsEdit.FindField(StringTable.sw(31310))
                            If jxc = -1 Then
                                pcityField = New FieldClass()
                                pcityField.Name = StringTable.sw(31310)
                                pcityField.Type = esriFieldType.esriFieldTypeDouble
                                pOIFieldsEdit.AddField(pcityField)
                            End If
                            jxc = pOIFieldsEdit.FindField(StringTable.sw(31333))
                            If jxc = -1 Then
                                pcityField = New FieldClass()
                                pcityField.Name = StringTable.sw(31333)
                                pcityField.Type = esriFieldType.esriFieldTypeDouble
                                pOIFieldsEdit.AddField(pcityField)
                            End If
                            jxc = pOIFieldsEdit.FindField(StringTable.sw(31354))
                            If jxc = -1 Then
                                pcityField = New FieldClass()
                                pcityField.Name = StringTable.sw(31354)
                                pcityField.Type = esriFieldType.esriFieldTypeDouble
                                pOIFieldsEdit.AddField(pcityField)
                            End If
                            jxc = pOIFieldsEdit.FindField(StringTable.sw(29896))
                            If jxc = -1 Then
                                pcityField = New FieldClass()
                                pcityField.Name = StringTable.sw(29896)
                                pcityField.Type = esriFieldType.esriFieldTypeDouble
                                pOIFieldsEdit.AddField(pcityField)
                            End If
                            jxc = pOIFieldsEdit.FindField(StringTable.sw(31375))
                            If jxc = -1 Then
                                pcityField = New FieldClass()
                                pcityField.Name = StringTable.sw(31375)
                                pcityField.Type = esriFieldType.esriFieldTypeDouble
                                pOIFieldsEdit.AddField(pcityField)
                            End If
                            jxc = pOIFieldsEdit.FindField(StringTable.sw(29930))
                            If jxc = -1 Then
                                pcityField = New FieldClass()
                                pcityField.Name = StringTable.sw(29930)
                                pcityField.Type = esriFieldType.esriFieldTypeDouble
                                pOIFieldsEdit.AddField(pcityField)
                            End If
                            ' make the valid one
                            Dim pOClonedDS As IClone = CType(m_pGpValue, IClone)
                            ' Cloning the current output value keeps its path and name while the
                            ' shape type and fields are replaced on the copy.
                            Dim pOutGPValue As IGPValue = pOClonedDS.Clone()
                            Dim pDTmp As IDEFeatureClass = pOutGPValue
                            ' The output geometry is set to polygon here, whichever of the two
                            ' names was matched above.
                            pDTmp.ShapeType = esriGeometryType.esriGeometryPolygon
                            Dim pOutDEtable As IDETable = pDTmp
                            pOutDEtable.Fields = pOIFieldsEdit
                            pOutGPValue = pOutDEtable
                            ' Packing writes the rebuilt data element back into the output
                            ' parameter, so the framework and later tools see the final schema
                            ' before Execute runs.
                            m_gpUtilities.PackGPValue(pOutGPValue, pGPValue)  'store it !!!!!!
                    End Select
                End If
            Next idx

            Return returnMessages
        Catch ex As Exception
            ' Any exception is turned into a severity-2 error wrapped around Err.Description, and
            ' the messages gathered so far are still returned.
            returnMessages.AddError(2, StringTable.sw(28942) & Err.Description & StringTable.sw(28949))
            Return returnMessages
        End Try

    End Function

#End Region

#Region "Execute"
    Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        ' get the input multipatch feature
        ' ======
        Dim multipatchClass As IFeatureClass = Nothing
        Dim pGPParametriX As IGPParameter

        ' get name of output feature
        ' ======
        Dim sOutputFeat As String
        Dim outFeature As IFeatureClass = Nothing


        Try
            ' 1       Store the paramvalues array as member vars to be used in other methods
            ' ============================================================================
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass()
            ' The local m_Parameters holds this run's values; the definitions Validate stored stay
            ' in the field.
            Dim m_Parameters As ESRI.ArcGIS.esriSystem.IArray = paramvalues

            ' 2       Retrieve key parameters then perform task
            ' ============================================================================
            ' 2.1     Retrieve input feature names the essential input variables 
            ' ============================================================================
            pGPParametriX = m_Parameters.Element(0)
            ' Execute reads the values straight from the array passed in and does not rely on the
            ' schema cached by Validate.
            m_pGpValue = pGPParametriX.Value

            If TypeOf m_pGpValue Is IGPVariable Then
                ' A model or script variable must be unpacked to reach the feature layer value
                ' that DecodeFeatureLayer expects.
                m_pGpValue = m_gpUtilities.UnpackGPValue(m_pGpValue)
            End If

            Dim pQueryFilter As IQueryFilter = Nothing
            ' Decoding fills multipatchClass from the layer value; the query filter it also fills
            ' is not used afterwards.
            m_gpUtilities.DecodeFeatureLayer(m_pGpValue, multipatchClass, pQueryFilter)


            ' 2.2    Get ET output feature  name
            pGPParametriX = m_Parameters.Element(1)
            m_pGpValue = pGPParametriX.Value

            If TypeOf m_pGpValue Is IGPVariable Then
                m_pGpValue = m_gpUtilities.UnpackGPValue(m_pGpValue)
            End If

            ' The output is passed to the engine only as this text path, not as the data element
            ' that Validate built.
            sOutputFeat = m_pGpValue.GetAsText
            ' (If the output result exists already)
            ' ================================
            Dim pgeoprcsrGPSettings As IGeoProcessorSettings = envMgr
            ' An existing output is deleted, with a warning, only when the overwrite setting
            ' allows it. Otherwise an error is added to the messages and the tool stops.
            If m_gpUtilities.Exists(m_pGpValue) Then
                ' Example: with overwrite enabled and an existing output, a warning naming the
                ' path is added and the dataset is deleted before the engine creates it again.
                ' With overwrite off, the run ends here with an error and no log entries.
                Dim bOverwriteResult As Boolean = pgeoprcsrGPSettings.OverwriteOutput
                If bOverwriteResult = True Then
                    message.AddWarning(sOutputFeat & StringTable.sw(29070))
                    m_gpUtilities.Delete(m_pGpValue)
                Else
                    message.AddError(2, sOutputFeat & StringTable.sw(29133))
                    Exit Sub
                End If
            End If

            ' 2.3    Finally, pass all info to extraction tool for action
            ' ============================================================================
            ' 2.3.0  write to log that entering the extraction tool
            Dim msgSTR As String = String.Empty
            Dim msgSTR_title As String = StringTable.sw(29319)
            ' Start of the run is logged with the tool's display name before the engine is called.
            Call ET_WriteLogEntry(msgSTR_title, DisplayName, True)


            ' msgSTR is passed in empty and appended to the error text below. A Nothing result is
            ' the only failure signal checked here.
            Dim pOutputFeat As IFeatureClass = WindowInterop.CoreEngine.MultipatchToPolygon(multipatchClass, sOutputFeat, msgSTR)
            If pOutputFeat Is Nothing Then
                ' On failure, the error message and a failure log entry are followed by the same
                ' closing log line that the success branch writes.
                message.AddError(2, StringTable.sw(29330) & DisplayName & msgSTR)
                msgSTR_title = StringTable.sw(29365)
                Call ET_WriteLogEntry(msgSTR_title, DisplayName, True)
                Call ET_WriteLogEntry(StringTable.sw(29376), StringTable.sw(29445), False)
                Exit Sub
            Else
                ' The returned feature class is used only as a success flag; it is not opened or
                ' returned further.
                msgSTR_title = StringTable.sw(29448)

                Call ET_WriteLogEntry(msgSTR_title, DisplayName, True)
                Call ET_WriteLogEntry(StringTable.sw(29376), StringTable.sw(29445), False)
            End If

        Catch ex As Exception
            ' Any exception, including one from the core engine, becomes a severity-2 error that
            ' starts with the tool's display name. No closing log entry is written on this path.
            message.AddError(2, DisplayName & StringTable.sw(30517) & Err.Description)

        End Try

    End Sub

#End Region
End Class
