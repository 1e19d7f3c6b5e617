Namespace Global.App

    ''' <summary>
    ''' The About window: the program's version and the licence state, which ETSAbout fills in
    ''' (lblLic, and the licensee in lblName and lblComp) before showing it.
    ''' </summary>
    Public Class AboutForm
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' These labels are Friend so code outside the form can set their text. The constructor
        ''' leaves lblName, lblComp and lblLic empty and sets only their bounds.
        ''' </summary>
        Friend lblAbout As New Label()
        Friend lblLicensedTo As New Label()
        Friend lblName As New Label()
        Friend lblComp As New Label()
        Friend lblLic As New Label()
        Private ReadOnly picLogo As New PictureBox()
        Private WithEvents btnOK As New Button()

        Public Sub New()
            ' sArcGIS goes into the caption after the call. If ET_GetETSVersion leaves it
            ' untouched, the caption ends in "for ArcGIS " with nothing after it.
            Dim sArcGIS As String = String.Empty
            Dim sVersion As String = SpatialFunctions.ET_GetETSVersion(sArcGIS)
            Text = "About FenlaNia"
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            StartPosition = FormStartPosition.CenterScreen
            ClientSize = New Size(380, 200)
            picLogo.Image = ImageResources.ets2
            picLogo.SetBounds(12, 12, 48, 48)
            lblAbout.SetBounds(72, 12, 296, 48)
            lblAbout.Text = "FenlaNia " & sVersion & " for ArcGIS " & sArcGIS
            lblLicensedTo.SetBounds(72, 66, 296, 18)
            lblLicensedTo.Text = "Licensed to:"
            lblName.SetBounds(90, 86, 278, 18)
            lblComp.SetBounds(90, 106, 278, 18)
            lblLic.SetBounds(72, 130, 296, 24)
            ' The bold font is derived from the form's current Font, so it follows the form's font
            ' only as it is at this point.
            lblLic.Font = New Font(Font, FontStyle.Bold)
            btnOK.Text = "OK"
            btnOK.DialogResult = DialogResult.OK
            ' The button's right edge is 293 + 75 = 368, which leaves the same 12-pixel margin as
            ' the logo inside the 380-wide client area.
            btnOK.SetBounds(293, 165, 75, 25)
            AcceptButton = btnOK
            Controls.AddRange(New Control() {picLogo, lblAbout, lblLicensedTo, lblName, lblComp, lblLic, btnOK})
        End Sub

    End Class

End Namespace
