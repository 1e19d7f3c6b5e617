' Replacement for the missing core engine assembly ETS30_100: ETS_Core, ETS_CoreClass and _ETS_Core
' are one class. Its methods are declared in partial files by kind of data (ETS_Core.Rasters.vb,
' .Analysis.vb, .Features.vb, .ETTin.vb, .EsriTin.vb, .Polylines.vb), each with the
' signature its callers imply. A method that fails returns Nothing with the reason in its ByRef
' message.

Imports System.Runtime.InteropServices

Partial Public Interface _ETS_Core
End Interface

<ComImport, Guid("6B1D2A40-7C3E-4F51-9A0B-3C2E5D7F8A11"), CoClass(GetType(ETS_CoreClass))>
Partial Public Interface ETS_Core
    Inherits _ETS_Core
End Interface

Partial Public Class ETS_CoreClass
    Implements ETS_Core
End Class
