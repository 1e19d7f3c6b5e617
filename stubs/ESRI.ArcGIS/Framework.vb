' Plain stand-in for ArcGIS Desktop (ArcObjects), namespace ESRI.ArcGIS.Framework: the application
' and its document, as the commands reach them through their hook; only the members FenlaNia calls.

Namespace ESRI.ArcGIS.Framework

    ''' <summary>The document open in an application.</summary>
    Public Interface IDocument
    End Interface

    ''' <summary>An extension loaded by the application.</summary>
    Public Interface IExtension
    End Interface

    ''' <summary>The running application: its main window and its document.</summary>
    Public Interface IApplication
        ReadOnly Property Document() As IDocument
        ReadOnly Property hWnd() As Integer
        Function FindExtensionByCLSID(ByVal extensionCLSID As ESRI.ArcGIS.esriSystem.UID) As IExtension
    End Interface

End Namespace
