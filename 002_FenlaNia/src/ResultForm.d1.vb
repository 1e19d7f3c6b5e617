' ResultForm: the message under the name frmETG_SlopeAspectHill gives it (branch d1).
Partial Public Class ResultForm

    ''' <summary>The message (frmETG_SlopeAspectHill).</summary>
    Public ReadOnly Property rtfOutput As TextBox
        Get
            Return m_message
        End Get
    End Property

End Class
