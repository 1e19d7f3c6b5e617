Namespace Global.App

''' <summary>
''' The result window the tool dialogs show after a run: the run's title (Text) and one message
''' (the outcome or the engine's reason), closed with OK. The dialogs name the message under many
''' names; each of them is the one message box.
''' </summary>
Public Class ResultForm
    Inherits System.Windows.Forms.Form

    Private ReadOnly m_message As New TextBox
    Private ReadOnly m_ok As New Button

    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.ClientSize = New System.Drawing.Size(360, 150)
        m_message.Multiline = True
        m_message.ReadOnly = True
        m_message.ScrollBars = ScrollBars.Vertical
        m_message.SetBounds(10, 10, 340, 95)
        m_ok.Text = "OK"
        m_ok.DialogResult = DialogResult.OK
        m_ok.SetBounds(275, 115, 75, 25)
        Me.Controls.Add(m_message)
        Me.Controls.Add(m_ok)
        Me.AcceptButton = m_ok
    End Sub

    ''' <summary>The message (frmFeaturesTo3D).</summary>
    Public ReadOnly Property txtResult As TextBox
        Get
            Return m_message
        End Get
    End Property

    ''' <summary>The message (frmZCharsWizard).</summary>
    Public ReadOnly Property txtViolMessage As TextBox
        Get
            Return m_message
        End Get
    End Property

    ''' <summary>The message (frmCleanContoursWizard).</summary>
    Public ReadOnly Property labStat As TextBox
        Get
            Return m_message
        End Get
    End Property

    ''' <summary>The message (frmCleanSpikes).</summary>
    Public ReadOnly Property labDescription As TextBox
        Get
            Return m_message
        End Get
    End Property

    ''' <summary>The message (frmETS_PolylineZSlope).</summary>
    Public ReadOnly Property lblResult As TextBox
        Get
            Return m_message
        End Get
    End Property

    ''' <summary>The message (frmMultiplyOffsetZs).</summary>
    Public ReadOnly Property labStatus As TextBox
        Get
            Return m_message
        End Get
    End Property

    ''' <summary>The message (frmETG_RasterVolumePg, frmETG_RasterVolume, frmZonalStatistics and others).</summary>
    Public ReadOnly Property dwf As TextBox
        Get
            Return m_message
        End Get
    End Property

    ''' <summary>The message (frmETG_Viewshed).</summary>
    Public ReadOnly Property txtVSRinfo As TextBox
        Get
            Return m_message
        End Get
    End Property

    ''' <summary>The message (frmETG_ReplaceNoData).</summary>
    Public ReadOnly Property lblMessage As TextBox
        Get
            Return m_message
        End Get
    End Property

    ''' <summary>The message (frmETG_IDW, frmETG_FeaturesToRaster, frmETG_ContoursToRaster, frmETG_RasterDistance, the cost distance dialogs).</summary>
    Public ReadOnly Property txtReturnData As TextBox
        Get
            Return m_message
        End Get
    End Property

    ''' <summary>The message (frmETG_EsriTINToRaster).</summary>
    Public ReadOnly Property rtfMsg As TextBox
        Get
            Return m_message
        End Get
    End Property

    ''' <summary>The message (frmETS_VolumeForPolygons).</summary>
    Public ReadOnly Property TextBoxResults As TextBox
        Get
            Return m_message
        End Get
    End Property

    ''' <summary>The message (frmInterpolateContours).</summary>
    Public ReadOnly Property ResultText As TextBox
        Get
            Return m_message
        End Get
    End Property

    ''' <summary>The message (frmTIN2EdgesNodes).</summary>
    Public ReadOnly Property strStatusLabel As TextBox
        Get
            Return m_message
        End Get
    End Property

    ''' <summary>The message (frmTinVolume).</summary>
    Public ReadOnly Property txtmessage As TextBox
        Get
            Return m_message
        End Get
    End Property

    ''' <summary>The message (frmBuildTinWizard).</summary>
    Public ReadOnly Property tbl As TextBox
        Get
            Return m_message
        End Get
    End Property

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

    ''' <summary>The message (frmETG_ChangeRasterType).</summary>
    Public ReadOnly Property lblResultText As TextBox
        Get
            Return m_message
        End Get
    End Property

End Class

End Namespace
