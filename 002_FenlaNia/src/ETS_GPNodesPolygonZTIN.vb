' Defines a geoprocessing tool that takes a polygon feature layer with Z values and sends it to
' the core engine's NodesFromETTin, which writes a point feature class. The host reads
' ParameterInfo to build three parameters: the input polygon layer, the output feature class and
' an optional standalone flag. It calls Validate while the dialog is edited, and Execute to run
' the tool. Validate rejects an input class without Z and describes the output as a point class
' with one string field. Execute reads the three values, handles an existing output according to
' the overwrite setting, calls the engine and logs the result. The field gpValue_Input_Polygon is
' reused as scratch for every parameter, so it holds whichever value was read last.
Imports System.IO
Imports System.Reflection
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry
Imports stdole

Public Class ETS_GPNodesPolygonZTIN
    Implements ESRI.ArcGIS.Geoprocessing.IGPFunction
    ''' <summary>
    ''' Scratch holder for the parameter value being read. Validate and Execute overwrite it for
    ''' each index, so despite its name it is not only the polygon input.
    ''' </summary>
    Private gpValue_Input_Polygon As IGPValue
    ''' <summary>
    ''' Parameter array indexed 0 to 2 in ParameterInfo order. Validate fills it from ParameterInfo
    ''' on its first call, and Execute replaces it with the runtime values.
    ''' </summary>
    Private NodesPolygonZ_Params As IArray
    ''' <summary>
    ''' Shared helper for unpacking, packing, decoding, existence checks and deletes; it is created
    ''' once in the constructor.
    ''' </summary>
    Private gpUtilities As GPUtilities

    Public Sub New()
        gpUtilities = New GPUtilities
    End Sub

#Region "Get Properties"
    Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return "ET Nodes From Points 3486"
        End Get
    End Property

    Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Dim idToolName As Integer = 20
            ' Resolves the tool's name object through the application's name factory, using the
            ' fixed id in idToolName.
            Return DirectCast(App.NameFactory.bd(idToolName), IName)
        End Get
    End Property

    Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 6140
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is looked up in the directory of the running application.
            Return Path.Combine(My.Application.Info.DirectoryPath, "ETGP.chm")
        End Get
    End Property

    Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "GPNodesPolygonTIN.xml"
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return "ET_GPNodesPolygonZTIN"
        End Get
    End Property

    Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            ' Returning Nothing lets the host use its standard parameter dialog.
            Return Nothing
        End Get
    End Property

    Public Function GetRenderer(pParam As IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed
        ' Creates the shared generator form on first use and keeps it in App.WindowInterop, so
        ' later checks reuse it.
        If App.WindowInterop.GeneratorForm Is Nothing Then App.WindowInterop.GeneratorForm = New ETS30_100.STE_GenFRClass
        Dim sName As String = String.Empty
        Dim pstrEnable As String = String.Empty
        ' The tool counts as licensed only when the form's IsLicensed returns True for these two
        ' strings.
        If App.WindowInterop.GeneratorForm.IsLicensed(sName, pstrEnable) Then
            Return True
        End If
        Return False
    End Function

    Public ReadOnly Property ParameterInfo() As IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            ' The order of the three Add calls fixes indexes 0, 1 and 2, which Validate and
            ' Execute read with Element(i); reordering the parameters breaks both methods.
            Try
                Dim pArray As IArray = New ESRI.ArcGIS.esriSystem.Array
                Dim paramEdit As IGPParameterEdit = New GPParameter
                Dim pFCDomain As IGPFeatureClassDomain = New GPFeatureClassDomain

                'Input features
                pFCDomain.AddType(esriGeometryType.esriGeometryPolygon)
                paramEdit.DataType = New GPFeatureLayerType
                ' The domain limits the layer picker to polygon geometry; Validate then checks
                ' separately that the layer has Z.
                paramEdit.Domain = pFCDomain
                paramEdit.Value = New GPFeatureLayer
                paramEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                paramEdit.DisplayName = "Polygon Features"
                paramEdit.Name = "in_polygon_features"
                paramEdit.Enabled = True
                paramEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(paramEdit)

                'Output Nodes Feature Class
                paramEdit = New GPParameter
                paramEdit.DataType = New DEFeatureClassType
                paramEdit.Value = New DEFeatureClass
                paramEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                paramEdit.DisplayName = "Nodes Output Feature Class"
                paramEdit.Enabled = True
                paramEdit.Name = "Output_Feature_Class"
                paramEdit.ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                pArray.Add(paramEdit)

                'Is Standalone
                paramEdit = New GPParameter
                paramEdit.DataType = New GPBooleanType
                paramEdit.Value = New GPBoolean
                paramEdit.Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                paramEdit.DisplayName = "Is Standalone Graphic"
                paramEdit.Enabled = True
                paramEdit.Name = "Is_Standalone_Graphic"
                ' Optional, so Execute reads whatever boolean value the parameter holds, including
                ' one the user never set.
                paramEdit.ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                pArray.Add(paramEdit)

                Return pArray
            Catch
                ' Any failure while building the parameters returns Nothing rather than a partial
                ' array.
                Return Nothing
            End Try
        End Get
    End Property

    Public Function Validate(paramvalues As IArray, updateValues As Boolean, envMgr As IGPEnvironmentManager) As IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim m_Message As IGPMessage
        Dim m_Messages As IGPMessages = New GPMessages
        Dim pInputFClass As IFeatureClass = Nothing
        Try
            ' Filled lazily so that the schema is built only once across repeated Validate calls.
            If NodesPolygonZ_Params Is Nothing Then
                NodesPolygonZ_Params = ParameterInfo
            End If
            ' InternalValidate returns one message per parameter; the checks below replace entries
            ' by index i, so the two counts must stay aligned.
            m_Messages = gpUtilities.InternalValidate(NodesPolygonZ_Params, paramvalues, updateValues, True, envMgr)
            For i = 0 To NodesPolygonZ_Params.Count - 1
                Dim pGPParam As IGPParameter = DirectCast(NodesPolygonZ_Params.Element(i), IGPParameter)
                Dim pParam As IGPParameter = DirectCast(paramvalues.Element(i), IGPParameter)
                gpValue_Input_Polygon = gpUtilities.UnpackGPValue(pParam)
                m_Message = m_Messages.GetMessage(i)
                ' Empty values are skipped, so an unset output or flag gets only the checks
                ' InternalValidate already made.
                If gpValue_Input_Polygon.IsEmpty() Then
                    Continue For
                Else
                    Select Case i
                        Case 0
                            If gpUtilities.Exists(gpValue_Input_Polygon) = True Then
                                Dim sFeatureClass As String = gpValue_Input_Polygon.GetAsText
                                ' When the path contains this string-table marker, it is converted
                                ' to the application's own format and written back, so the decode
                                ' below sees the converted path.
                                If sFeatureClass.Contains(App.StringTable.sw(28454)) Then
                                    sFeatureClass = App.FileTypeResolver.ETG_ConvertPathToETSFormat(sFeatureClass)
                                    gpValue_Input_Polygon.SetAsText(sFeatureClass)
                                End If
                                gpUtilities.DecodeFeatureLayer(gpValue_Input_Polygon, pInputFClass, Nothing)
                                ' Test for Z or M values see if the ShapeField has Z
                                If App.SpatialFunctions.ET_FCHasZ(pInputFClass) = False Then
                                    ' Error code 2 replaces message i. Exit For then ends the
                                    ' loop, so the output schema is not updated in this pass.
                                    m_Messages.ReplaceError(i, 2, pGPParam.DisplayName + " " + "Selected Feature Class Is Not a Z Type Feature Class, Please try again.")
                                    Exit For
                                Else
                                    Exit Select
                                End If
                            Else
                                Exit Select
                            End If
                        Case 1
                            ' Index 1 is the output; the same marker conversion is applied before
                            ' the file type is resolved.
                            Dim sDEOutputFCLass As String = gpValue_Input_Polygon.GetAsText
                            If sDEOutputFCLass.Contains(App.StringTable.sw(28454)) Then
                                sDEOutputFCLass = App.FileTypeResolver.ETG_ConvertPathToETSFormat(sDEOutputFCLass)
                            End If
                            Dim sFullPath As String = App.FileTypeResolver.ETG_GetFileType(sDEOutputFCLass)
                            ' An empty result from the resolver means the output schema step is
                            ' skipped.
                            If sFullPath = String.Empty Then
                                Exit Select
                            End If
                            'generate a new featureclass schema for the output feature class
                            Dim fieldsEdit As IFieldsEdit = Nothing
                            ' A fresh Fields collection starts empty, so FindField returns -1 and
                            ' the string field is always added; the resulting schema holds just
                            ' that field.
                            Dim fields As IFields = New ESRI.ArcGIS.Geodatabase.Fields
                            If Not (fields Is Nothing) Then
                                fieldsEdit = DirectCast(fields, IFieldsEdit)
                            End If
                            Dim iFld As Long = fieldsEdit.FindField(App.StringTable.sw(28927))
                            If iFld = -1 Then
                                Dim fldTemp As IFieldEdit = New ESRI.ArcGIS.Geodatabase.Field
                                fldTemp.Name = App.StringTable.sw(28927)
                                fldTemp.Type = esriFieldType.esriFieldTypeString
                                fieldsEdit.AddField(fldTemp)
                            End If
                            ' Works on a clone, so the shape type and fields are set on a copy
                            ' that is then packed back into the output parameter the dialog shows.
                            Dim pClone As IClone = DirectCast(gpValue_Input_Polygon, IClone)
                            Dim tmpOutFeatureclass As IGPValue = DirectCast(pClone.Clone, IGPValue)
                            Dim fClass As IDEFeatureClass = DirectCast(tmpOutFeatureclass, IDEFeatureClass)
                            ' Describes the output as a point class, whatever the input geometry
                            ' was.
                            fClass.ShapeType = esriGeometryType.esriGeometryPoint
                            Dim table As IDETable = DirectCast(fClass, IDETable)
                            table.Fields = DirectCast(fieldsEdit, IFields)
                            tmpOutFeatureclass = table
                            gpUtilities.PackGPValue(tmpOutFeatureclass, pParam)
                            Exit Select
                        Case 2
                            Exit Select
                    End Select
                End If
            Next
            Return m_Messages
        Catch
            ' Err.Description carries the text of the caught exception; the messages gathered so
            ' far are returned with this error added.
            m_Messages.AddError(2, "Error Validating The tool Dialog Parameters. Exception:  " + Err.Description + App.StringTable.sw(28949))
            Return m_Messages
        End Try
    End Function

    Public Sub Execute(paramvalues As IArray, trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, envMgr As IGPEnvironmentManager, message As IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute
        Dim bIsStandAlone As IGPBoolean
        Dim bStandAlone As Boolean
        Dim sLogFile As String
        'declare variables
        Dim pInputFClass As IFeatureClass = Nothing
        Dim ipGParam As IGPParameter
        Dim pOutputNodeFC As IFeatureClass = Nothing
        ' Set from the string table here, but cleared again just before the engine call.
        sLogFile = App.StringTable.sw(28968)
        Try
            'check the core object
            If App.WindowInterop.CoreEngine Is Nothing Then App.WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass
            'read parameters
            NodesPolygonZ_Params = paramvalues
            ' Index 0 is the input layer. If it arrives as a variable it is unpacked to its value,
            ' and the same pattern repeats for indexes 1 and 2.
            ipGParam = NodesPolygonZ_Params.Element(0)
            gpValue_Input_Polygon = ipGParam.Value
            If TypeOf gpValue_Input_Polygon Is IGPVariable Then
                gpValue_Input_Polygon = gpUtilities.UnpackGPValue(gpValue_Input_Polygon)
            End If
            ' DecodeFeatureLayer fills pInputFClass, which is then passed to the engine.
            gpUtilities.DecodeFeatureLayer(gpValue_Input_Polygon, pInputFClass, Nothing)
            'get the output feature class
            ipGParam = NodesPolygonZ_Params.Element(1)
            gpValue_Input_Polygon = ipGParam.Value
            If TypeOf gpValue_Input_Polygon Is IGPVariable Then
                gpValue_Input_Polygon = gpUtilities.UnpackGPValue(gpValue_Input_Polygon)
            End If
            Dim sOutNodesFCLass As String = gpValue_Input_Polygon.GetAsText()
            ' The environment manager is cast to read the geoprocessor's overwrite setting.
            Dim gpSetting As IGeoProcessorSettings = DirectCast(envMgr, IGeoProcessorSettings)

            ' If the output already exists and overwrite is on, it is deleted with a warning;
            ' otherwise the method reports an error and returns before any work is done.
            If gpUtilities.Exists(gpValue_Input_Polygon) Then
                If gpSetting.OverwriteOutput Then
                    message.AddWarning(sOutNodesFCLass + " " + "Exists and will be overwritten!")
                    gpUtilities.Delete(gpValue_Input_Polygon)
                Else
                    message.AddError(2, sOutNodesFCLass + " " + "output feature class Already Exists!,please choose another name or a new geodatabase.")
                    Exit Sub
                End If
            End If
            ipGParam = NodesPolygonZ_Params.Element(2)
            gpValue_Input_Polygon = ipGParam.Value
            If TypeOf gpValue_Input_Polygon Is IGPVariable Then
                gpValue_Input_Polygon = gpUtilities.UnpackGPValue(gpValue_Input_Polygon)
            End If
            ' The cast expects a boolean value; anything else throws and ends in the Catch below.
            bIsStandAlone = DirectCast(gpValue_Input_Polygon, IGPBoolean)
            bStandAlone = bIsStandAlone.Value
            'write a log file entry
            sLogFile = String.Empty
            ' Writes a start entry to the log before the engine runs.
            App.LogFile.ET_WriteLogEntry(App.StringTable.sw(29319), DisplayName, True)
            ' Success is judged only by the returned class: Nothing is treated as failure.
            pOutputNodeFC = App.WindowInterop.CoreEngine.NodesFromETTin(pInputFClass, sOutNodesFCLass, bStandAlone, sLogFile)
            If pOutputNodeFC Is Nothing Then
                ' The error text ends with sLogFile, so any text the engine puts in it is shown to
                ' the user.
                message.AddError(2, "Some Errors Encounterd Messages Occured. " + DisplayName + sLogFile)
                Call App.LogFile.ET_WriteLogEntry(App.StringTable.sw(29365), DisplayName, True)
                Call App.LogFile.ET_WriteLogEntry(App.StringTable.sw(29376), "ERROR", False)
                Exit Sub
            Else
                ' On success, a completion entry is logged followed by the same closing entry as
                ' the failure path.
                Call App.LogFile.ET_WriteLogEntry(App.StringTable.sw(29448), DisplayName, True)
                Call App.LogFile.ET_WriteLogEntry(App.StringTable.sw(29376), "ERROR", False)
            End If

        Catch
            ' Any exception in the steps above is reported as error code 2 with its description,
            ' and the method returns.
            message.AddError(2, DisplayName + " " + "Exception Encountered:  " + Err.Description)
            Exit Sub
        End Try
    End Sub
#End Region

End Class
