' Shared ArcMap helper routines that let the user pick output files, feature classes and
' workspaces through catalog dialogs, sort a path into shapefile folder, file geodatabase or
' personal geodatabase, and check that an output can be written without clashing with map layers.
' The Choose... functions open a GxDialog owned by a given form or by the ArcMap window held in
' m_App, fill an FCdetails or FWdetails structure passed by reference, and return its validity
' flag. They rely on ET_GetDataDriver to pick the workspace category and on ET_IsFolderWriteble,
' ET_DoesShapeFileExist and ET_IsItInTheMap for their checks. m_App must be set before any routine
' that opens a dialog or reads the map, and most failures are caught, logged through
' ET_WriteLogEntry and returned as False or an empty string.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports System.IO.DirectoryInfo
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports System.Math
Imports App

''' <summary>
''' Module members are shared by every caller in the project. Option Strict Off lets lines such as
''' assigning an IWorkspace result to an IFeatureWorkspace variable compile as implicit casts, which
''' fail only at run time if the object lacks that interface.
''' </summary>
Public Module ETHelperFunctions
    ''' <summary>
    ''' ArcMap application used as the dialog owner window and as the source of the focus map;
    ''' nothing in this module assigns it, so it must be set before ET_IsItInTheMap or any dialog
    ''' routine runs, or the first member access on it throws.
    ''' </summary>
    Public m_App As IMxApplication
    ''' <summary>
    ''' Warning texts for map layers that cannot be used; the surface and raster texts also list an
    ''' unrecognized pixel type, while the feature and TIN texts cover only the spatial reference
    ''' cases.
    ''' </summary>
    Public Const sInvalidSurefaceLayerMsg As String = "There is at least one surface layer with" & vbNewLine & _
                                                    " * Undefined Spatial Reference" & vbNewLine & _
                                                    " * Geographic Coordinate System" & vbNewLine & _
                                                    " * Unrecognized Pixel Type" & vbNewLine & _
                                                    " in the Map. Such layers will not be included in the selection."
    Public Const sInvalidRasterMsg As String = "There is at least one raster layer with" & vbNewLine & _
                                               " * Undefined Spatial Reference" & vbNewLine & _
                                               " * Geographic Coordinate System" & vbNewLine & _
                                               " * Unrecognized Pixel Type" & vbNewLine & _
                                               " in the Map. Such layers will not be included in the selection."
    Public Const sInvalidFeatureLayerMsg As String = "There is at least one feature layer with" & vbNewLine & _
                                                   " * Undefined Spatial Reference" & vbNewLine & _
                                                   " * Geographic Coordinate System" & vbNewLine & _
                                                   " in the Map. Such layers will not be included in the selection."
    Public Const sInvalidTINLayerMsg As String = "There is at least one TIN layer with" & vbNewLine & _
                                                " * Undefined Spatial Reference" & vbNewLine & _
                                                " * Geographic Coordinate System" & vbNewLine & _
                                                " in the Map. Such layers will not be included in the selection."
    ''' <summary>
    ''' Describes an output feature class or table; ChooseFeatureClassLocation and
    ''' ChooseDbfTableLocation fill it, and ET_CheckOutput and ET_IsItInTheMap read it.
    ''' </summary>
    Public Structure FCdetails
        ''' <summary>
        ''' For shapefiles and dBASE tables this carries the extension (roads.shp); for geodatabases
        ''' it is the bare class name. It is emptied when the user declines or the location is
        ''' rejected.
        ''' </summary>
        Dim className As String
        ''' <summary>
        ''' Name without extension; ET_IsItInTheMap compares it case-insensitively with each layer's
        ''' BrowseName.
        ''' </summary>
        Dim baseName As String
        ''' <summary>
        ''' locationPath joined to className by one backslash, e.g. D:\out plus roads.shp gives
        ''' D:\out\roads.shp.
        ''' </summary>
        Dim fullName As String
        ''' <summary>
        ''' Workspace path with any trailing backslash removed; compared case-insensitively with a
        ''' layer workspace's PathName.
        ''' </summary>
        Dim locationPath As String
        ''' <summary>
        ''' One of the strings returned by ET_GetDataDriver, such as "File System", "FGDB" or
        ''' "Personal Database".
        ''' </summary>
        Dim locationCategory As String
        ''' <summary>
        ''' True when the containing folder or database lacks the ReadOnly attribute; set to True
        ''' without testing for a file geodatabase.
        ''' </summary>
        Dim locationWritable As Boolean
        ''' <summary>
        ''' Whether the output already exists, probed on disk for shapefiles and tables and through
        ''' the workspace for geodatabases.
        ''' </summary>
        Dim classExists As Boolean
        ''' <summary>
        ''' Set to True when the user agrees to overwrite an existing class; this module only ever
        ''' assigns True, so a structure reused across calls keeps an earlier True.
        ''' </summary>
        Dim classReplace As Boolean
        ''' <summary>
        ''' Mirrors the Boolean returned by the Choose... function that filled the structure.
        ''' </summary>
        Dim classValid As Boolean
    End Structure

    ''' <summary>
    ''' Workspace chosen by ChooseWorkspaceLocation: its full path, its ET_GetDataDriver category
    ''' and whether it passed the checks.
    ''' </summary>
    Public Structure FWdetails
        Dim wsName As String
        Dim wsCategory As String
        Dim wsValid As Boolean
    End Structure
    Public bFloating As Boolean = False
    Public formCommand As New frmETSCommand

    ''' <summary>
    ''' Asks for a temporary folder through a standard folder browser and returns its path.
    ''' Cancelling or picking a read-only folder returns an empty string, and a path that does not
    ''' exist yet is created before it is returned.
    ''' </summary>
    Public Function ET_GetUserTempFolder() As String

        Dim pDirInfo As IO.DirectoryInfo
        Dim sUserTempFolder As String

        Dim fbrDialog As New FolderBrowserDialog

        fbrDialog.Description = "Please set your Temporary Folder"
        Select Case fbrDialog.ShowDialog()
            Case DialogResult.OK
                sUserTempFolder = fbrDialog.SelectedPath

                If My.Computer.FileSystem.DirectoryExists(sUserTempFolder) Then
                    pDirInfo = My.Computer.FileSystem.GetDirectoryInfo(sUserTempFolder)
                    ' Bitwise test of the ReadOnly flag alone; other attributes such as Hidden or
                    ' System do not change the result.
                    If (CInt(pDirInfo.Attributes) And CInt(IO.FileAttributes.ReadOnly)) > 0 Then
                        MsgBox("Temporary Folder cannot be set to ReadOnly!")
                        Return String.Empty
                    Else : Return sUserTempFolder
                    End If
                Else
                    ' ## Create Temp Folder
                    My.Computer.FileSystem.CreateDirectory(sUserTempFolder)
                    Return sUserTempFolder
                End If
            Case Else
                Return String.Empty
        End Select

    End Function

    ''' <summary>
    ''' Validates the output described by checkFC and returns False with a user-facing reason in
    ''' sMessage; sMessage is left unchanged on True. The write check runs first, so a read-only
    ''' location is reported even when the name also clashes with a map layer. Passing fullName
    ''' works because ET_IsFolderWriteble inspects the parent of its path, which is the folder or
    ''' database that will hold the output.
    ''' </summary>
    Public Function ET_CheckOutput(ByRef checkFC As FCdetails, ByRef sMessage As String) As Boolean

        ' ## Check for write permission to output folder
        Select Case ET_IsFolderWriteble(checkFC.fullName)
            ' The empty Case True lets a writable location fall through to the map check.
            Case True
            Case Else
                sMessage = "ArcGIS does not have permission to write to the specified location." & vbNewLine & "Please choose another location for the output data."
                Return False
        End Select

        ' ## Check for same name data set in the Map
        If ET_IsItInTheMap(checkFC) Then
            sMessage = "A layer in the Map has the same datasource as the specified output:" & vbNewLine & checkFC.fullName & vbNewLine & _
            "Please choose another new name for the output data."
            Return False
        Else : Return True
        End If

    End Function
    ' ## Function checks if Shapefile exists on the disk by the given path
    Public Function ET_DoesShapeFileExist(ByRef pPath As String) As Boolean

        Dim sShapefileName As String
        Try

            ' Everything from the first ".shp" onward is dropped, so D:\out\roads.shp and
            ' D:\out\roads both give the base D:\out\roads; the search is case-sensitive.
            If InStr(1, pPath, ".shp", CompareMethod.Binary) > 0 Then
                sShapefileName = Left(pPath, InStr(1, pPath, ".shp") - 1)
            Else : sShapefileName = pPath
            End If

            ' The shapefile counts as present if any one of its .shp, .dbf or .shx files exists,
            ' so a partial leftover set still reports True.
            If My.Computer.FileSystem.FileExists(sShapefileName & ".shp") Or _
               My.Computer.FileSystem.FileExists(sShapefileName & ".dbf") Or _
               My.Computer.FileSystem.FileExists(sShapefileName & ".shx") Then
                Return True
            Else : Return False
            End If

        Catch ex As Exception
            ' After logging, the function ends without a Return, which yields the Boolean default
            ' False.
            ET_WriteLogEntry(Err.Description & ET_GetVerString, "ET_DoesShapeFileExist", False)
        End Try

    End Function
    ' ## Function checks if output name is used by any data set in the Map
    Public Function ET_IsItInTheMap(ByVal checkFC As FCdetails) As Boolean

        ' Any exception inside, such as m_App not being set, is caught below and reported as True,
        ' so callers treat an unreadable map as a name clash and reject the output.
        Try

            Dim pGxDataset As IDataset
            Dim pGxWS As IWorkspace

            Dim pApp As IApplication
            Dim pDoc As IMxDocument
            Dim pMap As IMap

            Dim pEnumLayer As IEnumLayer
            Dim pLayer As IFeatureLayer
            Dim pUID As New ESRI.ArcGIS.esriSystem.UID
            Dim pStandAloneTableColl As IStandaloneTableCollection
            Dim i As Integer

            ' Only the document's focus map is searched; other data frames are not inspected.
            pApp = m_App
            pDoc = pApp.Document
            pMap = pDoc.FocusMap

            ' With no layers and no stand-alone tables this returns False at once.
            If pMap.LayerCount = 0 And CType(pMap, IStandaloneTableCollection).StandaloneTableCount = 0 Then Return False

            ' ## Search the Map for existing layer(s) with the same name and avoid making duplicates
            pUID.Value = "{40A9E885-5533-11d0-98BE-00805F7CED21}" ' IFeatureLayer UID

            ' Layers matching the feature layer UID are enumerated recursively because of the True
            ' argument, so layers nested inside group layers are checked too.
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()

            pLayer = pEnumLayer.Next
            Do Until pLayer Is Nothing

                If TypeOf pLayer Is IFeatureLayer Then

                    pGxDataset = CType(pLayer, IDataset)
                    ' A layer whose data source is broken can have no workspace; the IsNot Nothing
                    ' test skips the PathName comparison for it.
                    pGxWS = pGxDataset.Workspace

                    ' Both the workspace path and the dataset name must match after UCase; e.g. a
                    ' workspace d:\OUT with BrowseName Roads matches locationPath D:\out and
                    ' baseName ROADS.
                    If pGxWS IsNot Nothing AndAlso UCase(pGxWS.PathName) = UCase(checkFC.locationPath) And _
                        UCase(pGxDataset.BrowseName) = UCase(checkFC.baseName) Then

                        Return True

                    End If
                End If

                pLayer = pEnumLayer.Next
            Loop
            ' ##################################################################
            ' ## Check the stand alone tables for the same data source
            pStandAloneTableColl = CType(pMap, IStandaloneTableCollection)
            ' Stand-alone tables are compared the same way, so a table that views the same dataset
            ' also blocks the output name.
            For i = 0 To pStandAloneTableColl.StandaloneTableCount - 1
                Dim pStandAloneTable As IStandaloneTable
                pStandAloneTable = pStandAloneTableColl.StandaloneTable(i)
                pGxDataset = pStandAloneTable
                pGxWS = pGxDataset.Workspace
                If pGxWS IsNot Nothing AndAlso UCase(pGxWS.PathName) = UCase(checkFC.locationPath) And _
                    UCase(pGxDataset.BrowseName) = UCase(checkFC.baseName) Then

                    Return True

                End If
            Next

            Return False

        Catch

            Return True

        End Try

    End Function
    ' ## Function checks write permissions for user to the given folder
    Public Function ET_IsFolderWriteble(ByVal pPath As String) As Boolean
        ' ## Check whether user has write permission to the folder
        Dim pDirInfo, pParentInfo As System.IO.DirectoryInfo
        Dim sBaseName, sParentName As String

        ' The path is treated as a directory even when it names a file or class, and only its
        ' parent's ReadOnly attribute is tested. For example, D:\out\roads.shp tests D:\out, and
        ' D:\data.gdb\roads tests D:\data.gdb.
        Try
            pDirInfo = My.Computer.FileSystem.GetDirectoryInfo(pPath)
            sBaseName = pDirInfo.Name
            pParentInfo = pDirInfo.Parent
            ' For a drive root the parent is Nothing, so reading FullName throws and the catch
            ' returns False after showing its message.
            sParentName = pDirInfo.Parent.FullName ' ## i.e "C:\"

            ' Only the ReadOnly bit decides; the folder's access control lists are not consulted,
            ' and a masked value of 0 means writable.
            Select Case CInt(pParentInfo.Attributes) And CInt(IO.FileAttributes.ReadOnly)
                Case Is <= 0
                    Return True
                Case Else
                    Return False
            End Select
        Catch ex As Exception
            ' Every failure, including a root or malformed path, shows this box and writes a log
            ' entry before returning False.
            MsgBox("Given Path: """ & pPath & """ is either INVALID or the ReadOnly attribute enabled." & vbNewLine & _
                    ex.Message)
            ET_WriteLogEntry(Err.Description & ET_GetVerString, "ET_IsFolderWriteble", False)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Runs a save dialog filtered to feature classes, fills mFCstructure with the chosen location,
    ''' name, category, existence and writability, and then decides validity. Shapefile folders,
    ''' file geodatabases and personal geodatabases are supported. The function returns True when
    ''' the name is new, or when the user agrees to overwrite an existing class that no map layer or
    ''' table uses; mMessage only supplies the dialog title.
    ''' </summary>
    Friend Function ChooseFeatureClassLocation(ByRef mMessage As String, ByRef mFCstructure As FCdetails, Optional ByRef pForm As System.Windows.Forms.Form = Nothing) As Boolean
        Dim bRetVal As Boolean
        Dim mErrMessage As String
        Dim pApp As IApplication
        Dim pGxDialog As IGxDialog
        Dim pGxFilter As IGxObjectFilter

        Dim pGxParentObj As IGxObject = Nothing
        Dim pWorkspaceFactory As IWorkspaceFactory = Nothing
        Dim pFWorkspace As IFeatureWorkspace

        ' Yes/No prompt shown when the chosen class already exists and nothing in the map uses it.
        mErrMessage = "This name is already used by the another data set in the Map." & vbNewLine & "Try with overwrite?"
        ' Yes/No buttons with the exclamation icon, combined by adding the MsgBoxStyle flags.
        Dim myButtons As Integer = MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation
        Dim myStyle As Integer = MsgBoxStyle.OkOnly
        Dim myTitle As String = "Write permission denied"
        ' ##########################################################

        pApp = m_App

        pGxDialog = New GxDialogClass
        pGxFilter = New GxFilterFeatureClassesClass

        Try

            pGxDialog.ObjectFilter = pGxFilter

            pGxDialog.Title = mMessage

            ' ## Due to problems with GxDialog Modality this hack is used.
            If (pForm Is Nothing) OrElse IsNothing(pForm.Controls) Then
                ' The dialog is owned by the ArcMap main window unless a form with a Controls
                ' collection is passed, in which case that form's handle becomes the owner.
                bRetVal = pGxDialog.DoModalSave(pApp.hWnd)
            Else : bRetVal = pGxDialog.DoModalSave(pForm.Handle.ToInt32)
            End If

            ' False from DoModalSave means the user cancelled; the structure is then only marked
            ' invalid.
            If bRetVal = True Then
                ' get the new shape file feature class by its name hopefully
                pGxParentObj = pGxDialog.FinalLocation
                ' ## Check if path is not a root folder
                mFCstructure.locationPath = pGxParentObj.FullName
                ' The trailing separator is dropped so later joins add exactly one, e.g. D:\out\
                ' becomes D:\out and fullName becomes D:\out\roads.shp.
                If Right(mFCstructure.locationPath, 1) = "\" Then mFCstructure.locationPath = Left(mFCstructure.locationPath, Len(mFCstructure.locationPath) - 1)
                '-----------------------------------------
                mFCstructure.className = pGxDialog.Name
                ' The category decides which workspace factory opens the location and which
                ' existence and write checks apply.
                mFCstructure.locationCategory = ET_GetDataDriver(mFCstructure.locationPath)
                ' ##########################################################
                ' ## Calculate parameters
                Select Case mFCstructure.locationCategory
                    Case "File System" ' ## SHAPEFILE

                        ' The folder is opened as a shapefile workspace so ET_ValidateFCName can
                        ' check the name against it; a folder that cannot be opened throws into
                        ' the catch.
                        pWorkspaceFactory = New ShapefileWorkspaceFactory

                        pFWorkspace = pWorkspaceFactory.OpenFromFile(mFCstructure.locationPath, 0)

                        ' The extension is stripped case-sensitively before validation and put
                        ' back afterwards, so roads.shp and roads both end as roads.shp.
                        If InStr(1, mFCstructure.className, ".shp", CompareMethod.Binary) > 0 Then
                            mFCstructure.baseName = Replace(mFCstructure.className, ".shp", "")
                        Else : mFCstructure.baseName = mFCstructure.className
                        End If

                        mFCstructure.baseName = ET_ValidateFCName(mFCstructure.baseName, pFWorkspace)

                        mFCstructure.className = mFCstructure.baseName & ".shp"

                        mFCstructure.fullName = mFCstructure.locationPath & "\" & mFCstructure.className

                        ' Existence is probed on disk through the component files rather than
                        ' through the workspace.
                        mFCstructure.classExists = ET_DoesShapeFileExist(mFCstructure.fullName)
                        mFCstructure.locationWritable = ET_IsFolderWriteble(mFCstructure.fullName)

                    Case "FGDB", "Personal Database" ' ## FGDB or Personal Database
                        ' Only these two categories reach this branch, so one of the two factories
                        ' is always assigned.
                        If mFCstructure.locationCategory = "FGDB" Then
                            pWorkspaceFactory = New FileGDBWorkspaceFactory
                        ElseIf mFCstructure.locationCategory = "Personal Database" Then
                            pWorkspaceFactory = New AccessWorkspaceFactory
                        End If

                        Dim pWorkspace As IWorkspace
                        pWorkspace = pWorkspaceFactory.OpenFromFile(mFCstructure.locationPath, 0)
                        ' The same workspace object is viewed through IWorkspace2 for NameExists
                        ' and, by implicit cast, through IFeatureWorkspace for name validation.
                        Dim pGWorkspace As IWorkspace2 = pWorkspace
                        pFWorkspace = pWorkspace

                        ' Geodatabase classes have no extension, so baseName simply copies the
                        ' validated className.
                        mFCstructure.className = ET_ValidateFCName(mFCstructure.className, pFWorkspace)

                        mFCstructure.baseName = mFCstructure.className

                        ' The geodatabase is asked only about feature classes; a table with the
                        ' same name is not reported here.
                        mFCstructure.classExists = pGWorkspace.NameExists(esriDatasetType.esriDTFeatureClass, mFCstructure.className)

                        mFCstructure.fullName = mFCstructure.locationPath & "\" & mFCstructure.className

                        ' ## We need to remember if File GDB - as OUR writeble, but ArcGIS can create File GDB wherever they want!!!
                        Select Case mFCstructure.locationCategory
                            ' A file geodatabase location is taken as writable without testing. A
                            ' personal geodatabase tests the .mdb path itself, because fullName is
                            ' that path plus the class name and ET_IsFolderWriteble inspects the
                            ' parent.
                            Case "FGDB" : mFCstructure.locationWritable = True
                            Case "Personal Database" : mFCstructure.locationWritable = ET_IsFolderWriteble(mFCstructure.fullName)
                        End Select
                    ' The raster database category and any other value from ET_GetDataDriver stop
                    ' here with the class name cleared.
                    Case Else
                        MsgBox("The specified class name and location is NOT recognized by ArcGIS Geodatabase.", MsgBoxStyle.Critical, myTitle)
                        mFCstructure.className = String.Empty
                        mFCstructure.classValid = False
                        Return False
                End Select


                ' ##########################################################
                If mFCstructure.locationWritable = False Then
                    ' Unwritable locations are rejected before existence is considered; className
                    ' is kept in this case.
                    Dim myAnswer As MsgBoxResult = MsgBox("ArcGIS does not have permission to write to the specified location." & vbNewLine & "Please choose another location for the output data.", MsgBoxStyle.Critical, myTitle)
                    mFCstructure.classValid = False
                Else
                    ' ## Check if feature class already exists
                    If mFCstructure.classExists Then


                        ' An existing class that a map layer or stand-alone table still uses
                        ' cannot be overwritten, so the user must remove it or pick another name.
                        Dim bMapLayerExists As Boolean = ET_IsItInTheMap(mFCstructure)

                        If bMapLayerExists Then ' ## If feature class with the same name IS IN THE MAP!!!
                            Dim myMsg As String = "A layer in the Map has the same datasource as the specified output:" & vbNewLine & mFCstructure.fullName & vbNewLine & "Please remove the layer from the Map or choose another name for the output data."
                            Dim myResult As MsgBoxResult = MsgBox(myMsg, myStyle, myTitle)
                            mFCstructure.className = String.Empty
                            mFCstructure.classValid = False
                        Else
                            If mFCstructure.locationWritable = False Then
                                Dim myAnswer As MsgBoxResult = MsgBox("ArcGIS does not have permission to write to the specified location." & vbNewLine & "Please choose another location for the output data.", MsgBoxStyle.Critical, myTitle)
                                mFCstructure.classValid = False
                            Else
                                ' Yes marks the class for replacement; any other answer clears the
                                ' name and invalidates the choice.
                                Dim myAnswer As MsgBoxResult = MsgBox(mErrMessage, CType(myButtons, MsgBoxStyle), myTitle)
                                Select Case myAnswer
                                    Case MsgBoxResult.Yes
                                        mFCstructure.classReplace = True
                                        mFCstructure.classValid = True
                                    Case Else
                                        mFCstructure.className = String.Empty
                                        mFCstructure.classValid = False
                                End Select
                            End If
                        End If
                    Else
                        ' A new name at a writable location is valid without asking.
                        mFCstructure.classValid = True
                    End If
                End If
            Else
                mFCstructure.classValid = False
            End If

            ' Assigning to the function name sets the return value, while the details travel back
            ' through the ByRef structure.
            ChooseFeatureClassLocation = mFCstructure.classValid

        Catch ex As Exception
            ' Errors from the dialog, a workspace factory or name validation are logged under the
            ' label ET_ValidateFCDialog and return False, leaving the structure partly filled.
            mErrMessage = "GxDialog Exception: " & vbNewLine & Err.Description & ET_GetVerString()
            ET_WriteLogEntry(mErrMessage, "ET_ValidateFCDialog", False)
            ChooseFeatureClassLocation = False
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Runs an open dialog for choosing an output workspace, fills mWSstructure with its path,
    ''' category and validity, and returns that validity. File geodatabases are accepted outright.
    ''' Folders and personal geodatabases are accepted only when the selected path lacks the
    ''' ReadOnly attribute, and every other category is rejected.
    ''' </summary>
    Friend Function ChooseWorkspaceLocation(ByRef mMessage As String, ByRef mWSstructure As FWdetails, Optional ByRef pForm As System.Windows.Forms.Form = Nothing) As Boolean
        Dim bRetVal As Boolean
        ' ## Complex Geodatabase filter
        ' ## Basic filter that allows me to choose Personal Geodatabase
        Dim pGxDialog As IGxDialog = Nothing
        Dim pGxBasicWorkspaceFilter As IGxObjectFilter = Nothing
        Dim pGxComplexWorkspaceFilter As IGxObjectFilter = Nothing
        Dim pGxObjectFilterCollection As IGxObjectFilterCollection = Nothing  'used to hold both basic and complex filters
        Dim pGxParentObject As IGxObject = Nothing
        Dim pEnumGx As IEnumGxObject = Nothing

        Try

            Dim pApp As IApplication = m_App

            pGxDialog = New GxDialogClass

            pGxComplexWorkspaceFilter = New GxFilterWorkspacesClass ' ## each GxWorkspace object implements the IWorkspace interface
            pGxBasicWorkspaceFilter = New GxFilterBasicTypesClass   ' ## filter for the personal gedoatabases

            ' ## Instantiate the dialog and the object filters
            pGxDialog = New GxDialogClass
            pGxObjectFilterCollection = pGxDialog

            ' ## populate the filter collection -- personal database and workspaces
            pGxObjectFilterCollection.AddFilter(pGxBasicWorkspaceFilter, True)
            pGxObjectFilterCollection.AddFilter(pGxComplexWorkspaceFilter, False)


            pGxDialog.Title = mMessage

            If pForm Is Nothing Then
                ' Here any form that is not Nothing becomes the owner window, without the Controls
                ' test used by the save dialogs.
                bRetVal = pGxDialog.DoModalOpen(pApp.hWnd, pEnumGx)
            Else : bRetVal = pGxDialog.DoModalOpen(CInt(pForm.Handle), pEnumGx)
            End If


            If bRetVal = True Then
                ' Only the first selected object is used.
                pGxParentObject = pEnumGx.Next()

                mWSstructure.wsName = pGxParentObject.FullName
                mWSstructure.wsCategory = ET_GetDataDriver(mWSstructure.wsName)
                ' The value starts from the catalog object's IsValid. The checks below can only
                ' turn it False, except for a file geodatabase, which is forced to True.
                mWSstructure.wsValid = pGxParentObject.IsValid

                Select Case mWSstructure.wsCategory
                    Case "File System" ' ## BAD BAD BAD!!!
                        ' The ReadOnly attribute of the chosen folder itself is tested, whereas
                        ' ET_IsFolderWriteble tests the parent.
                        Dim pDirInfo As System.IO.DirectoryInfo = My.Computer.FileSystem.GetDirectoryInfo(mWSstructure.wsName)
                        Select Case CInt(pDirInfo.Attributes) And CInt(IO.FileAttributes.ReadOnly)
                            Case Is > 0
                                Dim myAnswer As MsgBoxResult = MsgBox("ArcGIS does not have permission to write to the specified location." & vbNewLine & "Please choose another location for the output data.", MsgBoxStyle.Critical, "Write permission denied")
                                mWSstructure.wsValid = False
                                Return False
                        End Select
                    Case "FGDB" ' ## TheOne!!!
                        mWSstructure.wsValid = True
                    Case "Personal Database"
                        ' For a personal geodatabase the path is the .mdb file, read through a
                        ' DirectoryInfo; only its ReadOnly bit is used.
                        Dim pDirInfo As System.IO.DirectoryInfo = My.Computer.FileSystem.GetDirectoryInfo(mWSstructure.wsName)
                        Select Case CInt(pDirInfo.Attributes) And CInt(IO.FileAttributes.ReadOnly)
                            Case Is > 0
                                Dim myAnswer As MsgBoxResult = MsgBox("ArcGIS does not have permission to write to the specified location." & vbNewLine & "Please choose another location for the output data.", MsgBoxStyle.Critical, "Write permission denied")
                                mWSstructure.wsValid = False
                                Return False
                        End Select
                    Case Else
                        Dim myAnswer As MsgBoxResult = MsgBox("The specified class name and location is NOT recognized by ArcGIS Geodatabase.", MsgBoxStyle.Critical, "Write permission denied")
                        ' The returned category becomes "Database" whatever ET_GetDataDriver
                        ' reported.
                        mWSstructure.wsCategory = "Database"
                        mWSstructure.wsValid = False
                        Return False
                End Select
            Else
               mWSstructure.wsValid = False
            End If

            ChooseWorkspaceLocation = mWSstructure.wsValid

        Catch ex As Exception
            ' Dialog failures are logged under the label ET_ValidateWorkspace and return False.
            Dim errMsg As String = "GxDialog Exception: " & vbNewLine & Err.Description & ET_GetVerString()
            ET_WriteLogEntry(errMsg, "ET_ValidateWorkspace", False)
            Return False
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Copies one file and returns True on success. FileSystem.CopyFile does not overwrite by
    ''' default, so an existing destination throws, and the function then shows the error, logs it
    ''' and returns False.
    ''' </summary>
    Public Function ET_CopyFile(ByVal sSourceName As String, ByVal sDestName As String) As Boolean

        Try
            My.Computer.FileSystem.CopyFile(sSourceName, sDestName)
            Return True

        Catch ex As Exception
            Dim smsg As MsgBoxResult = MsgBox("ERROR copying the file " & sSourceName & " to the file " & ex.Message)
            ET_WriteLogEntry(Err.Description & ET_GetVerString, "ET_CopyFile", False)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Deletes datasets named sName from the workspace at sPath, opening it through a WorkspaceName
    ''' whose factory is chosen by the sCategory string from ET_GetDataDriver. Errors are shown,
    ''' logged and returned as False.
    ''' </summary>
    Public Function ET_DeleteFC(ByVal sPath As String, ByVal sName As String, ByVal sCategory As String) As Boolean

        Dim pDSName As IDatasetName
        Dim pEnumDSName As IEnumDatasetName
        Dim pName As IName
        Dim pPropSet As New PropertySet
        Dim pWSName As IWorkspaceName
        Dim pWorkspace As IWorkspace = Nothing
        Dim pFWS As IFeatureWorkspaceManage

        Try
            ET_DeleteFC = False

            ' The "Database" connection property carries the folder or geodatabase path for all
            ' three factory types.
            pPropSet.SetProperty("Database", sPath)
            pWSName = New WorkspaceName
            pWSName.ConnectionProperties = pPropSet

            ' ## What kind of workspace is it - just SHAPES, FGDB or PERSONAL GDB ???
            Select Case sCategory
                ' Any category other than the three listed leaves the factory ProgID unset.
                Case "File System" : pWSName.WorkspaceFactoryProgID = "esriDataSourcesFile.ShapefileWorkspaceFactory"
                Case "FGDB" : pWSName.WorkspaceFactoryProgID = "esriDataSourcesGDB.FileGDBWorkspaceFactory"
                Case "Personal Database" : pWSName.WorkspaceFactoryProgID = "esriDataSourcesGDB.AccessWorkspaceFactory"
            End Select

            ' ## Open the workspace
            With pWSName
                ' The factory named by the ProgID opens the workspace from the same property set.
                pWorkspace = .WorkspaceFactory.Open(pPropSet, 0)
            End With

            ' ## Get all the datasets
            pEnumDSName = pWorkspace.DatasetNames(esriDatasetType.esriDTAny)
            ' All dataset types are listed, so a table or feature dataset with the given name is
            ' matched as well as a feature class.
            pDSName = pEnumDSName.Next

            pFWS = pWorkspace ' ## Workspace needs to have <IFeatureWorkspaceManage> - so it can be DELETED

            Do Until pDSName Is Nothing
                If pDSName.Name = sName Then
                    ' A dataset that the workspace reports as not deletable is left in place and
                    ' sets the result to False.
                    If pFWS.CanDelete(pDSName) Then
                        pFWS.DeleteByName(pDSName)
                        ET_DeleteFC = True
                    Else : ET_DeleteFC = False
                    End If
                End If

                pDSName = pEnumDSName.Next
            Loop

            ' The result after the loop comes from the last matching dataset, and stays False
            ' when no dataset matched.

        Catch ex As Exception
            Dim smsg As MsgBoxResult = MsgBox("ERROR Deleting the FC: " & sPath & "\" & sName & " " & ex.Message)
            ET_WriteLogEntry(Err.Description & ET_GetVerString, "ET_DeleteFC", False)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Checks a fuzzy tolerance string against a reference tolerance computed for the named layer's
    ''' feature class. It returns False only when the value exceeds 100000 times that reference.
    ''' Values under 1/100 or over 1000 times the reference return True with a warning in sMessage,
    ''' and an in-range value returns True with sMessage cleared.
    ''' </summary>
    Public Function validateFuzzy(ByRef sLayer As String, ByRef sFuzzy As String, ByRef sMessage As String) As Boolean

        Dim fuzzyVal As Double
        Dim pCheckVal As Double
        ' Records the stage reached so the error box can show where an exception happened.
        Dim lStep As Long

        Try
            lStep = 1

            Dim pFLayer As IFeatureLayer
            Dim pFC As IFeatureClass

            ' With an empty layer name no reference is computed and fuzzyVal stays 0, so any
            ' positive tolerance fails the units check, while 0 passes with no message.
            If sLayer = "" Then
            Else
                ' ET_getLayer and ET_CalcFuzzyToleranceFC2 supply the layer and its reference
                ' value; if ET_getLayer returns Nothing, the FeatureClass access throws into the
                ' catch at stage 1.
                pFLayer = ET_getLayer(sLayer)
                pFC = pFLayer.FeatureClass
                fuzzyVal = ET_CalcFuzzyToleranceFC2(pFC)
            End If

            lStep = 2
            If Len(sFuzzy) > 0 Then
                ' CDbl follows the current culture and throws on non-numeric text, which lands in
                ' the catch at stage 2.
                pCheckVal = CDbl(sFuzzy)
            Else : pCheckVal = 0
            End If

            lStep = 3
            ' Worked example with a reference of 0.001: a value above 100 returns False with the
            ' units question, below 0.00001 gives the too-small warning, above 1 gives the too-big
            ' warning, and 0.5 passes cleanly.
            If pCheckVal > (fuzzyVal * 100000) Then
                sMessage = ("Have you selected correct units for the Feature Class Coordinate system?")
                Return False
            End If

            lStep = 4
            If pCheckVal < fuzzyVal / 100 Then
                sMessage = ("The Fuzzy Tolerance is too small and may cause a failure of the tool operation.")
            Else
                If pCheckVal > fuzzyVal * 1000 Then
                    sMessage = ("The Fuzzy Tolerance is too big for the layer.")
                Else : sMessage = ""
                End If
            End If

            lStep = 5
            Return True

        Catch ex As Exception
            ' After the box the function ends without a Return, so any exception yields False with
            ' sMessage left as it was.
            Dim MB = MsgBox(Err.Description & " - " & "Error in validateXYvalues" & " - " & CStr(lStep))
        End Try

    End Function

    ''' <summary>
    ''' Runs a save dialog filtered to dBASE files and fills mFCstructure for a .dbf output in a
    ''' plain folder, following ChooseFeatureClassLocation but accepting only the "File System"
    ''' category. It refuses a name whose shapefile already exists in the folder, asks before
    ''' overwriting an existing .dbf, and returns the resulting validity.
    ''' </summary>
    Friend Function ChooseDbfTableLocation(ByRef mMessage As String, ByRef mFCstructure As FCdetails, Optional ByRef pForm As System.Windows.Forms.Form = Nothing) As Boolean
        Dim bRetVal As Boolean
        Dim mErrMessage As String
        Dim pApp As IApplication
        Dim pGxDialog As IGxDialog
        Dim pGxFilter As IGxObjectFilter

        Dim pGxParentObj As IGxObject = Nothing
        Dim pWorkspaceFactory As IWorkspaceFactory = Nothing
        Dim pFWorkspace As IFeatureWorkspace

        mErrMessage = "This name is already used by the another data set in the Map." & vbNewLine & "Try with overwrite?"
        Dim myButtons As Integer = MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation
        Dim myStyle As Integer = MsgBoxStyle.OkOnly
        Dim myTitle As String = "Write permission denied"

        pApp = m_App

        pGxDialog = New GxDialogClass
        pGxFilter = New GxFilterdBASEFilesClass

        Try

            pGxDialog.ObjectFilter = pGxFilter
            pGxDialog.Title = mMessage

            ' ## Due to problems with GxDialog Modality this hack is used.
            If (pForm Is Nothing) OrElse IsNothing(pForm.Controls) Then
                bRetVal = pGxDialog.DoModalSave(pApp.hWnd)
            Else : bRetVal = pGxDialog.DoModalSave(pForm.Handle.ToInt32)
            End If

            If bRetVal = True Then
                ' get the new shape file feature class by its name hopefully
                pGxParentObj = pGxDialog.FinalLocation
                ' ## Check if path is not a root folder
                mFCstructure.locationPath = pGxParentObj.FullName
                ' The trailing separator is dropped so the joins below add exactly one backslash.
                If Right(mFCstructure.locationPath, 1) = "\" Then mFCstructure.locationPath = Left(mFCstructure.locationPath, Len(mFCstructure.locationPath) - 1)

                mFCstructure.className = pGxDialog.Name
                mFCstructure.locationCategory = ET_GetDataDriver(mFCstructure.locationPath)
                ' ##########################################################
                ' ## Calculate parameters
                Select Case mFCstructure.locationCategory
                    Case "File System" ' ## SHAPEFILE
                        pWorkspaceFactory = New ShapefileWorkspaceFactory
                        pFWorkspace = pWorkspaceFactory.OpenFromFile(mFCstructure.locationPath, 0)

                        ' The .dbf extension is stripped case-sensitively so the base name can be
                        ' tested against a shapefile and validated.
                        If InStr(1, mFCstructure.className, ".dbf", CompareMethod.Binary) > 0 Then
                            mFCstructure.baseName = Replace(mFCstructure.className, ".dbf", "")
                        Else : mFCstructure.baseName = mFCstructure.className
                        End If

                        ' A shapefile keeps its attributes in a .dbf with the same base name, so
                        ' writing base.dbf beside base.shp would replace that table. This case
                        ' returns False without touching classValid.
                        If My.Computer.FileSystem.FileExists(mFCstructure.locationPath & "\" & mFCstructure.baseName & ".shp") Then
                            Dim myMsg As String = "The Feature Class already exists in the folder you've selected as an ArcGIS Shapefile." & vbNewLine & _
                                                    "If you want to export a compact CSV file it must be initiated from a table in the File Geodatabase or a Personal Geodatabase,"
                            MsgBox(myMsg, myStyle, myTitle)
                            Return False
                        Else
                            ' The folder was opened as a shapefile workspace so ET_ValidateFCName
                            ' can check the name there before .dbf is appended.
                            mFCstructure.baseName = ET_ValidateFCName(mFCstructure.baseName, pFWorkspace)

                            mFCstructure.className = mFCstructure.baseName & ".dbf"

                            mFCstructure.fullName = mFCstructure.locationPath & "\" & mFCstructure.className

                            ' Existence here means the .dbf file alone, unlike the shapefile
                            ' check, which accepts any component file.
                            mFCstructure.classExists = My.Computer.FileSystem.FileExists(mFCstructure.fullName)
                            mFCstructure.locationWritable = ET_IsFolderWriteble(mFCstructure.fullName)
                        End If
                    ' Geodatabases and every other category are rejected here.
                    Case Else
                        MsgBox("The specified class name and location is NOT recognized by ArcGIS Geodatabase.", MsgBoxStyle.Critical, myTitle)
                        mFCstructure.className = String.Empty
                        mFCstructure.classValid = False
                        Return False
                End Select
                ' ##########################################################
                Select Case mFCstructure.locationWritable
                    ' Same decision order as ChooseFeatureClassLocation: unwritable first, then
                    ' existing, then new; no map-layer check is made for tables.
                    Case False
                        Dim myAnswer As MsgBoxResult = MsgBox("ArcGIS does not have permission to write to the specified location." & vbNewLine & "Please choose another location for the output data.", MsgBoxStyle.Critical, myTitle)
                        mFCstructure.classValid = False
                    Case Else
                        ' ## Check if feature class already exists
                        If mFCstructure.classExists Then

                            Select Case mFCstructure.locationWritable
                                Case False
                                    Dim myAnswer As MsgBoxResult = MsgBox("ArcGIS does not have permission to write to the specified location." & vbNewLine & "Please choose another location for the output data.", MsgBoxStyle.Critical, myTitle)
                                    mFCstructure.classValid = False
                                Case Else
                                    ' Yes marks the table for replacement; any other answer clears
                                    ' the name and invalidates the choice.
                                    Dim myAnswer As MsgBoxResult = MsgBox(mErrMessage, CType(myButtons, MsgBoxStyle), myTitle)
                                    Select Case myAnswer
                                        Case MsgBoxResult.Yes
                                            mFCstructure.classReplace = True
                                            mFCstructure.classValid = True
                                        Case Else
                                            mFCstructure.className = String.Empty
                                            mFCstructure.classValid = False
                                    End Select
                            End Select

                        Else
                            mFCstructure.classValid = True
                        End If
                End Select
            Else
                mFCstructure.classValid = False
            End If

            ChooseDbfTableLocation = mFCstructure.classValid

        Catch ex As Exception
            mErrMessage = "GxDialog Exception: " & vbNewLine & Err.Description & ET_GetVerString()
            ' Failures are logged under the label ET_ValidateFCDialogFile and return False.
            ET_WriteLogEntry(mErrMessage, "ET_ValidateFCDialogFile", False)
            ChooseDbfTableLocation = False
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Asks for a text output file through a save dialog and returns its full path, or an empty
    ''' string when cancelled or on error. An existing file at that path is deleted before
    ''' returning, so the caller gets a path with no file behind it.
    ''' </summary>
    Public Function ET_CreateTextFile(ByVal sTitle As String, Optional ByRef pForm As System.Windows.Forms.Form = Nothing) As String

        Dim bRetVal As Boolean
        Dim pApp As IApplication
        Dim pGxDialog As IGxDialog
        Dim pGxFilter As IGxObjectFilter
        Dim my_GxParentObject As IGxObject = Nothing

        pApp = m_App

        pGxDialog = New GxDialogClass
        pGxFilter = New GxFilterTextFilesClass

        Try

            pGxDialog.ObjectFilter = pGxFilter

            pGxDialog.Title = sTitle


            ' The owner window is chosen as in the other save dialogs.
            If (pForm Is Nothing) OrElse IsNothing(pForm.Controls) Then
                bRetVal = pGxDialog.DoModalSave(pApp.hWnd)
            Else : bRetVal = pGxDialog.DoModalSave(pForm.Handle.ToInt32)
            End If

            If bRetVal = True Then

                Dim sGDBPath As String
                my_GxParentObject = pGxDialog.FinalLocation

                ' Names containing .txt, .dbf or .csv anywhere (case-sensitive) are kept as typed;
                ' anything else gets .txt appended, e.g. report in D:\out becomes
                ' D:\out\report.txt.
                If InStr(1, pGxDialog.Name, ".txt", CompareMethod.Binary) > 0 Or _
                   InStr(1, pGxDialog.Name, ".dbf", CompareMethod.Binary) > 0 Or _
                   InStr(1, pGxDialog.Name, ".csv", CompareMethod.Binary) > 0 Then

                    ' A location that already ends in a backslash, such as the drive root D:\, is
                    ' joined without adding another one.
                    If Right(my_GxParentObject.FullName, 1) = "\" Then
                        sGDBPath = my_GxParentObject.FullName & pGxDialog.Name
                    Else
                        sGDBPath = my_GxParentObject.FullName & "\" & pGxDialog.Name
                    End If

                Else

                    If Right(my_GxParentObject.FullName, 1) = "\" Then
                        sGDBPath = my_GxParentObject.FullName & pGxDialog.Name & ".txt"
                    Else
                        sGDBPath = my_GxParentObject.FullName & "\" & pGxDialog.Name & ".txt"
                    End If

                End If

                ' Dir returns the file name when the path exists, so a non-empty result means
                ' there is a file to remove first.
                If Len(Dir(sGDBPath)) > 0 Then
                    Kill(sGDBPath)
                End If

                Return sGDBPath


            Else
                Return String.Empty
            End If


        Catch ex As Exception
            ET_WriteLogEntry(Err.Description & ET_GetVerString, "ET_CreateTextFile", False)
            Return String.Empty
        Finally
        End Try

    End Function


    ''' <summary>
    ''' Runs a single-selection open dialog filtered to text files and returns the full path of the
    ''' chosen file, or an empty string when cancelled or on error.
    ''' </summary>
    Public Function ET_GetUserFileName(ByVal sTitle As String, Optional ByRef pForm As System.Windows.Forms.Form = Nothing) As String

        Dim bRetVal As Boolean
        Dim pApp As IApplication
        Dim pGxDialog As IGxDialog
        Dim pGxFilter As IGxObjectFilter
        Dim pName As IName
        Dim my_GxParentObject As IGxObject = Nothing
        Dim my_enumGx As IEnumGxObject = Nothing

        pApp = m_App

        pGxDialog = New GxDialogClass
        pGxFilter = New GxFilterTextFilesClass

        Try

            pGxDialog.ObjectFilter = pGxFilter
            pGxDialog.Title = sTitle
            pGxDialog.AllowMultiSelect = False

            If (pForm Is Nothing) OrElse IsNothing(pForm.Controls) Then
                bRetVal = pGxDialog.DoModalOpen(pApp.hWnd, my_enumGx)
            Else
                bRetVal = pGxDialog.DoModalOpen(pForm.Handle.ToInt32, my_enumGx)
            End If

            If bRetVal = True Then

                my_GxParentObject = pGxDialog.FinalLocation

                ' The selection comes from the enumerator filled by DoModalOpen; it is reset, and
                ' its first object replaces the FinalLocation value read just above.
                my_enumGx.Reset()

                my_GxParentObject = my_enumGx.Next

                pName = my_GxParentObject.InternalObjectName
                Dim myString As String = my_GxParentObject.FullName

                Return myString

            Else

                Return String.Empty

            End If

        Catch ex As Exception
            ET_WriteLogEntry(Err.Description & ET_GetVerString, "ET_GetUserFileName", False)
            Return String.Empty
        Finally
        End Try

    End Function


    ''' <summary>
    ''' Sorts a workspace path by its last four characters, upper-cased, against the geodatabase
    ''' extension constants; a path matching none of them counts as a plain folder. The returned
    ''' strings are the categories the other routines switch on.
    ''' </summary>
    Private Function ET_GetDataDriver(ByVal sPath As String) As String

        Dim sFirst As String
        Dim sLAst As String
        Dim bEntry As Boolean

        Try
            ' A trailing backslash marks a drive root such as D:\. It is logged and returned as
            ' "Database", which ChooseWorkspaceLocation rejects.
            If Right(sPath, 1) = "\" Then
                sFirst = "Root of a drive is selected as a workspace."
                sLAst = "ET_GetDataDriver(ByVal sPath As String)"
                bEntry = ET_WriteLogEntry(sFirst, sLAst, False)
                ET_GetDataDriver = "Database"
            Else
                ' The checks run in the order personal, file, then raster geodatabase, and the
                ' first match wins.
                If UCase(Right(sPath, 4)) = GDB_PDB_EXTENSION Then
                    ET_GetDataDriver = "Personal Database"
                Else
                    If UCase(Right(sPath, 4)) = GDB_FGDB_EXTENSION Then
                        ET_GetDataDriver = "FGDB"
                    Else
                        If UCase(Right(sPath, 4)) = GDB_RASTER_DATABASE_EXTENSION Then
                            ET_GetDataDriver = GDB_RASTER_DATABASE
                        Else
                            ' Any other ending, including a plain folder name, falls back to "File
                            ' System".
                            ET_GetDataDriver = "File System"
                        End If
                    End If
                End If

            End If

        Catch ex As Exception
            sLAst = "GxDialog Exception: " & vbNewLine & Err.Description & ET_GetVerString()
            sFirst = "ET_GetDataDriver(ByVal sPath As String)"
            ET_WriteLogEntry(sLAst, sFirst, False)
            ' Exceptions return "Database", the same value as a drive root.
            ET_GetDataDriver = "Database"

        Finally

        End Try

    End Function
End Module
