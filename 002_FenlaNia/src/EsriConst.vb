''' <summary>
''' Registry places and data-source markers the program reads: the registry hives (the values
''' RegistryConfig passes to the registry calls), the key and value names of the program's settings
''' in the registry, and the path endings that tell a geodatabase from a folder.
''' </summary>
Public Module EsriConst

    Public Const HKEY_LOCAL_MACHINE As Integer = App.RegistryConfig.HKeyLocalMachine
    Public Const HKEY_CURRENT_USER As Integer = App.RegistryConfig.HKeyCurrentUser

    ''' <summary>Answered by a registry read that finds nothing.</summary>
    Public Const ETS_DEFAULTPROFILE As String = "Default"
    Public Const ETS_KeyPath As String = "SOFTWARE\Valvilor Technologies\FenlaNia"
    Public Const ETS_Section As String = "SOFTWARE\Valvilor Technologies\FenlaNia\Settings"
    Public Const ETS_Profile As String = "Profile"
    Public Const ETS_SetPath As String = "SetPath"
    Public Const ETS_LastMethodDir As String = "LastMethodDir"

    ''' <summary>Path endings (upper case, four characters) of a personal and a file geodatabase and of
    ''' a database connection, and the data driver name of the last.</summary>
    Public Const GDB_PDB_EXTENSION As String = ".MDB"
    Public Const GDB_FGDB_EXTENSION As String = ".GDB"
    Public Const GDB_RASTER_DATABASE_EXTENSION As String = ".SDE"
    Public Const GDB_RASTER_DATABASE As String = "SDE"

End Module
