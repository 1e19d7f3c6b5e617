Namespace Global.App

    ''' <summary>
    ''' The licence questions the commands ask, answered by the licence component (STE_GenFR, the
    ''' licence server stand-in, which licenses nothing).
    ''' </summary>
    Partial Public NotInheritable Class LicenseChecks


        ''' <summary>The licence component, created once and kept in WindowInterop.GeneratorForm.</summary>
        Private Shared Function Generator() As ETS30_100.STE_GenFR
            If WindowInterop.GeneratorForm Is Nothing Then WindowInterop.GeneratorForm = New ETS30_100.STE_GenFRClass()
            Return WindowInterop.GeneratorForm
        End Function

        ''' <summary>The licensee's name when the product is licensed, else an empty string.</summary>
        Public Shared Function GeoWksLicensed() As String
            Dim sName As Object = String.Empty
            Dim sInfo As Object = String.Empty
            If Generator().IsLicensed(sName, sInfo) Then Return CStr(sName)
            Return String.Empty
        End Function

        ''' <summary>Asks the licence component once more whether the product is licensed.</summary>
        Public Shared Function GeoWksValidate() As Boolean
            Dim sMessage As Object = String.Empty
            Dim sInfo As Object = String.Empty
            Return Generator().IsLicensed(sMessage, sInfo)
        End Function

    End Class

End Namespace
