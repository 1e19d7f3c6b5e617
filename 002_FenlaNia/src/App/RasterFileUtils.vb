Imports FenlaNia
#Region "Imports"
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesFile
#End Region

Namespace Global.App
    Module RasterFileUtils

#Region "Raster functions"

        Public Function ETG_GetUserRasterName(ByVal sTitle As String, ByRef sPath As String, ByRef sName As String, _
                                        ByRef sFormat As String, ByRef bExists As Boolean, ByRef sMessage As String, _
                                        Optional pForm As Form = Nothing) As String
            'Purpose  : This function will get the user to select a potential new surface name, and check if it is valid.
            '           If it is then return the fully qualified name.
            '           If not then return as string value and an error message will be returned in the parameter SMessage.
            'Inputs   : Title for the work name form that pops-up
            'Outputs  : Valid surface name fully qualified if ok
            '         : Directory ,Format and Name. Also indicator if the RDS exists.
            Dim sTheName As String
            Dim sFullName As String
            Dim sWSType As String
            Dim sShortName As String
            'variables for getting the surface name
            Dim pWS As IFeatureWorkspace
            Dim pDlg As IGxDialog
            Dim pFilter As IGxObjectFilter
            Dim m_pFilter As IGxObjectFilter
            Dim pFilters As IGxObjectFilterCollection
            Dim bret As Boolean
            Dim pGxObj As IGxObject
            Dim bDel As Boolean
            Dim pRDS As IRasterDataset2
            Dim pApp As IApplication
            Try
                Dim sAccessDB As String = StringTable.sw(85903)
                Dim sFileGDB As String = StringTable.sw(85903)
                Dim sFCWS As String = StringTable.sw(85980)
                Dim sImageWS As String = StringTable.sw(86057)
                Dim sMapMsg As String
                Dim resp As MsgBoxResult
                Dim style As MsgBoxStyle
                Dim title As String
                sMapMsg = StringTable.sw(86134)
                style = MsgBoxStyle.YesNo
                title = StringTable.sw(214)
                pDlg = New GxDialogClass
                pFilter = New GxFilterRasterDatasetsClass
                pDlg = New GxDialogClass
                pDlg.ObjectFilter = pFilter
                Dim sFullRasName As String
                pApp = FenlaNia.ETHelperFunctions.m_App
                pDlg.Title = sTitle
                If pForm Is Nothing Then
                    ' The save dialog is owned by the given form when there is one, otherwise by
                    ' the application window.
                    bret = pDlg.DoModalSave(pApp.hWnd)
                Else
                    bret = pDlg.DoModalSave(pForm.Handle.ToInt32)
                End If
                If bret Then
                    pGxObj = pDlg.FinalLocation
                    sTheName = pDlg.Name
                    sFullName = pGxObj.FullName
                    sWSType = (pGxObj.ClassID).Value.ToString
                    Select Case sWSType
                        ' The dialog's final location is classified by its ClassID string. This
                        ' type and any unlisted type end at the Return String.Empty below, with a
                        ' message set.
                        Case sFCWS
                            sMessage = StringTable.sw(86268)
                        Case sAccessDB, sImageWS
                            Dim pWSF As IWorkspaceFactory
                            pWSF = New ShapefileWorkspaceFactoryClass
                            pWS = pWSF.OpenFromFile(sFullName, 0)
                            sFullRasName = sFullName & StringTable.sw(28253) & sTheName
                            ' The validator only ever sets bExists to True. If the name does not
                            ' exist, bExists keeps whatever value the caller passed in.
                            sMessage = ETG_IsValidRasterName(sFullRasName, sPath, sName, sFormat, bExists, True)
                            If sMessage = StringTable.sw(30084) Then
                                sShortName = sPath & StringTable.sw(28253) & sName
                                ' The returned name is rebuilt from the validator's sPath and
                                ' sName, which can differ from what the user typed when the
                                ' extension was rewritten.
                                Return sShortName
                            Else
                                If bExists = True Then
                                    'Check surface is not in the map already
                                    If ET_IsRasterInTheMap(sFullRasName) Then
                                        sFullRasName = ""
                                        sMessage = StringTable.sw(86329)
                                    Else
                                        resp = MsgBox(sMapMsg, style, title)
                                        Select Case resp
                                            Case MsgBoxResult.Yes
                                                ' Opens from sPath and sName as set by the
                                                ' validator, not from sFullRasName.
                                                pRDS = RasterHelpers.ETG_OpenRasterDataset(sPath, sName)
                                                If pRDS Is Nothing Then
                                                    sMessage = StringTable.sw(30255) & sFullRasName
                                                    sFullRasName = ""
                                                    Exit Select
                                                Else
                                                    bDel = ETG_DeleteTempRaster(pRDS)
                                                    If bDel = False Then
                                                        sMessage = StringTable.sw(30255) & sFullRasName
                                                        sFullRasName = ""
                                                        Exit Select
                                                    Else
                                                        ' After a successful delete the typed name is
                                                        ' returned and bExists is cleared, so the caller
                                                        ' goes on as if the raster were new.
                                                        sMessage = StringTable.sw(30084)
                                                        bExists = False
                                                        Exit Select
                                                    End If
                                                End If
                                            Case Else
                                                ' Declining the overwrite returns an empty name
                                                ' together with the success message, so callers must
                                                ' test the returned name, not sMessage.
                                                sMessage = StringTable.sw(30084)
                                                sFullRasName = ""
                                                Exit Select
                                        End Select
                                    End If

                                Else
                                    ' The name does not exist but failed validation; sMessage
                                    ' holds the reason.
                                    Return String.Empty
                                End If
                            End If
                            Return sFullRasName
                        Case Else
                            sMessage = StringTable.sw(86463)
                            sFullRasName = ""
                    End Select
                    Return String.Empty
                Else
                    Return String.Empty
                End If
            Catch
                ' Any exception returns an empty name and sets sMessage to the error description.
                sMessage = Err.Description
                Return String.Empty
            Finally
                pDlg = Nothing
                m_pFilter = Nothing
                pGxObj = Nothing
                pApp = Nothing
                pFilter = Nothing
                pFilters = Nothing
                pRDS = Nothing
            End Try
        End Function

        Public Function ETG_IsValidRasterName(ByVal sFullName As String, ByRef sPath As String, ByRef sName As String, _
                                        ByRef sFormat As String, ByRef bExists As Boolean, _
                                        Optional ByVal bWrite As Boolean = True) As String
            'Purpose  : This function will accept a fully qualified (including path) raster name.
            '           It will check its validity for name and format.
            '           If it is then return the fully qualified name.
            '           If invalid name then NO fully qualified name is returned, and an error message will returned in the SMessage parameter
            'Usage    : Need to know about a raster name, this tells you whether it exists or not.
            'Inputs   : Fully qualified raster name
            'Outputs  : Directory, Format and Name. Also indicator if the RDS exists.
            'Output   : a string which can be the invalid raster name error message or valid which is the Fully qualified name
            Dim i As Integer
            Dim sDirPath As String
            Dim sCandidateName As String
            Dim sExt As String
            Dim sTempOut As String = String.Empty
            Try
                'Check first part of hierarchy for the separator and validate the object before it
                i = InStr(sFullName, StringTable.sw(28253))
                ' Without the separator the name cannot be split into directory and name, so it is
                ' rejected before any splitting.
                If i = 0 Then
                    Return StringTable.sw(86510) & sFullName 'Return RDS invalid message with the full name as a string
                End If

                'Split apart the full name into the directory and the RDS name
                Dim sTempname As String
                Dim sRasterPath As String = sFullName
                ' Searching the reversed string finds the last separator. Take a one-character
                ' separator at position 8 of a 15-character name: InStr on the reversed text gives
                ' 8, Left takes 15 - 8 = 7 characters of directory, and Right below takes the last
                ' 7 characters as the name.
                Dim sTmpRev = StrReverse(sFullName)
                Dim iOcc As Integer
                iOcc = InStr(sTmpRev, StringTable.sw(28253))
                iOcc = Len(sFullName) - iOcc
                sDirPath = Left(sFullName, iOcc)
                'Check if proper workspace type
                If FileTypeResolver.ET_GetWSType(sDirPath) <> StringTable.sw(28438) Then
                    Return StringTable.sw(86565)
                End If
                iOcc = InStr(sTmpRev, StringTable.sw(28253)) - 1
                sTempname = Right(sFullName, iOcc)
                '*If the path exists
                Dim di As New System.IO.DirectoryInfo(sDirPath)
                ' A missing directory stops validation before the format checks, so sPath, sName
                ' and sFormat are left unchanged.
                If Not di.Exists = True Then  'directory does not exist so we are done
                    Return StringTable.sw(86650) & sDirPath & StringTable.sw(86665)
                End If

                'Check for proper filename format
                Dim sSplit() As String
                ' Split on sw(27863): no occurrence means no extension, one splits the name from
                ' its extension, and two or more (UBound 2 or more) reject the name.
                sSplit = Split(sTempname, StringTable.sw(27863))
                If UBound(sSplit) > 1 Then
                    Return StringTable.sw(86702) & sTempname 'Not valid RDS name due to filename format
                ElseIf UBound(sSplit) = 0 Then
                    sCandidateName = sTempname
                    sExt = ""
                Else
                    sCandidateName = sSplit(0)
                    sExt = sSplit(1)
                End If
                sExt = UCase(sExt)

                If sExt = "" Then
                    sFormat = StringTable.sw(85894)
                    ' The length and sw(34953) checks apply only to names with no extension.
                    If Len(sCandidateName) > 13 Then
                        Return StringTable.sw(86749) & sTempname
                    End If
                    If InStr(sCandidateName, StringTable.sw(34953)) > 0 Then
                        Return StringTable.sw(86828) & sTempname
                    End If
                ElseIf sExt = StringTable.sw(86887) Then
                    sFormat = StringTable.sw(30896)
                ElseIf sExt = StringTable.sw(86894) Then
                    sFormat = StringTable.sw(85885)
                Else
                    ' An unrecognised extension is not rejected. The name is rebuilt with the
                    ' sw(86954) extension in the sw(30896) format, and the existence check runs on
                    ' that rebuilt path. Because sTempOut is now non-empty, the caller gets this
                    ' message instead of the success string, while sPath and sName still describe
                    ' the rebuilt name.
                    sTempOut = StringTable.sw(86901) & sExt
                    sFormat = StringTable.sw(30896)
                    sTempname = sCandidateName & StringTable.sw(86954)
                    sPath = sDirPath
                    sRasterPath = sPath & StringTable.sw(28253) & sTempname
                End If

                If ETG_DoesRasterExist(sRasterPath, sFormat) = True Then
                    bExists = True
                    If bWrite = True Then
                        ' When bWrite is True this replaces any unrecognised-extension message, so
                        ' an existing rebuilt name reports only that it exists.
                        sTempOut = StringTable.sw(30089) 'Exists -Enter new surface name
                    End If
                End If
                ' sPath and sName are set on every route that reaches here, including when a
                ' message is returned. The earlier Returns leave them as the caller passed them.
                sPath = sDirPath
                sName = sTempname
                If Len(sTempOut) = 0 Then
                    Return StringTable.sw(30084)
                End If
                Return sTempOut
            Catch
                Return StringTable.sw(86963)
            End Try

        End Function

        Public Function ETG_GetTempRasterName(sOutputType As String, sReserved As String) As String
            'Description: This function, given a RDS format (and user reserved name) will return a temp name.
            'Input: Format (Grid, Image,RASTER) and the reserved surface name.
            'Return: valid temp name
            Dim lRetVal As Boolean
            Dim lCount As Long
            Dim sCandidateName As String
            Dim sTempWksp As String
            Dim sTempString As String
            Dim sFullName As String = String.Empty
            Try
                ' Only the sw(30896) format is handled; any other format returns an empty string.
                If sOutputType = StringTable.sw(30896) Then
                    sTempWksp = LicenseChecks.cc()
                    sTempString = StringTable.sw(87038)
                    lRetVal = True
                    lCount = 0
                    sCandidateName = sTempString & lCount & StringTable.sw(86954)
                    ' The loop runs at least once and counts from 1, so the name built with 0 is
                    ' never returned. It stops at the first candidate that differs from the
                    ' reserved name, compared ignoring case, and for which no raster files exist
                    ' under sTempWksp. Only the file name is returned, not the workspace path.
                    Do While lRetVal = True
                        lCount = lCount + 1
                        sCandidateName = sTempString & lCount & StringTable.sw(86954)
                        sFullName = sTempWksp & StringTable.sw(28253) & sCandidateName
                        If UCase(sCandidateName) = UCase(sReserved) Then
                            lRetVal = True
                        Else
                            lRetVal = ETG_DoesRasterExist(sFullName, StringTable.sw(30896))
                        End If
                    Loop
                    Return sCandidateName
                Else
                    Return String.Empty
                End If
            Catch
                Dim sMessage, sFunctionName As String
                Dim bShowmsg As Boolean
                sMessage = StringTable.sw(87055)
                sFunctionName = StringTable.sw(87102)
                bShowmsg = False
                ' Failures are logged without showing a message, and the empty string is returned.
                LogFile.ET_WriteLogEntry(sMessage, sFunctionName, bShowmsg)
                Return String.Empty
            End Try
        End Function

        Public Function ETG_GetCalcRasterName(sOutputType As String, sReserved As String) As String
            'Description: This function, given a RDS format (and user reserved name) will return a temp name.
            'Input: Format (Grid, Image,RASTER) and the reserved surface name.
            'Comments: The difference between this function and the "TempRasterName" function is that this one creates rasters that will NOT be deleted automatically on cancel
            'Return: valid temp name
            Dim lRetVal As Boolean
            Dim lCount As Long
            Dim sCandidateName As String
            Dim sTempWksp As String
            Dim sTempString As String
            Dim sFullName As String = String.Empty
            Try
                If sOutputType = StringTable.sw(30896) Then
                    sTempWksp = LicenseChecks.cc()
                    sTempString = StringTable.sw(87145)
                    lRetVal = True
                    lCount = 0
                    sCandidateName = sTempString & lCount & StringTable.sw(86954)
                    ' Same search as ETG_GetTempRasterName; only the prefix and the logged
                    ' function name differ.
                    Do While lRetVal = True
                        lCount = lCount + 1
                        sCandidateName = sTempString & lCount & StringTable.sw(86954)
                        sFullName = sTempWksp & StringTable.sw(28253) & sCandidateName
                        If UCase(sCandidateName) = UCase(sReserved) Then   'make sure not to use the same name as the others (avoid Tin path name conflicts)
                            lRetVal = True
                        Else
                            lRetVal = ETG_DoesRasterExist(sFullName, StringTable.sw(30896))
                        End If
                    Loop
                    Return sCandidateName
                Else
                    Return String.Empty
                End If
            Catch
                Dim sMessage, sFunctionName As String
                Dim bShowmsg As Boolean
                sMessage = StringTable.sw(87055)
                sFunctionName = StringTable.sw(87174)
                bShowmsg = False
                LogFile.ET_WriteLogEntry(sMessage, sFunctionName, bShowmsg)
                Return String.Empty
            End Try
        End Function

        Public Function ETG_DoesRasterExist(pPath As String, sOutputType As String) As Boolean

            'Purpose: This function does the first level checks regarding the existence or not of Rasters
            'Prereq : Name and location of an Existing Geodatabase and one of the "Workspace" types.
            'Output : The result of the check as a Boolean.
            Try
                Dim sTemp As String
                If sOutputType = StringTable.sw(30896) Then
                    '*This section of code deals with Single File Raster datasets
                    '*Strip the extension from the file name and see if the files exist
                    If InStr(1, pPath, StringTable.sw(86954)) > 0 Then
                        sTemp = Left(pPath, InStr(1, pPath, StringTable.sw(86954)) - 1)
                    Else
                        sTemp = pPath
                    End If
                    ' Any one of the four sibling files is enough to count the raster as present.
                    ' The name is cut at the first sw(86954) found, so anything after it is
                    ' ignored.
                    If My.Computer.FileSystem.FileExists(sTemp & StringTable.sw(86954)) = True Or _
                        My.Computer.FileSystem.FileExists(sTemp & StringTable.sw(87217)) = True Or _
                        My.Computer.FileSystem.FileExists(sTemp & StringTable.sw(87226)) = True Or _
                        My.Computer.FileSystem.FileExists(sTemp & StringTable.sw(87235)) = True Then
                        Return True
                    Else
                        Return False
                    End If
                ElseIf sOutputType = StringTable.sw(85885) Then
                    '*This section of code deals with a Single Grid Dataset
                    If InStr(1, pPath, StringTable.sw(69698)) > 0 Then
                        sTemp = Left(pPath, InStr(1, pPath, StringTable.sw(69698)) - 1)
                    Else
                        sTemp = pPath
                    End If
                    If My.Computer.FileSystem.FileExists(sTemp & StringTable.sw(69698)) = True Or _
                        My.Computer.FileSystem.FileExists(sTemp & StringTable.sw(87217)) = True Or _
                        My.Computer.FileSystem.FileExists(sTemp & StringTable.sw(87244)) = True Or _
                        My.Computer.FileSystem.FileExists(sTemp & StringTable.sw(87235)) = True Then
                        Return True
                    Else
                        Return False
                    End If
                ElseIf sOutputType = StringTable.sw(85894) Then
                    ' For this format, existence means a directory at pPath, with no extension
                    ' handling.
                    If My.Computer.FileSystem.DirectoryExists(pPath) Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    ' Unknown formats, and any exception below, report True, so callers treat the
                    ' name as taken rather than free.
                    Return True
                End If

            Catch
                Dim sMessage, sFunctionName As String
                sMessage = Err.Description & SpatialFunctions.ET_GetVerString()
                sFunctionName = StringTable.sw(87253)
                LogFile.ET_WriteLogEntry(sMessage, sFunctionName, False)
                Return True
            End Try
        End Function

        Public Function ETG_DeleteTempRaster(ByVal pRDS As IRasterDataset) As Boolean
            'This sub-routine provides a generic way to delete an RDS
            Dim pdsRDS As IDataset
            Try
                If pRDS Is Nothing Then
                    Return False
                End If
                pdsRDS = pRDS
                ' Datasets that cannot be deleted return False without an exception. Exceptions
                ' are logged and also return False.
                If pdsRDS.CanDelete Then
                    pdsRDS.Delete()
                    Return True
                Else
                    Return False
                End If
            Catch
                Dim sMessage, sFunctionName As String
                sMessage = Err.Description & SpatialFunctions.ET_GetVerString()
                sFunctionName = StringTable.sw(87292)
                LogFile.ET_WriteLogEntry(sMessage, sFunctionName, False)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Tells whether any raster layer in the focus map points at pPath.
        ''' </summary>
        Public Function ET_IsRasterInTheMap(pPath As String) As Boolean
            Dim lRetVal As Boolean
            Dim lCount As Integer
            Dim pDSet As IDataset
            Dim pLayer As ILayer
            Dim pRasterLayer As IRasterLayer
            Dim pMap As IMap
            Dim pWksp As IWorkspace
            Dim pMxDoc As IMxDocument = Nothing
            Try
                '*reference the map for surface layer
                Dim pApp As IApplication
                Dim RasterPath As String
                pApp = FenlaNia.ETHelperFunctions.m_App
                pMxDoc = pApp.Document
                pMap = pMxDoc.FocusMap()
                '*check for empty map
                If pMap.LayerCount = 0 Then
                    Return False
                End If
                lRetVal = False
                For lCount = 0 To pMap.LayerCount - 1
                    pLayer = pMap.Layer(lCount)
                    ' Non-raster layers, including group layers, are skipped without looking
                    ' inside them, so rasters inside a group layer are not found.
                    pRasterLayer = TryCast(pLayer, IRasterLayer)
                    If pRasterLayer Is Nothing Then GoTo NextLayer
                    pDSet = pLayer
                    pWksp = pDSet.Workspace
                    ' The workspace path and browse name are joined with no separator, so pPath
                    ' only matches in that same joined form. The comparison ignores case.
                    RasterPath = pWksp.PathName & pDSet.BrowseName
                    If UCase(pPath) = UCase(RasterPath) Then
                        lRetVal = True
                        Exit For
                    End If
NextLayer:
                Next

                Return lRetVal
            Catch
                Dim sMsg As String = Err.Description & SpatialFunctions.ET_GetVerString()
                Dim sFuncName As String = StringTable.sw(87333)
                LogFile.ET_WriteLogEntry(sMsg, sFuncName, False)
                ' Errors are logged and reported as not in the map.
                Return False
            Finally
                SpatialFunctions.ETReleaseObject(pMxDoc)
                pDSet = Nothing
                pWksp = Nothing
                pMap = Nothing
                pLayer = Nothing
            End Try

        End Function

        Public Function ETG_ChangeRasterFormat(ByVal sFullName As String, ByVal sFormat As String) As String
            'Purpose:   Will switch raster format to an alternative format
            'Prereq: sFormat is IMAGINE, GRID or RASTER
            'Inputs: Raster fully qualified directory/Name and desired format
            'Outputs: Raster fully qualified directory/Name in correct format
            Dim i As Integer
            Try
                'no format to start with so get out
                If Len(sFullName) < 1 Then
                    Return sFullName
                End If
                'get directory and name part of full name
                Dim sDirPath As String
                Dim sTempname As String
                Dim sTmpRev = StrReverse(sFullName)
                Dim iOcc As Integer
                iOcc = InStr(sTmpRev, StringTable.sw(28253))
                iOcc = Len(sFullName) - iOcc
                sDirPath = Left(sFullName, iOcc)
                ' With no separator in sFullName this length is -1, Right raises an error, and the
                ' Catch returns the input unchanged.
                iOcc = InStr(sTmpRev, StringTable.sw(28253)) - 1
                sTempname = Right(sFullName, iOcc)
                'Check for proper filename format
                Dim sSplit() As String
                Dim sCandidateName As String
                Dim sTempOut As String = String.Empty
                Dim sNameOnly As String
                sSplit = Split(sTempname, StringTable.sw(27863))
                ' Here the caller receives a message in place of a name.
                If UBound(sSplit) > 1 Then
                    Return StringTable.sw(86702) & sTempname 'Not valid RDS name due to filename format
                ElseIf UBound(sSplit) = 0 Then
                    sCandidateName = sTempname
                    sTempOut = ""
                Else
                    sCandidateName = sSplit(0)
                    sTempOut = sSplit(1)
                End If
                'get raster file only name
                If sFormat = StringTable.sw(30896) Then
                    sTempOut = StringTable.sw(86954)
                    sNameOnly = sCandidateName & sTempOut
                ElseIf sFormat = StringTable.sw(85894) Then
                    sNameOnly = sCandidateName
                ElseIf sFormat = StringTable.sw(85885) Then
                    sTempOut = StringTable.sw(69698)
                    sNameOnly = sCandidateName & sTempOut
                Else
                    ' An unknown format returns the input unchanged.
                    Return sFullName
                End If
                'combine file directory & name to make full name and return
                Dim sTmpName As String
                sTmpName = sDirPath & StringTable.sw(28253) & sNameOnly
                Return sTmpName
            Catch
                Return sFullName
            End Try
        End Function

        Public Sub ET_AddRasterLayerToMap(ByVal sName As String, _
                                            ByVal pRDS As IRasterDataset2, _
                                            ByVal pMap As IMap)
            'Purpose:   This Subroutine will add the raster to the map
            'Prereq:    Pass map document and doesn't matter what the geometry is
            'Output:    Adds raster to current map
            Dim pActiveView As IActiveView
            Dim pRaster As IRaster
            Dim pRL As IRasterLayer
            Try
                '*Create instances and set object references for objects
                pActiveView = pMap
                pRL = New RasterLayer
                pRL.CreateFromDataset(pRDS)
                ' The layer's display name is sName, whatever the dataset itself is called.
                pRL.Name = sName
                '* add Raster Layer to the map
                pMap.AddLayer(pRL)
                'Refresh the display
                pActiveView.Refresh()
                Exit Sub
            Catch
                ' Errors are logged only; the caller is not told the layer was not added.
                Dim sMessage, sFunctionName As String
                sMessage = Err.Description & SpatialFunctions.ET_GetVerString()
                sFunctionName = StringTable.sw(87372)
                LogFile.ET_WriteLogEntry(sMessage, sFunctionName, False)
                Exit Sub
            Finally
                pRaster = Nothing
                pActiveView = Nothing
                pRL = Nothing
            End Try
        End Sub

#End Region

    End Module
End Namespace
