Imports System.Drawing
Imports System.IO
Imports System.Linq

''' <summary>The ArcMap commands' jobs: the log window, the settings, the licence checks, the menu,
''' the windows the commands open and the toolbar.</summary>
Public Class CommandTests

    Private Shared Function LogText(ByVal form As Form) As String
        Return form.Controls.OfType(Of TextBox)().First().Text
    End Function

    ''' <summary>Help needs the HTML Help control, which is not here: the failure goes to the log,
    ''' and the log window shows it.</summary>
    <Fact>
    Public Sub LogWindowShowsWhatLogFileWrote()
        Dim help As New FenlaNia.ETSHelp()
        help.OnCreate(New ESRI.ArcGIS.ArcMapUI.MxApplication())
        help.OnClick()
        Using frm As New App.LogForm()
            Dim lines() As String = LogText(frm).Split({vbCrLf}, StringSplitOptions.None)
            Assert.Contains(": ET_ShowHelp Contents.htm ", lines.Last())
        End Using
    End Sub

    <Fact>
    Public Sub ClearingTheLogLeavesOnlyItsHeader()
        Dim help As New FenlaNia.ETSHelp()
        help.OnClick()
        Using frm As New App.LogForm()
            frm.Show()
            frm.Controls.OfType(Of Button)().First(Function(b) b.Text = "Clear log").PerformClick()
            Dim text As String = LogText(frm)
            Assert.DoesNotContain("ET_ShowHelp", text)
            Assert.Equal(1, text.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries).Length)
        End Using
    End Sub

    <Fact>
    Public Sub SettingsPersistBetweenTwoLoads()
        Dim file As String = App.AppConfig.SettingsFile
        Dim saved As Byte() = If(IO.File.Exists(file), IO.File.ReadAllBytes(file), Nothing)
        Try
            App.AppConfig.Settings.SampleDistance = 12.5
            App.AppConfig.Settings.VisColorVisible = Color.Purple
            App.AppConfig.Settings.activeCategory = "Surface"
            App.AppConfig.Settings.TitleFont = New Font(FontFamily.GenericSerif, 14, FontStyle.Italic)
            App.AppConfig.Settings.Save()
            App.AppConfig.Reload()
            Assert.Equal(12.5, App.AppConfig.Settings.SampleDistance)
            Assert.Equal(Color.Purple.ToArgb(), App.AppConfig.Settings.VisColorVisible.ToArgb())
            Assert.Equal("Surface", App.AppConfig.Settings.activeCategory)
            Assert.Equal(14.0F, App.AppConfig.Settings.TitleFont.Size)
            Assert.True(App.AppConfig.Settings.TitleFont.Italic)
        Finally
            If saved Is Nothing Then IO.File.Delete(file) Else IO.File.WriteAllBytes(file, saved)
            App.AppConfig.Reload()
        End Try
    End Sub

    <Fact>
    Public Sub NoLicenceIsGrantedAndThePanelStaysEnabled()
        Assert.Equal(String.Empty, App.LicenseChecks.GeoWksLicensed())
        Assert.False(App.LicenseChecks.GeoWksValidate())
        Dim cmd As New FenlaNia.ETSCommand()
        cmd.OnCreate(New ESRI.ArcGIS.ArcMapUI.MxApplication())
        Assert.True(cmd.Enabled)
    End Sub

    <Fact>
    Public Sub HelpMenuGroupsEachItem()
        Dim menu As ESRI.ArcGIS.SystemUI.IMenuDef = New FenlaNia.ETSHelpMenu()
        Assert.Equal(7, menu.ItemCount)
        Dim item As New ItemDef()
        menu.GetItemInfo(0, item)
        Assert.Equal("FenlaNia.ETSCommand", item.ID)
        Assert.False(item.Group)
        menu.GetItemInfo(1, item)
        Assert.Equal("FenlaNia.ETSLog", item.ID)
        Assert.True(item.Group)
    End Sub

    ''' <summary>Clicks the command as ArcMap does; its modal window is handed to check, then closed
    ''' (and any message box it opens). The type of the window shown.</summary>
    Private Shared Function ClickShows(ByVal cmd As ESRI.ArcGIS.ADF.BaseClasses.BaseCommand, Optional ByVal check As Action(Of Form) = Nothing) As Type
        Dim shown As Type = Nothing
        cmd.OnCreate(New ESRI.ArcGIS.ArcMapUI.MxApplication())
        Using t As New Timer With {.Interval = 50}
            AddHandler t.Tick, Sub()
                                   For Each w As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList()
                                       If shown Is Nothing Then
                                           shown = w.GetType()
                                           If check IsNot Nothing Then check(w)
                                           w.Close()
                                       ElseIf w.GetType() IsNot shown Then
                                           w.Close()   ' a message box the window opened
                                       End If
                                   Next
                               End Sub
            t.Start()
            cmd.OnClick()
        End Using
        Return shown
    End Function

    <Theory>
    <InlineData(GetType(FenlaNia.ETSAbout), GetType(App.AboutForm))>
    <InlineData(GetType(FenlaNia.ETSRequest), GetType(App.SurfaceForm))>
    <InlineData(GetType(FenlaNia.ETSRasterCalc), GetType(FenlaNia.frmETG_RasterCalc))>
    Public Sub CommandOpensItsWindow(ByVal command As Type, ByVal window As Type)
        Assert.Equal(window, ClickShows(CType(Activator.CreateInstance(command), ESRI.ArcGIS.ADF.BaseClasses.BaseCommand)))
    End Sub

    ''' <summary>A function button inserts its call at the caret, or in place of the selection, and
    ''' keeps the text on its right, spaces included.</summary>
    <Fact>
    Public Sub RasterCalculatorInsertsAFunctionKeepingTheTextAroundIt()
        Using calc As New FenlaNia.frmETG_RasterCalc()
            ' Without a raster layer in the map the window closes on load, so its button's handler is
            ' called as a click calls it.
            Dim click = GetType(FenlaNia.frmETG_RasterCalc).GetMethod("FunctionCmd_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Dim sin As String = calc.CmdSin.Text & "()"
            calc.TxtExpression.Text = "1 + 2  "
            calc.TxtExpression.SelectionStart = 7
            click.Invoke(calc, {calc.CmdSin, EventArgs.Empty})
            Assert.Equal("1 + 2  " & sin, calc.TxtExpression.Text)
            calc.TxtExpression.Text = "  1 + 2"
            calc.TxtExpression.Select(2, 1)
            click.Invoke(calc, {calc.CmdSin, EventArgs.Empty})
            Assert.Equal("  " & sin & " + 2", calc.TxtExpression.Text)
        End Using
    End Sub

    ''' <summary>The about window shows the licence server's answer in place of a licensee, and no key
    ''' typed in the licence window registers.</summary>
    <Fact>
    Public Sub NoLicenseeIsShownAndNoKeyRegisters()
        Dim answer As String = "", company As String = ""
        Assert.False(New ETS30_100.STE_GenFRClass().IsLicensed(answer, company))
        ClickShows(New FenlaNia.ETSAbout(), Sub(w) Assert.Equal(answer, CType(w, App.AboutForm).lblName.Text))
        Dim status As String = Nothing
        ClickShows(New FenlaNia.ETSRegister(), Sub(w)
                                                    Dim reg = CType(w, App.LicenseForm)
                                                    reg.txtKey.Text = "AAAA-BBBB-CCCC-DDDD"
                                                    reg.AcceptButton.PerformClick()
                                                    status = reg.lblStatus.Text
                                                End Sub)
        Assert.StartsWith("Not registered", status)
    End Sub

    ''' <summary>The toolbar's last item is the data-request command, by the name that command gives itself.</summary>
    <Fact>
    Public Sub ToolbarEndsWithTheDataRequestCommand()
        Dim bar As ESRI.ArcGIS.SystemUI.IToolBarDef = New FenlaNia.FenlaNiaToolbar3()
        Dim item As New ItemDef()
        bar.GetItemInfo(bar.ItemCount - 1, item)
        Assert.Equal(New FenlaNia.ETSRequest().Name, item.ID)
    End Sub

    Private Class ItemDef
        Implements ESRI.ArcGIS.SystemUI.IItemDef
        Public Property ID As String Implements ESRI.ArcGIS.SystemUI.IItemDef.ID
        Public Property Group As Boolean Implements ESRI.ArcGIS.SystemUI.IItemDef.Group
        Public Property SubType As Integer Implements ESRI.ArcGIS.SystemUI.IItemDef.SubType
    End Class

End Class
