Option Strict Off
Option Explicit On

Imports FenlaNia
Imports System.IO

Namespace Global.App
Module RegistryConfig

    Public Const HKeyClassesRoot As Integer = &H80000000
    Public Const HKeyCurrentUser As Integer = &H80000001
    Public Const HKeyLocalMachine As Integer = &H80000002
    Public Const HKeyUsers As Integer = &H80000003
    Public Const DefaultMask As Integer = 63
    Public Const RegTypeNone As Short = 0
    Public Const RegTypeString As Integer = 1
    Public Const RegTypeExpandString As Integer = 2
    Public Const DisabledFlag As Short = 0
    Public Const EnabledFlag As Short = 1

    ''' <summary>
    ''' Field order and types follow the Win32 SECURITY_ATTRIBUTES layout, because the structure is
    ''' passed by reference to RegCreateKeyEx. Reordering the fields breaks the call.
    ''' </summary>
    Public Structure SECURITY_ATTRIBUTES
        Dim nLength As Integer
        Dim lpSecurityDescriptor As Integer
        Dim bInheritHandle As Boolean
    End Structure

    ''' <summary>
    ''' The A aliases are the ANSI entry points. A ByVal String in a Declare is passed as a writable
    ''' buffer, so the API can fill a string the caller has pre-sized.
    ''' </summary>
    Declare Function RegEnumValue Lib "advapi32.dll" Alias "RegEnumValueA" (ByVal hKey As Integer, ByVal dwIndex As Integer, ByVal lpValueName As String, ByRef lpcbValueName As Integer, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As String, ByRef lpcbData As Integer) As Integer
    Declare Function RegOpenKeyEx Lib "advapi32" Alias "RegOpenKeyExA" (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal ulOptions As Integer, ByVal samDesired As Integer, ByRef phkResult As Integer) As Integer
    Declare Function RegSetValueEx Lib "advapi32" Alias "RegSetValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As Integer, ByVal szData As String, ByVal cbData As Integer) As Integer
    Declare Function RegCloseKey Lib "advapi32" (ByVal hKey As Integer) As Integer
    Declare Function RegCreateKeyEx Lib "advapi32" Alias "RegCreateKeyExA" (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal Reserved As Integer, ByVal lpClass As String, ByVal dwOptions As Integer, ByVal samDesired As Integer, ByRef lpSecurityAttributes As SECURITY_ATTRIBUTES, ByRef phkResult As Integer, ByRef lpdwDisposition As Integer) As Integer

    ''' <summary>
    ''' Returns the data of the value named sSubKey under sKey in hive hKey. Returns sTest instead
    ''' when the key cannot be opened, the value is absent, or its data is blank. Name matching is
    ''' case-sensitive.
    ''' </summary>
    Function bGetRegValue(ByVal hKey As Integer, ByVal sKey As String, ByVal sSubKey As String, ByVal sTest As String) As String

        Dim bFound As Boolean
        Dim lReserved, KeyValType, phkResult As Integer
        Dim Result As String
        Dim KeyValSize, KeyValDataSize, i, x As Integer
        Dim KeyValName As String
        Dim TmpVal As String
        Dim tmpName As String
        Dim KeyValData As String

        '------------------------------------------------------------
        ' Default for the tmp value if none exists
        '------------------------------------------------------------
        TmpVal = ""
        i = 0
        x = RegOpenKeyEx(hKey, sKey, 0, 1, phkResult)
        ' A nonzero result from RegOpenKeyEx skips the loop. A nonzero result from RegEnumValue,
        ' other than more-data, ends it, including when the index runs past the last value.
        Do While x = 0 And Not bFound

            '------------------------------------------------------------
            ' Create a tmp buffer to hold the value of what we are
            ' looking for in the registry subkey (sKey).  If it is found
            ' save the data to TmpVal.
            '------------------------------------------------------------
            tmpName = Space(255)
            ' On input the sizes give the 255-character buffer capacity, and on return they hold
            ' the actual lengths. A name or value too large for the buffers is skipped and the
            ' search goes on.
            KeyValSize = Len(tmpName)
            KeyValData = Space(255)
            KeyValDataSize = Len(KeyValData)

            x = RegEnumValue(phkResult, i, tmpName, KeyValSize, lReserved, KeyValType, KeyValData, KeyValDataSize)

            If x = 0 Then
                '------------------------------------------------------------
                ' If the values name equals the one we are looking for
                ' (sSubKey), save the value (the data)
                '------------------------------------------------------------
                KeyValName = Left(tmpName, KeyValSize)
                If KeyValName = sSubKey Then
                    bFound = True
                    ' For string values the returned data size counts the terminating null, so one
                    ' character is dropped: "abc" comes back with size 4.
                    TmpVal = Left(KeyValData, Math.Max(KeyValDataSize - 1, 0))
                End If
            ElseIf x = 234 Then
                x = 0
            End If

            i = i + 1
        Loop

        '------------------------------------------------------------
        ' If value was found, store the value in the result.
        '------------------------------------------------------------
        If Len(Trim(TmpVal)) = 0 Then
            Result = sTest
        Else
            Result = TmpVal
        End If

        x = RegCloseKey(phkResult)
        bGetRegValue = Result

    End Function

    ''' <summary>
    ''' Writes sNom, sName and sComp as three lines in that order under CommonApplicationData, and
    ''' readers rely on that order. Any failure returns False.
    ''' </summary>
    Public Function ETS_WriteCfg(ByVal sNom As String, ByVal sName As String, ByVal sComp As String) As Boolean

        Try

            Dim cpath As String, ipath As String
            Dim rdir As DirectoryInfo, rfile As FileInfo

            cpath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)

            ipath = cpath & "\ETS.CFG"
            rfile = New FileInfo(ipath)

            ' If ETS.CFG already exists directly in the common application data folder, nothing is
            ' written.
            If rfile.Exists() Then
                Return False
            Else
                ipath = cpath & "\Valvilor Technologies"
                rdir = New DirectoryInfo(ipath)

                If Not rdir.Exists() Then
                    rdir.Create()
                End If

                rdir = New DirectoryInfo(ipath)
                ipath = ipath & "\FenlaNia"

                If Not rdir.Exists() Then
                    rdir.CreateSubdirectory("FenlaNia")
                End If

                rdir = New DirectoryInfo(ipath)
                ipath = ipath & "\Config"

                If Not Directory.Exists(ipath) Then
                    rdir.CreateSubdirectory("Config")
                End If

                ipath = ipath & "\ETS.CFG"

                ' CreateText overwrites any existing file at this path.
                Using iw As StreamWriter = File.CreateText(ipath)
                    iw.WriteLine(sNom)
                    iw.WriteLine(sName)
                    iw.WriteLine(sComp)
                End Using

                Return True
            End If

        Catch
            Return False
        End Try

    End Function

End Module
End Namespace
