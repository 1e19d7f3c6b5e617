' Declares the COM-visible ArcMap tool class, built on BaseTool. The constructor fills the
' caption, tooltip, category, name and help from StringTable and loads the bitmap and cursor from
' ImageResources. The private fields are shared with the event and registration parts of the same
' class.
#Region "Imports"
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports App
#End Region

''' <summary>
''' ComClass gives the type ClassId as its GUID, from which registration builds its category key.
''' </summary>
<ComClass(ETS_ProfileFeature.ClassId, ETS_ProfileFeature.InterfaceId, ETS_ProfileFeature.EventsId), _
ProgId("FenlaNia.ETS_ProfileFeature")> _
Public NotInheritable Class ETS_ProfileFeature
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseTool
#Region "class member"
    Private m_application As IApplication
    Private m_Doc As IMxDocument
    Private pMAp As IMap
    ''' <summary>
    ''' Starts as True, so OnCreate enables the tool before Enabled has ever computed a value.
    ''' </summary>
    Private blnEnabled As Boolean = True
    Private m_pActiveView As IActiveView
    Private WithEvents m_pViewEvents As IActiveViewEvents_Event
    Private m_DT As IDisplayTransformation
    Private m_screenDisplay As IScreenDisplay
    Dim overlappingSurfaces As New List(Of String)
    ''' <summary>
    ''' These GUIDs feed ComClass above; ClassId is the type GUID that registration formats into its
    ''' category key.
    ''' </summary>
    Public Const ClassId As String = "F679F0BD-349B-463c-84EA-490A4129490F" 'Class Id
    Public Const InterfaceId As String = "1B1D288A-36D4-4946-8704-69970894441B" 'Interface Id
    Public Const EventsId As String = "16FA1C06-7D69-4b2f-ADEE-CB1CA0C0BB8D" 'Event interface Id
#End Region
    Public Sub New()
        MyBase.New()
        m_category = StringTable.sw(214) 'localizable text
        m_caption = StringTable.sw(47525) 'localizable text 
        m_message = StringTable.sw(47525) 'localizable text
        m_toolTip = StringTable.sw(47525) 'localizable text
        m_name = StringTable.sw(47574) 'unique id, non-localizable
        m_helpID = 1054
        m_helpFile = StringTable.sw(43613)
        m_bitmap = ImageResources.profile_feature
        ' If the cursor bytes cannot be read, the failure is only logged and construction finishes
        ' with the base class's default cursor.
        Try
            Dim mStream As New System.IO.MemoryStream(ImageResources.cursorSelect)
            m_cursor = New System.Windows.Forms.Cursor(mStream)
        Catch ex As Exception
            Dim ms As String = ex.Message & SpatialFunctions.ET_GetVerString()
            Dim ss As String = StringTable.sw(47611)
            Dim aaa As Boolean = False
            Dim bbb As Boolean = LogFile.ET_WriteLogEntry(ms, ss, aaa)
        End Try
    End Sub

    
End Class
