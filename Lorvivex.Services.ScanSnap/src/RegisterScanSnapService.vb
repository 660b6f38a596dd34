Imports Microsoft.Win32
Imports System.IO
Public Class RegisterScanSnapService
    Private Const quote As String = Chr(34)
    Public Shared Property Appname As String
    Public Shared Property AppnameExePath As String
    Public Shared Property IniPath As String

    Public Shared Sub Register()
        ' The file must exist before its path is handed to the extension.
        If Not File.Exists(IniPath) Then
            Using File.Create(IniPath)
            End Using
        End If
        Dim resourceExtract = New ExtractRegistrationService
        Dim ScanSanapExtensionPath As String = resourceExtract.ExtractRegistration
        Dim Cmd As New ProcessStartInfo
        Cmd.UseShellExecute = True
        Cmd.FileName = ScanSanapExtensionPath
        ' Produces four quoted arguments, for example "App" "C:\app.exe" "C:\r.ini" "R". A value
        ' that contains a quote would break the quoting.
        Cmd.Arguments = String.Format("{0}{1}{2} {3}{4}{5} {6}{7}{8} {9}R{10}", quote, Appname, quote, quote, AppnameExePath, quote, quote, IniPath, quote, quote, quote)
        ' runas asks for elevation and needs UseShellExecute. If the user declines, Process.Start
        ' throws and the extracted file is left behind.
        Cmd.Verb = "runas"
        ' Waiting is required so the extracted executable is no longer running when it is deleted.
        Process.Start(Cmd).WaitForExit()
        File.Delete(ScanSanapExtensionPath)
    End Sub

    Public Shared Function IsRegistered() As Boolean
        Dim registeredkey As String
        ' On a 64-bit system the 32-bit registry view is read through its Wow6432Node path.
        If System.Environment.Is64BitOperatingSystem Then
            registeredkey = String.Format("SOFTWARE\Wow6432Node\PFU\ScanSnap Extension\{0}\", Appname)
        Else
            registeredkey = String.Format("SOFTWARE\PFU\ScanSnap Extension\{0}\", Appname)
        End If


        Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey(registeredkey)
        If IsNothing(key) Then
            Return False
        Else
            key.Close()
        End If
        Return True
    End Function
End Class
