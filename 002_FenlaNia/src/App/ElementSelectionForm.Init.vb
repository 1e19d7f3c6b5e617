' ElementSelectionForm's layout and buttons (written for the build: its designer part declared the
' controls but no InitializeComponent): graphics of the map are selected by name and type, as a new
' selection or added to the current one; the selection can be grouped or deleted.
Namespace Global.App
Partial Friend Class ElementSelectionForm

    Private Sub InitializeComponent()
        Label1 = New Label() With {.Text = "Name:", .Left = 12, .Top = 15, .Width = 60}
        Label2 = New Label() With {.Text = "Type:", .Left = 12, .Top = 45, .Width = 60}
        Label3 = New Label() With {.Text = "Method:", .Left = 12, .Top = 75, .Width = 60}
        Label4 = New Label() With {.Text = "Selected:", .Left = 12, .Top = 108, .Width = 60}
        SelectedLabel = New Label() With {.Text = "0", .Left = 78, .Top = 108, .Width = 80}
        NamesComboBox = New ComboBox() With {.Left = 78, .Top = 12, .Width = 200, .DropDownStyle = ComboBoxStyle.DropDownList}
        TypesComboBox = New ComboBox() With {.Left = 78, .Top = 42, .Width = 200, .DropDownStyle = ComboBoxStyle.DropDownList}
        HowComboBox = New ComboBox() With {.Left = 78, .Top = 72, .Width = 200, .DropDownStyle = ComboBoxStyle.DropDownList}
        SelectButton = New Button() With {.Text = "Select", .Left = 12, .Top = 135, .Width = 62}
        GroupElementsButton = New Button() With {.Text = "Group", .Left = 80, .Top = 135, .Width = 62}
        DeleteButton = New Button() With {.Text = "Delete", .Left = 148, .Top = 135, .Width = 62}
        CloseButton = New Button() With {.Text = "Close", .Left = 216, .Top = 135, .Width = 62, .DialogResult = DialogResult.Cancel}
        HowComboBox.Items.AddRange(New Object() {"Create new selection", "Add to current selection"})
        HowComboBox.SelectedIndex = 0
        Text = "Select Graphics"
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        ClientSize = New Size(290, 170)
        CancelButton = CloseButton
        Controls.AddRange(New Control() {Label1, Label2, Label3, Label4, SelectedLabel, NamesComboBox, TypesComboBox, HowComboBox, SelectButton, GroupElementsButton, DeleteButton, CloseButton})
    End Sub

    Private Sub SelectButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SelectButton.Click
        ' SelectedIndex 1, "Add to current selection", passes True; index 0 starts a new
        ' selection. The combo texts are passed as they stand.
        GraphicElementHelpers.ETS_SelectGraphicsByNameAndType(NamesComboBox.Text, TypesComboBox.Text, HowComboBox.SelectedIndex = 1)
        ShowSelectionCount()
    End Sub

    Private Sub GroupElementsButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles GroupElementsButton.Click
        GraphicElementHelpers.ET_GroupSelectedGraphics()
        ShowSelectionCount()
    End Sub

    Private Sub DeleteButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DeleteButton.Click
        GraphicElementHelpers.ET_DeleteSelectedGraphics()
        ShowSelectionCount()
    End Sub

    Private Sub CloseButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CloseButton.Click
        Close()
    End Sub

    ''' <summary>
    ''' The count is read again from the map after each select, group or delete, so the label
    ''' follows what that action left selected.
    ''' </summary>
    Private Sub ShowSelectionCount()
        SelectedLabel.Text = GraphicElementHelpers.ET_CountSelectedGraphics().ToString()
    End Sub

End Class
End Namespace
