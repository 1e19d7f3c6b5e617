' Shared helpers for an ArcMap extension: naming geometry types, comparing spatial references,
' turning a dataset extent into a fuzzy tolerance, converting area units, filtering text-box
' keystrokes, running attribute and spatial queries, building version text and copying registry
' settings. The ArcMap application comes from ETHelperFunctions.m_App, and layers are resolved by
' name through LayerFinder.ET_getLayer. Most error paths write Err.Description plus the text from
' ET_GetVerString to LogFile.ET_WriteLogEntry, each with its own message key, and then return a
' neutral value such as 0, Nothing, False or an empty string. ET_CalcFuzzyTolerance calls
' ET_CompareGCS to decide whether to project, and COM references are dropped through
' ETReleaseObject or by setting them to Nothing in Finally blocks.
Imports FenlaNia
Imports System.Globalization
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Namespace Global.App
Partial Module SpatialFunctions
    ''' <summary>
    ''' Gives back fixed values: the return value is the extension version and the ByRef argument
    ''' receives the ArcGIS version the extension targets; ET_GetVerString reads both.
    ''' </summary>
    Public Function ET_GetETSVersion(ByRef sArcGIS As String) As String
        Dim sSVersion As String = "3.0.0.0"
        sArcGIS = "3.1"
        Return sSVersion
    End Function
    ''' <summary>
    ''' Maps the feature class geometry type to a lower-case word; multipatch and other types give
    ''' "NULL", and a failure such as a Nothing argument gives an empty string.
    ''' </summary>
    Public Function ET_GetShapeType(ByRef pInFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass) As String
        '-- vraci sc.ET_GetShapeType stringu
        Try
            Dim sGeom As String

            Select Case pInFeatureClass.ShapeType
                Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryMultipoint
                    sGeom = "multipoint"
                    Exit Select
                Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint
                    sGeom = "point"
                    Exit Select
                Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon
                    sGeom = "polygon"
                    Exit Select
                Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline
                    sGeom = "line"
                    Exit Select
                Case Else
                    sGeom = "NULL"
            End Select

            Return sGeom
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Asks a FieldChecker bound to the target workspace whether the name is valid for that
    ''' workspace, for example the length limit of a shapefile name.
    ''' </summary>
    Public Function ET_ValidateFCName(ByRef sName As String, ByRef pFWS As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace) As String
        ' Validace na 10 znaku u shapefile 
        Try
            Dim o As Integer
            Dim vRetName As String = String.Empty
            Dim pFCC As New ESRI.ArcGIS.Geodatabase.FieldChecker
            pFCC.ValidateWorkspace = pFWS
            ' ValidateTableName writes a corrected name into vRetName and returns a value above
            ' zero when it had to change anything; otherwise the input name is kept.
            o = pFCC.ValidateTableName(sName, vRetName)
            If o > 0 Then
                Return vRetName
            Else
                Return sName
            End If
        Catch ex As Exception
            ' On failure the error is logged and an empty string is returned, so callers must
            ' treat "" as "no usable name".
            LogFile.ET_WriteLogEntry(Err.Description + ET_GetVerString(), "ETS_ModError_ETModule_44", False)
            Return String.Empty
        End Try
    End Function
    Public Function ET_GetVerString() As String
        Dim sETSVer As String = String.Empty
        Try
            ' sETSVer is filled through the ByRef parameter, so it holds the targeted ArcGIS
            ' version only after this call.
            Dim sVT As String = ET_GetETSVersion(sETSVer)
            Dim sVA As String = ET_GetArcGISVersion()
            ' A missing or blank registry value is shown as "???", while any exception makes the
            ' whole result "??".
            If Len(Trim(sVA)) = 0 Then sVA = "???"
            Dim sVS As String
            sVS = "  ETS Version: " & sVT & " (ArcGIS: " & sETSVer & ")"
            sVS = sVS & vbNewLine & "  ArcGIS Version: " & sVA & "."
            Return sVS
        Catch ex As Exception
            Return "??"
        End Try
    End Function
    ''' <summary>
    ''' Reads the RealVersion value under HKLM\SOFTWARE\ESRI\ArcGIS, passing ETS_DEFAULTPROFILE as
    ''' the value to fall back to.
    ''' </summary>
    Public Function ET_GetArcGISVersion() As String
        '-- vraci verzi ArcGISu z registry
        Dim sVer As String = RegistryConfig.bGetRegValue(FenlaNia.EsriConst.HKEY_LOCAL_MACHINE, "SOFTWARE\ESRI\ArcGIS", "RealVersion", FenlaNia.EsriConst.ETS_DEFAULTPROFILE)
        Return sVer
    End Function
    ''' <summary>
    ''' Returns the upper-cased name of the coordinate unit, so a projected system in metres gives
    ''' e.g. "METER" and a geographic one gives its angular unit.
    ''' </summary>
    Public Function ET_GetCoordUnits(ByVal inSref As ESRI.ArcGIS.Geometry.ISpatialReference) As String
        Dim pGeoCS As ESRI.ArcGIS.Geometry.IGeographicCoordinateSystem
        Dim pPrjCS As ESRI.ArcGIS.Geometry.IProjectedCoordinateSystem
        Dim pLnUnit As ESRI.ArcGIS.Geometry.IUnit
        Try
            ' A Nothing reference is treated as geographic and reported as degrees.
            If inSref Is Nothing Then Return "DEG"
            If TypeOf inSref Is ESRI.ArcGIS.Geometry.IProjectedCoordinateSystem Then
                pPrjCS = inSref
                pLnUnit = pPrjCS.CoordinateUnit
            Else
                ' Anything that is not projected is cast to a geographic system; a reference that
                ' is neither, such as an unknown coordinate system, fails the cast and ends in the
                ' Catch, which also returns "DEG".
                pGeoCS = inSref
                pLnUnit = pGeoCS.CoordinateUnit
            End If
            Return UCase(pLnUnit.Name)
        Catch ex As Exception
            Return "DEG"
        Finally
            pGeoCS = Nothing
            pPrjCS = Nothing
            pLnUnit = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Derives a fuzzy tolerance for a layer named in the focus map from the size of its extent,
    ''' expressed in map units when the datums differ; 0 means the layer is empty, has a negative
    ''' extent size or caused an error.
    ''' </summary>
    Public Function ET_CalcFuzzyTolerance(ByVal sLayerName As String) As Double
        Dim dTolerance As Double
        Dim dWidh As Double, dHeight As Double
        Dim pFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pGDS As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim featCount As Long
        Dim pFL As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim pLayerSR As ESRI.ArcGIS.Geometry.ISpatialReference
        Dim pEnv As ESRI.ArcGIS.Geometry.IEnvelope
        Dim pEnv2 As ESRI.ArcGIS.Geometry.IEnvelope
        Dim pGeom As ESRI.ArcGIS.Geometry.IGeometry
        Dim pMapSR As ESRI.ArcGIS.Geometry.ISpatialReference
        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        Dim pApp As ESRI.ArcGIS.Framework.IApplication
        ' The map is read before the Try, so a missing application or document raises out of this
        ' method instead of returning 0.
        pApp = FenlaNia.ETHelperFunctions.m_App
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap

        Try
            ' A layer name that is not found makes the next line fail, which the Catch turns into
            ' a logged 0.
            pFL = LayerFinder.ET_getLayer(sLayerName)
            pFClass = pFL.FeatureClass
            pGDS = pFClass
            pLayerSR = pGDS.SpatialReference
            ' zjistit pocet prvku
            featCount = pFClass.FeatureCount(Nothing)

            ' An empty feature class gets no tolerance at all, rather than the tiny default used
            ' for an empty extent.
            If featCount = 0 Then
                ET_CalcFuzzyTolerance = 0
                Exit Function
            End If

            ' ziskat envelope
            pEnv = pGDS.Extent
            pEnv.SpatialReference = pLayerSR
            ' pEnv2 is the same envelope object as pEnv, so projecting it also changes pEnv.
            pEnv2 = pEnv
            If Not pEnv.IsEmpty Then
                ' projekt na mapovy sref
                If Not ET_CompareSrefWithMapSref(pLayerSR) Then
                    ' Projection into the map spatial reference happens only when
                    ' ET_CompareSrefWithMapSref returns False and ET_CompareGCS also reports
                    ' different datums; with the same datum the width and height stay in layer
                    ' units.
                    If Not ET_CompareGCS(pLayerSR, pMap.SpatialReference) Then
                        pMapSR = pMap.SpatialReference
                        pEnv2.Project(pMapSR)
                    End If
                End If
                dWidh = pEnv2.Width
                dHeight = pEnv2.Height

                ' Only negative sizes are rejected; a zero width still gives a tolerance, e.g.
                ' width 0 and height 2000 give 2000 / 2000000 = 0.001. The tolerance is the mean
                ' of width and height divided by one million, e.g. 1000 by 3000 gives 4000 /
                ' 2000000 = 0.002.
                If dWidh < 0 Or dHeight < 0 Then
                    ET_CalcFuzzyTolerance = 0
                    Exit Function
                End If
                ' vypocitat aproximace
                dTolerance = (dWidh + dHeight) / 2000000
            Else
                ' An extent that exists but is empty gets a fixed tolerance of 1e-9.
                dTolerance = 0.000000001
            End If
            ET_CalcFuzzyTolerance = dTolerance
        Catch ex As Exception
            LogFile.ET_WriteLogEntry(Err.Description + ET_GetVerString(), "ETS_ModError_ETModule_43", False)
            Return 0
        Finally
            ' Both COM objects obtained from the application are released on every path, including
            ' the early returns.
            ETReleaseObject(pMxDoc)
            ETReleaseObject(pMap)
        End Try
    End Function
    ''' <summary>
    ''' Same tolerance as ET_CalcFuzzyTolerance, but for a feature class passed in directly, always
    ''' in its own units with no projection.
    ''' </summary>
    Public Function ET_CalcFuzzyToleranceFC2(ByVal inFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass) As Double
        Dim dTolerance As Double
        Dim dWidh As Double, dHeight As Double
        Dim pGDS As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim featCount As Long
        Dim pLayerSR As ESRI.ArcGIS.Geometry.ISpatialReference
        Dim pEnv As ESRI.ArcGIS.Geometry.IEnvelope
        Dim pEnv2 As ESRI.ArcGIS.Geometry.IEnvelope

        Try
            pGDS = inFeatureClass
            pLayerSR = pGDS.SpatialReference
            ' zjistit pocet prvku
            featCount = inFeatureClass.FeatureCount(Nothing)

            If featCount = 0 Then
                ET_CalcFuzzyToleranceFC2 = 0
                Exit Function
            End If

            ' ziskat envelope
            pEnv = pGDS.Extent
            pEnv.SpatialReference = pLayerSR
            pEnv2 = pEnv
            If Not pEnv.IsEmpty Then
                dWidh = pEnv2.Width
                dHeight = pEnv2.Height

                ' Unlike the layer version, a zero width or height also returns 0, so a set of
                ' points lying on one horizontal line gets no tolerance.
                If dWidh <= 0 Or dHeight <= 0 Then
                    ET_CalcFuzzyToleranceFC2 = 0
                    Exit Function
                End If
                ' vypocitat aproximace
                dTolerance = (dWidh + dHeight) / 2000000
            Else
                dTolerance = 0.000000001
            End If
            ET_CalcFuzzyToleranceFC2 = dTolerance
        Catch ex As Exception
            LogFile.ET_WriteLogEntry(Err.Description + ET_GetVerString(), "ETS_ModError_ETModule_160", False)
            Return 0
        Finally
            ' Only local references are cleared; the caller keeps ownership of inFeatureClass.
            pEnv = Nothing
            pEnv2 = Nothing
            pLayerSR = Nothing
            pGDS = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Reports whether two spatial references share a datum: False when either is Nothing, True
    ''' when either is an unknown coordinate system, otherwise a comparison of datum factory codes.
    ''' </summary>
    Public Function ET_CompareGCS(ByVal pSref1 As ESRI.ArcGIS.Geometry.ISpatialReference, ByVal pSref2 As ESRI.ArcGIS.Geometry.ISpatialReference) As Boolean
        'Porovna datumy jestli jsou shodne. Jestli jsou oba shodne
        Dim pPrjCS As ESRI.ArcGIS.Geometry.IProjectedCoordinateSystem, pGeoCS As ESRI.ArcGIS.Geometry.IGeographicCoordinateSystem
        Try
            Dim dDt1 As Long, dDt2 As Long
            If pSref1 Is Nothing Or pSref2 Is Nothing Then
                Return False
            ElseIf TypeOf pSref1 Is ESRI.ArcGIS.Geometry.IUnknownCoordinateSystem Or TypeOf pSref2 Is ESRI.ArcGIS.Geometry.IUnknownCoordinateSystem Then
                Return True
            ElseIf (TypeOf pSref1 Is ESRI.ArcGIS.Geometry.IUnknownCoordinateSystem) And (TypeOf pSref2 Is ESRI.ArcGIS.Geometry.IUnknownCoordinateSystem) Then
                Return True
            End If

            ' For a projected system the datum comes from its underlying geographic system, so WGS
            ' 1984 geographic and a UTM zone based on it compare as equal; a type that is neither
            ' keeps the datum code at 0.
            Dim sGCS2 As String, sGCS1 As String

            'pocatecni datum
            If TypeOf pSref2 Is ESRI.ArcGIS.Geometry.IGeographicCoordinateSystem Then
                pGeoCS = pSref2
                dDt2 = pGeoCS.Datum.FactoryCode
                sGCS2 = pGeoCS.Name
            Else
                If TypeOf pSref2 Is ESRI.ArcGIS.Geometry.IProjectedCoordinateSystem Then
                    pPrjCS = pSref2
                    sGCS2 = pPrjCS.GeographicCoordinateSystem.Name
                    dDt2 = pPrjCS.GeographicCoordinateSystem.Datum.FactoryCode
                End If
            End If
            If TypeOf pSref1 Is ESRI.ArcGIS.Geometry.IGeographicCoordinateSystem Then
                pGeoCS = pSref1
                dDt1 = pGeoCS.Datum.FactoryCode
                sGCS1 = pGeoCS.Name
            Else
                If TypeOf pSref1 Is ESRI.ArcGIS.Geometry.IProjectedCoordinateSystem Then
                    pPrjCS = pSref1
                    sGCS1 = pPrjCS.GeographicCoordinateSystem.Name
                    dDt1 = pPrjCS.GeographicCoordinateSystem.Datum.FactoryCode
                End If
            End If
            ' Porovnavat podle jmena ci podle factory codu, vse je jinak
            If dDt1 <> dDt2 Then Return False
            ' Reached only when both datum factory codes are equal; any exception while reading
            ' them gives False.
            Return True
        Catch
            Return False
        Finally
            pGeoCS = Nothing
            pPrjCS = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Shows the modal spatial reference dialog with the given XY, Z and M pages and returns the
    ''' user's result, or Nothing when the dialog fails.
    ''' </summary>
    Public Function ET_GetUserSRef(ByVal pInSref As ESRI.ArcGIS.Geometry.ISpatialReference, ByVal bXY As Boolean, ByVal bZ As Boolean, ByVal bM As Boolean, ByVal hParent As Integer) As ESRI.ArcGIS.Geometry.ISpatialReference
        Dim pSRefDlg As ESRI.ArcGIS.CatalogUI.ISpatialReferenceDialog2
        Dim pOutSR As ESRI.ArcGIS.Geometry.ISpatialReference
        Try
            ' The dialog needs something to edit, so a missing input starts as an unknown
            ' coordinate system.
            If pInSref Is Nothing Then pInSref = New ESRI.ArcGIS.Geometry.UnknownCoordinateSystem

            pSRefDlg = New ESRI.ArcGIS.CatalogUI.SpatialReferenceDialog
            pOutSR = pSRefDlg.DoModalEdit(pInSref, bXY, bZ, bM, False, True, True, True, hParent)
            ' The return value is fixed before the Finally block runs, so clearing pOutSR there
            ' does not affect what the caller receives.
            Return pOutSR
        Catch ex As Exception
            Return Nothing
        Finally
            pSRefDlg = Nothing
            pOutSR = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Keystroke filter for whole numbers: returns True when the key should be rejected and False
    ''' when it is acceptable.
    ''' </summary>
    Public Function ET_CheckInteger(ByRef tBox As System.Windows.Forms.TextBox, ByVal ch As Char) As Boolean
        Dim pNumDecSep As System.Globalization.CultureInfo
        Dim sDispName As String
        Dim chDecSep As Char

        pNumDecSep = System.Globalization.CultureInfo.CurrentCulture

        sDispName = pNumDecSep.DisplayName    'name of culture (i.e. English (United Kingdom))
        chDecSep = pNumDecSep.NumberFormat.CurrencyDecimalSeparator.Chars(0) 'Decimal Separator (i.e. ,)

        ' A digit is tested by appending it to the current text, not by inserting it at the caret:
        ' "12" plus "3" gives "123", which is numeric, so the result is False.
        If IsNumeric(ch) And ch <> Chr(0) Then
            Return Not IsNumeric(tBox.Text & ch)
        ElseIf Char.IsControl(ch) Then
            ' Control keys such as Backspace are let through; any other character, including a
            ' sign or separator, returns True.
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Returns True for the characters ! % &amp; / ( ) and both quote marks, and for any character
    ''' that is blank after trimming, such as a space; every other character gives False.
    ''' </summary>
    Public Function ET_CheckFieldName(ByRef tBox As System.Windows.Forms.TextBox, ByVal ch As Char) As Boolean
        Dim sCDisp As String
        sCDisp = "!%&/()" + Chr(34) + Chr(39)

        If InStr(sCDisp, ch) > 0 Or Len(Trim(ch)) = 0 Then
            Return True
        ElseIf Char.IsControl(ch) Then
            Return False
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Keystroke filter for real numbers, following the same True-means-reject rule as
    ''' ET_CheckInteger but also handling the culture's decimal separator.
    ''' </summary>
    Public Function ET_CheckReal(ByRef tBox As System.Windows.Forms.TextBox, ByVal ch As Char) As Boolean
        Dim pNumDecSep As System.Globalization.CultureInfo
        Dim chDecSep As Char
        Dim sDispName As String

        pNumDecSep = System.Globalization.CultureInfo.CurrentCulture

        sDispName = pNumDecSep.DisplayName    'name of culture (i.e. English (United Kingdom))
        ' Only the first character of the number decimal separator is compared, whereas
        ' ET_CheckInteger reads the currency separator.
        chDecSep = pNumDecSep.NumberFormat.NumberDecimalSeparator.Chars(0) 'Decimal Separator (i.e. ,)

        If IsNumeric(ch) And ch <> Chr(0) Then
            Return Not IsNumeric(tBox.Text & ch)
        ElseIf ch = chDecSep Then
            ' The separator is rejected when appending it gives a non-number and the selection is
            ' not the separator itself; under an English culture "1.5" plus "." gives "1.5." and
            ' is rejected.
            Return tBox.SelectedText <> chDecSep And Not IsNumeric(tBox.Text & ch)
        ElseIf ch = Chr(0) Then
            ' For a null character the result depends on the caret position and on the first
            ' character of the text.
            Return tBox.SelectionStart <> 0 Or Microsoft.VisualBasic.Left(tBox.Text, 1) = Chr(0)
        ElseIf Char.IsControl(ch) Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Returns the first character of the current culture's number decimal separator as a string,
    ''' e.g. "," under a Czech culture.
    ''' </summary>
    Public Function ET_GetDecimalSign() As String
        Dim pNumDecSep As System.Globalization.CultureInfo, sDispName As String
        Dim chDecSep As Char
        pNumDecSep = System.Globalization.CultureInfo.CurrentCulture

        sDispName = pNumDecSep.DisplayName 'name of culture (i.e. English (United Kingdom))
        ' Only the first character of the culture's number decimal separator is used.
        chDecSep = pNumDecSep.NumberFormat.NumberDecimalSeparator.Chars(0) 'Decimal Separator (i.e. ,)

        Return chDecSep
    End Function
    ''' <summary>
    ''' Opens the ArcMap attribute query dialog for a named layer, selecting the matching features
    ''' when the user confirms, and returns a Collection whose item 1 is the layer name and item 2
    ''' the query filter.
    ''' </summary>
    Public Function ET_AttributeQuery(ByVal sLName As String, ByVal iHwnd As IntPtr) As Collection
        Dim pFL As ESRI.ArcGIS.Carto.IFeatureLayer, pApp As ESRI.ArcGIS.Framework.IApplication
        pApp = FenlaNia.ETHelperFunctions.m_App
        Dim pColRes As New Collection
        Try
            pFL = LayerFinder.ET_getLayer(sLName)
            Dim pAttQuery As New ESRI.ArcGIS.ArcMapUI.QueryAttributes
            pAttQuery.Application = pApp
            pAttQuery.Layer = pFL
            pAttQuery.SelectFeaturesInLayerOnOK = True
            ' The dialog is modal, so the layer name and filter below are read only after the user
            ' closes it.
            pAttQuery.DoModal(iHwnd.ToInt32())

            '--- Layername
            Dim sLName2 As String
            sLName2 = pAttQuery.Layer.Name
            Dim pQF As ESRI.ArcGIS.Geodatabase.IQueryFilter2
            pQF = pAttQuery.QueryFilter
            pColRes.Add(sLName2)
            pColRes.Add(pQF)
            ET_AttributeQuery = pColRes
            ' Clearing pColRes here means the ETReleaseObject call in Finally receives Nothing,
            ' while the caller keeps the returned Collection.
            pColRes = Nothing
        Catch ex As Exception
            ' On failure the Collection holds "FALSE" and Nothing, so callers tell success from
            ' failure by item 1.
            pColRes.Add("FALSE")
            pColRes.Add(Nothing)
            ET_AttributeQuery = pColRes
            LogFile.ET_WriteLogEntry(Err.Description + ET_GetVerString(), "ETS_ModError_ETModule_42", False)
        Finally
            ETReleaseObject(pColRes)
        End Try
    End Function
    ''' <summary>
    ''' Counts the selected features of a named layer through its IFeatureSelection interface; a
    ''' missing layer or any failure is logged and gives 0.
    ''' </summary>
    Public Function ET_CountSelected(ByVal sLName As String) As Long
        Dim pFL As ESRI.ArcGIS.Carto.IFeatureLayer, pFSel As ESRI.ArcGIS.Carto.IFeatureSelection
        Try
            pFL = LayerFinder.ET_getLayer(sLName)
            pFSel = pFL
            Return pFSel.SelectionSet.Count
        Catch ex As Exception
            ET_CountSelected = 0
            LogFile.ET_WriteLogEntry(Err.Description + ET_GetVerString(), "ETS_ModError_ETModule_41", False)
        Finally
            pFL = Nothing
            pFSel = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Counts features whose geometry stands in the named relation to pGeometry, with results
    ''' expressed in inSref; any failure returns 0.
    ''' </summary>
    Public Function ET_CountFeaturesSpatialy(ByVal pGeometry As ESRI.ArcGIS.Geometry.IGeometry, ByVal pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByVal inSref As ESRI.ArcGIS.Geometry.ISpatialReference, ByVal relType As String) As Integer
        Dim pSF As ESRI.ArcGIS.Geodatabase.ISpatialFilter
        Try
            Dim iCountsp As Integer
            pSF = New ESRI.ArcGIS.Geodatabase.SpatialFilter()
            With pSF
                .GeometryField = pFeatureClass.ShapeFieldName
                ' The output spatial reference is attached to the shape field, so geometries are
                ' compared and returned in inSref.
                .set_OutputSpatialReference(.GeometryField, inSref)

                ' relType must match one of these upper-case words exactly; any other string
                ' leaves SpatialRel unset on the new filter.
                If relType = "INTERSECT" Then .SpatialRel = ESRI.ArcGIS.Geodatabase.esriSpatialRelEnum.esriSpatialRelIntersects
                If relType = "TOUCHES" Then .SpatialRel = ESRI.ArcGIS.Geodatabase.esriSpatialRelEnum.esriSpatialRelTouches
                If relType = "OVERLAPS" Then .SpatialRel = ESRI.ArcGIS.Geodatabase.esriSpatialRelEnum.esriSpatialRelOverlaps
                If relType = "CROSSS" Then .SpatialRel = ESRI.ArcGIS.Geodatabase.esriSpatialRelEnum.esriSpatialRelCrosses
                If relType = "WITHIN" Then .SpatialRel = ESRI.ArcGIS.Geodatabase.esriSpatialRelEnum.esriSpatialRelWithin
                If relType = "CONTAINS" Then .SpatialRel = ESRI.ArcGIS.Geodatabase.esriSpatialRelEnum.esriSpatialRelContains

                .Geometry = pGeometry
            End With
            iCountsp = pFeatureClass.FeatureCount(pSF)
            Return iCountsp

        Catch ex As Exception
            Return 0
        Finally
            pSF = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Builds the same spatial filter as ET_CountFeaturesSpatialy but returns a search cursor over
    ''' the matching features, or Nothing on failure.
    ''' </summary>
    Public Function ET_FindFeaturesSpatialy(ByVal pGeometry As ESRI.ArcGIS.Geometry.IGeometry, ByVal pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByVal inSref As ESRI.ArcGIS.Geometry.ISpatialReference, ByVal relType As String) As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim pSF As ESRI.ArcGIS.Geodatabase.ISpatialFilter
        Try
            pSF = New ESRI.ArcGIS.Geodatabase.SpatialFilter()
            With pSF
                .GeometryField = pFeatureClass.ShapeFieldName
                .set_OutputSpatialReference(.GeometryField, inSref)

                If relType = "INTERSECT" Then .SpatialRel = ESRI.ArcGIS.Geodatabase.esriSpatialRelEnum.esriSpatialRelIntersects
                If relType = "TOUCHES" Then .SpatialRel = ESRI.ArcGIS.Geodatabase.esriSpatialRelEnum.esriSpatialRelTouches
                If relType = "OVERLAPS" Then .SpatialRel = ESRI.ArcGIS.Geodatabase.esriSpatialRelEnum.esriSpatialRelOverlaps
                If relType = "CROSSS" Then .SpatialRel = ESRI.ArcGIS.Geodatabase.esriSpatialRelEnum.esriSpatialRelCrosses
                If relType = "WITHIN" Then .SpatialRel = ESRI.ArcGIS.Geodatabase.esriSpatialRelEnum.esriSpatialRelWithin
                If relType = "CONTAINS" Then .SpatialRel = ESRI.ArcGIS.Geodatabase.esriSpatialRelEnum.esriSpatialRelContains
                .Geometry = pGeometry
            End With
            ' Passing False requests a non-recycling cursor, so each fetched feature stays valid
            ' after the next NextFeature call; the caller owns the cursor.
            Return pFeatureClass.Search(pSF, False)
        Catch ex As Exception
            Return Nothing
        Finally
            pSF = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Releases a COM object through Marshal.ReleaseComObject when the reference is not Nothing,
    ''' swallowing any error, including the one raised for an object that is not a COM object.
    ''' </summary>
    Public Sub ETReleaseObject(ByRef o As Object)
        Try
            If Not o Is Nothing Then
                Marshal.ReleaseComObject(o)
            End If
        Catch
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Reads the geometry definition of the shape field to report Z support; on failure the error
    ''' is logged and the function ends with its default value, False.
    ''' </summary>
    Public Function ET_FCHasZ(ByVal pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass) As Boolean
        '-- Vraci true pokud ma FC hodnoty Z
        Try
            Dim pField As ESRI.ArcGIS.Geodatabase.IField
            Dim pFields As ESRI.ArcGIS.Geodatabase.IFields
            Dim pGeometryDef As ESRI.ArcGIS.Geodatabase.IGeometryDef
            Dim idx As Integer
            Dim sShapeField As String

            sShapeField = pFeatureClass.ShapeFieldName
            pFields = pFeatureClass.Fields
            ' The shape field is found by name through FindField, and its geometry definition
            ' carries the HasZ flag.
            idx = pFields.FindField(sShapeField)
            pField = pFields.Field(idx)
            pGeometryDef = pField.GeometryDef
            If pGeometryDef.HasZ Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            LogFile.ET_WriteLogEntry(Err.Description + ET_GetVerString(), "ETS_ModError_ETModule_40", False)
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Same lookup as ET_FCHasZ, reporting the M flag instead; on failure it is logged and returns
    ''' False.
    ''' </summary>
    Public Function ET_FCHasM(ByVal pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass) As Boolean
        '-- Vraci true pokud ma FC hodnoty M
        Try
            Dim pField As ESRI.ArcGIS.Geodatabase.IField
            Dim pFields As ESRI.ArcGIS.Geodatabase.IFields
            Dim pGeometryDef As ESRI.ArcGIS.Geodatabase.IGeometryDef
            Dim idx As Integer
            Dim sShapeField As String

            sShapeField = pFeatureClass.ShapeFieldName
            pFields = pFeatureClass.Fields
            idx = pFields.FindField(sShapeField)
            pField = pFields.Field(idx)
            pGeometryDef = pField.GeometryDef
            If pGeometryDef.HasM Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            LogFile.ET_WriteLogEntry(Err.Description + ET_GetVerString(), "ETS_ModError_ETModule_39", False)
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Trims the text and strips repeated single quotes from both ends, then repeated # signs from
    ''' both ends, trimming after each character removed.
    ''' </summary>
    Public Function ET_CleanString(ByVal sIn As String) As String
        Dim sOut As String
        ' The order matters: "'#abc#'" loses the quotes and then the hashes to give "abc", but
        ' "#'abc'#" loses only the hashes and keeps "'abc'".
        sOut = Trim(sIn)
        Try
            ' LEFT
            If Microsoft.VisualBasic.Left(sOut, 1) = "'" Then
                While Microsoft.VisualBasic.Left(sOut, 1) = "'"
                    Mid(sOut, 1, 1) = " "
                    sOut = Trim(sOut)
                End While
            End If
            ' RIGHT
            If Microsoft.VisualBasic.Right(sOut, 1) = "'" Then
                While Microsoft.VisualBasic.Right(sOut, 1) = "'"
                    Mid(sOut, Len(sOut), 1) = " "
                    sOut = Trim(sOut)
                End While
            End If
            ' Each removal replaces the end character with a space and trims again, so spaces
            ' between marks are dropped as well, e.g. "# # x" gives "x".
            If Microsoft.VisualBasic.Left(sOut, 1) = "#" Then
                ' L E F T 
                While Microsoft.VisualBasic.Left(sOut, 1) = "#"
                    Mid(sOut, 1, 1) = " "
                    sOut = Trim(sOut)
                End While
            End If
            ' RIGHT
            If Microsoft.VisualBasic.Right(sOut, 1) = "#" Then
                While Microsoft.VisualBasic.Right(sOut, 1) = "#"
                    Mid(sOut, Len(sOut), 1) = " "
                    sOut = Trim(sOut)
                End While
            End If
            Return sOut
        Catch ex As Exception
            Return sOut
        End Try
    End Function
    ''' <summary>
    ''' Finds the program registered to open http links by reading the default value of
    ''' HKCR\http\shell\open\command.
    ''' </summary>
    Public Function GetDefaultBrowser() As String
        Dim browserKey As RegistryKey
        Dim browser As String = String.Empty

        'grab default browser path from registry
        browserKey = Nothing
        Const sHyperlinkKey As String = "http"

        Try
            ' Errors are not caught here; a missing key or value raises out of the method after
            ' Finally closes whatever was opened.
            browserKey = Registry.ClassesRoot.OpenSubKey("http\shell\open\command", False)
            ' scrub path
            browser = browserKey.GetValue(Nothing).ToString().ToLower().Replace(sHyperlinkKey, "")
            ' The command is lower-cased, every "http" is removed, and anything after the last
            ' ".exe" is cut off, so a quoted path keeps its opening quote but loses its arguments.
            If Not browser.EndsWith(".exe") Then
                ' get rid of everything after the ".exe"
                browser = browser.Substring(0, browser.LastIndexOf(".exe") + 4)
            End If
        Finally
            ' The key is closed on every path once it has been opened.
            If Not browserKey Is Nothing Then browserKey.Close()
        End Try
        Return browser
    End Function
    ''' <summary>
    ''' Opens the system mail handler with a mailto: link built from the address, subject and body;
    ''' returns False only when Process.Start throws.
    ''' </summary>
    Public Function OpenEmail(ByVal EmailAddress As String, Optional ByVal Subject As String = "", Optional ByVal Body As String = "") As Boolean
        Dim theMailString As String
        Dim theMailProcess As Process
        Dim bRes As Boolean

        bRes = True
        theMailString = EmailAddress
        ' The prefix test ignores case, so an address that already starts with "MAILTO:" is not
        ' prefixed a second time.
        If LCase(Microsoft.VisualBasic.Left(theMailString, 7)) <> "mailto:" Then
            theMailString = "mailto:" & theMailString
        End If
        ' Subject and body are appended as they are, with no URL encoding, so spaces or & in them
        ' reach the mail handler unchanged.
        If Subject <> "" Then
            theMailString = theMailString & "?Subject=" & Subject
        End If
        If Body <> "" Then
            theMailString = theMailString & "&Body=" & Body
        End If
        Try
            ' Starting a mailto: link hands it to the program registered for that scheme; no
            ' process object is kept.
            theMailProcess = Process.Start(theMailString)
        Catch
            bRes = False
        End Try
        Return bRes
    End Function
    ''' <summary>
    ''' Copies the settings path and last method directory from the registry into the extension's
    ''' configuration through RegistryConfig.ETS_WriteCfg, doing nothing when the ET_Surface4.cfg
    ''' file in the common application data folder already exists.
    ''' </summary>
    Public Sub transfer20to30()
        Dim s0 As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData)
        Dim auxFile As String = s0 & "\Valmevex\FenlaNia\ET_Surface4.cfg"
        Dim f As New System.IO.FileInfo(auxFile)
        Try
            ' The existing configuration file is the only guard, so the copy is repeated on each
            ' call until that file is present.
            If f.Exists Then Exit Sub

            ' The machine-wide profile is tried first; ETS_DEFAULTPROFILE coming back means no
            ' machine profile was found.
            Dim sProfile As String = RegistryConfig.bGetRegValue(FenlaNia.EsriConst.HKEY_LOCAL_MACHINE, FenlaNia.EsriConst.ETS_KeyPath, FenlaNia.EsriConst.ETS_Profile, FenlaNia.EsriConst.ETS_DEFAULTPROFILE)
            If sProfile = FenlaNia.EsriConst.ETS_DEFAULTPROFILE Then
                sProfile = RegistryConfig.bGetRegValue(FenlaNia.EsriConst.HKEY_CURRENT_USER, FenlaNia.EsriConst.ETS_KeyPath, FenlaNia.EsriConst.ETS_Profile, FenlaNia.EsriConst.ETS_DEFAULTPROFILE)
                ' Without a machine profile, the per-user profile is used, and nothing is written
                ' when that too is the default.
                If sProfile <> FenlaNia.EsriConst.ETS_DEFAULTPROFILE Then
                    Dim sK As String = RegistryConfig.bGetRegValue(FenlaNia.EsriConst.HKEY_CURRENT_USER, FenlaNia.EsriConst.ETS_Section, FenlaNia.EsriConst.ETS_SetPath, FenlaNia.EsriConst.ETS_DEFAULTPROFILE)
                    Dim sV As String = RegistryConfig.bGetRegValue(FenlaNia.EsriConst.HKEY_CURRENT_USER, FenlaNia.EsriConst.ETS_Section, FenlaNia.EsriConst.ETS_LastMethodDir, FenlaNia.EsriConst.ETS_DEFAULTPROFILE)
                    Dim bReturn As Boolean = RegistryConfig.ETS_WriteCfg(sProfile, sK, sV)
                End If
            Else
                ' With a machine profile, both values are read from HKEY_LOCAL_MACHINE; any error
                ' in either branch is silently ignored.
                Dim sK As String = RegistryConfig.bGetRegValue(FenlaNia.EsriConst.HKEY_LOCAL_MACHINE, FenlaNia.EsriConst.ETS_Section, FenlaNia.EsriConst.ETS_SetPath, FenlaNia.EsriConst.ETS_DEFAULTPROFILE)
                Dim sV As String = RegistryConfig.bGetRegValue(FenlaNia.EsriConst.HKEY_LOCAL_MACHINE, FenlaNia.EsriConst.ETS_Section, FenlaNia.EsriConst.ETS_LastMethodDir, FenlaNia.EsriConst.ETS_DEFAULTPROFILE)
                Dim bReturn As Boolean = RegistryConfig.ETS_WriteCfg(sProfile, sK, sV)
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Treats two spatial references as matching when either is Nothing or unknown, or when their
    ''' factory codes are equal; any error is logged and gives False.
    ''' </summary>
    Public Function ET_CompareSrefs(ByVal pSRef1 As ESRI.ArcGIS.Geometry.ISpatialReference, ByVal pSRef2 As ESRI.ArcGIS.Geometry.ISpatialReference) As Boolean
        Try
            If pSRef2 Is Nothing Or pSRef1 Is Nothing Then
                Return True
            ElseIf TypeOf pSRef2 Is ESRI.ArcGIS.Geometry.IUnknownCoordinateSystem Or TypeOf pSRef1 Is ESRI.ArcGIS.Geometry.IUnknownCoordinateSystem Then
                Return True
            End If
            ' Only factory codes are compared, so references built without a well-known code are
            ' judged by that code alone.
            If pSRef2.FactoryCode = pSRef1.FactoryCode Then Return True
            Return False
        Catch ex As Exception
            LogFile.ET_WriteLogEntry(Err.Description + ET_GetVerString(), "ETS_ModError_ETModule_19", False)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns the factor that turns an area in the square coordinate unit of a projected system
    ''' into the requested area unit, or 1 when no conversion applies.
    ''' </summary>
    Public Function ET_ConvertAreaUnits(ByVal inSref As ESRI.ArcGIS.Geometry.ISpatialReference, ByVal sUnitOut As String) As Double
        Dim pGCS As ESRI.ArcGIS.Geometry.IProjectedCoordinateSystem
        Dim pLU As ESRI.ArcGIS.Geometry.ILinearUnit
        Dim dUnitIn As Double
        Dim dUnitInSqr As Double
        Dim dDenom As Double
        Dim dP As Double
        Dim dRound As Double
        Try
            If inSref Is Nothing Then Return 1
            ' Geographic and Nothing references give 1, so areas in them are passed through
            ' unchanged.
            If Not TypeOf inSref Is ESRI.ArcGIS.Geometry.IProjectedCoordinateSystem Then Return 1
            pGCS = inSref
            pLU = pGCS.CoordinateUnit
            dUnitIn = pLU.MetersPerUnit
            ' The input unit is squared to get square meters per square input unit. For example, a
            ' 2 m unit gives 4, which with a denominator of 10000 gives 0.0004.
            dUnitInSqr = dUnitIn ^ 2
            ' Labels are matched exactly, leading spaces included; any label not listed falls to
            ' Case Else and returns 1. Each denominator is the size of the target unit in square
            ' metres.
            Select Case sUnitOut
                Case " akry"
                    dDenom = 4046.856
                Case " Metry ?tvere?n?"
                    dDenom = 1
                Case " Mile ?tvere?n? Americk?"
                    dDenom = 2589988.11
                Case " Palce ?tvere?n?"
                    dDenom = 0.00064516
                Case " Yardy ?tvere?n?"
                    dDenom = 0.83612736#
                Case "Stopy ?tvere?n? Am?ri?ansk?"
                    dDenom = 0.09290304
                Case " Akr ?rovest?"
                    dDenom = 4046.8726
                Case " Kilometry ?tvere?n?"
                    dDenom = 1000000.0#
                Case " Hektary"
                    dDenom = 10000.0#
                Case Else
                    Return 1
            End Select
            ' For a foot-based system, 0.3048 squared is 0.09290304, and into hectares that is
            ' 0.09290304 / 10000 = 0.000009290304.
            dP = dUnitInSqr / dDenom
            ' Rounding to 10 decimal places turns that example into 0.0000092903, and factors for
            ' very large units can round to 0.
            dRound = Math.Round(dP, 10)
            Return dRound
        Catch
            Return 1
        End Try
    End Function
End Module
End Namespace
