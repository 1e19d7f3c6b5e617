' FileTypeResolver, second part: the path and output-schema helpers the GP tools call. Each
' operation is written once; the tools' other names for it were pointed at these in place.
Option Strict On
Option Explicit On

Imports System
Imports System.IO
Imports ESRI.ArcGIS.Geodatabase

Namespace Global.App
Partial Module FileTypeResolver

    ' ------------------------------------------------------------------------------------------
    ' Path text of a GP value. The tools clean the text a user typed or browsed before they
    ' decode it; every form of that clean-up is ETG_ConvertPathToETSFormat.
    ' ------------------------------------------------------------------------------------------

    ''' <summary>
    ''' Removes the quotes around a path or name: every double quote, and single quotes that
    ''' enclose the text (a catalog path may carry them), then the surrounding blanks.
    ''' </summary>
    Public Function ETG_FileNameWithoutQuotes(ByVal sText As String) As String
        If sText Is Nothing Then Return String.Empty
        Dim s As String = sText.Replace(Chr(34), "").Trim()
        Do While s.Length >= 2 AndAlso s.StartsWith("'") AndAlso s.EndsWith("'")
            s = s.Substring(1, s.Length - 2).Trim()
        Loop
        Return s
    End Function

    ''' <summary>
    ''' Brings the path text of a GP value to the form the tools open: no quotes, no catalog,
    ''' file or in-memory prefix, URL escapes (%20 ...) decoded, one backslash between the parts,
    ''' no backslash at the end (except after a drive), the double backslash of a UNC path kept.
    ''' </summary>
    Public Function ETG_ConvertPathToETSFormat(ByVal sPath As String) As String
        Dim s As String = ETG_FileNameWithoutQuotes(sPath)
        If s = String.Empty Then Return s
        If s.Contains("%") Then
            Try
                s = Uri.UnescapeDataString(s)
            Catch ex As Exception
                ' a lone "%" is kept as it is
            End Try
        End If
        For Each sPrefix As String In New String() {"CATALOGPATH:", "file:///", "file://", "in_memory\", "in_memory/"}
            If s.StartsWith(sPrefix, StringComparison.OrdinalIgnoreCase) Then s = s.Substring(sPrefix.Length)
        Next
        s = s.Replace("/", "\")
        Dim bUNC As Boolean = s.StartsWith("\\")
        Do While s.Contains("\\")
            s = s.Replace("\\", "\")
        Loop
        If bUNC Then s = "\" & s
        If s.Length > 3 AndAlso s.EndsWith("\") Then s = s.Substring(0, s.Length - 1)
        Return s
    End Function

    ''' <summary>Of a list "a;b;c" (several values given to one parameter), the first entry.</summary>
    Public Function GetFirstName(ByVal sText As String) As String
        If sText Is Nothing Then Return String.Empty
        Dim iPos As Integer = sText.IndexOf(";"c)
        If iPos >= 0 Then sText = sText.Substring(0, iPos)
        Return ETG_FileNameWithoutQuotes(sText)
    End Function

    ''' <summary>The last item of a path (file or dataset name with its extension).</summary>
    Public Function ET_GetLeafName(ByVal sPath As String) As String
        Dim s As String = ETG_ConvertPathToETSFormat(sPath)
        Dim iPos As Integer = s.LastIndexOf("\"c)
        If iPos >= 0 Then s = s.Substring(iPos + 1)
        Return s
    End Function

    ''' <summary>
    ''' The feature class (or dataset) name a path ends in: its last item without the file
    ''' extension, so "C:\data\roads.shp" and "C:\data\db.gdb\roads" both give "roads".
    ''' </summary>
    Public Function ET_GetFeatureClassNameFromPath(ByVal sPath As String) As String
        Dim s As String = ET_GetLeafName(sPath)
        Dim iDot As Integer = s.LastIndexOf("."c)
        If iDot > 0 Then s = s.Substring(0, iDot)
        Return s
    End Function

    ''' <summary>The folder or workspace a path lies in (empty when the path has none).</summary>
    Public Function ET_GP_GetParentPath(ByVal sPath As String) As String
        Dim s As String = ETG_ConvertPathToETSFormat(sPath)
        Dim iPos As Integer = s.LastIndexOf("\"c)
        If iPos < 0 Then Return String.Empty
        If iPos = 2 AndAlso s.Substring(1, 1) = ":" Then Return s.Substring(0, 3)
        Return s.Substring(0, iPos)
    End Function

    ''' <summary>
    ''' The kind of output a path names: ".gdb" or ".mdb" for a dataset inside a geodatabase,
    ''' ".shp" for a shapefile (named with or without its extension in a folder), else the
    ''' extension it ends in; empty while the text names no location yet.
    ''' </summary>
    Public Function ETG_GetFileType(ByVal sPath As String) As String
        Dim sParent As String = ET_GP_GetParentPath(sPath)
        If sParent = String.Empty Then Return String.Empty
        Select Case ET_GetWSType(sParent)
            Case "File GeoDatabase" : Return ".gdb"
            Case "Personal GeoDatabase" : Return ".mdb"
        End Select
        Dim sLeaf As String = ET_GetLeafName(sPath)
        If sLeaf = String.Empty Then Return String.Empty
        Dim sExt As String = Path.GetExtension(sLeaf).ToLowerInvariant()
        If sExt = String.Empty Then Return ".shp"
        Return sExt
    End Function

    ' ------------------------------------------------------------------------------------------
    ' Output schemas: each adds the fields a tool writes to a copy of the input's fields, so the
    ' GP dialog and models see the output's fields before the run.
    ' ------------------------------------------------------------------------------------------

    ''' <summary>
    ''' Adds the fields named in sSpecs ("NAME:T", T = D double, L long, S string, I short) that
    ''' are not there yet, and returns the field set.
    ''' </summary>
    Private Function ET_AddFields(ByVal pFields As IFields, ByVal ParamArray sSpecs() As String) As IFields
        If pFields Is Nothing Then Return Nothing
        Dim pFieldsEdit As IFieldsEdit = CType(pFields, IFieldsEdit)
        For Each sSpec As String In sSpecs
            Dim sParts() As String = sSpec.Split(":"c)
            If pFields.FindField(sParts(0)) >= 0 Then Continue For
            Dim pField As IFieldEdit = New FieldClass
            pField.Name_2 = sParts(0)
            pField.AliasName_2 = sParts(0)
            Select Case sParts(1)
                Case "L" : pField.Type_2 = esriFieldType.esriFieldTypeInteger
                Case "I" : pField.Type_2 = esriFieldType.esriFieldTypeSmallInteger
                Case "S" : pField.Type_2 = esriFieldType.esriFieldTypeString : pField.Length_2 = 50
                Case Else : pField.Type_2 = esriFieldType.esriFieldTypeDouble
            End Select
            pFieldsEdit.AddField(CType(pField, IField))
        Next
        Return pFields
    End Function

    ''' <summary>A new field set holding the fields of pFields except those named.</summary>
    Private Function ET_RemoveFields(ByVal pFields As IFields, ByVal ParamArray sNames() As String) As IFields
        If pFields Is Nothing Then Return Nothing
        Dim pNew As IFieldsEdit = New FieldsClass
        For i As Integer = 0 To pFields.FieldCount - 1
            Dim pField As IField = pFields.Field(i)
            If Array.Exists(sNames, Function(n As String) String.Equals(n, pField.Name, StringComparison.OrdinalIgnoreCase)) Then Continue For
            pNew.AddField(pField)
        Next
        Return pNew
    End Function

    ''' <summary>Build TIN: the highest Z of the features that made each triangle.</summary>
    Public Function AddET_Max_Z_Field(ByVal pFields As IFields) As IFields
        Return ET_AddFields(pFields, "ET_MaxZ:D")
    End Function

    ''' <summary>Build TIN: the lowest Z of the features that made each triangle.</summary>
    Public Function AddET_Min_Z_Field(ByVal pFields As IFields) As IFields
        Return ET_AddFields(pFields, "ET_MinZ:D")
    End Function

    ''' <summary>Analyze TIN, shapefile output: each triangle's characteristics.</summary>
    Public Function ET_GetTINMetaDataFieldsPolygonForShapeFiles(ByVal pFields As IFields) As IFields
        Return ET_AddFields(pFields, "ET_ID:L", "ET_MinZ:D", "ET_MaxZ:D", "ET_Slope:D", "ET_Aspect:D", "ET_Area2D:D", "ET_Area3D:D")
    End Function

    ''' <summary>Analyze TIN, geodatabase output: the same plus the 3D perimeter.</summary>
    Public Function ET_GetTINMetaDataFieldsPolygonForGeoDatabases(ByVal pFields As IFields) As IFields
        Return ET_AddFields(pFields, "ET_ID:L", "ET_MinZ:D", "ET_MaxZ:D", "ET_Slope:D", "ET_Aspect:D", "ET_Area2D:D", "ET_Area3D:D", "ET_Perimeter3D:D")
    End Function

    ''' <summary>Features to 3D, shapefile output: the Z taken from the surface.</summary>
    Public Function ETG_CreateFeatFields(ByVal pFields As IFields) As IFields
        Return ET_AddFields(pFields, "ET_Z:D", "ET_Length3D:D")
    End Function

    ''' <summary>Features to 3D, geodatabase output: the same plus the surface's name.</summary>
    Public Function ETG_CreateGDBFeatFields(ByVal pFields As IFields) As IFields
        Return ET_AddFields(pFields, "ET_Z:D", "ET_Length3D:D", "ET_SurfaceName:S")
    End Function

    ''' <summary>Offset Zs, shapefile output: the point coordinates without M.</summary>
    Public Function ET_GetPointFieldsNonM(ByVal pFields As IFields) As IFields
        Return ET_AddFields(pFields, "ET_X:D", "ET_Y:D", "ET_Z:D")
    End Function

    ''' <summary>Offset Zs, geodatabase output: the point coordinates with M.</summary>
    Public Function ET_GetPointFields(ByVal pFields As IFields) As IFields
        Return ET_AddFields(pFields, "ET_X:D", "ET_Y:D", "ET_Z:D", "ET_M:D")
    End Function

    ''' <summary>Polygon 3D characteristics from Z.</summary>
    Public Function UpdatePoly3DCharsZFields(ByVal pFields As IFields) As IFields
        Return ET_AddFields(pFields, "ET_MinZ:D", "ET_MaxZ:D", "ET_Area3D:D", "ET_Perim3D:D")
    End Function

    ''' <summary>Polygon 3D characteristics from Z and M.</summary>
    Public Function UpdatePoly3DCharsZMFields(ByVal pFields As IFields) As IFields
        Return ET_AddFields(pFields, "ET_MinZ:D", "ET_MaxZ:D", "ET_Area3D:D", "ET_Perim3D:D", "ET_MinM:D", "ET_MaxM:D")
    End Function

    ''' <summary>Polygon 3D characteristics on a polygon Z TIN, constraint fields only.</summary>
    Public Function pValidateFieldsConstraint(ByVal pFields As IFields) As IFields
        Return ET_AddFields(pFields, "ET_Area3D:D", "ET_Perim3D:D")
    End Function

    ''' <summary>Polygon 3D characteristics on a polygon Z TIN, all fields.</summary>
    Public Function pValidateAllFields(ByVal pFields As IFields) As IFields
        Return ET_AddFields(pFields, "ET_MinZ:D", "ET_MaxZ:D", "ET_Area3D:D", "ET_Perim3D:D", "ET_Slope:D", "ET_Aspect:D")
    End Function

    ''' <summary>Volume of polygons: the volumes above and below the base height.</summary>
    Public Function GenVolField(ByVal pFields As IFields) As IFields
        Return ET_AddFields(pFields, "ET_VolAbove:D", "ET_VolBelow:D")
    End Function

    ''' <summary>Volume of polygons: the volumes and the 3D area.</summary>
    Public Function GenAreaField(ByVal pFields As IFields) As IFields
        Return ET_AddFields(pFields, "ET_VolAbove:D", "ET_VolBelow:D", "ET_Area3D:D")
    End Function

    ''' <summary>Cut/fill against the reference surface: cut, fill and net volume.</summary>
    Public Function CreateTmpNetFieldFromReferenceSurface(ByVal pFields As IFields) As IFields
        Return ET_AddFields(pFields, "ET_Cut:D", "ET_Fill:D", "ET_Net:D")
    End Function

    ''' <summary>Cut/fill against the reference surface, inside the polygons only.</summary>
    Public Function CreateTmpNetinnerFieldFromReferenceSurface(ByVal pFields As IFields) As IFields
        Return ET_AddFields(pFields, "ET_Cut:D", "ET_Fill:D", "ET_NetInner:D")
    End Function

    ''' <summary>Cut/fill of a polygon Z TIN, 3D points: the height and its difference.</summary>
    Public Function GetKDAAS_3D_Pnt_Null_Fields(ByVal pFields As IFields) As IFields
        Return ET_AddFields(pFields, "ET_Z:D", "ET_DZ:D")
    End Function

    ''' <summary>Cut/fill of a polygon Z TIN, 3D points with the reference height.</summary>
    Public Function GetKDAAS_3D_Pnt_Nazdim_Fields(ByVal pFields As IFields) As IFields
        Return ET_AddFields(pFields, "ET_Z:D", "ET_DZ:D", "ET_RefZ:D")
    End Function

    ''' <summary>Visibility, observer header.</summary>
    Public Function ET_GPSetFieldsAsHeader(ByVal pFields As IFields) As IFields
        Return ET_AddFields(pFields, "ET_ObsID:L", "ET_Visible:I")
    End Function

    ''' <summary>Visibility, observer/target header.</summary>
    Public Function ET_GPSetFieldsAsCcHeader(ByVal pFields As IFields) As IFields
        Return ET_AddFields(pFields, "ET_ObsID:L", "ET_TrgID:L", "ET_Visible:I")
    End Function

    ''' <summary>Visibility on an Esri TIN: the output without the X, Y, Z fields.</summary>
    Public Function DeleteXYZFields(ByVal pFields As IFields) As IFields
        Return ET_AddFields(ET_RemoveFields(pFields, "X", "Y", "Z"), "ET_Visible:I")
    End Function

    ''' <summary>Visibility on an Esri TIN: the output without the M and Z fields.</summary>
    Public Function DeleteMZFields(ByVal pFields As IFields) As IFields
        Return ET_AddFields(ET_RemoveFields(pFields, "M", "Z"), "ET_Visible:I")
    End Function

    ''' <summary>Polygon to multipatch, survey point layer.</summary>
    Public Function Add_ET_SDCSP_Fields(ByVal pFields As IFields) As IFields
        Return ET_AddFields(pFields, "ET_ID:L", "ET_Z:D")
    End Function

    ''' <summary>Polygon to multipatch, survey line layer.</summary>
    Public Function Add_ET_SDCSL_Fields(ByVal pFields As IFields) As IFields
        Return ET_AddFields(pFields, "ET_ID:L", "ET_Length3D:D")
    End Function

    ''' <summary>Polygon to multipatch on an Esri TIN, point class: the base height.</summary>
    Public Function Fields_CheckAndAdd_Point(ByVal pFields As IFields) As IFields
        Return ET_AddFields(pFields, "ET_Height:D")
    End Function

    ''' <summary>Polygon to multipatch on an Esri TIN, polygon class: base and top heights.</summary>
    Public Function Fields_CheckAndAdd_Polygon(ByVal pFields As IFields) As IFields
        Return ET_AddFields(pFields, "ET_Height:D", "ET_TopZ:D")
    End Function

    ''' <summary>Clean contour gaps, POINTS output: the gap length.</summary>
    Public Function mConfigureFields(ByVal pFields As IFields) As IFields
        Return ET_AddFields(pFields, "ET_GapLen:D")
    End Function

    ''' <summary>Clean contour gaps, NODES output: the dangling nodes.</summary>
    Public Function mConfigureDanglingNodeFields(ByVal pFields As IFields) As IFields
        Return ET_AddFields(pFields, "ET_NodeID:L", "ET_Z:D")
    End Function

    ''' <summary>Clean polyline Z spikes, object class output: the spike count.</summary>
    Public Function GetFieldFromTableFields(ByVal pFields As IFields) As IFields
        Return ET_AddFields(pFields, "ET_Spikes:L")
    End Function

    ''' <summary>Clean polyline Z spikes, separator output.</summary>
    Public Function GetSeparatorFieldFromTableFields(ByVal pFields As IFields) As IFields
        Return ET_AddFields(pFields, "ET_Spikes:L", "ET_Separ:S")
    End Function

    ''' <summary>Split polyline by slope, error line layer.</summary>
    Public Function ReturnFenlaNiaErrorFields(ByVal pFields As IFields) As IFields
        Return ET_AddFields(pFields, "ET_Error:S")
    End Function

    ''' <summary>Split polyline by slope, error point layer.</summary>
    Public Function ReturnPointErrorFields(ByVal pFields As IFields) As IFields
        Return ET_AddFields(pFields, "ET_Error:S", "ET_Z:D")
    End Function

End Module
End Namespace
