Imports App
' The small dialogs the profile window opens, each with only the controls and members its callers
' use. They are laid out in code: a column of labelled fields over OK and Cancel.

''' <summary>Shared layout: labelled rows from the top, OK and Cancel at the bottom.</summary>
Public MustInherit Class frmETS_DialogBase
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Holds the y position of the next row. It starts at a 12 px top margin, AddRow advances it,
    ''' and FinishLayout reads it to place the buttons and set the form height.
    ''' </summary>
    Private m_top As Integer = 12
    ''' <summary>
    ''' The button sets the form's DialogResult before its Click handlers run. So a handler that
    ''' resets DialogResult to None keeps the dialog open; the subclasses rely on this to reject bad
    ''' input.
    ''' </summary>
    Protected ReadOnly OkButton As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
    Protected ReadOnly CancelDialogButton As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}

    Protected Sub New(ByVal title As String)
        Me.Text = title
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        ' Manual placement makes the dialog use the Location its caller sets before ShowDialog, as
        ' EditProfileOptions does with its offset point.
        Me.StartPosition = FormStartPosition.Manual
        ' Enter acts as OK and Esc acts as Cancel, so both keys go through the same handlers as
        ' the buttons.
        Me.AcceptButton = OkButton
        Me.CancelButton = CancelDialogButton
    End Sub

    ''' <summary>Puts a caption and a control on the next row.</summary>
    Protected Function AddRow(Of T As Control)(ByVal caption As String, ByVal ctl As T) As T
        ' The caption sits 3 px lower than its control so its text lines up with the control's
        ' text. Every caption has a fixed 150 px width.
        Dim lbl As New Label With {.Text = caption, .Left = 12, .Top = m_top + 3, .Width = 150, .AutoSize = False}
        ctl.Left = 170
        ctl.Top = m_top
        ' Controls narrower than 150 px are widened to 150, while labels are always set to exactly
        ' 150, even when wider. This keeps the value column even.
        If ctl.Width < 150 OrElse TypeOf ctl Is Label Then ctl.Width = 150
        Controls.Add(lbl)
        Controls.Add(ctl)
        ' The next row starts at least 28 px lower: a 20 px control gives max(20,22)+6 = 28, while
        ' a 40 px control gives 46.
        m_top += Math.Max(ctl.Height, 22) + 6
        Return ctl
    End Function

    ''' <summary>Places OK and Cancel under the rows and sizes the form.</summary>
    Protected Sub FinishLayout()
        ' With three 28 px rows, m_top ends at 12+3·28 = 96. The buttons go at y 104, and the
        ' client height of 141 leaves a 12 px bottom margin.
        OkButton.SetBounds(170, m_top + 8, 70, 25)
        CancelDialogButton.SetBounds(250, m_top + 8, 70, 25)
        Controls.Add(OkButton)
        Controls.Add(CancelDialogButton)
        Me.ClientSize = New Size(340, m_top + 45)
    End Sub

    ''' <summary>A button showing a colour; clicking it picks another.</summary>
    Protected Shared Function ColorPicker(ByVal c As Color) As Button
        ' The chosen colour is kept in BackColor, which callers read back in their Apply methods.
        Dim b As New Button With {.BackColor = c, .FlatStyle = FlatStyle.Flat}
        AddHandler b.Click, Sub(s, e)
                                ' The colour dialog opens on the current colour; cancelling it
                                ' leaves BackColor unchanged.
                                Using cd As New ColorDialog With {.Color = b.BackColor}
                                    If cd.ShowDialog() = DialogResult.OK Then b.BackColor = cd.Color
                                End Using
                            End Sub
        Return b
    End Function

    ''' <summary>True when the text is a number; else says so and keeps the dialog open.</summary>
    Protected Function IsNumber(ByVal box As TextBox) As Boolean
        Dim d As Double
        ' TryParse follows the current culture, as the CDbl conversions after it do, so text that
        ' passes here also converts there.
        If Double.TryParse(box.Text, d) Then Return True
        ' Shows the rejected text after a string-table prefix, then focuses the box so the user
        ' can correct it.
        MsgBox(StringTable.sw(28451) & box.Text, MsgBoxStyle.OkOnly)
        box.Focus()
        Return False
    End Function
End Class

''' <summary>Chooses the surface (or the line's own Z) of a new surface profile.</summary>
Public Class frmETS_AddSurface
    Inherits frmETS_DialogBase
    ''' <summary>
    ''' Must be set before ShowDialog, because OnLoad reads it.
    ''' </summary>
    Public profNames As List(Of String)
    Friend ReadOnly SurfaceComboBox As ComboBox

    Public Sub New(ByVal mainForm As frmETS_Profile)
        MyBase.New("Add Surface")
        SurfaceComboBox = AddRow("Surface", New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList})
        FinishLayout()
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' When the list is Nothing, the combo stays empty. Otherwise the first name is
        ' preselected, so SelectedItem is set on OK whenever the list has entries.
        If profNames IsNot Nothing Then SurfaceComboBox.Items.AddRange(profNames.ToArray)
        If SurfaceComboBox.Items.Count > 0 Then SurfaceComboBox.SelectedIndex = 0
    End Sub
End Class

''' <summary>The chart's settings (title, axes, fills, vertical scale); OK applies them to the chart and keeps them.</summary>
Public Class frmETS_Options
    Inherits frmETS_DialogBase
    Private ReadOnly m_main As frmETS_Profile
    Private ReadOnly m_grid As New PropertyGrid With {.Height = 360, .Width = 400}

    Public Sub New(ByVal mainForm As frmETS_Profile)
        MyBase.New("Chart Options")
        m_main = mainForm
        m_grid.SetBounds(12, 12, 420, 380)
        Controls.Add(m_grid)
        ' This dialog places its own grid and buttons at fixed positions instead of using AddRow
        ' and FinishLayout.
        OkButton.SetBounds(282, 400, 70, 25)
        CancelDialogButton.SetBounds(362, 400, 70, 25)
        Controls.Add(OkButton)
        Controls.Add(CancelDialogButton)
        ClientSize = New Size(444, 436)
        AddHandler OkButton.Click, AddressOf Apply
        ' The grid edits AppConfig.Settings in place, so Cancel reloads the stored settings to
        ' discard those edits.
        AddHandler CancelDialogButton.Click, Sub(s, e) AppConfig.Reload()
    End Sub

    ''' <summary>
    ''' Must run before ShowDialog so the grid has an object to edit.
    ''' </summary>
    Public Sub initChartProperties()
        m_grid.SelectedObject = AppConfig.Settings
    End Sub

    Private Sub Apply(ByVal sender As Object, ByVal e As EventArgs)
        ' Saves first, then asks the main form to apply the settings to the chart.
        AppConfig.Settings.Save()
        m_main.updateChartSettings(False)
    End Sub
End Class

''' <summary>Observer and target heights and the rotation step of the line of sight; OK recomputes the visibility.</summary>
Public Class frmETS_LosOptions
    Inherits frmETS_DialogBase
    Private ReadOnly m_main As frmETS_Profile
    Friend ReadOnly ObserverOffsetTextBox As TextBox
    Friend ReadOnly TargetOffsetTextBox As TextBox
    Friend ReadOnly RotationAngleTextBox As TextBox

    Public Sub New(ByVal mainForm As frmETS_Profile)
        MyBase.New("Line of Sight Options")
        m_main = mainForm
        ObserverOffsetTextBox = AddRow("Observer offset", New TextBox)
        TargetOffsetTextBox = AddRow("Target offset", New TextBox)
        RotationAngleTextBox = AddRow("Rotation angle (degrees)", New TextBox)
        FinishLayout()
        AddHandler OkButton.Click, AddressOf Apply
    End Sub

    Public Sub initProperties()
        ' Shows the stored values with ToString in the current culture, the same format IsNumber
        ' and CDbl read back.
        ObserverOffsetTextBox.Text = AppConfig.Settings.VisObserverOffset.ToString
        TargetOffsetTextBox.Text = AppConfig.Settings.VisTargetOffset.ToString
        RotationAngleTextBox.Text = AppConfig.Settings.VisRotationAngle.ToString
    End Sub

    Private Sub Apply(ByVal sender As Object, ByVal e As EventArgs)
        ' AndAlso stops at the first box that fails, so only one message appears and focus goes to
        ' that box.
        If Not (IsNumber(ObserverOffsetTextBox) AndAlso IsNumber(TargetOffsetTextBox) AndAlso IsNumber(RotationAngleTextBox)) Then
            ' Resetting the result keeps the dialog open after a rejected value.
            DialogResult = DialogResult.None
            Return
        End If
        AppConfig.Settings.VisObserverOffset = CDbl(ObserverOffsetTextBox.Text)
        AppConfig.Settings.VisTargetOffset = CDbl(TargetOffsetTextBox.Text)
        AppConfig.Settings.VisRotationAngle = CDbl(RotationAngleTextBox.Text)
        ' The new values are saved before updateProfileCreation runs.
        AppConfig.Settings.Save()
        m_main.updateProfileCreation()
    End Sub
End Class

''' <summary>The sample distance along a line. Its callers name its box and labels differently; they
''' all reach the same controls.</summary>
Public Class frmETS_SampleDistance
    Inherits frmETS_DialogBase
    Friend ReadOnly LineLengthLabel As Label
    Friend ReadOnly SampleDistanceTextBox As TextBox
    Friend ReadOnly lblETsurfLayer As New Label With {.Text = "Surface", .Left = 12, .AutoSize = True}
    Friend ReadOnly lblETSurfPath As New Label With {.Left = 170, .AutoSize = True}
    Friend ReadOnly lblMeter As New Label With {.AutoSize = True}
    Friend ReadOnly lblStaticVertices As New Label With {.Left = 12, .AutoSize = True}

    Public Sub New()
        MyBase.New("Sample Distance")
        LineLengthLabel = AddRow("Line length", New Label)
        SampleDistanceTextBox = AddRow("Sample distance", New TextBox)
        ' Puts the unit label just right of the box, 3 px lower to match the row captions.
        lblMeter.Left = SampleDistanceTextBox.Right + 4
        lblMeter.Top = SampleDistanceTextBox.Top + 3
        lblETsurfLayer.Top = OkButton.Top
        Controls.AddRange(New Control() {lblMeter, lblStaticVertices})
        FinishLayout()
        ' Closes with OK only when the sample distance parses as a number.
        AddHandler OkButton.Click, Sub(s, e) If Not IsNumber(SampleDistanceTextBox) Then DialogResult = DialogResult.None
    End Sub

    ''' <summary>
    ''' Another name for SampleDistanceTextBox, so callers using either name reach the same box.
    ''' </summary>
    Friend ReadOnly Property txtSampleDistance As TextBox
        Get
            Return SampleDistanceTextBox
        End Get
    End Property
End Class

''' <summary>The station at which to label the profiles.</summary>
Public Class frmETS_AddLabel
    Inherits frmETS_DialogBase
    Friend ReadOnly LineLengthLabel As Label
    Friend ReadOnly PositionTextBox As TextBox

    Public Sub New()
        MyBase.New("Add Label at Station")
        LineLengthLabel = AddRow("Line length", New Label)
        PositionTextBox = AddRow("Station", New TextBox)
        FinishLayout()
        ' Keeps the dialog open unless the station parses as a number.
        AddHandler OkButton.Click, Sub(s, e) If Not IsNumber(PositionTextBox) Then DialogResult = DialogResult.None
    End Sub
End Class

''' <summary>Length of the cross sections and the step between them.</summary>
Public Class frmETS_CrossSection
    Inherits frmETS_DialogBase
    Friend ReadOnly LineLengthLabel As Label
    Friend ReadOnly SectionLengthTextBox As TextBox
    Friend ReadOnly SectionStepTextBox As TextBox

    Public Sub New()
        MyBase.New("Cross Sections")
        LineLengthLabel = AddRow("Line length", New Label)
        SectionLengthTextBox = AddRow("Section length", New TextBox)
        SectionStepTextBox = AddRow("Step", New TextBox)
        FinishLayout()
        ' Both boxes must parse; the first failure shows its message and keeps the dialog open.
        AddHandler OkButton.Click, Sub(s, e) If Not (IsNumber(SectionLengthTextBox) AndAlso IsNumber(SectionStepTextBox)) Then DialogResult = DialogResult.None
    End Sub
End Class

''' <summary>A surface profile's drawing: line, fill, data points and labels.</summary>
Public Class frmETS_ProfileOptions
    Inherits frmETS_DialogBase
    Private ReadOnly m_main As frmETS_Profile
    ''' <summary>
    ''' Set by initProfileProperties and written back by Apply, so that method must run before the
    ''' user can press OK.
    ''' </summary>
    Private m_sym As ZalsaZo.profileSymbology
    Friend ReadOnly LineColorButton As Button = ColorPicker(Color.Black)
    Friend ReadOnly LineWidthBox As New NumericUpDown With {.Minimum = 1, .Maximum = 10}
    Friend ReadOnly LineStyleCombo As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Friend ReadOnly FillColorButton As Button = ColorPicker(Color.White)
    Friend ReadOnly FillCheck As New CheckBox
    Friend ReadOnly PointsCheck As New CheckBox
    Friend ReadOnly LabelPointsCheck As New CheckBox

    Public Sub New(ByVal mainForm As frmETS_Profile)
        MyBase.New("Profile Options")
        m_main = mainForm
        ' Fills the style list with the DashStyle names so that initProfileProperties can select
        ' an entry by the style's name.
        LineStyleCombo.Items.AddRange([Enum].GetNames(GetType(Drawing2D.DashStyle)))
        AddRow("Line colour", LineColorButton)
        AddRow("Line width", LineWidthBox)
        AddRow("Line style", LineStyleCombo)
        AddRow("Fill", FillCheck)
        AddRow("Fill colour", FillColorButton)
        AddRow("Data points", PointsCheck)
        AddRow("Label points", LabelPointsCheck)
        FinishLayout()
        AddHandler OkButton.Click, AddressOf Apply
    End Sub

    Public Sub initProfileProperties(ByVal sym As ZalsaZo.profileSymbology)
        m_sym = sym
        Text = sym.Name
        LineColorButton.BackColor = sym.line.color
        ' Clamps the width to the 1–10 range of the box before assigning it, since a Value outside
        ' that range throws. For example, 0.5 becomes 1 and 12 becomes 10.
        LineWidthBox.Value = CDec(Math.Max(1, Math.Min(10, sym.line.width)))
        LineStyleCombo.Text = sym.line.style.ToString
        ' Any fill type other than None shows as checked.
        FillCheck.Checked = sym.fill.pType <> ZalsaZo.fillType.None
        FillColorButton.BackColor = sym.fill.pColor
        PointsCheck.Checked = sym.symbol.visible
        LabelPointsCheck.Checked = sym.labelPoints
    End Sub

    Private Sub Apply(ByVal sender As Object, ByVal e As EventArgs)
        m_sym.line.color = LineColorButton.BackColor
        m_sym.line.width = CSng(LineWidthBox.Value)
        m_sym.line.style = DrawingStyleParser.getDashStyle(LineStyleCombo.Text)
        ' Unchecking sets None. Checking keeps an existing fill type, or turns None into Solid, so
        ' a hatch fill survives a round trip through this dialog.
        m_sym.fill.pType = If(FillCheck.Checked, If(m_sym.fill.pType = ZalsaZo.fillType.None, ZalsaZo.fillType.Solid, m_sym.fill.pType), ZalsaZo.fillType.None)
        m_sym.fill.pColor = FillColorButton.BackColor
        m_sym.symbol.visible = PointsCheck.Checked
        m_sym.labelPoints = LabelPointsCheck.Checked
        ' Once every field is written into the shared symbology object, the main form is asked to
        ' redraw that profile by name.
        m_main.updateProfileSymbol(m_sym.Name)
    End Sub
End Class

''' <summary>How the crossings of a line layer are drawn: marker colour and size, labels.</summary>
Public Class frmETS_InterPointOptions
    Inherits frmETS_DialogBase
    Private ReadOnly m_main As frmETS_Profile
    Private m_sym As ZalsaZo.profileSymbology
    Friend ReadOnly PointColorButton As Button = ColorPicker(Color.Black)
    Friend ReadOnly PointSizeBox As New NumericUpDown With {.Minimum = 1, .Maximum = 20}
    Friend ReadOnly LabelsCheck As New CheckBox

    Public Sub New(ByVal mainForm As frmETS_Profile)
        MyBase.New("Crossing Points")
        m_main = mainForm
        AddRow("Colour", PointColorButton)
        AddRow("Size", PointSizeBox)
        AddRow("Labels", LabelsCheck)
        FinishLayout()
        AddHandler OkButton.Click, AddressOf Apply
    End Sub

    ''' <summary>
    ''' Like the profile options, this must run before OK, because Apply writes into the object
    ''' stored here.
    ''' </summary>
    Public Sub initInterPointProperties(ByVal sym As ZalsaZo.profileSymbology)
        m_sym = sym
        Text = sym.Name
        PointColorButton.BackColor = sym.symbol.Fill.pColor
        ' Clamps the marker size to the box's 1–20 range; for example, 25 shows as 20.
        PointSizeBox.Value = CDec(Math.Max(1, Math.Min(20, sym.symbol.Size)))
        ' Any nonzero value counts as labels shown.
        LabelsCheck.Checked = sym.symbol.labelVisible <> 0
    End Sub

    Private Sub Apply(ByVal sender As Object, ByVal e As EventArgs)
        m_sym.symbol.Fill.pColor = PointColorButton.BackColor
        m_sym.symbol.Size = CSng(PointSizeBox.Value)
        ' 8 shows the labels, as the line options write it.
        m_sym.symbol.labelVisible = If(LabelsCheck.Checked, 8, 0)
        m_main.updateProfileSymbol(m_sym.Name)
    End Sub
End Class
