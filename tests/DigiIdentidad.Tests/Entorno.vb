' The engine's configuration (Config.xml) and the program's settings are process-wide: the tests
' share one temporary application-data folder (Mono takes it from XDG_CONFIG_HOME) with a small
' Config.xml, and run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module Entorno

    Friend ReadOnly Carpeta As String = Preparar()

    Private Function Preparar() As String
        Dim raiz = Path.Combine(Path.GetTempPath(), "DigiIdentidad.Tests-" & Guid.NewGuid().ToString("N"))
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(raiz, "config"))
        Dim datos = Path.Combine(raiz, "config", "Lorvivex", "DigiIdentidad")
        Directory.CreateDirectory(datos)
        ' The engine's Config.xml with the one path these tests reach: the log.
        Dim config As New Global.Lorvivex.DigiIdentidad.Core.Configuracion.SistemaDeConfiguracion
        config.CrearNuevaSeccionDeConfiguración("Rutas", "Rutas")
        config.AnadirNuevoValorDeConfiguracion("Rutas", "logPath", Path.Combine(raiz, "digiIdentidad.log"), "logPath", String.Empty)
        config.GuardarAArchivo(Path.Combine(datos, "Config.xml"))
        AddHandler AppDomain.CurrentDomain.DomainUnload, Sub()
                                                              Try
                                                                  Directory.Delete(raiz, True)
                                                              Catch
                                                              End Try
                                                          End Sub
        Return raiz
    End Function

    ''' <summary>A new empty folder under the shared one.</summary>
    Friend Function NuevaCarpeta() As String
        Dim ruta = Path.Combine(Carpeta, Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(ruta)
        Return ruta
    End Function

End Module
