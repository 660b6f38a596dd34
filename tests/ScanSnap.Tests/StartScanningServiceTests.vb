<Collection("ScanSnap")>
Public Class StartScanningServiceTests

    Private ReadOnly _entorno As EntornoScanSnap
    ' The service reserves the scanner under the process name, which is also the registered name.
    Private ReadOnly _aplicacion As String = Process.GetCurrentProcess().ProcessName

    Public Sub New(entorno As EntornoScanSnap)
        _entorno = entorno
    End Sub

    Private Function Carpeta(nombre As String) As String
        Dim ruta = Path.Combine(_entorno.Carpeta, nombre)
        Directory.CreateDirectory(ruta)
        Return ruta
    End Function

    Private Shared Function Perfil(destino As String) As ScanProfile
        Dim resultado As New ScanProfile
        resultado.Info.IFVersion = 1
        resultado.Launch.WithoutLaunch = EnumWithoutLaunch.On
        resultado.Scanning.Device = EnumScanSnapDevices.IX500
        resultado.Scanning.ScanningSide = EnumScanningSide.TwoSide
        resultado.Scanning.SaveFolder = destino
        Return resultado
    End Function

    <Fact>
    Public Sub EscaneaLasImagenesDelAlimentador()
        Dim alimentador = Carpeta("alimentador")
        For Each nombre In {"cara1.png", "cara2.png"}
            Using imagen As New Drawing.Bitmap(40, 30), lienzo = Drawing.Graphics.FromImage(imagen)
                lienzo.Clear(Drawing.Color.SteelBlue)
                imagen.Save(Path.Combine(alimentador, nombre), Drawing.Imaging.ImageFormat.Png)
            End Using
        Next
        Dim destino = Carpeta("escaneado")
        Dim manager = _entorno.ArrancarManager(alimentador)
        Try
            Dim resultado = New Interfaces.ServiceFactory().CreateStartScanningService().Scan(_aplicacion, Perfil(destino))

            Assert.Equal(EnumResulScan.Good, resultado.ResulCode)
            Assert.Equal({Path.Combine(destino, "cara1.png"), Path.Combine(destino, "cara2.png")}, resultado.ScannedFiles)
        Finally
            EntornoScanSnap.PararManager(manager)
        End Try
    End Sub

    <Fact>
    Public Sub ConElAlimentadorVacioElEscaneoQuedaCancelado()
        Dim manager = _entorno.ArrancarManager(Carpeta("vacio"))
        Try
            Dim resultado = New StartScanningService().Scan(_aplicacion, Perfil(Carpeta("sinPapel")))

            Assert.Equal(EnumResulScan.ScanCanceled, resultado.ResulCode)
        Finally
            EntornoScanSnap.PararManager(manager)
        End Try
    End Sub

    <Fact>
    Public Sub UnReleaseFallidoTrasElEscaneoDaSuCodigo()
        Dim alimentador = Carpeta("alimentadorOtra")
        Using imagen As New Drawing.Bitmap(40, 30)
            imagen.Save(Path.Combine(alimentador, "cara1.png"), Drawing.Imaging.ImageFormat.Png)
        End Using
        ' Another application, with the same profile, holds the scanner: the scan runs for it and
        ' the manager refuses this process's release.
        Dim extension = If(Environment.Is64BitOperatingSystem, "SOFTWARE\Wow6432Node\PFU\ScanSnap Extension\", "SOFTWARE\PFU\ScanSnap Extension\")
        Using clave = Registry.LocalMachine.CreateSubKey(extension & "Otra")
            clave.SetValue("Config", New GetDataAplication().GetIniPath(_aplicacion))
            clave.Flush()
        End Using
        Dim manager = _entorno.ArrancarManager(alimentador)
        Try
            Dim servicio As New StartScanningService
            GetType(StartScanningService).GetMethod("sendReserveCommand", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(servicio, {"Otra"})
            Dim resultado = servicio.Scan(_aplicacion, Perfil(Carpeta("escaneadoOtra")))

            Assert.Equal(EnumResulScan.ScanSnapManagerBusy, resultado.ResulCode)
            Assert.Equal("8", resultado.Message)
        Finally
            EntornoScanSnap.PararManager(manager)
        End Try
    End Sub

    <Fact>
    Public Sub SinElManagerCorriendoLoDiceElResultado()
        Dim resultado = New StartScanningService().Scan(_aplicacion, Perfil(Carpeta("sinManager")))

        Assert.Equal(EnumResulScan.ScansnapSoftwareNotRunning, resultado.ResulCode)
    End Sub

End Class
