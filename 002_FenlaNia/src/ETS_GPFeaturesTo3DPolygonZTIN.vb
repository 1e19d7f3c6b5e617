' Wraps a core engine routine as an ArcGIS geoprocessing tool: it takes an input feature layer, a
' polygon layer that must carry Z values, an output feature class path and an optional Boolean
' flag, and passes them to ETS_Core.FeaturesTo3DETTin. ParameterInfo defines the four parameters
' in a fixed order. Validate and Execute both read values by index 0 to 3 against that order.
' Validate rewrites marked paths into the ETS format, rejects a clip layer without Z, and derives
' the output schema from the input fields. Execute decodes the same values, handles an existing
' output according to the overwrite setting, calls the engine and logs the outcome. The fields
' gpari and gparr are scratch state shared by both methods.
Imports System.Text
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.esriSystem
Imports ETS30_100
Imports System.Configuration.Install
Imports System.Reflection
Imports App

''' <summary>
''' CLASS: ETS_GPFeaturesTo3DPolygonZTIN
''' BASE: None
''' IMPLEMENTS: IGPFunction (ESRI.ArcGIS.Geoprocessing)
''' 
''' Description: This class implements a geoprocessing tool, setting the parameters
'''              necessary for calling the function "FeaturesTo3DETTin" of ETS_Core
''' </summary>
Public Class ETS_GPFeaturesTo3DPolygonZTIN
    Implements IGPFunction
#Region "class data members"
    ''' <summary>
    ''' Holds the most recently unpacked parameter value; each loop pass in Validate and each step
    ''' in Execute overwrites it.
    ''' </summary>
    Dim gpari As IGPValue
    ''' <summary>
    ''' Validate fills this from ParameterInfo only while it is Nothing. Execute assigns the runtime
    ''' paramvalues array to it, so any later Validate call works with that array instead.
    ''' </summary>
    Dim gparr As IArray
    ''' <summary>
    ''' Shared helper that validates, unpacks, decodes, packs, tests for existence of and deletes
    ''' geoprocessing values for both Validate and Execute.
    ''' </summary>
    Private m_utilities As GPUtilities = New GPUtilitiesClass
#End Region

#Region "class constructor"

    Public Sub New()

    End Sub

#End Region

#Region "IGPFunction member implementations"
    ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return StringTable.GetString(14205)
        End Get
    End Property

    ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Dim fNum As Integer
            fNum = 28
            ' Builds the tool's name object from NameFactory with the fixed argument 28 and casts
            ' it to IName; a failing cast raises to the caller.
            Return CType(NameFactory.bd(fNum), IName)
        End Get
    End Property

    ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            ' Topic number looked up inside the file returned by HelpFile.
            Return 5020
        End Get
    End Property

    ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The string table entry is appended to the application directory with no separator
            ' added, so the entry itself must supply any leading separator.
            Return My.Application.Info.DirectoryPath + StringTable.GetString(28457)
        End Get
    End Property

    ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return StringTable.GetString(30524)
        End Get
    End Property

    ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return StringTable.GetString(3795)
        End Get
    End Property

    ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing leaves the tool on the standard geoprocessing dialog.
            Return Nothing
        End Get
    End Property

    Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer

        ' No parameter gets a custom renderer.
        Return Nothing

    End Function

    Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed

        ' The form is created once and kept in WindowInterop, so later license checks reuse the
        ' same instance.
        If WindowInterop.GeneratorForm Is Nothing Then
            WindowInterop.GeneratorForm = New ETS30_100.STE_GenFR
        End If

        Dim strLicString As String = String.Empty
        Dim strTempLicenseFile As String = String.Empty

        ' Both strings go in empty, and nothing the form might put into them is read afterwards;
        ' only the Boolean result decides licensing.
        If CType(WindowInterop.GeneratorForm, _STE_GenFR).IsLicensed(strLicString, strTempLicenseFile) = True Then
            Return True
        Else
            Return False
        End If

    End Function

    ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' If building any parameter throws, the property returns Nothing rather than a partial
            ' array.
            Try
                Dim parameterArray As IArray = New ArrayClass
                Dim prm As IGPParameterEdit = Nothing

                ' Index 0: required input feature layer, with no geometry type restriction.
                prm = New GPParameterClass
                With prm
                    .DataType = New GPFeatureLayerTypeClass
                    .Value = New GPFeatureLayerClass
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = StringTable.GetString(29521)
                    .Name = StringTable.GetString(29548)
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                parameterArray.Add(prm)

                prm = New GPParameterClass
                ' The domain limits index 1 to polygon layers; the Z requirement is checked
                ' separately in Validate.
                Dim fcDomain1 As IGPFeatureClassDomain = New GPFeatureClassDomainClass
                fcDomain1.AddType(esriGeometryType.esriGeometryPolygon)

                With prm
                    .DataType = New GPFeatureLayerTypeClass
                    .Domain = CType(fcDomain1, IGPDomain)
                    .Value = New GPFeatureLayerClass
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = StringTable.GetString(28531)
                    .Name = StringTable.GetString(30591)
                    .Enabled = True
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                parameterArray.Add(prm)

                prm = New GPParameterClass
                With prm
                    ' Index 2: output feature class; its fields and shape type are filled in by
                    ' Validate once the input is known.
                    .DataType = New DEFeatureClassType
                    .Value = New DEFeatureClass
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    .DisplayName = StringTable.GetString(28569)
                    .Enabled = True
                    .Name = StringTable.GetString(28610)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                parameterArray.Add(prm)

                prm = New GPParameterClass
                With prm
                    ' Index 3: optional Boolean, read in Execute as blnPassZ and passed to the
                    ' engine.
                    .DataType = New GPBooleanType
                    .Value = New GPBoolean
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = StringTable.GetString(30354)
                    .Enabled = True
                    .Name = StringTable.GetString(30431)
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional

                End With
                parameterArray.Add(prm)

                ' The order of the Add calls fixes the indexes that Validate and Execute rely on.
                Return parameterArray

            Catch
                Return Nothing
            End Try


        End Get
    End Property

    Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim messages As IGPMessages = New GPMessagesClass
        Dim insideclipFeatureClass As IFeatureClass = Nothing

        Dim parameter As IGPParameter
        Dim filePath As String = String.Empty
        Try
            If gparr Is Nothing Then gparr = ParameterInfo()
            ' InternalValidate runs the standard checks and returns one message per parameter. The
            ' loop below then overrides individual entries by index with ReplaceError.
            messages = m_utilities.InternalValidate(gparr, paramvalues, updateValues, True, envMgr)

            Dim i As Integer
            For i = 0 To gparr.Count - 1
                parameter = CType(gparr.Element(i), IGPParameter)
                gpari = m_utilities.UnpackGPValue(paramvalues.Element(i))
                Dim gpMessage As IGPMessage = messages.GetMessage(i)
                Dim pathFC As String

                Dim pathFC_def As String
                ' Empty values are skipped, so the custom checks run only on values the user has
                ' supplied.
                If gpari.IsEmpty Then
                    GoTo NextParam
                ElseIf i = 0 Then    'input feature
                    If m_utilities.Exists(gpari) Then
                        pathFC_def = gpari.GetAsText
                        ' A path containing the marker string is converted to the ETS format and
                        ' written back into the value before it is decoded.
                        If pathFC_def.Contains(StringTable.GetString(28454)) Then
                            pathFC_def = FileTypeResolver.ETG_ConvertPathToETSFormat(pathFC_def)
                            gpari.SetAsText(pathFC_def)
                        End If
                        ' Decodes into insideclipFeatureClass; the index 1 branch decodes into the
                        ' same variable, so after both passes it holds the clip class.
                        m_utilities.DecodeFeatureLayer(gpari, insideclipFeatureClass, Nothing)
                    Else
                        GoTo NextParam
                    End If

                ElseIf i = 1 Then 'clip input feature
                    If m_utilities.Exists(gpari) Then
                        pathFC_def = gpari.GetAsText
                        If pathFC_def.Contains(StringTable.GetString(28454)) Then
                            pathFC_def = FileTypeResolver.ETG_ConvertPathToETSFormat(pathFC_def)
                            Dim msg As IGPMessage = gpari.SetAsText(pathFC_def)
                        End If
                        m_utilities.DecodeFeatureLayer(gpari, insideclipFeatureClass, Nothing)


                        ' A clip class without Z values gets an error on parameter 1 and jumps to
                        ' Exit_, so the output schema step for index 2 does not run in that call.
                        If Not SpatialFunctions.ET_FCHasZ(insideclipFeatureClass) Then
                            messages.ReplaceError(i, 2, parameter.DisplayName + StringTable.GetString(29575))
                            GoTo Exit_
                        End If
                    Else
                        GoTo NextParam
                    End If

                ElseIf i = 2 Then  'output feature class
                    ' Only the local copy of the output path is converted; the parameter value
                    ' itself keeps its original text.
                    pathFC = gpari.GetAsText
                    If pathFC.Contains(StringTable.GetString(28454)) Then
                        pathFC = FileTypeResolver.ETG_ConvertPathToETSFormat(pathFC)
                    End If
                    ' An empty file type leaves the output value untouched.
                    Dim fcName As String = FileTypeResolver.ETG_GetFileType(pathFC)
                    If fcName <> String.Empty Then

                        ' The schema is rebuilt from the input at index 0; if that input is still
                        ' empty, the output is left as it is.
                        Dim gtpStr As IGPParameter = paramvalues.Element(0)
                        Dim gpVal As IGPValue = m_utilities.UnpackGPValue(gtpStr)
                        If gpVal.IsEmpty() Then GoTo NextParam
                        Dim gpTable As IDETable = m_utilities.DecodeDETable(gpVal)
                        Dim fcInput As IDEFeatureClass = CType(gpTable, IDEFeatureClass)


                        Dim flds As IFieldsEdit = CType(gpTable.Fields, IFieldsEdit)
                        ' Cloning the fields lets the schema be edited without altering the input
                        ' table's field collection.
                        Dim flds_edit As IFieldsEdit = CType(CType(flds, IClone).Clone, IFieldsEdit)
                        Dim fldz As IFields = Nothing
                        ' Each of the two recognised output types chooses its own field builder.
                        ' Any other type puts an error on the output parameter and ends
                        ' validation.
                        Select Case fcName ' based on the output fc type
                            Case StringTable.GetString(27872)
                                fldz = FileTypeResolver.ETG_CreateFeatFields(CType(flds_edit, IFields))
                            Case StringTable.GetString(27891)
                                fldz = FileTypeResolver.ETG_CreateGDBFeatFields(CType(flds_edit, IFields))
                            Case Else
                                messages.ReplaceError(i, 2, parameter.DisplayName & StringTable.GetString(30458))
                                GoTo Exit_
                        End Select

                        ' If the builder returns Nothing, the cloned input fields are used
                        ' unchanged.
                        If Not (fldz Is Nothing) Then
                            flds_edit = CType(fldz, IFieldsEdit)
                        End If


                        ' The output value is cloned, given the input's shape type and the
                        ' prepared fields, then packed back into paramvalues at index 2, so the
                        ' caller sees the derived schema.
                        Dim clnOBJ As IGPValue = CType(CType(gpari, IClone).Clone, IGPValue)
                        Dim fcOut As IDEFeatureClass = CType(clnOBJ, IDEFeatureClass)

                        fcOut.ShapeType = fcInput.ShapeType

                        gpTable = CType(fcOut, IDETable)
                        gpTable.Fields = CType(flds_edit, IFields)
                        clnOBJ = CType(gpTable, IGPValue)

                        Call m_utilities.PackGPValue(clnOBJ, paramvalues.Element(i))
                    End If

                End If
NextParam:               'next parameter
            Next i
' Reached directly by the error jumps, which return the messages gathered so far without examining
' the remaining parameters.
Exit_:
            Return messages
        Catch
            ' Any exception becomes one error that wraps Err.Description between two string table
            ' texts.
            messages.AddError(2, StringTable.GetString(28942) + Err.Description + StringTable.GetString(28949))
            Return messages

        End Try
    End Function

    Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim p_passZ As IGPBoolean
        Dim blnPassZ As Boolean

        Dim fcInput As IFeatureClass = Nothing
        Dim insideclipFeatureClass As IFeatureClass
        Dim tin As ITin = Nothing
        Dim outFC As IFeatureClass
        Dim param As IGPParameter
        Try
            ' The engine is created once and kept in WindowInterop for reuse by later runs.
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS_Core
            gparr = paramvalues
            param = gparr.Element(0)

            ' Values can arrive as geoprocessing variables; each one is unpacked before it is
            ' decoded or read.
            gpari = param.Value
            If TypeOf gpari Is IGPVariable Then
                gpari = m_utilities.UnpackGPValue(gpari)
            End If
            m_utilities.DecodeFeatureLayer(gpari, fcInput, Nothing)

            param = gparr.Element(1)
            gpari = param.Value
            If TypeOf gpari Is IGPVariable Then gpari = m_utilities.UnpackGPValue(gpari)
            insideclipFeatureClass = Nothing
            m_utilities.DecodeFeatureLayer(gpari, insideclipFeatureClass, Nothing)

            param = gparr.Element(2)
            gpari = param.Value
            If TypeOf gpari Is IGPVariable Then gpari = m_utilities.UnpackGPValue(gpari)
            Dim fileXYZ As String = gpari.GetAsText
            Dim m_gpSettings As IGeoProcessorSettings = CType(envMgr, IGeoProcessorSettings)

            ' If the output already exists and overwrite is on, a warning is added and the output
            ' is deleted first. Otherwise an error is added and the method returns before the
            ' engine runs.
            If m_utilities.Exists(gpari) Then
                If m_gpSettings.OverwriteOutput Then
                    message.AddWarning(fileXYZ + StringTable.GetString(29070))
                    m_utilities.Delete(gpari)
                Else
                    message.AddError(2, fileXYZ + StringTable.GetString(29133))
                    Return
                End If
            End If

            param = gparr.Element(3)
            gpari = param.Value
            If TypeOf gpari Is IGPVariable Then
                gpari = m_utilities.UnpackGPValue(gpari)
            End If
            ' If the value at index 3 is not an IGPBoolean, the cast throws and the Catch block
            ' reports it.
            p_passZ = CType(gpari, IGPBoolean)
            blnPassZ = p_passZ.Value
            'call the function
            Dim tabScale As String = String.Empty

            ' Logs the start of the run; tabScale starts empty, is passed to the engine, and is
            ' appended to the failure message below.
            LogFile.ET_WriteLogEntry(StringTable.GetString(29319), Me.DisplayName, True)

            ' The engine receives the decoded input and clip classes, the output path text and the
            ' flag, and returns the created feature class.
            outFC = CType(WindowInterop.CoreEngine, ETS_Core).FeaturesTo3DETTin(fcInput, insideclipFeatureClass, fileXYZ, blnPassZ, tabScale)


            ' A Nothing result is treated as failure: an error message plus a failure log entry,
            ' followed by the same closing entry that the success path writes.
            If outFC Is Nothing Then
                message.AddError(2, StringTable.GetString(29330) + Me.DisplayName + tabScale)
                LogFile.ET_WriteLogEntry(StringTable.GetString(29365), Me.DisplayName, True)
                LogFile.ET_WriteLogEntry(StringTable.GetString(29376), StringTable.GetString(29445), False)

                Exit Sub
            End If


            LogFile.ET_WriteLogEntry(StringTable.GetString(29448), Me.DisplayName, True)
            LogFile.ET_WriteLogEntry(StringTable.GetString(29376), StringTable.GetString(29445), False)
            Return
        Catch
            ' Any exception in Execute is reported as a single error that includes the tool's
            ' display name and Err.Description.
            message.AddError(2, DisplayName & StringTable.GetString(30517) & Err.Description)
            Return
        End Try

    End Sub
#End Region

End Class
