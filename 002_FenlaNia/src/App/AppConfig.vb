Imports System.ComponentModel
Imports System.IO
Imports System.Reflection

Namespace Global.App

    ''' <summary>
    ''' The user's settings: window places of the launcher, the profile chart's look, line-of-sight
    ''' options and sample distance. Settings is loaded from the settings file on first use; Save
    ''' writes it back, so the next run reads what this one saved.
    ''' </summary>
    Public NotInheritable Class AppConfig

        Private Shared m_settings As SettingsData

        Private Sub New()
        End Sub

        ''' <summary>The settings of this run, read from the file the first time they are asked.</summary>
        Public Shared ReadOnly Property Settings() As SettingsData
            Get
                If m_settings Is Nothing Then m_settings = SettingsData.Load(SettingsFile)
                Return m_settings
            End Get
        End Property

        ''' <summary>FenlaNia.settings in the user's application data folder, under FenlaNia.</summary>
        Public Shared ReadOnly Property SettingsFile() As String
            Get
                Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "FenlaNia", "FenlaNia.settings")
            End Get
        End Property

        ''' <summary>Drops the settings of this run, so the next use reads the file again.</summary>
        Public Shared Sub Reload()
            m_settings = Nothing
        End Sub

    End Class

    ''' <summary>
    ''' Every setting the program reads or writes, with its default. The file holds one
    ''' "Name=value" line a setting, each value in its type's invariant text form.
    ''' </summary>
    Public NotInheritable Class SettingsData

        Private m_file As String

        ' The wizard launcher (App.WizardForm)
        Public Property wizLeft As Integer = 100
        Public Property wizTop As Integer = 100
        Public Property wizWidth As Integer = 640
        Public Property wizHeight As Integer = 720
        Public Property activeIndex As Integer = 0
        Public Property activeCategory As String = String.Empty
        Public Property helpDisplay As Boolean = True

        ' Profiles: sampling and the line of sight
        Public Property SampleDistance As Double = 10
        Public Property VisObserverOffset As Double = 1.75
        Public Property VisTargetOffset As Double = 0
        Public Property VisColorVisible As Color = Color.Green
        Public Property VisColorInvisible As Color = Color.Red
        Public Property VisColorNoData As Color = Color.Gray
        Public Property VisLineWidth As Single = 2
        Public Property VisLineStyle As String = "Solid"
        Public Property VisEarthCurv As Boolean = False
        Public Property VisRefraction As Boolean = False
        Public Property VisRefractionValue As Double = 0.13
        Public Property VisRadio As Boolean = False
        Public Property VisRadioValue As Double = 0.25
        Public Property VisDrawBreaklines As Boolean = True
        Public Property VisRotationAngle As Double = 10
        Public Property VisDeletePrev As Boolean = True

        ' Profile graphics on the map view
        Public Property GrLineStyle As String = "Solid"
        Public Property GrCrossStyle As String = "Solid"
        Public Property GrVertStyle As String = "Dotted"
        Public Property GrDataStyle As String = "Solid"
        Public Property GrLineWidth As Single = 1
        Public Property GrCrossWidth As Single = 1
        Public Property GrVertWidth As Single = 1
        Public Property GrDataWidth As Single = 2
        Public Property GrLineColor As Color = Color.Black
        Public Property GrCrossColor As Color = Color.Blue
        Public Property GrVertColor As Color = Color.Gray
        Public Property GrDataColor As Color = Color.Red

        ' The profile chart: title
        Public Property TitleText As String = String.Empty
        Public Property TitleFont As Font = New Font(FontFamily.GenericSansSerif, 12, FontStyle.Bold)
        Public Property TitleColor As Color = Color.Black
        Public Property TitleBackColor As Color = Color.White
        Public Property TitleBackFillType As String = "Solid"
        Public Property TitleBackLineColor As Color = Color.Black
        Public Property TitleBackDisplay As Boolean = False
        Public Property TitleVisible As Boolean = True
        Public Property TitleLeft As Integer = 10
        Public Property TitleTop As Integer = 5

        ' The profile chart: chart and control panes
        Public Property ChartLineColor As Color = Color.Black
        Public Property ChartLineStyle As String = "Solid"
        Public Property ChartLineWidth As Single = 1
        Public Property ChartFillColor As Color = Color.White
        Public Property ChartFillColor2 As Color = Color.LightGray
        Public Property ChartFillType As String = "Solid"
        Public Property ChartFillHatchStyle As String = "Cross"
        Public Property ChartFillGradientStyle As String = "Vertical"
        Public Property ChartBaseAuto As Boolean = True
        Public Property ChartBase As Double = 0
        Public Property ControlFillColor As Color = Color.WhiteSmoke
        Public Property ControlFillColor2 As Color = Color.LightSteelBlue
        Public Property ControlFillType As String = "Solid"
        Public Property ControlFillGradientStyle As String = "Vertical"
        Public Property ControlFillHatchStyle As String = "Cross"
        Public Property ZScaleAuto As Boolean = True
        Public Property UserZScale As Double = 1

        ' The profile chart: axes
        Public Property AxisXFont As Font = New Font(FontFamily.GenericSansSerif, 8)
        Public Property AxisXFontColor As Color = Color.Black
        Public Property AxisYFont As Font = New Font(FontFamily.GenericSansSerif, 8)
        Public Property AxisYFontColor As Color = Color.Black
        Public Property XmajorTickColor As Color = Color.Black
        Public Property XmajorTickLength As Integer = 6
        Public Property XmajorTickVisible As Boolean = True
        Public Property XminorTickColor As Color = Color.Black
        Public Property XminorTickLength As Integer = 3
        Public Property XminorTickVisible As Boolean = True
        Public Property XmajorGridColor As Color = Color.LightGray
        Public Property XmajorGridStyle As String = "Solid"
        Public Property XmajorGridWidth As Single = 1
        Public Property XmajorGridVisible As Boolean = True
        Public Property XminorGridColor As Color = Color.Gainsboro
        Public Property XminorGridStyle As String = "Dotted"
        Public Property XminorGridWidth As Single = 1
        Public Property XminorGridVisible As Boolean = False
        Public Property YmajorTickColor As Color = Color.Black
        Public Property YmajorTickLength As Integer = 6
        Public Property YmajorTickVisible As Boolean = True
        Public Property YminorTickColor As Color = Color.Black
        Public Property YminorTickLength As Integer = 3
        Public Property YminorTickVisible As Boolean = True
        Public Property YmajorGridColor As Color = Color.LightGray
        Public Property YmajorGridStyle As String = "Solid"
        Public Property YmajorGridWidth As Single = 1
        Public Property YmajorGridVisible As Boolean = True
        Public Property YminorGridColor As Color = Color.Gainsboro
        Public Property YminorGridStyle As String = "Dotted"
        Public Property YminorGridWidth As Single = 1
        Public Property YminorGridVisible As Boolean = False

        ''' <summary>The settings in file, with the defaults for what it does not hold (or all
        ''' defaults when there is no file yet). A value that does not read back keeps its default.</summary>
        Public Shared Function Load(ByVal file As String) As SettingsData
            Dim s As New SettingsData()
            s.m_file = file
            If Not IO.File.Exists(file) Then Return s
            For Each line As String In IO.File.ReadAllLines(file)
                Dim eq As Integer = line.IndexOf("="c)
                If eq <= 0 Then Continue For
                Dim p As PropertyInfo = GetType(SettingsData).GetProperty(line.Substring(0, eq))
                If p Is Nothing Then Continue For
                Try
                    p.SetValue(s, TypeDescriptor.GetConverter(p.PropertyType).ConvertFromInvariantString(line.Substring(eq + 1)), Nothing)
                Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is ArgumentException OrElse TypeOf ex Is NotSupportedException
                End Try
            Next
            Return s
        End Function

        ''' <summary>Writes every setting to the file it was loaded from, creating its folder.</summary>
        Public Sub Save()
            Dim lines As New List(Of String)
            For Each p As PropertyInfo In GetType(SettingsData).GetProperties()
                lines.Add(p.Name & "=" & TypeDescriptor.GetConverter(p.PropertyType).ConvertToInvariantString(p.GetValue(Me, Nothing)))
            Next
            Directory.CreateDirectory(Path.GetDirectoryName(m_file))
            File.WriteAllLines(m_file, lines)
        End Sub

    End Class

End Namespace
