' Plain stand-in for ArcGIS Desktop (ArcObjects): additions for FenlaNia's profile dialogs (branch
' pdlg). Only the members FenlaNia calls.

Namespace ESRI.ArcGIS.Framework
    ''' <summary>The running application, as a type to cast the application reference to.</summary>
    Public Interface AppRef
        Inherits IApplication
    End Interface
End Namespace

Namespace ESRI.ArcGIS.ArcMapUI
    Partial Public Class MxApplication
        Implements ESRI.ArcGIS.Framework.AppRef
    End Class
End Namespace
