Imports System.Drawing
Imports System.IO
Imports System.Linq

''' <summary>The ArcMap commands' jobs: the log window, the settings, the licence checks, the menu.</summary>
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

    Private Class ItemDef
        Implements ESRI.ArcGIS.SystemUI.IItemDef
        Public Property ID As String Implements ESRI.ArcGIS.SystemUI.IItemDef.ID
        Public Property Group As Boolean Implements ESRI.ArcGIS.SystemUI.IItemDef.Group
        Public Property SubType As Integer Implements ESRI.ArcGIS.SystemUI.IItemDef.SubType
    End Class

End Class
