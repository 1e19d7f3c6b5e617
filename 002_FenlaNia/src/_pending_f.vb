' Temporary (helper F): pieces the ET TIN dialogs need that other helpers' files hold or will
' hold. The lead reconciles them at merge.

''' <summary>The message of the result window under the names the ET TIN dialogs use.</summary>
Partial Public Class ResultForm
    ''' <summary>The message (frmAnalizeTINWizard).</summary>
    Public ReadOnly Property lblMessage As TextBox
        Get
            Return txtViolMessage
        End Get
    End Property
    ''' <summary>The message (frmETS_VolumeForPolygons).</summary>
    Public ReadOnly Property TextBoxResults As TextBox
        Get
            Return txtViolMessage
        End Get
    End Property
    ''' <summary>The message (frmInterpolateContours).</summary>
    Public ReadOnly Property ResultText As TextBox
        Get
            Return txtViolMessage
        End Get
    End Property
    ''' <summary>The message (frmTIN2EdgesNodes).</summary>
    Public ReadOnly Property strStatusLabel As TextBox
        Get
            Return txtViolMessage
        End Get
    End Property
    ''' <summary>The message (frmTINSlopeAspect).</summary>
    Public ReadOnly Property dwf As TextBox
        Get
            Return txtViolMessage
        End Get
    End Property
    ''' <summary>The message (frmTinVolume).</summary>
    Public ReadOnly Property txtmessage As TextBox
        Get
            Return txtViolMessage
        End Get
    End Property
    ''' <summary>The message (frmBuildTinWizard).</summary>
    Public ReadOnly Property tbl As TextBox
        Get
            Return txtViolMessage
        End Get
    End Property
End Class
