' Registers or removes an application entry under the ScanSnap Extension key in
' HKEY_LOCAL_MACHINE. One of the SetAplicationData overloads has to run first, because they fill
' the app name, exe folder, ini path and full key that every later step reads. For registration,
' an administrator writes the values directly. Any other user runs the executable returned by
' ExtractRegistrationService elevated, with the quoted app name, exe path, ini path and mode flag
' "R". Deletion always takes the elevated route with flag "D", and the extracted executable is
' deleted once the process exits.
Imports System.IO
Imports Microsoft.Win32
Imports System.Security.Principal
Imports System.Windows.Forms
Imports Lorvivex.Services.ScanSnap.Interfaces

Public Class RegistryAplicationWindowsRegedit
    Implements IregistryAplicationService

    ''' <summary>
    ''' Both roots end with a backslash, so a key name can be appended directly to form the full key
    ''' path.
    ''' </summary>
    Private Property _regeditRoot As String
    Private Const _regeditRootResX64 As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\PFU\ScanSnap Extension\"
    Private Const _regeditRootResX32 As String = "HKEY_LOCAL_MACHINE\SOFTWARE\PFU\ScanSnap Extension\"

    Private _appName As String
    Private _keyName As String
    Private _pathToExeApp As String
    Private _pathToIni As String

    Private Const quote As String = ControlChars.Quote

    Public Sub New()
        ' On 64-bit Windows, 32-bit registry data lives under Wow6432Node, so that root is chosen
        ' there.
        If Environment.Is64BitOperatingSystem Then
            _regeditRoot = _regeditRootResX64
        Else
            _regeditRoot = _regeditRootResX32
        End If
    End Sub

    Public Sub RegistrarAplicacionEnRegistro() Implements IregistryAplicationService.RegistrarAplicacionEnRegistro
        ' Administrators can write HKLM in-process; everyone else needs the elevated external
        ' process.
        If IsUserAdministrator() Then
            Me.createKey()
        Else
            Dim serviceExtractResourse As New ExtractRegistrationService
            Dim pathToExe As String = serviceExtractResourse.ExtractRegistration()

            Dim info As System.Diagnostics.ProcessStartInfo = New System.Diagnostics.ProcessStartInfo
            info.UseShellExecute = True
            info.FileName = pathToExe
            ' Arguments are app name, exe path, ini path and a mode flag, each quoted so paths
            ' with spaces stay one argument.
            info.Arguments = quote + _appName + quote + " " + quote + IO.Path.Combine(_pathToExeApp, _appName + ".exe") + quote + " " + quote + _pathToIni + quote + " " + quote + "R" + quote
            ' The "runas" verb asks for elevation and only takes effect because UseShellExecute is
            ' True.
            info.Verb = "runas"

            Dim p As Process
            p = System.Diagnostics.Process.Start(info)

            ' Waiting before File.Delete matters, because the executable cannot be removed while
            ' it is still running.
            p.WaitForExit()
            File.Delete(pathToExe)
        End If
    End Sub
    Public Sub SetAplicationData(ByVal pathToIni As String, ByVal NameAppSource As String, ByVal pathToExe As String, ByVal keyName As String) Implements IregistryAplicationService.SetAplicationData
        _appName = NameAppSource
        _pathToExeApp = pathToExe
        _pathToIni = pathToIni
        ' Unlike the other overloads, this one takes the key name separately from the app name.
        ' For example, keyName "Demo" gives the chosen root followed by "Demo".
        _keyName = Me._regeditRoot + keyName
    End Sub

    Public Sub SetAplicationData(ByVal pathToIni As String, ByVal NameAppSource As String) Implements IregistryAplicationService.SetAplicationData
        _appName = NameAppSource
        _pathToExeApp = Application.StartupPath
        _pathToIni = pathToIni
        _keyName = Me._regeditRoot + _appName
    End Sub

    Public Sub SetAplicationData(ByVal pathToIni As String, ByVal NameAppSource As String, ByVal pathToExe As String) Implements IregistryAplicationService.SetAplicationData
        _appName = NameAppSource
        _pathToExeApp = pathToExe
        _pathToIni = pathToIni
        _keyName = Me._regeditRoot + _appName
    End Sub

    Public Sub SetAplicationData(ByVal pathToIni As String) Implements IregistryAplicationService.SetAplicationData
        ' Removing ".vshost" maps a hosting-process name back to the application's own name.
        _appName = System.Diagnostics.Process.GetCurrentProcess.ProcessName.Replace(".vshost", String.Empty)
        _pathToExeApp = Application.StartupPath
        _pathToIni = pathToIni
        _keyName = Me._regeditRoot + _appName
    End Sub

    Public Sub EliminarAplicacionDelRegistro() Implements IregistryAplicationService.EliminarAplicacionDelRegistro
        Me.DeleteKey()

    End Sub

#Region "Privates"
    Private Function checkClave() As Boolean
        Return Not IsNothing(Registry.LocalMachine.GetValue(_keyName))
    End Function
    Public Sub DeleteKey()
        Dim serviceExtractResourse As New ExtractRegistrationService
        Dim pathToExe As String = serviceExtractResourse.ExtractRegistration()

        Dim info As System.Diagnostics.ProcessStartInfo = New System.Diagnostics.ProcessStartInfo
        info.UseShellExecute = True
        info.FileName = pathToExe
        ' Unlike registration, the second argument here is the exe folder rather than the full exe
        ' path.
        info.Arguments = quote + _appName + quote + " " + quote + _pathToExeApp + quote + " " + quote + _pathToIni + quote + " " + quote + "D" + quote
        Dim p As Process
        info.Verb = "runas"

        p = System.Diagnostics.Process.Start(info)

        p.WaitForExit()
        File.Delete(pathToExe)
    End Sub
    ''' <summary>
    ''' Any failure in the identity check counts as not being an administrator, which sends
    ''' registration down the elevated-process route.
    ''' </summary>
    Private Function IsUserAdministrator() As Boolean
        Try
            Dim user As WindowsIdentity = WindowsIdentity.GetCurrent()
            Dim principal As WindowsPrincipal = New WindowsPrincipal(user)

            Return principal.IsInRole(WindowsBuiltInRole.Administrator)
        Catch ex As Exception
            Return False
        End Try
    End Function
    Private Function createKey() As Boolean
        Try
            ' Registry.SetValue creates the key if it is missing, and String.Empty targets the
            ' key's default value, here the full exe path.
            Registry.SetValue(_keyName, String.Empty, _pathToExeApp + "\" + _appName + ".exe")
            Registry.SetValue(_keyName, "Config", _pathToIni)
            Registry.SetValue(_keyName, "Path", _pathToExeApp)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
#End Region

End Class
