Imports Microsoft.Win32
Imports Lorvivex.DigiIdentidad.Integracion.DesdeExploradorArchivos

Public Class LauncherTests
    Private Const Programa As String = "Lorvivex.DigiIdentidad.DigiIdentidad.exe"
    Private Shared ReadOnly ClaveInstalacion As String = If(Environment.Is64BitOperatingSystem, "Software\Wow6432Node\LORVIVEX\DigiIdentidad", "Software\LORVIVEX\DigiIdentidad")

    ' A registry of this test process only (Mono's file-backed registry), so the machine's keys are left alone.
    Shared Sub New()
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Path.GetTempPath(), "LauncherTests" & Process.GetCurrentProcess().Id))
    End Sub

    ' A throw-away main program: it writes the arguments it gets to argumentos.txt beside itself.
    Private Shared Function CrearPrograma(carpeta As String) As String
        Directory.CreateDirectory(carpeta)
        Dim ruta = Path.Combine(carpeta, Programa)
        File.WriteAllText(ruta, "#!/bin/sh" & vbLf & "echo ""$@"" > ""$(dirname ""$0"")/argumentos.txt""" & vbLf)
        Process.Start("chmod", "+x """ & ruta & """").WaitForExit()
        Return ruta
    End Function

    Private Shared Function ArgumentosRecibidos(carpeta As String) As String
        Dim log = Path.Combine(carpeta, "argumentos.txt")
        For i = 1 To 100
            If File.Exists(log) AndAlso File.ReadAllText(log).Length > 0 Then Return File.ReadAllText(log).Trim()
            Threading.Thread.Sleep(50)
        Next
        Return Nothing
    End Function

    Private Shared Sub ConInstalacionEn(carpeta As String, accion As Action)
        Dim clave = Registry.LocalMachine.CreateSubKey(ClaveInstalacion)
        Dim anterior = clave.GetValue("PATH")
        clave.SetValue("PATH", carpeta)
        Try
            accion()
        Finally
            If anterior Is Nothing Then clave.DeleteValue("PATH") Else clave.SetValue("PATH", anterior)
        End Try
    End Sub

    <Fact>
    Public Sub SinProgramaAbiertoLoArrancaDesdeLaInstalacionConComandoArchivo()
        Dim instalacion = Path.Combine(Path.GetTempPath(), "launcher-" & Guid.NewGuid().ToString("N"))
        CrearPrograma(instalacion)
        ConInstalacionEn(instalacion, Sub() Main.Main())
        Assert.Equal("Comando Archivo", ArgumentosRecibidos(instalacion))
    End Sub

    <Fact>
    Public Sub ElLocalizadorPrefiereSuPropiaCarpetaAlRegistroYSinNingunoDevuelveVacio()
        Dim instalacion = Path.Combine(Path.GetTempPath(), "launcher-" & Guid.NewGuid().ToString("N"))
        ConInstalacionEn(instalacion, Sub() Assert.Equal("", New LocalizadorDeDigiIdentidad().GetPath()))

        Dim enRegistro = CrearPrograma(instalacion)
        Dim propio = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Programa)
        ConInstalacionEn(instalacion,
            Sub()
                Assert.Equal(enRegistro, New LocalizadorDeDigiIdentidad().GetPath())
                File.WriteAllText(propio, "")
                Try
                    Assert.Equal(propio, New LocalizadorDeDigiIdentidad().GetPath())
                Finally
                    File.Delete(propio)
                End Try
            End Sub)
    End Sub
End Class
