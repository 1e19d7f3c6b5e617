' Temporary (helper G): pieces the Esri TIN dialogs need that other helpers' files will hold. The
' lead reconciles them at merge.

''' <summary>The message box of the result window under the name frmETG_EsriTINToRaster uses.</summary>
Partial Public Class ResultForm
    Public ReadOnly Property rtfMsg As TextBox
        Get
            Return m_message
        End Get
    End Property
End Class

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
