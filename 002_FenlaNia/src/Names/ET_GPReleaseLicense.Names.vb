' Named values ET_GPReleaseLicense.vb reads and no file held, written from that file's uses: parameter
' names and labels, field names, markers and messages. Tool names equal the factory's names; the
' raster-name statuses equal what RasterFileUtils.ETG_IsValidRasterName returns.
Public Module ET_GPReleaseLicense_Names

    ' help, read in ET_GPReleaseLicense.vb:49
    Public Const c_ETxtDirNameGPResources As String = "\Help\ReleaseLicense.htm"
    ' meta, read in ET_GPReleaseLicense.vb:55
    Public Const c_ETxtDirNameMetadataGP As String = "ReleaseLicense.xml"
    ' toolname, read in ET_GPReleaseLicense.vb:61
    Public Const c_stGPTREELICENSE As String = "ReleaseLicense"
    ' help, read in ET_GPReleaseLicense.vb:49
    Public Const c_stHelpFilesHUUGridAssigner As String = "\Help\ReleaseLicense.htm"
    ' help, read in ET_GPReleaseLicense.vb:49
    Public Const c_stSlash As String = "\Help\ReleaseLicense.htm"
    ' meta, read in ET_GPReleaseLicense.vb:55
    Public Const c_strNameMetadataReleaseLicense As String = "ReleaseLicense.xml"

End Module
