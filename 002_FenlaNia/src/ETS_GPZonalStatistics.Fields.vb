' The two schema helpers ETS_GPZonalStatistics.Validate calls (no file held them), written from
' that call: each takes the copied schema of the zones and returns it without the fields a
' previous run left under the statistics suffix it names, so the fields added next are not doubled.
Imports ESRI.ArcGIS.Geodatabase

Partial Public Class ETS_GPZonalStatistics

    Private Shared Function RemoveMinFields(ByVal pFields As IFieldsEdit) As IFields
        Return WithoutSuffix(pFields, "_MIN")
    End Function

    Private Shared Function RemoveMaxFields(ByVal pFields As IFieldsEdit) As IFields
        Return WithoutSuffix(pFields, "_MAX")
    End Function

    Private Shared Function WithoutSuffix(ByVal pFields As IFieldsEdit, ByVal sSuffix As String) As IFields
        Dim pNew As IFieldsEdit = New Fields
        For i As Integer = 0 To pFields.FieldCount - 1
            If Not pFields.Field(i).Name.EndsWith(sSuffix, StringComparison.OrdinalIgnoreCase) Then pNew.AddField(pFields.Field(i))
        Next
        Return pNew
    End Function

End Class
