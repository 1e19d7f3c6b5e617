' FileTypeResolver, polyline-Z part: the output-schema helpers that the Z tools (Polyline Z
' characteristics, Multiply Zs, Multipatch to polygon) call from their Validate.
Option Strict On
Option Explicit On

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace Global.App
Partial Module FileTypeResolver

    ''' <summary>Polyline Z characteristics, "Characteristics" output: lengths, Z range and
    ''' slopes per line (the fields the engine writes beside the tool's own).</summary>
    Public Function getCharTemplate(ByVal pFields As IFields) As IFields
        Return ET_AddFields(pFields, "LEN2D:D", "LEN3D:D", "MINZ:D", "MAXZ:D", "ENDZ:D", "MAXSLOPE:D", "MAXBOXY:D")
    End Function

    ''' <summary>Polyline Z characteristics, "MaxZ" output: the Z range and steepest slope.</summary>
    Public Function getMaxTemplate(ByVal pFields As IFields) As IFields
        Return ET_AddFields(pFields, "MINZ:D", "MAXZ:D", "MAXSLOPE:D")
    End Function

    ''' <summary>Multiply Zs: the output keeps the input's attribute fields.</summary>
    Public Function getPointOutputFields(ByVal pFields As IFields) As IFields
        Return ET_RemoveFields(pFields)
    End Function

    ''' <summary>Multiply Zs, multipart output: the output keeps the input's attribute fields.</summary>
    Public Function getMultiPointOutputFields(ByVal pFields As IFields) As IFields
        Return ET_RemoveFields(pFields)
    End Function

    ''' <summary>Multipatch to polygon, point output: the input's fields with a point shape.</summary>
    Public Function ETS_PointDefinit(ByVal pFields As IFields) As IFields
        Return ET_FieldsWithShape(pFields, esriGeometryType.esriGeometryPoint)
    End Function

    ''' <summary>Multipatch to polygon, polygon output: the input's fields with a polygon shape.</summary>
    Public Function ETS_PolygonDefinit(ByVal pFields As IFields) As IFields
        Return ET_FieldsWithShape(pFields, esriGeometryType.esriGeometryPolygon)
    End Function

    ''' <summary>A new field set with the fields of pFields, the shape field's geometry type
    ''' replaced (Z, M and spatial reference kept).</summary>
    Private Function ET_FieldsWithShape(ByVal pFields As IFields, ByVal eType As esriGeometryType) As IFields
        If pFields Is Nothing Then Return Nothing
        Dim pNew As IFieldsEdit = New FieldsClass
        For i As Integer = 0 To pFields.FieldCount - 1
            Dim pField As IField = pFields.Field(i)
            If pField.Type = esriFieldType.esriFieldTypeGeometry AndAlso pField.GeometryDef IsNot Nothing Then
                Dim pDef As IGeometryDefEdit = New GeometryDef
                pDef.GeometryType_2 = eType
                pDef.HasZ_2 = pField.GeometryDef.HasZ
                pDef.HasM_2 = pField.GeometryDef.HasM
                pDef.SpatialReference_2 = pField.GeometryDef.SpatialReference
                Dim pShape As IFieldEdit = New Field
                pShape.Name_2 = pField.Name
                pShape.Type_2 = esriFieldType.esriFieldTypeGeometry
                pShape.GeometryDef_2 = CType(pDef, IGeometryDef)
                pField = CType(pShape, IField)
            End If
            pNew.AddField(pField)
        Next
        Return CType(pNew, IFields)
    End Function

End Module
End Namespace
