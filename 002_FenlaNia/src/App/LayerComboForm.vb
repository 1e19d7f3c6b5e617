Imports FenlaNia
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports System.Windows.Forms
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Namespace Global.App
Partial Friend Class LayerComboForm
    ''' <summary>
    ''' Set only through the write-only Application property, so form code that uses it must run
    ''' after the caller has assigned it.
    ''' </summary>
    Private g_app As IApplication
    ''' <summary>
    ''' Filled only through MapDocument; each assignment replaces the previous reference.
    ''' </summary>
    Private m_pMxDoc As IMxDocument

    ''' <summary>
    ''' The debugger steps over this constructor by default.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Write-only, like MapDocument: these references stay Nothing until the caller assigns them
    ''' after construction.
    ''' </summary>
    Public WriteOnly Property Application() As IApplication
        Set(ByVal Value As IApplication)
            g_app = Value
        End Set
    End Property

    ''' <summary>
    ''' With no getter, callers can hand the form a document but cannot read it back through this
    ''' property.
    ''' </summary>
    Public WriteOnly Property MapDocument() As IMxDocument
        Set(ByVal value As IMxDocument)
            m_pMxDoc = value
        End Set
    End Property

End Class
End Namespace
