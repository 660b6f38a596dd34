Imports Microsoft.Win32
Public Class ScanSanpHomeDetector

    Public Shared Function IsHome() As Boolean
        Dim registeredkey As String
        ' Only the existence of the key counts as installed. No values are read.
        If System.Environment.Is64BitOperatingSystem Then
            registeredkey = "SOFTWARE\Wow6432Node\PFU\ScanSnap Home"
        Else
            registeredkey = "SOFTWARE\PFU\ScanSnap Home"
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
