' Provides an ArcMap command that opens the About dialog and shows the product's license state.
' OnCreate stores the hosting application in the shared ETHelperFunctions.m_App and enables the
' command only for an ArcMap hook. OnClick builds an AboutForm, creates the shared
' WindowInterop.GeneratorForm on first use, asks it whether the product is licensed, and fills the
' form's labels one way for floating licensing and another way otherwise before showing it
' modally. The Shared register functions add the class to the ArcMap command category when the
' assembly is registered for COM, and remove it on unregistration.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports App
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.SystemUI

<ComClass(ETSAbout.ClassId, ETSAbout.InterfaceId, ETSAbout.EventsId)> _
<ProgId("FenlaNia.ETSAbout")> _
Public NotInheritable Class ETSAbout
    Inherits BaseCommand

#Region "COM GUIDs"
    ''' <summary>
    ''' ComClass uses these three ids as the COM class, interface and events GUIDs; changing any of
    ''' them makes COM see a different component, so existing registrations and toolbar placements
    ''' would no longer match.
    ''' </summary>
    Public Const ClassId As String = "27cfdd58-42c8-4a5e-af65-1e2c0ded9a1c"
    Public Const InterfaceId As String = "ba17bff1-64c8-4253-819e-bff9626689ba"
    Public Const EventsId As String = "3d006a3a-d951-46e6-9d03-64b88ebbcd8c"
#End Region

    Public Sub New()

        MyBase.New()

        MyBase.m_category = StringTable.GetLocalizedString(214) 'localizable text
        ' Caption, message and tooltip all share string 235, while the command name comes from
        ' string 268 and must stay unique among commands.
        MyBase.m_caption = StringTable.GetLocalizedString(235)  'localizable text
        MyBase.m_message = StringTable.GetLocalizedString(235)  'localizable text
        MyBase.m_toolTip = StringTable.GetLocalizedString(235)  'localizable text
        MyBase.m_name = StringTable.GetLocalizedString(268) 'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand1")

    End Sub

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)
    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The registry key is built by putting the type's GUID into format string 1, so
        ' registration and unregistration must use the same format string to reach the same key.
        Dim regKey As String = String.Format(StringTable.GetLocalizedString(1), registerType.GUID)
        MxCommands.Register(regKey)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format(StringTable.GetLocalizedString(1), registerType.GUID)
        MxCommands.Unregister(regKey)
    End Sub

#End Region

#Region "Overridden Class Methods"


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Occurs when this command is created
    ''' </summary>
    ''' <param name="hook">Instance of the application</param>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then
            Return
        End If

        ' Stored in a shared field so other commands can reach the application, such as the
        ' surface layer combo's rename handler, which reads ETHelperFunctions.m_App.
        ETHelperFunctions.m_App = CType(hook, ESRI.ArcGIS.ArcMapUI.IMxApplication)

        'Disable if it is not ArcMap
        If TypeOf hook Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
            MyBase.m_enabled = True
        Else
            MyBase.m_enabled = False
        End If

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Occurs when this command is clicked
    ''' </summary>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Public Overrides Sub OnClick()
        Dim about As New AboutForm()
        Dim userName As String = String.Empty
        Dim comp As String = String.Empty
        ' The generator form is shared through WindowInterop and created only on first use, so
        ' repeated clicks reuse one instance.
        If WindowInterop.GeneratorForm Is Nothing Then
            WindowInterop.GeneratorForm = New ETS30_100.STE_GenFRClass()
        End If
        ' userName and comp start empty; whatever IsLicensed leaves in them is what the
        ' non-floating branch displays.
        Dim bValid As Boolean = WindowInterop.GeneratorForm.IsLicensed(userName, comp)
        If ETHelperFunctions.bFloating Then
            about.lblAbout.Text = about.lblAbout.Text & StringTable.GetLocalizedString(64)

            about.lblName.Visible = False
            about.lblComp.Visible = False
            about.lblLicensedTo.Visible = False

            If bValid = False Then

                about.lblLic.Text = StringTable.GetLocalizedString(164)


            Else

                about.lblLic.Text = StringTable.GetLocalizedString(91)

            End If

        Else

            about.lblName.Text = userName
            about.lblComp.Text = comp
            ' Unlike the floating branch, this text is string 189 whatever bValid holds.
            about.lblLic.Text = StringTable.GetLocalizedString(189)
            about.lblName.Visible = True
            about.lblComp.Visible = True
            about.lblLicensedTo.Visible = True

        End If


        Dim dr As DialogResult = about.ShowDialog()

    End Sub

#End Region
End Class
