' Runs a geoprocessing tool that reads the nodes of a TIN into a point feature class.
' ParameterInfo defines three parameters in a fixed order: the input TIN or TIN layer, the output
' feature class and an optional Boolean. Validate and Execute both read the parameters by that
' index. Validate checks the input type, rewrites paths that contain a certain table string, and
' gives the output a point schema with an extra string field. Execute opens the TIN, handles an
' existing output by deleting it or stopping, and passes the TIN, the output path and the flag to
' WindowInterop.CoreEngine. The pTinIn field is shared scratch space that both methods overwrite
' for every parameter they read.
Imports System.Runtime.InteropServices

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB

Imports ESRI.ArcGIS.Carto

Imports App

Public Class ETS_GPNodesEsriTIN
    Implements IGPFunction
    ''' <summary>
    ''' argsIn caches the parameter definitions that Validate builds on its first call. gpUtils is
    ''' created once in the constructor and does all unpacking, existence checks, opening and
    ''' deleting of GP values.
    ''' </summary>
    Dim argsIn As IArray, gpUtils As GPUtilities
    ''' <summary>
    ''' Despite its name, pTinIn holds whichever parameter value was read last, including the output
    ''' path and the Boolean, so its content depends on which method ran last.
    ''' </summary>
    Dim pTinIn As IGPValue

    Public Sub New()
        gpUtils = New GPUtilities
    End Sub
#Region "IGPFunction Members"
    Public ReadOnly Property DisplayName() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DisplayName
        Get
            Return ("Esri TIN Nodes")
        End Get
    End Property

    Public ReadOnly Property FullName() As ESRI.ArcGIS.esriSystem.IName Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.FullName
        Get
            Dim idxNum As Integer = 17
            Return CType(NameFactory.bd(idxNum), IName)
        End Get
    End Property

    Public ReadOnly Property HelpContext() As Integer Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpContext
        Get
            Return 6140
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.HelpFile
        Get
            ' The help file is looked up in a Help subfolder of the running application's own
            ' directory.
            Return My.Application.Info.DirectoryPath & "\Help\AATrib.chm"
        End Get
    End Property

    Public ReadOnly Property MetadataFile() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.MetadataFile
        Get
            Return "Feature2Polys.xml"
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Name
        Get
            Return ("ETSNodesEsriTin")
        End Get
    End Property

    Public ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.DialogCLSID
        Get
            Return Nothing
        End Get
    End Property

    Public Function GetRenderer(ByVal pParam As ESRI.ArcGIS.Geoprocessing.IGPParameter) As Object Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.GetRenderer
        Return Nothing
    End Function

    Public Function IsLicensed() As Boolean Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.IsLicensed

        ' The generator form is created on first use and kept in WindowInterop, so later licence
        ' checks reuse the same instance.
        If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New ETS30_100.STE_GenFRClass
        Dim msg As String = String.Empty
        Dim mPath As String = String.Empty

        ' The result depends only on the Boolean this call returns. msg and mPath are not read
        ' afterwards.
        If WindowInterop.GeneratorForm.IsLicensed(msg, mPath) Then
            Return True
        Else
            Return False
        End If

    End Function

    Public ReadOnly Property ParameterInfo() As ESRI.ArcGIS.esriSystem.IArray Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.ParameterInfo
        Get
            Try
                ' The order of the Add calls fixes the indexes Validate and Execute use: 0 is the
                ' TIN, 1 is the output and 2 is the transfer flag.
                Dim pParameters As IArray = New ESRI.ArcGIS.esriSystem.Array

                ' first parameter - input TIN

                Dim pTin As IGPParameterEdit = New GPParameterClass
                With pTin
                    .DataType = New DETinType
                    .DataType = New GPTinLayerType
                    .Value = New DETin
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = "Input ESRI TINs "
                    .Enabled = True
                    .Name = "in_tins"
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With

                pParameters.Add(pTin)

                ' second parameter - output feature class
                Dim ETSNodeOut As IGPParameterEdit = New GPParameterClass

                With ETSNodeOut
                    .DataType = New DEFeatureClassType
                    .Value = New DEFeatureClass
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionOutput
                    .DisplayName = "ETS Node Output"
                    .Enabled = True

                    .Name = "out_location"
                    .ParameterType = esriGPParameterType.esriGPParameterTypeRequired
                End With
                pParameters.Add(ETSNodeOut)

                ' third parameter - boolean switch for transfer attributes
                Dim transferAtt As IGPParameterEdit = New GPParameterClass
                With transferAtt
                    .DataType = New GPBooleanType
                    .Value = New GPBoolean
                    .Direction = esriGPParameterDirection.esriGPParameterDirectionInput
                    .DisplayName = "Transfer Event Attributes?"
                    .Enabled = True
                    .Name = "Transfer_Event_Attributes"
                    .ParameterType = esriGPParameterType.esriGPParameterTypeOptional
                    ' The Add sits inside the With block but still runs once, so the array ends
                    ' with three parameters.
                    pParameters.Add(transferAtt)
                End With
                Return pParameters

            Catch
                Return Nothing
            End Try

        End Get
    End Property

    Public Function Validate(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Validate
        Dim args As IGPMessages = New GPMessagesClass

        Try
            ' The parameter definitions are built from ParameterInfo only on the first call and
            ' reused by later validations.
            If argsIn Is Nothing Then argsIn = ParameterInfo

            ' InternalValidate returns one message per parameter, aligned by index, so the checks
            ' below can replace the message for a specific parameter with ReplaceError(index,
            ' ...).
            args = gpUtils.InternalValidate(argsIn, paramvalues, updateValues, True, envMgr)

            ' Definitions and values are walked in parallel by index, so paramvalues must follow
            ' the same order and count as ParameterInfo.
            For index As Integer = 0 To argsIn.Count - 1
                Dim param As IGPParameter = argsIn.Element(index)
                Dim pVal As IGPParameter = CType(paramvalues.Element(index), IGPParameter)
                pTinIn = gpUtils.UnpackGPValue(pVal)
                Dim msg As IGPMessage = args.GetMessage(index)

                ' Empty values are skipped, so no custom check runs until the user fills that
                ' parameter.
                If pTinIn.IsEmpty = False Then

                    Select Case index

                        Case 0
                            '..input tin check

                            ' User can select a tin in the catalog tree and vaildate function picks it up.
                            If gpUtils.Exists(pTinIn) = True Then

                                '..Is there a pathing issue?
                                Dim tinName As String = pTinIn.GetAsText
                                ' When the path contains the string from the table, it is
                                ' converted and written back into the value. The IGPMessage that
                                ' SetAsText returns is not examined.
                                If tinName.Contains(StringTable.GetString(28454)) Then
                                    '..yes there is a pathing issue because it can happen when user browses from their desktop
                                    '..we need to reformat it so that it will work.
                                    tinName = FileTypeResolver.ETG_ConvertPathToETSFormat(tinName)
                                    Dim checkitout As IGPMessage = pTinIn.SetAsText(tinName)
                                End If
                                ' check for TIN or Tin Layer 

                                If pTinIn.DataType.Name = "GPTinLayer" Or pTinIn.DataType.Name = "DETin" Then

                                Else
                                    args.ReplaceError(index, 2, param.Name & "Not a Tin or Tin Layer")

                                End If


                            End If

                        Case 1

                            '..Out_Location text check, user has input an answer

                            Dim textString As String = pTinIn.GetAsText
                            If textString.Contains(StringTable.GetString(28454)) Then
                                '..it has a pathing issue, these are Esrien carrots and appear when the user
                                '..browses using their desktop.
                                textString = FileTypeResolver.ETG_ConvertPathToETSFormat(textString)

                            End If
                            ' ET_GetFeatureClassNameFromPath leaves only the feature class name. An empty result means
                            ' no output name has been typed yet.
                            Dim fcName As String = FileTypeResolver.ET_GetFeatureClassNameFromPath(textString)

                            '..If there is NONE - then don't worry - it's OK
                            If fcName = String.Empty Then
                                '..no name given, and that is ok.  Do nothing 
                            Else
                                '..the user gave a name, add the node ID field to the output schema
                                Dim pvFieldsEd As IFieldsEdit = Nothing
                                ' A new, empty field collection is built on each validation.
                                ' FindField therefore returns -1 here, and the string field is
                                ' added every time.
                                Dim pvFields As IFields = New FieldsClass
                                If pvFields IsNot Nothing Then
                                    pvFieldsEd = CType(pvFields, IFieldsEdit)
                                End If

                                ' look for the field, if it is not there yet, add it
                                Dim theReturn As Long = pvFieldsEd.FindField(StringTable.GetString(28927))
                                If theReturn = -1 Then
                                    Dim pvField As IFieldEdit = New FieldClass
                                    pvField.Name = StringTable.GetString(28927)
                                    pvField.Type = esriFieldType.esriFieldTypeString
                                    pvFieldsEd.AddField(pvField)
                                End If

                                ' The output value is cloned and changed to a point shape with the
                                ' new fields. PackGPValue then writes the copy back into the
                                ' parameter, so later tools see the output schema before Execute
                                ' runs.
                                Dim pvClone As IClone = CType(pTinIn, IClone)
                                Dim pvGPVal As IGPValue = CType(pvClone.Clone, IGPValue)
                                Dim pvDEFC As IDEFeatureClass = CType(pvGPVal, IDEFeatureClass)
                                pvDEFC.ShapeType = esriGeometryType.esriGeometryPoint

                                ' the table inherits the feature class fields, so add the field to it
                                Dim thisTable As IDETable = CType(pvDEFC, IDETable)
                                thisTable.Fields = pvFieldsEd

                                pvGPVal = CType(thisTable, IGPValue)

                                gpUtils.PackGPValue(pvGPVal, pVal)

                            End If

                        ' The Boolean transfer flag needs no check beyond InternalValidate.
                        Case 2

                    End Select

                End If
            Next
            '..Return the GP messages
            Return args

        Catch ex As Exception
            ' if anything goes wrong just pass the object back to the next process
            args.AddError(2, "The class has generated an error in the validate function." & Err.Description & "...")
            ' On an exception, the error is appended to whatever messages were collected up to
            ' that point, and those messages are returned instead of being rethrown.
            Return args
        End Try

    End Function

    Public Sub Execute(ByVal paramvalues As ESRI.ArcGIS.esriSystem.IArray, ByVal trackcancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As ESRI.ArcGIS.Geodatabase.IGPMessages) Implements ESRI.ArcGIS.Geoprocessing.IGPFunction.Execute

        Dim tempTask As String
        Dim theTin As ITin = Nothing
        Dim transfer As IGPBoolean, boolTest As Boolean
        Dim pFeatClass2 As IFeatureClass
        Dim param As IGPParameter

        Try
            '..Worker should always be set up JIC.
            If WindowInterop.CoreEngine Is Nothing Then WindowInterop.CoreEngine = New ETS30_100.ETS_CoreClass

            ' From here on the local argsIn holds the run's values. The definitions Validate
            ' built stay in the field.
            Dim argsIn As IArray = paramvalues

            param = argsIn.Element(0)
            pTinIn = param.Value
            ' Values supplied as GP variables, for example in a model, are unpacked to the
            ' underlying value before their type is inspected.
            If TypeOf pTinIn Is IGPVariable Then
                pTinIn = gpUtils.UnpackGPValue(pTinIn)
            End If

            ' A DETin is opened as a dataset and cast to ITin. A TIN layer is decoded and its
            ' Dataset is taken. Any other type is rejected at once.
            Select Case pTinIn.DataType.Name
                Case "DETin"
                    ' A DETin that does not exist leaves theTin as Nothing, which stops the
                    ' run below.
                    If gpUtils.Exists(pTinIn) = True Then
                        Dim theDataset As IDataset = gpUtils.OpenDataset(pTinIn)
                        theTin = CType(theDataset, ITin)
                    End If
                Case "GPTinLayer"
                    Dim theLayer As ITinLayer = CType(gpUtils.DecodeLayer(pTinIn), ITinLayer)
                    theTin = theLayer.Dataset
                Case Else
                    message.AddError(2, param.Name & " - passed an illogical input tin")
                    Exit Sub
            End Select
            ' This also catches a layer whose Dataset returns Nothing, and a DETin that does not
            ' exist.
            If theTin Is Nothing Then
                message.AddError(2, param.Name & " - passed an illogical input tin")
                Exit Sub
            End If


            param = argsIn.Element(1)
            pTinIn = param.Value
            If TypeOf pTinIn Is IGPVariable Then
                pTinIn = gpUtils.UnpackGPValue(pTinIn)
            End If
            Dim outLocationBase As String = pTinIn.GetAsText

            Dim outLocation As IGeoProcessorSettings
            ' The environment manager is cast to IGeoProcessorSettings only to read the
            ' OverwriteOutput setting.
            outLocation = envMgr

            ' An existing output is deleted only when overwriting is allowed. Otherwise an error
            ' is added and the run stops.
            If gpUtils.Exists(pTinIn) = True Then
                If outLocation.OverwriteOutput = True Then
                    message.AddWarning(outLocationBase & " already exists. The output will be overwritten.")
                    Call gpUtils.Delete(pTinIn)
                Else
                    message.AddError(2, outLocationBase & " already exists.")
                    Exit Sub
                End If
            End If

            param = argsIn.Element(2)
            pTinIn = param.Value
            If TypeOf pTinIn Is IGPVariable Then
                pTinIn = gpUtils.UnpackGPValue(pTinIn)
            End If
            transfer = pTinIn
            boolTest = transfer.Value
            Dim outName As String = String.Empty


            ' Create output feature class
            tempTask = Me.DisplayName
            LogFile.ET_WriteLogEntry("ETS_GPNodesEsriTin - Executing", tempTask, True)

            ' The engine receives the TIN, the output path text and the transfer flag. outName
            ' starts empty and is appended to the failure message below.
            pFeatClass2 = WindowInterop.CoreEngine.NodesFromEsriTin(theTin, outLocationBase, boolTest, outName)

            ' A returned Nothing is treated as failure. Either way the run continues to the
            ' closing log entry, and only the error message marks the run as failed.
            If pFeatClass2 Is Nothing Then
                message.AddError(2, "Could not create " & Me.DisplayName & outName)
                tempTask = Me.DisplayName
                LogFile.ET_WriteLogEntry(StringTable.GetString(29365), tempTask, True)
            Else
                tempTask = Me.DisplayName
                LogFile.ET_WriteLogEntry("Nodes created from features", tempTask, True)
            End If
            LogFile.ET_WriteLogEntry(StringTable.GetString(29376), StringTable.GetString(29445), False)

        Catch e As Exception
            ' Exceptions are not rethrown. The framework learns of the failure only through this
            ' error message, which carries Err.Description.
            message.AddError(2, Me.DisplayName & " - has encountered an exception: " & Err.Description)
        End Try

    End Sub


#End Region

End Class
