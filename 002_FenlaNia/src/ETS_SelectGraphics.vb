' Adds an ArcMap command button that opens the graphics selection dialog. The constructor sets the
' caption, name, help entry and bitmap. OnCreate stores the ArcMap application in the shared
' ETHelperFunctions.m_App only when the hook is ArcMap, and OnClick hands all work to
' GraphicElementHelpers.ETS_PopulateGraphicsDialog. Errors from creation or from opening the
' dialog are written to the log with the version string rather than shown to the user.
Imports System
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Imports ESRI.ArcGIS.esriSystem

Imports Microsoft.VisualBasic
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports App

<ProgId("FenlaNia.ETS_SelectGraphics")> _
<ComClass(ETS_SelectGraphics.ClassId, ETS_SelectGraphics.InterfaceId, ETS_SelectGraphics.EventsId)> _
Public NotInheritable Class ETS_SelectGraphics
    Inherits BaseCommand

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComUnregisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)
    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' Uses the same key format as the profile tool, filled with this class's GUID, so both
        ' commands register under the same category.
        Dim regKey As String = String.Format(ET_SysStrings.Constants.ceREG_ARCGIS_MXTOOLS, registerType.GUID)
        MxCommands.Register(regKey)

    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format(ET_SysStrings.Constants.ceREG_ARCGIS_MXTOOLS, registerType.GUID)
        MxCommands.Unregister(regKey)

    End Sub

#End Region
#End Region
    Public Const ClassId As String = "6427C3C2-E7A6-4e03-A57B-B2B029A76EBD"
    Public Const InterfaceId As String = "D4689074-0FD6-4125-96AE-919611C59392"
    Public Const EventsId As String = "4E0D1047-D851-4ae6-B037-B68A6DA13A79"

    Dim m_bEnabled As Boolean

    Public Sub New()
        MyBase.m_category = ET_SysStrings.Constants.ceET_MxET_OBJ_CATEGORY
        MyBase.m_caption = ET_SysStrings.Constants.ceMI_SELECT_GRAPHIC_CAPTION
        MyBase.m_message = ET_SysStrings.Constants.ceMI_SELECT_GRAPHIC_CAPTION
        MyBase.m_toolTip = ET_SysStrings.Constants.ceMI_SELECT_GRAPHIC_CAPTION
        MyBase.m_name = ET_SysStrings.Constants.ceMI_SELECT_GRAPHIC_NAME
        MyBase.m_helpID = 1055
        MyBase.m_helpFile = ET_SysStrings.Constants.ceET_HelpFileName
        MyBase.m_bitmap = ImageResources.imgGraphics
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        Try
            If Not hook Is Nothing Then
                'Get a reference to application
                Dim pApp As IMxApplication
                ' TryCast returns Nothing for a hook that is not ArcMap, which disables the
                ' command instead of throwing an exception.
                pApp = TryCast(hook, IMxApplication)
                If pApp Is Nothing Then
                    m_enabled = False 'Disable if it is not ArcMap
                Else
                    ' Stores the application in the shared helper field that the dialog code and
                    ' the other tools read.
                    ETHelperFunctions.m_App = CType(hook, IMxApplication)
                    m_enabled = True 'Enable if it is ArcMap
                End If
            End If
        Catch ex As Exception

            Dim msg As String = ex.Message & SpatialFunctions.ET_GetVerString()

            Dim boolResult As Boolean = LogFile.ET_WriteLogEntry(msg, ET_SysStrings.Constants.ceWSAPP_OBJECT_CREATION_FAILED, False)

        End Try

    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            ' Always returns True, so the button is shown enabled even when OnCreate has set
            ' m_enabled to False.
            Return True

        End Get
    End Property

    Public Overrides Sub OnClick()
        Try

            ' The helper receives no arguments; any error it throws is logged under the
            ' select-graphics dialog code, and no message box is shown.
            GraphicElementHelpers.ETS_PopulateGraphicsDialog()
        Catch ex As Exception
            Dim msg As String = ex.Message & SpatialFunctions.ET_GetVerString()

            Dim boolResult As Boolean = LogFile.ET_WriteLogEntry(msg, ET_SysStrings.Constants.ceET_SELECT_GRAPHICS_DIALOG, False)
        End Try
    End Sub

End Class
