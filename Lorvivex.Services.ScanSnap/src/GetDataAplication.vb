Imports Microsoft.Win32

''' <summary>
''' Finds the profile ini of an application: the Config value it registered under the manager's
''' ScanSnap Extension key, else "&lt;ApplicationData&gt;\Lorvivex\ScanSnapApi\&lt;app&gt;.ini".
''' </summary>
Public Class GetDataAplication

    Public Function GetIniPath(ByVal appName As String) As String
        Dim registeredKey As String = If(Environment.Is64BitOperatingSystem,
                                         "HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\PFU\ScanSnap Extension\",
                                         "HKEY_LOCAL_MACHINE\SOFTWARE\PFU\ScanSnap Extension\") & appName
        Dim iniPath = CStr(Registry.GetValue(registeredKey, "Config", Nothing))
        If Not String.IsNullOrEmpty(iniPath) Then Return iniPath
        Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Lorvivex", "ScanSnapApi", String.Format("{0}.ini", appName))
    End Function

End Class
