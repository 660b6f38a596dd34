Imports Microsoft.Win32

''' <summary>
''' Starts the scanner's manager program, whose path is the default value of the vendor's
''' "ScanSnap Manager" key, and waits until its window is there.
''' </summary>
Friend Class LanzarScanSnapFujitsuSoftware

    Private Const _scanSnapNameWindow As String = "ScanSnap Manager MainWndClass"

    Public Shared Function Lanzar() As Boolean
        Dim managerKey As String = If(Environment.Is64BitOperatingSystem,
                                      "HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\PFU\ScanSnap Manager",
                                      "HKEY_LOCAL_MACHINE\SOFTWARE\PFU\ScanSnap Manager")
        Dim managerExe = CStr(Registry.GetValue(managerKey, String.Empty, Nothing))
        If String.IsNullOrEmpty(managerExe) OrElse Not IO.File.Exists(managerExe) Then
            SimpleLog.Log("No se encuentra el programa ScanSnap Manager")
            Return False
        End If
        Process.Start(managerExe)
        ' The window appears once the program has started; it is given 20 seconds.
        For intento As Integer = 1 To 40
            If ScanDllImport.FindWindow(_scanSnapNameWindow, vbNullString) <> IntPtr.Zero Then Return True
            Threading.Thread.Sleep(500)
        Next
        SimpleLog.Log("ScanSnap Manager no ha abierto su ventana")
        Return False
    End Function

End Class
