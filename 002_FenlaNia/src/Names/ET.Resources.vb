Namespace ET
    ''' <summary>The named texts frmETG_EsriTINToRaster reads (no file held them), written from its
    ''' calls: each name is its text, with spaces for the underscores.</summary>
    Public NotInheritable Class Resources
        Public Shared ReadOnly Property Instance As New Resources

        Public Function GetString(ByVal name As String) As String
            Return name.Replace("_"c, " "c).TrimEnd()
        End Function
    End Class
End Namespace
