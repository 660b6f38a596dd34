' The engine keeps its configuration (Configuracion), its dictionaries (Diccionarios) and the
' facade's Dictionaries in process-wide modules that read Config.xml once: the tests share one
' temporary folder with a small Config.xml and twelve small dictionaries, and run one at a time.
' The licence agent's folders (ALLUSERSPROFILE, APPDATA) point into it too.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module Entorno

    Friend ReadOnly Carpeta As String = Preparar()

    Private Function Preparar() As String
        Dim raiz = Path.Combine(Path.GetTempPath(), "CoreEng.Tests-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(raiz)
        AddHandler AppDomain.CurrentDomain.DomainUnload, Sub()
                                                              Try
                                                                  Directory.Delete(raiz, True)
                                                              Catch
                                                              End Try
                                                          End Sub
        Environment.SetEnvironmentVariable("ALLUSERSPROFILE", Path.Combine(raiz, "allusers"))
        Environment.SetEnvironmentVariable("APPDATA", Path.Combine(raiz, "appdata"))
        Directory.CreateDirectory(Environment.GetEnvironmentVariable("ALLUSERSPROFILE") & "\Lorvivex\Licenses")
        Directory.CreateDirectory(Environment.GetEnvironmentVariable("APPDATA") & "\Lorvivex\Licenses")
        ' The agent writes its trace where this file says: the licence test reads it.
        File.WriteAllText(Environment.GetEnvironmentVariable("ALLUSERSPROFILE") & "\Lorvivex\Licenses\LogMe.log", RegistroAgente(raiz))

        Dim config As New Global.Lorvivex.DigiIdentidad.Core.Configuracion.SistemaDeConfiguracion
        config.CrearNuevaSeccionDeConfiguración("Rutas", "Rutas")
        Dim ruta = Sub(clave As String, valor As String) config.AnadirNuevoValorDeConfiguracion("Rutas", clave, valor, clave, String.Empty)

        Dim generico = Sub(clave As String, archivo As String, terminos As Dictionary(Of String, String()))
                           Dim dic As New DiccionarioGenerico
                           For Each t In terminos
                               dic.DicTerminos.Add(t.Key, t.Value.ToList())
                           Next
                           Guardar(Path.Combine(raiz, archivo), dic)
                           ruta(clave, Path.Combine(raiz, archivo))
                       End Sub
        generico("provinciasPath", "Provincias.xml", New Dictionary(Of String, String()) From {{"MADRID", {"MADRIZ", "NADRID"}}, {"TOLEDO", {}}})
        generico("nombresPropiosPath", "Nombres.xml", New Dictionary(Of String, String()) From {{"JUAN", {"JUAM"}}})
        generico("localidadesPath", "Localidades.xml", New Dictionary(Of String, String()) From {{"ALCALA DE HENARES", {}}})
        generico("paisesPath", "Paises.xml", New Dictionary(Of String, String()) From {{"ESPAÑA", {"ESPANA"}}})
        generico("grandesCiudadesPath", "GrandesCiudades.xml", New Dictionary(Of String, String()) From {{"PARIS", {}}})
        generico("nacionalidadesPath", "Nacionalidades.xml", New Dictionary(Of String, String()) From {{"ESPAÑOLA", {}}})
        generico("trigramasPath", "Trigramas.xml", New Dictionary(Of String, String()) From {{"ESP", {"E5P"}}})
        generico("apellidosPath", "Apellidos.xml", New Dictionary(Of String, String()) From {{"GARCIA", {"GARC1A"}}})
        generico("ViasPath", "Vias.xml", New Dictionary(Of String, String()) From {{"CALLE", {"CL"}}})

        Guardar(Path.Combine(raiz, "CiudadesPaises.xml"), New DiccionarioCiudadesPaises With {.CiudadesPaises = New List(Of CiudadPais) From {New CiudadPais With {.Ciudad = "PARIS", .Pais = "FRANCIA"}}})
        ruta("ciudadesPaisesPath", Path.Combine(raiz, "CiudadesPaises.xml"))
        Guardar(Path.Combine(raiz, "CiudadesProvincias.xml"), New DiccionarioCiudadesProvincias With {.CiudadesProvincias = New List(Of CiudadProvincia) From {New CiudadProvincia With {.Nombre = "TOLEDO", .Provincia = "TOLEDO"}, New CiudadProvincia With {.Nombre = "ALCALA DE HENARES", .Provincia = "MADRID"}}})
        ruta("ciudadesProvinciasPath", Path.Combine(raiz, "CiudadesProvincias.xml"))
        Guardar(Path.Combine(raiz, "PaisesInformacion.xml"), New DiccionarioInformacionPaises With {.InfoPaises = New List(Of Pais) From {New Pais With {.Nombre = "ESPAÑA", .Trigrama = "ESP", .Nacionalidad = "ESPAÑOLA"}}})
        ruta("paisesInformacionPath", Path.Combine(raiz, "PaisesInformacion.xml"))

        ruta("logPath", Path.Combine(raiz, "digiIdentidad.log"))
        ruta("TemporalPath", Path.Combine(raiz, "temp"))
        ruta("RutaMotorOCRspa", "/usr/share/tesseract-ocr/5/tessdata")

        config.GuardarAArchivo(Path.Combine(raiz, "Config.xml"))
        Global.Lorvivex.DigiIdentidad.Core.Configuracion.Configuracion.PathDelFicheroDeConfiguracion = Path.Combine(raiz, "Config.xml")
        Return raiz
    End Function

    Friend Function RegistroAgente(raiz As String) As String
        Return Path.Combine(raiz, "agente.log")
    End Function

    Private Sub Guardar(Of T)(archivo As String, objeto As T)
        Using escritor As New StreamWriter(archivo)
            Call New XmlSerializer(GetType(T)).Serialize(escritor, objeto)
        End Using
    End Sub

End Module
