Imports System.Collections
Imports System.Configuration.Install
Imports System.IO
Imports System.Runtime.InteropServices
Imports App

''' <summary>
''' RunInstaller(True) lets the setup host find this class and call Install and Uninstall when the
''' product is installed or removed.
''' </summary>
<System.ComponentModel.RunInstaller(True)> Public Class ETSInstaller
    Inherits System.Configuration.Install.Installer

    Private components As System.ComponentModel.IContainer

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Installer overrides Dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try

    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        'NOTE: The following procedure is required by the Component Designer
        'It can be modified using the Component Designer. Do not modify it
        'using the code editor.
        '
        components = New System.ComponentModel.Container
    End Sub

    ''' <summary>
    ''' The base install runs first. COM registration then happens twice: once in process through
    ''' RegistrationServices, and once through an external regasm run that also writes
    ''' FenlaNia.tlb.
    ''' </summary>
    Public Overrides Sub Install(ByVal stateSaver As System.Collections.IDictionary)
        ' invoke base version of this function 
        MyBase.Install(stateSaver)

        ' creates new instance of register services class 
        Dim clsRegSvc As RegistrationServices = New RegistrationServices()

        ' register this assembly with its codebase (the current location of the file)
        Dim bSuccess As Boolean = clsRegSvc.RegisterAssembly( _
            Me.GetType().Assembly, AssemblyRegistrationFlags.SetCodeBase)

        Dim frameworkPath As String = SpatialFunctions.getFrameworkPath()
        Dim regasmexe, args As String
        Dim assemblyPath As String
        ' getFrameworkPath returns "{API_NOT_SUPPORTED}" when it cannot report a folder. Any other
        ' value is taken as the folder that holds regasm.exe.
        Select Case frameworkPath
            Case "{API_NOT_SUPPORTED}"
                'if getFrameworkPath returns this message, a fixed regasm path is used
                regasmexe = "C:\Windows\Microsoft.NET\Framework\v2.0.50727\regasm.exe"
            Case Else
                regasmexe = frameworkPath & "\regasm.exe"
        End Select
        assemblyPath = Me.GetType().Assembly.Location
        ' The assembly path is quoted so that a path with spaces reaches regasm as one argument.
        args = "/tlb:FenlaNia.tlb /codebase """ & assemblyPath & """"

        ' Install waits for regasm to exit before it returns.
        Using instCheck As Process = Diagnostics.Process.Start(regasmexe, args)
            instCheck.WaitForExit()
        End Using
    End Sub

    ''' <summary>
    ''' This mirrors Install: the base uninstall runs first, then unregistration in process and
    ''' through regasm /u.
    ''' </summary>
    Public Overrides Sub Uninstall(ByVal savedState As System.Collections.IDictionary)

        'code that is executed when our solution setup is uninstalled.... 

        ' invoke base version of this function 
        MyBase.Uninstall(savedState)

        ' create new instance of register services class and unregister our current 
        ' assembly. 
        Dim clsRegSvc As RegistrationServices = New RegistrationServices()
        Dim bSuccess As Boolean = clsRegSvc.UnregisterAssembly( _
            Me.GetType.Assembly)

        Dim frameworkPath As String = SpatialFunctions.getFrameworkPath()
        Dim regasmexe, args As String
        Dim assemblyPath As String
        Select Case frameworkPath
            Case "{API_NOT_SUPPORTED}"
                'if getFrameworkPath returns this message, a fixed regasm path is used
                regasmexe = "C:\Windows\Microsoft.NET\Framework\v2.0.50727\regasm.exe"
            Case Else
                regasmexe = frameworkPath & "\regasm.exe"
        End Select
        assemblyPath = Me.GetType().Assembly.Location
        args = "/u """ & assemblyPath & """"
        ' Uninstall waits for regasm to exit before it returns.
        Using instCheck As Process = Diagnostics.Process.Start(regasmexe, args)
            instCheck.WaitForExit()
        End Using

    End Sub
End Class
