''' <summary>
''' A private registry, application data folder and window folder for this test process, so the
''' scans neither touch the machine's registry nor meet a manager stand-in started by hand. The
''' registry holds this process's key under the manager's ScanSnap Extension key, as the registration
''' program leaves it, naming its profile ini in this folder.
''' </summary>
Public Class EntornoScanSnap
    Implements IDisposable

    Public ReadOnly Carpeta As String = Path.Combine(Path.GetTempPath(), "ScanSnapTests" & Process.GetCurrentProcess().Id)

    Public Sub New()
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Carpeta, "registry"))
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Carpeta, "config"))
        Environment.SetEnvironmentVariable("WIN32SHIM_WINDOWS", Path.Combine(Carpeta, "windows"))
        Dim aplicacion = Process.GetCurrentProcess().ProcessName
        Dim extension = If(Environment.Is64BitOperatingSystem, "SOFTWARE\Wow6432Node\PFU\ScanSnap Extension\", "SOFTWARE\PFU\ScanSnap Extension\")
        Using clave = Registry.LocalMachine.CreateSubKey(extension & aplicacion)
            clave.SetValue("Config", Path.Combine(Carpeta, aplicacion & ".ScanSnapProfile.ini"))
            ' Mono writes registry changes to disk a few seconds later; the manager is another process.
            clave.Flush()
        End Using
    End Sub

    ''' <summary>
    ''' Runs the manager stand-in with the given folder as its feeder, and waits for its window.
    ''' </summary>
    Public Function ArrancarManager(alimentador As String) As Process
        Dim ventana = Path.Combine(Carpeta, "windows", "ScanSnap Manager MainWndClass")
        File.Delete(ventana)
        Dim inicio As New ProcessStartInfo(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ScanSnapManager.exe")) With {.UseShellExecute = False}
        inicio.EnvironmentVariables("SCANSNAP_IMAGES") = alimentador
        Dim manager = Process.Start(inicio)
        For intento = 1 To 100
            If File.Exists(ventana) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return manager
    End Function

    Public Shared Sub PararManager(manager As Process)
        manager.Kill()
        manager.WaitForExit()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Carpeta, True)
    End Sub

End Class

<CollectionDefinition("ScanSnap")>
Public Class ColeccionScanSnap
    Implements ICollectionFixture(Of EntornoScanSnap)
End Class
