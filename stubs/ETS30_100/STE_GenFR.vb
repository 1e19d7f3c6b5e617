' Stand-in for the licence component of the missing engine assembly ETS30_100: a licence server
' stand-in. It grants nothing: IsLicensed always answers False, ETFReleaseLicense and
' ETS_Finalize2 release nothing. No start, setting, date or class may pass it.

Public Interface _STE_GenFR
    Function IsLicensed(ByRef sMessage As Object, ByRef sInfo As Object) As Boolean
    Function ETFReleaseLicense() As Boolean
End Interface

<System.Runtime.InteropServices.CoClass(GetType(STE_GenFRClass))>
Public Interface STE_GenFR
    Inherits _STE_GenFR
End Interface

Public Class STE_GenFRClass
    Implements STE_GenFR

    ''' <summary>Always refuses: no licence is to be had here.</summary>
    Public Function IsLicensed(ByRef sMessage As Object, ByRef sInfo As Object) As Boolean Implements _STE_GenFR.IsLicensed
        sMessage = "Not licensed"
        sInfo = ""
        Return False
    End Function

    ''' <summary>There is no licence to release.</summary>
    Public Function ETFReleaseLicense() As Boolean Implements _STE_GenFR.ETFReleaseLicense
        Return False
    End Function
End Class
