Imports System.Globalization
Imports System.Threading

''' <summary>
''' Each test gets its own application data folder (Mono takes it from XDG_CONFIG_HOME) and register
''' folder, with dates read in Spanish as the program reads them.
''' </summary>
Public Class HotelesTests
    Implements IDisposable

    Private ReadOnly carpeta As String = Path.Combine(Path.GetTempPath(), "HotelesTests" & Guid.NewGuid().ToString("N"))
    Private ReadOnly registros As String = Path.Combine(carpeta, "registros")

    Public Sub New()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(carpeta, "config"))
        Directory.CreateDirectory(Path.Combine(carpeta, "config", "Lorvivex", "DigiIdentidad"))
        Directory.CreateDirectory(registros)
        Thread.CurrentThread.CurrentCulture = New CultureInfo("es-ES")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(carpeta, True)
    End Sub

    Private Function Configuracion() As ConfiguracionHotel
        Return New ConfiguracionHotel With {
            .Activado = True, .RutaArchivos = registros, .CodigoHotel = "H123", .Contador = 7,
            .NombreHotel = "HOSTAL PEÑA", .Municipio = "Toledo", .Provincia = "Toledo",
            .CIFEstablecimiento = "B12345678", .ImprimirParteViajeros = True,
            .GestionHoteleraVersion = GestionHoteleraVersionEnum.VERSION_2}
    End Function

    Private Function Dni() As ntnDocumentoIdentidad
        Return New ntnDocumentoIdentidad With {
            .NumeroDocumento = "12345678Z", .TipoDeDocumento = ntnTipoDocumento.DNI,
            .NombrePropio = "JOSÉ", .NombreApellidoPrimero = "MUÑOZ", .NombreApellidoSegundo = "GARCÍA",
            .Sexo = ntnSexo.Masculino, .FechaNacimiento = "24/01/1980", .FechaExpedicion = "19/03/2019",
            .Nacion = "ESPAÑA"}
    End Function

    Private Function Pasaporte() As ntnDocumentoIdentidad
        Return New ntnDocumentoIdentidad With {
            .NumeroDocumento = "AB123456", .TipoDeDocumento = ntnTipoDocumento.Pasaporte,
            .NombrePropio = "ANNA", .NombreApellidoPrimero = "SMITH",
            .Sexo = ntnSexo.Femenino, .FechaNacimiento = "02/11/1975", .FechaExpedicion = "01/02/2018",
            .Nacion = "REINO UNIDO"}
    End Function

    <Fact>
    Public Sub LaConfiguracionGuardadaSeLeeConLaVersionEscritaComoV2()
        Call New ControlHoteles().GuardarConfig(Configuracion())

        Dim leida = New ControlHoteles().LeerConfiguracion()

        Assert.Equal(GestionHoteleraVersionEnum.V2, leida.GestionHoteleraVersion)
        Assert.Equal("HOSTAL PEÑA", leida.NombreHotel)
        Assert.Equal(7, leida.Contador)
        Assert.Contains(">V2<", File.ReadAllText(New ControlHoteles().PathDelFicheroDeConfiguracion))
    End Sub

    <Fact>
    Public Sub DosHuespedesDanLaCabeceraConCuentaDosYUnaLineaCadaUno()
        Call New ControlHoteles().GuardarConfig(Configuracion())
        Dim control As New ControlHoteles()

        Assert.True(control.CrearVisita(Dni(), New Date(2024, 5, 10)))
        Assert.True(control.CrearVisita(Pasaporte(), New Date(2024, 5, 11)))

        Dim archivo = Path.Combine(registros, Date.Now.Year.ToString(), "H123.007")
        Dim texto = File.ReadAllText(archivo, System.Text.Encoding.GetEncoding(28591))
        Dim lineas = texto.Split({Environment.NewLine}, StringSplitOptions.None)
        Assert.Equal(3, lineas.Length)
        Assert.Matches("^1\|H123\|HOSTAL PEÑA\|\d{8}\|\d{4}\|2\|$", lineas(0))
        Assert.Equal("2|12345678Z||D|20190319|MUÑOZ|GARCÍA|JOSÉ|M|19800124|ESPAÑA|20240510|", lineas(1))
        Assert.Equal("2||AB123456|P|20180201|SMITH||ANNA|F|19751102|REINO UNIDO|20240511|", lineas(2))
        Assert.Equal(8, New ControlHoteles().LeerConfiguracion().Contador)
    End Sub

    <Fact>
    Public Sub UnDniSinSegundoApellidoNoSeRegistra()
        Call New ControlHoteles().GuardarConfig(Configuracion())
        Dim documento = Dni()
        documento.NombreApellidoSegundo = Nothing

        Assert.False(New ControlHoteles().CrearVisita(documento, New Date(2024, 5, 10)))
        Assert.Empty(Directory.GetFileSystemEntries(registros))
    End Sub

    <Fact>
    Public Sub ElParteHtmlTieneTodosLosCamposRellenos()
        Call New ControlHoteles().GuardarConfig(Configuracion())

        Dim html = New ReportsHoteles().GetReportAsHTML(Dni(), New Date(2024, 5, 10))

        Assert.DoesNotContain("###", html)
        For Each valor In {"B12345678", "007-1", "HOSTAL PEÑA", "Toledo", "12345678Z", ">D<", "19/03/2019",
                           "MUÑOZ", "GARCÍA", "JOSÉ", ">M<", "24/01/1980", "ESPAÑA", "10052024"}
            Assert.Contains(valor, html)
        Next
    End Sub

End Class
