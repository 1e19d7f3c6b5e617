' Edits the line and label symbology of one interline profile, and which surface profile it is
' measured against. initInterLineProperties must run first: it stores the symbology in
' workProfile, fills the combo lists and copies each value into the controls. The dialog buttons
' change only the controls. Apply (lineButtons) writes the control values back into workProfile,
' re-interpolates the interline when its surface changed, and asks the main form to redraw.
' Failures in init and apply are logged; the other handlers swallow exceptions silently.
Option Explicit On

Imports System.Windows.Forms
Imports App

Public Class frmETS_InterLineOptions

    ''' <summary>
    ''' Symbology being edited; set by initInterLineProperties and written by lineButtons, so Apply
    ''' before init fails inside the logged Try.
    ''' </summary>
    Public workProfile As ZalsaZo.profileSymbology
    ''' <summary>
    ''' Supplies the layer and profile collections (cControl) and the map redraw call used on Apply.
    ''' </summary>
    Dim pMainForm As frmETS_Profile


    ''' <summary>
    ''' Only keeps the main form; the controls stay empty until initInterLineProperties is called.
    ''' </summary>
    Public Sub New(ByRef mainForm As frmETS_Profile)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        pMainForm = mainForm

    End Sub

    ''' <summary>
    ''' Loads the form from the given symbology and the interline record of the same name; any
    ''' exception stops loading at that step and is logged.
    ''' </summary>
    Public Sub initInterLineProperties(ByRef pProfileSym As ZalsaZo.profileSymbology)
        '--------------------------------------------------------------------------
        'Initiate the form with the current workProfile interLineProperties values
        '--------------------------------------------------------------------------
        Dim pInterLine As ZalsaZo.pInter
        Dim apLayer As ZalsaZo.layerDef

        Try
            workProfile = pProfileSym

            ' The lists must exist before SelectedItem is assigned below, since the thickness
            ' selection has to match one of the strings "1" to "10" added there.
            Call initLineControls()

            Me.LayerNameBox.Text = pProfileSym.Name
            Me.LineTypeCombo.Text = pProfileSym.line.style.ToString
            Me.LineThicknessCombo.SelectedItem = pProfileSym.line.width.ToString
            Me.LineColorButton.BackColor = pProfileSym.line.color

            'setting the form's Label controls to current interline label properties
            If pProfileSym.layerSymbol = True Then
                ' Layer symbology hides and disables the color button, the same state
                ' LayerRadio_CheckedChanged sets when the radio changes.
                Me.LayerRadio.Checked = pProfileSym.layerSymbol
                Me.LineColorButton.Visible = False
                Me.LineColorButton.Enabled = False
            Else
                Me.UserRadio.Checked = True
                Me.LineColorButton.Visible = True
                Me.LineColorButton.Enabled = True

            End If
            Me.LayerRadio.Checked = pProfileSym.layerSymbol

            Me.LabelFontButton.Font = pProfileSym.symbol.labelFont
            Me.LabelFontButton.ForeColor = pProfileSym.symbol.labelColor
            Me.LabelBackCheck.Checked = pProfileSym.symbol.labelBackDisplay
            Me.LabelBackButton.BackColor = pProfileSym.symbol.labelBackground
            Me.LabelLineButton.BackColor = pProfileSym.symbol.labelBorder
            ' Stored as an integer; any nonzero value counts as visible, and Apply writes back 8
            ' or 0.
            Me.LabelsCheck.Checked = pProfileSym.symbol.labelVisible <> 0


            Dim labPosn As Integer
            Dim labLoc As Integer
            ' labelPosition packs two digits: tens pick the place relative to the line (0 above, 1
            ' at elevation, 2 below), units pick one of nine position radios. For example 23 gives
            ' "below Line" and Position3Radio; digits outside these cases leave the controls
            ' unchanged.
            labPosn = pProfileSym.symbol.labelPosition \ 10
            Select Case labPosn

                Case (0)
                    Me.LocationOnLineCombo.Text = "Above Line"

                Case (1)
                    Me.LocationOnLineCombo.Text = "at Elevation"

                Case (2)
                    Me.LocationOnLineCombo.Text = "below Line"

            End Select

            labLoc = pProfileSym.symbol.labelPosition Mod 10
            Select Case labLoc

                Case (1)
                    Me.Position1Radio.Checked = True

                Case (2)
                    Me.Position2Radio.Checked = True

                Case (3)
                    Me.Position3Radio.Checked = True

                Case (4)
                    Me.Position4Radio.Checked = True

                Case (5)
                    Me.Position5Radio.Checked = True


                Case (6)
                    Me.Position6Radio.Checked = True


                Case (7)
                    Me.Position7Radio.Checked = True


                Case (8)
                    Me.Position8Radio.Checked = True


                Case (9)
                    Me.Position9Radio.Checked = True
            End Select


            '-----------------------------------------------------------------------------
            'look at all layers and list the names of the profile layers in the combo box
            For Each apLayer In Me.pMainForm.cControl.colNames

                ' Only surface profiles can be chosen as the intersected surface.
                If apLayer.pType = StringTable.sw(41447) Then
                    ' Only layers whose type matches that string-table entry are offered as
                    ' surfaces; entries are appended on each call.
                    Dim z As Integer = Me.SurfaceCombo.Items.Add(apLayer.pName)
                End If
            Next

            ' The interline record is found by the symbology's name and shows the surface it is
            ' currently interpolated against.
            pInterLine = Me.pMainForm.cControl.ColProfiles.Item(pProfileSym.Name)
            Me.SurfaceCombo.Text = pInterLine.Surface

        Catch ex As Exception
            ' The version string is appended so logged errors can be matched to a build.
            Dim message As String = "Error " & ex.Message & SpatialFunctions.ET_GetVerString()
            LogFile.ET_WriteLogEntry(message, Me.Name & ":initInterLineProperties Problem", False)

        End Try
    End Sub

    ''' <summary>
    ''' The dialog starts from the current color, and Cancel keeps it; workProfile itself changes
    ''' only on Apply.
    ''' </summary>
    Private Sub LineColorButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LineColorButton.Click
        Try
            Me.ColorDialog.Color = Me.LineColorButton.BackColor
            If Me.ColorDialog.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
                Me.LineColorButton.BackColor = Me.ColorDialog.Color
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub LabelFontButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelFontButton.Click

        Try
            Me.FontDialog.Font = Me.LabelFontButton.Font
            Me.FontDialog.Color = Me.LabelFontButton.ForeColor
            If Me.FontDialog.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
                Me.LabelFontButton.Font = FontDialog.Font
                Me.LabelFontButton.ForeColor = FontDialog.Color
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub LabelBackButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelBackButton.Click

        Try
            Me.ColorDialog.Color = LabelBackButton.BackColor
            If Me.ColorDialog.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
                Me.LabelBackButton.BackColor = Me.ColorDialog.Color
                ' The font button takes the background too, so it previews label text over the
                ' label background.
                Me.LabelFontButton.BackColor = Me.ColorDialog.Color
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub LabelLineButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelLineButton.Click

        Try
            Me.ColorDialog.Color = Me.LabelLineButton.BackColor
            If Me.ColorDialog.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
                Me.LabelLineButton.BackColor = Me.ColorDialog.Color
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Apply leaves the form open, so changes can be applied and seen on the map repeatedly.
    ''' </summary>
    Private Sub ApplyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyButton.Click
        Try

            Call lineButtons()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Try
            ' Values not yet applied are discarded, because workProfile changes only in
            ' lineButtons.
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies every control back into workProfile, re-encodes the label position, switches the
    ''' surface if needed and redraws the line. A failure part way leaves the fields assigned before
    ''' it changed and is logged.
    ''' </summary>
    Private Sub lineButtons()
        Try
            workProfile.line.style = DrawingStyleParser.getDashStyle(Me.LineTypeCombo.Text)
            workProfile.line.color = Me.LineColorButton.BackColor
            ' With no thickness selected, SelectedItem is Nothing and ToString throws; style and
            ' color are already set by then.
            workProfile.line.width = CInt(Me.LineThicknessCombo.SelectedItem.ToString)
            workProfile.layerSymbol = Me.LayerRadio.Checked

            workProfile.symbol.labelFont = Me.LabelFontButton.Font
            workProfile.symbol.labelColor = Me.LabelFontButton.ForeColor
            workProfile.symbol.labelBackDisplay = Me.LabelBackCheck.Checked
            workProfile.symbol.labelBackground = Me.LabelBackButton.BackColor
            workProfile.symbol.labelBorder = Me.LabelLineButton.BackColor

            If Me.LabelsCheck.Checked = True Then
                ' Visibility is stored as 8 rather than 1; init treats any nonzero value as
                ' checked.
                workProfile.symbol.labelVisible = 8
            Else
                workProfile.symbol.labelVisible = 0
            End If
            Dim intLabLoc As Integer
            Dim intLabX As Integer

            ' The first checked radio wins; if none is checked, intLabLoc stays 0.
            If Me.Position1Radio.Checked = True Then
                intLabLoc = 1
            Else
                If Me.Position2Radio.Checked = True Then
                    intLabLoc = 2
                Else
                    If Me.Position3Radio.Checked = True Then
                        intLabLoc = 3
                    Else
                        If Me.Position4Radio.Checked = True Then
                            intLabLoc = 4
                        Else
                            If Me.Position5Radio.Checked = True Then
                                intLabLoc = 5
                            Else
                                If Me.Position6Radio.Checked = True Then
                                    intLabLoc = 6
                                Else
                                    If Me.Position7Radio.Checked = True Then
                                        intLabLoc = 7
                                    Else
                                        If Me.Position8Radio.Checked = True Then
                                            intLabLoc = 8
                                        Else
                                            If Me.Position9Radio.Checked = True Then
                                                intLabLoc = 9
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' Matching is exact and case-sensitive against the strings added in initLineControls;
            ' any other text leaves intLabX at 0, the same as "Above Line".
            Select Case Me.LocationOnLineCombo.Text
                Case Is = "Above Line"
                    intLabX = 0

                Case Is = "at Elevation"
                    intLabX = 10

                Case Is = "below Line"
                    intLabX = 20
            End Select
            ' Example: "at Elevation" with Position7Radio gives 10 + 7 = 17, which init decodes
            ' back to the same two controls.
            workProfile.symbol.labelPosition = intLabX + intLabLoc


            Dim pInter As ZalsaZo.pInter
            pInter = Me.pMainForm.cControl.ColProfiles.Item(workProfile.Name)

            ' Interpolation runs only when the surface name changed, so applying again with the
            ' same surface does not recompute it.
            If pInter.Surface <> Me.SurfaceCombo.Text Then
                pInter.Surface = Me.SurfaceCombo.Text
                ' The surface is looked up by its name in the same profile collection that holds
                ' the interline record.
                Dim aProfile As ZalsaZo.Profile = Me.pMainForm.cControl.ColProfiles.Item(pInter.Surface)
                Call SurfaceLayerHelpers.InterpolateProfile(pInter, aProfile)
            End If

            'update the line on map
            pMainForm.updateProfileSymbol(workProfile.Name, False)


        Catch ex As Exception
            Dim message As String = "Error " & ex.Message & SpatialFunctions.ET_GetVerString()
            ' The log result is kept but not used.
            Dim step1 As Boolean = LogFile.ET_WriteLogEntry(message, Me.Name & ":lineButtons Problem", False)
        End Try

    End Sub

    ''' <summary>
    ''' Fills the line type, label location and thickness (1 to 10) lists. The location strings must
    ''' match those tested in initInterLineProperties and lineButtons exactly.
    ''' </summary>
    Private Sub initLineControls()
        ' fill the combo boxes with their choices

        Try
            Me.LineTypeCombo.Items.Add("Solid")
            Dim x As Integer = Me.LineTypeCombo.Items.Add("Dash")
            Dim y As Integer = Me.LineTypeCombo.Items.Add("DashDot")
            Dim z As Integer = Me.LineTypeCombo.Items.Add("DashDotDot")
            Me.LineTypeCombo.Items.Add("Dot")

            Me.LocationOnLineCombo.Items.Add("Above Line")
            Dim y1 As Integer = Me.LocationOnLineCombo.Items.Add("at Elevation")
            Dim y2 As Integer = Me.LocationOnLineCombo.Items.Add("below Line")

            For i As Integer = 1 To 10
                Dim b As Integer = Me.LineThicknessCombo.Items.Add(i.ToString)
            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Also fires when initInterLineProperties sets the radio, so the color button follows the
    ''' stored layerSymbol value.
    ''' </summary>
    Private Sub LayerRadio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LayerRadio.CheckedChanged

        Try
            If Me.LayerRadio.Checked = True Then
                Me.LineColorButton.Visible = False
                Me.LineColorButton.Enabled = False
            Else
                Me.LineColorButton.Visible = True
                Me.LineColorButton.Enabled = True
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
