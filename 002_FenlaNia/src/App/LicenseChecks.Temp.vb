Namespace Global.App

    ''' <summary>The temp-folder part of LicenseChecks (the licence part is in LicenseChecks.vb).</summary>
    Partial Public NotInheritable Class LicenseChecks

        ''' <summary>The folder for temporary rasters and feature classes, created when missing.</summary>
        Public Shared Function cc() As String
            Dim sPath As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "FenlaNia")
            System.IO.Directory.CreateDirectory(sPath)
            Return sPath
        End Function

    End Class

End Namespace
