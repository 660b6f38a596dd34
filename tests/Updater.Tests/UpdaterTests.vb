Imports Microsoft.Win32
Imports Lorvivex.DigiIdentidad.Updater

Public Class UpdaterTests
    Private Const ClaveProducto As String = "SOFTWARE\LorviVex\DigiIdentidad"

    ' A registry of this test process only (Mono's file-backed registry), so the machine's keys are left alone.
    Shared Sub New()
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Path.GetTempPath(), "UpdaterTests" & Process.GetCurrentProcess().Id))
    End Sub

    ' A throw-away program: it appends its name and arguments to a log in its own folder.
    Private Shared Sub CrearPrograma(ruta As String, log As String)
        File.WriteAllText(ruta, "#!/bin/sh" & vbLf & "echo ""$(basename ""$0"") $@"" >> """ & log & """" & vbLf)
        Process.Start("chmod", "+x """ & ruta & """").WaitForExit()
    End Sub

    Private Shared Function Esperar(condicion As Func(Of Boolean)) As Boolean
        For i = 1 To 100
            If condicion() Then Return True
            Threading.Thread.Sleep(50)
        Next
        Return False
    End Function

    ' Runs a test with the install folder as the product's PATH in the registry, then puts back the old value.
    Private Shared Sub ConRutaDeInstalacion(instalacion As String, prueba As Action)
        Dim anterior = Registry.LocalMachine.CreateSubKey(ClaveProducto).GetValue("PATH")
        Registry.LocalMachine.CreateSubKey(ClaveProducto).SetValue("PATH", instalacion)
        Try
            prueba()
        Finally
            If anterior Is Nothing Then
                Registry.LocalMachine.OpenSubKey(ClaveProducto, True).DeleteValue("PATH")
            Else
                Registry.LocalMachine.OpenSubKey(ClaveProducto, True).SetValue("PATH", anterior)
            End If
        End Try
    End Sub

    <Fact>
    Public Sub EsperaAlNucleoEjecutaElInstaladorLoBorraYReiniciaElPrograma()
        Dim instalacion = Path.Combine(Path.GetTempPath(), "updater-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(instalacion)
        Dim log = Path.Combine(instalacion, "ejecuciones.log")
        Dim instalador = Path.Combine(instalacion, "setup.sh")
        CrearPrograma(instalador, log)
        CrearPrograma(Path.Combine(instalacion, "Lorvivex.DigiIdentidad.DigiIdentidad.exe"), log)
        Dim nucleo = Path.Combine(instalacion, "Lorvivex.DigiIdentidad.Core.dll")
        File.WriteAllText(nucleo, "")
        ' The agent downloads the installer into the user's folder that holds their Updater.xml.
        Dim ajustes = Path.Combine(instalacion, "Updater.xml")
        File.WriteAllText(ajustes, "<ACTUALIZADOR/>")

        ConRutaDeInstalacion(instalacion,
            Sub()
                Dim actualizador As Threading.Thread
                Using enUso = File.Open(nucleo, FileMode.Open, FileAccess.Read, FileShare.None)
                    actualizador = New Threading.Thread(Sub() MM_DUpdater.Main({instalador, "True", "True", "False"}))
                    actualizador.Start()
                    Threading.Thread.Sleep(300)
                    Assert.False(File.Exists(log), "el instalador no debe ejecutarse con el núcleo en uso")
                End Using
                Assert.True(actualizador.Join(10000))

                Assert.False(File.Exists(instalador))
                Assert.False(File.Exists(ajustes))
                Assert.True(Esperar(Function() File.Exists(log) AndAlso File.ReadAllLines(log).Length = 2))
                Assert.Equal({"setup.sh /S", "Lorvivex.DigiIdentidad.DigiIdentidad.exe"}, File.ReadAllLines(log).Select(Function(l) l.Trim()).ToArray())
            End Sub)
    End Sub

    <Fact>
    Public Sub SinElNucleoInstaladoEjecutaElInstaladorSinEsperar()
        Dim instalacion = Path.Combine(Path.GetTempPath(), "updater-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(instalacion)
        Dim log = Path.Combine(instalacion, "ejecuciones.log")
        Dim instalador = Path.Combine(instalacion, "setup.sh")
        CrearPrograma(instalador, log)

        ConRutaDeInstalacion(instalacion,
            Sub()
                Dim actualizador As New Threading.Thread(Sub() MM_DUpdater.Main({instalador, "True", "False", "False"}))
                actualizador.IsBackground = True
                actualizador.Start()
                Assert.True(actualizador.Join(10000), "sin núcleo instalado no hay nada que esperar")

                Assert.Equal({"setup.sh /S"}, File.ReadAllLines(log).Select(Function(l) l.Trim()).ToArray())
            End Sub)
    End Sub
End Class
