''' <summary>
''' Shows a dialog where the user picks an output feature class location and ticks any of four
''' checkboxes. The chosen location's full name is displayed in txtResult. Save is enabled only when
''' that text is non-empty and at least one box is checked. Save and dismiss close the form with OK
''' or Cancel for the caller to read.
''' </summary>
Public Class frmETS_SaveGraphicsAsLayer

    ''' <summary>
    ''' Filled in by ChooseFeatureClassLocation and kept between picks.
    ''' </summary>
    Dim RG As ETHelperFunctions.FCdetails 'Output feature class information
    Public Sub New()
        Me.InitializeComponent()
        Try
            ' Save stays disabled until a location has been chosen.
            Me.SaveButton.Enabled = False
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveButton.Click
        Try
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DismissButton.Click
        Try
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdResultShapeveCutGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResultShape.Click
        Try
            If ETHelperFunctions.ChooseFeatureClassLocation(My.Resources.Surf_SaveStormAreaAs, RG, Me) = True Then
                Me.txtResult.Text = RG.fullName
            Else
                ' Clearing the text on a failed or cancelled pick stops an earlier path from
                ' keeping Save enabled.
                Me.txtResult.Text = String.Empty
            End If
            enableSaveEnvelopesBtn()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub enableSaveEnvelopesBtn()
        Try
            ' Resetting first means any exit, including an exception, leaves Save disabled unless
            ' both tests pass.
            Me.SaveButton.Enabled = False
            If Not Me.txtResult.Text = String.Empty Then
                If (Me.ProfileCheck.Checked Or _
                    Me.BaseCheck.Checked Or _
                    Me.VertCheck.Checked Or _
                    Me.DataCheck.Checked) Then
                    Me.SaveButton.Enabled = True
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
