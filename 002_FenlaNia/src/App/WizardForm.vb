' Builds the wizard window, which restores its last position, size, left-panel state and chosen
' category from the saved settings, shows a local help page in an embedded browser, and writes
' those values back whenever the window loses activation. The constructor runs in a fixed order:
' it creates the designer controls, fills the grid, sets tooltips and toolbar labels, reads the
' license state once, and reapplies the saved category. Only then does it size the window and
' attach the event handlers. OnDeactivate saves the same fields the constructor reads, so the two
' must be kept in step.
Imports FenlaNia
Imports ETS30_100

Namespace Global.App
Partial Friend Class WizardForm
    Dim tbFiles As New Dictionary(Of String, String)
    ''' <summary>
    ''' Set to -1 both before and after the saved category is applied in the constructor.
    ''' </summary>
    Dim initLab As Integer = -1
    ''' <summary>
    ''' The trailing backslash lets file names be appended directly, as the help start page is
    ''' below.
    ''' </summary>
    Dim baseService As String = My.Application.Info.DirectoryPath & "\Resources\rawHelp\"
    Dim _bIsRegistered As Boolean
    ''' <summary>
    ''' These defaults stay in force when no positive index has been saved.
    ''' </summary>
    Dim activeIndex As Integer = 1
    Dim activeCategory As String = "Basic Operations"
    Dim big1 As Image = ImageResources.btn15
    Dim big2 As Image = ImageResources.btn25
    Dim big3 As Image = ImageResources.btnGrey
    ''' <summary>
    ''' Holds whether the left panel is open. It decides the window width and the expand button
    ''' image, and it is saved as helpDisplay.
    ''' </summary>
    Dim expandLeft As Boolean
    Dim tips As New ToolTip()
    Dim tipDelay As Integer = 100
    Dim visibleDuration As Integer = 100


    Public Sub New()
        ' Changed before InitializeComponent so the controls are built under the new style state.
        ' DoEvents first lets pending window messages run.
        Application.VisualStyleState = Windows.Forms.VisualStyles.VisualStyleState.NonClientAreaEnabled
        Application.DoEvents()
        InitializeComponent()
        ' The grid is filled here, before the saved category is switched to further down.
        addToDataGrid()
        expandLeft = AppConfig.Settings.helpDisplay
        ' The image and tooltip offer the opposite action, so an open panel shows the close arrow.
        If expandLeft = True Then
            ExpandButton.Image = ImageResources.arrows_close
            tips.SetToolTip(ExpandButton, "Close the left panel")
        Else
            ExpandButton.Image = ImageResources.arrows_open
            tips.SetToolTip(ExpandButton, "Open the left panel")
        End If
        tips.SetToolTip(AboutButton, "This is your current version")

        tips.SetToolTip(SettingsButton, "解雇ï¼åäºæåï¼ http://www.allatro.com/ 度缪é¿ï½eXTend Technology, Inc.ï¼å·½æºä»ªè¡¨)é¿¿ï¼")
        tips.SetToolTip(LogButton, "Keep track of all regitration information")
        ' The labels likewise offer the opposite of the toolbar's current state: a floating
        ' toolbar gets "dock", and a docked one gets "undock".
        If FenlaNia.ETHelperFunctions.bFloating = True Then
            RequestButton.Text = "dock toolbar"
            RegisterButton.Text = "store toolbar"
            tips.SetToolTip(RequestButton, "Dock toolbar in ArcMap")
            tips.SetToolTip(RegisterButton, "Hide the toolbar")
        Else
            RequestButton.Text = "undock toolbar"
            RegisterButton.Text = "show toolbar"
            tips.SetToolTip(RequestButton, "Undock toolbar from ArcMap")
            tips.SetToolTip(RegisterButton, "Display the toolbar")
        End If

        ' The generator form is created only once and shared through WindowInterop, so a later
        ' wizard reuses the existing instance.
        If WindowInterop.GeneratorForm Is Nothing Then
            WindowInterop.GeneratorForm = New STE_GenFRClass()
        End If
        Dim myFailReg As String = String.Empty
        Dim myMessageReg As String = String.Empty
        ' IsLicensed fills both strings by reference, but only the Boolean result is kept.
        _bIsRegistered = WindowInterop.GeneratorForm.IsLicensed(myFailReg, myMessageReg)

        ' A saved index of zero or less means nothing was stored. With index 3 and an empty saved
        ' category, the category stays "Basic Operations".
        If AppConfig.Settings.activeIndex > 0 Then
            activeIndex = AppConfig.Settings.activeIndex
            If AppConfig.Settings.activeCategory <> String.Empty Then
                activeCategory = AppConfig.Settings.activeCategory
            End If
            activateButton(activeIndex)

            initLab = -1
            switchToCategory(activeCategory)
            WizardsGrid.Dock = DockStyle.Fill
            WizardsGrid.BringToFront()
            WizardsGrid.Refresh()
            ' Clears the first-row selection the grid makes on its own, so no wizard looks chosen
            ' at start.
            If WizardsGrid.SelectedRows.Count > 0 Then
                WizardsGrid.SelectedRows(0).Selected = False
            End If
            WizardsGrid.Refresh()
            initLab = -1
        End If


        ' Points the browser at index.htm inside the help folder under the application directory.
        Dim url As String = _
        "file:///" & baseService & "index.htm"
        Me.HelpBrowser.Navigate(url)
        Me.Left = AppConfig.Settings.wizLeft
        Me.Top = AppConfig.Settings.wizTop
        Me.Height = AppConfig.Settings.wizHeight
        ' The saved width is applied only when the panel is open. When it is closed, equal minimum
        ' and maximum widths pin the width at 215, while the height may range from 450 to 1500.
        If expandLeft = True Then
            Me.Width = AppConfig.Settings.wizWidth
        Else
            Me.MaximumSize = New Size(215, 1500)
            Me.MinimumSize = New Size(215, 450)
            Me.Width = 215
            ExpandButton.Image = ImageResources.arrows_open
            ' RemoveAll drops every tooltip set above, leaving only the expand button's hint.
            tips.RemoveAll()
            tips.SetToolTip(ExpandButton, "Open the left panel")
        End If

        ' Handlers are attached only after the initial state has been applied. All the category
        ' buttons share one set of enter, leave and click handlers.
        AddHandler Me.Shown, AddressOf WizardForm_Shown
        AddHandler RequestButton.Click, AddressOf RequestButton_Click
        AddHandler LogButton.Click, AddressOf LogButton_Click
        AddHandler PointsButton.MouseLeave, AddressOf CategoryButton_MouseLeave
        AddHandler PointsButton.MouseEnter, AddressOf CategoryButton_MouseEnter
        AddHandler PointsButton.Click, AddressOf CategoryButton_Click
        AddHandler ConvertButton.MouseLeave, AddressOf CategoryButton_MouseLeave
        AddHandler ConvertButton.MouseEnter, AddressOf CategoryButton_MouseEnter
        AddHandler ConvertButton.Click, AddressOf CategoryButton_Click
        AddHandler PolygonsButton.MouseLeave, AddressOf CategoryButton_MouseLeave
        AddHandler PolygonsButton.MouseEnter, AddressOf CategoryButton_MouseEnter
        AddHandler PolygonsButton.Click, AddressOf CategoryButton_Click
        AddHandler PolylinesButton.MouseLeave, AddressOf CategoryButton_MouseLeave
        AddHandler PolylinesButton.MouseEnter, AddressOf CategoryButton_MouseEnter
        AddHandler PolylinesButton.Click, AddressOf CategoryButton_Click
        AddHandler WizardsGrid.KeyDown, AddressOf WizardsGrid_KeyDown
        AddHandler WizardsGrid.CellBeginEdit, AddressOf WizardsGrid_CellBeginEdit
        AddHandler WizardsGrid.CellMouseLeave, AddressOf WizardsGrid_CellMouseLeave
        AddHandler WizardsGrid.CellMouseEnter, AddressOf WizardsGrid_CellMouseEnter
        AddHandler WizardsGrid.CellMouseDoubleClick, AddressOf WizardsGrid_CellMouseDoubleClick
        AddHandler WizardsGrid.CellMouseClick, AddressOf WizardsGrid_CellMouseClick
        AddHandler WizardsGrid.CellEnter, AddressOf WizardsGrid_CellEnter
        AddHandler GoButton.Click, AddressOf GoButton_Click
        AddHandler AboutButton.Click, AddressOf AboutButton_Click
        AddHandler RegisterButton.Click, AddressOf RegisterButton_Click
        AddHandler Chars3DButton.MouseLeave, AddressOf CategoryButton_MouseLeave
        AddHandler Chars3DButton.MouseEnter, AddressOf CategoryButton_MouseEnter
        AddHandler Chars3DButton.Click, AddressOf CategoryButton_Click
        AddHandler MiscButton.MouseLeave, AddressOf CategoryButton_MouseLeave
        AddHandler MiscButton.MouseEnter, AddressOf CategoryButton_MouseEnter
        AddHandler MiscButton.Click, AddressOf CategoryButton_Click
        AddHandler LinrefButton.MouseLeave, AddressOf CategoryButton_MouseLeave
        AddHandler LinrefButton.MouseEnter, AddressOf CategoryButton_MouseEnter
        AddHandler LinrefButton.Click, AddressOf CategoryButton_Click
        AddHandler BasicButton.MouseLeave, AddressOf CategoryButton_MouseLeave
        AddHandler BasicButton.MouseEnter, AddressOf CategoryButton_MouseEnter
        AddHandler BasicButton.Click, AddressOf CategoryButton_Click
        AddHandler GeoprocButton.MouseLeave, AddressOf CategoryButton_MouseLeave
        AddHandler GeoprocButton.MouseEnter, AddressOf CategoryButton_MouseEnter
        AddHandler GeoprocButton.Click, AddressOf CategoryButton_Click
        AddHandler SurfaceButton.MouseLeave, AddressOf CategoryButton_MouseLeave
        AddHandler SurfaceButton.MouseEnter, AddressOf CategoryButton_MouseEnter
        AddHandler SurfaceButton.Click, AddressOf CategoryButton_Click
        AddHandler ExpandButton.Click, AddressOf ExpandButton_Click
        AddHandler SettingsButton.Click, AddressOf SettingsButton_Click
    End Sub

    ''' <summary>
    ''' Runs each time the window loses activation, not only when it closes, so the settings are
    ''' saved repeatedly. When the panel is closed, the saved width is the pinned 215.
    ''' </summary>
    Protected Overrides Sub OnDeactivate(ByVal e As System.EventArgs)
        MyBase.OnDeactivate(e)
        AppConfig.Settings.wizLeft = Me.Left
        AppConfig.Settings.wizTop = Me.Top
        AppConfig.Settings.wizWidth = Me.Width
        AppConfig.Settings.wizHeight = Me.Height
        AppConfig.Settings.activeIndex = activeIndex
        AppConfig.Settings.activeCategory = activeCategory
        AppConfig.Settings.helpDisplay = expandLeft
        AppConfig.Settings.Save()
    End Sub

End Class
End Namespace
