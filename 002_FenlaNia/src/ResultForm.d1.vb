' ResultForm: the message under the names frmETG_SlopeAspectHill, frmETG_Smooth, frmETG_ClipRasterEnvelope, frmETG_ClipEraseRaster and frmETG_ChangeRasterType give it (branch d1).
Partial Public Class ResultForm

    ''' <summary>The message (frmETG_SlopeAspectHill).</summary>
    Public ReadOnly Property rtfOutput As TextBox
        Get
            Return m_message
        End Get
    End Property

    ''' <summary>The message (frmETG_Smooth).</summary>
    Public ReadOnly Property txtSuc As TextBox
        Get
            Return m_message
        End Get
    End Property

    ''' <summary>The message (frmETG_ClipRasterEnvelope).</summary>
    Public ReadOnly Property wpLastpage As TextBox
        Get
            Return m_message
        End Get
    End Property

    ''' <summary>The message (frmETG_ClipEraseRaster).</summary>
    Public ReadOnly Property txtMessage As TextBox
        Get
            Return m_message
        End Get
    End Property

    ''' <summary>The message (frmETG_ChangeRasterType).</summary>
    Public ReadOnly Property lblResultText As TextBox
        Get
            Return m_message
        End Get
    End Property

End Class
