Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.Threading

''' <summary>
''' Each test gets its own structured repository, temp folder (TEMP, which the repository reads) and
''' application data folder (Mono takes it from XDG_CONFIG_HOME; the log goes there), with dates
''' read in Spanish as the program reads them.
''' </summary>
Public Class RepositorioTests
    Implements IDisposable

    Private ReadOnly carpeta As String = Path.Combine(Path.GetTempPath(), "RepositorioTests" & Guid.NewGuid().ToString("N"))
    Private ReadOnly raiz As String = Path.Combine(carpeta, "repositorio")
    Private ReadOnly escaneos As String = Path.Combine(carpeta, "escaneos")

    Public Sub New()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(carpeta, "config"))
        Environment.SetEnvironmentVariable("TEMP", Path.Combine(carpeta, "temp"))
        Environment.SetEnvironmentVariable("temp", Path.Combine(carpeta, "temp"))
        Directory.CreateDirectory(Path.Combine(carpeta, "temp"))
        Directory.CreateDirectory(escaneos)
        Thread.CurrentThread.CurrentCulture = New CultureInfo("es-ES")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(carpeta, True)
    End Sub

    ''' <summary>
    ''' A scanned face: a plain image of the given colour in the given format.
    ''' </summary>
    Private Function Cara(nombre As String, color As Color, formato As ImageFormat) As String
        Dim ruta = Path.Combine(escaneos, nombre)
        Using imagen As New Bitmap(40, 25)
            Using g = Graphics.FromImage(imagen)
                g.Clear(color)
            End Using
            imagen.Save(ruta, formato)
        End Using
        Return ruta
    End Function

    Private Function Documento(anverso As String, reverso As String) As ntnDocumentoIdentidad
        Return New ntnDocumentoIdentidad With {
            .NumeroDocumento = "12345678Z", .TipoDeDocumento = ntnTipoDocumento.Pasaporte,
            .NombrePropio = "ANA", .NombreApellidoPrimero = "MUÑOZ", .NombreApellidoSegundo = "GIL",
            .Sexo = ntnSexo.Femenino, .FechaNacimiento = "24/01/1980", .FechaExpedicion = "19/03/2019",
            .FechaCaducidad = "19/03/2029", .Nacion = "ESPAÑA", .CodigoPais = "ESP",
            .Domicilio = "CALLE MAYOR 1", .Localidad = "TOLEDO", .Provincia = "TOLEDO",
            .RutaImagenAnverso = anverso, .RutaImagenReverso = reverso}
    End Function

    ''' <summary>
    ''' The red channel of an image's centre, to tell stored faces apart after JPEG encoding.
    ''' </summary>
    Private Function Rojo(ruta As String) As Integer
        Using imagen As New Bitmap(ruta)
            Return imagen.GetPixel(20, 12).R
        End Using
    End Function

    <Fact>
    Public Sub UnDocumentoGuardadoSeEncuentraYSeLeeIgual()
        Dim doc = Documento(Cara("a.png", Color.Red, ImageFormat.Png), Cara("b.jpg", Color.Blue, ImageFormat.Jpeg))

        Call New RepositorioDI(raiz, True).GuardarImagenesEstandar(doc, Comportamiento.Sobreescribir)

        Dim repo As New RepositorioDI(raiz, True)
        Dim carpetaDocumento = Path.Combine(raiz, "8Z", "1", "12345678Z")
        Assert.True(repo.ExisteObtenDI("12345678Z"))
        Assert.Equal(Path.Combine(carpetaDocumento, "12345678Z1.jpg"), repo.RutaImagenAnverso)
        Assert.Equal(Path.Combine(carpetaDocumento, "12345678Z2.jpg"), repo.RutaImagenoReverso)
        Assert.Equal(&HFF, File.ReadAllBytes(repo.RutaImagenAnverso)(0))
        Assert.True(Rojo(repo.RutaImagenAnverso) > 200)
        Dim leido = repo.ObtenerObjetoDocumentoIdentiad("12345678Z")
        Assert.True(doc.DatosDefinitivosIguales(leido))
        Assert.Equal(repo.RutaImagenAnverso, leido.RutaImagenAnverso)
        Assert.Equal(Path.Combine(escaneos, "a.png"), doc.RutaImagenAnverso)
    End Sub

    <Fact>
    Public Sub RenombrarGuardaLaImagenAnteriorConOtroNombre()
        Dim repo As New RepositorioDI(raiz, True)
        repo.GuardarImagenesEstandar(Documento(Cara("a1.jpg", Color.Red, ImageFormat.Jpeg), Nothing), Comportamiento.Renombrar)

        repo.GuardarImagenesEstandar(Documento(Cara("a2.jpg", Color.Blue, ImageFormat.Jpeg), Nothing), Comportamiento.Rename)

        Dim carpetaDocumento = Path.Combine(raiz, "8Z", "1", "12345678Z")
        Dim anteriores = Directory.GetFiles(carpetaDocumento, "12345678Z1.z.*.jpg")
        Assert.Single(anteriores)
        Assert.True(Rojo(anteriores(0)) > 200)
        Assert.True(Rojo(Path.Combine(carpetaDocumento, "12345678Z1.jpg")) < 50)
    End Sub

    <Fact>
    Public Sub BorrarQuitaLasCarasDelDocumentoAnterior()
        Dim repo As New RepositorioDI(raiz, True)
        repo.GuardarImagenesEstandar(Documento(Cara("a1.jpg", Color.Red, ImageFormat.Jpeg), Cara("b1.jpg", Color.Red, ImageFormat.Jpeg)), Comportamiento.Sobrescribir)

        repo.GuardarImagenesEstandar(Documento(Cara("a2.jpg", Color.Blue, ImageFormat.Jpeg), Nothing), Comportamiento.Borrar)

        Dim carpetaDocumento = Path.Combine(raiz, "8Z", "1", "12345678Z")
        Assert.Equal({Path.Combine(carpetaDocumento, "12345678Z.xml"), Path.Combine(carpetaDocumento, "12345678Z1.jpg")},
                     Directory.GetFiles(carpetaDocumento).OrderBy(Function(f) f, StringComparer.Ordinal))
        Assert.True(Rojo(Path.Combine(carpetaDocumento, "12345678Z1.jpg")) < 50)
    End Sub

    <Fact>
    Public Sub ElIniTieneLasClavesDeDatosDI()
        Dim repo As New RepositorioDI(raiz, True)

        repo.GenerarIni(Documento(Nothing, Nothing), Comportamiento.OverWrite)

        Dim lineas = File.ReadAllLines(repo.GetIniFilePath("12345678Z"))
        Assert.Equal("[Datos DI]", lineas(0).Trim())
        For Each clave In {"DNI=12345678Z", "DniTipoCodigo=3", "DniTipo=4-Pasaporte", "NOMBREPROPIO=ANA",
                           "NombreApellidoPrimero=MUÑOZ", "NombreApellidoSegundo=GIL", "FechaCaducidad=19-03-2029",
                           "FechaExpedicion=19-03-2019", "CodigoPais=ESP", "Nacion=ESPAÑA", "FechaNacimiento=24-01-1980",
                           "sexo=M", "Calle=CALLE MAYOR 1", "Municipio=TOLEDO", "prov=TOLEDO"}
            Assert.Contains(clave, lineas)
        Next
        Assert.Empty(Directory.GetFiles(Path.Combine(carpeta, "temp")))
    End Sub

    <Fact>
    Public Sub UnDocumentoSoloEnTiffNoTomaElReversoDelAnterior()
        Dim repo As New RepositorioDI(raiz, True)
        repo.GuardarImagenesEstandar(Documento(Cara("a.jpg", Color.Red, ImageFormat.Jpeg), Cara("b.jpg", Color.Blue, ImageFormat.Jpeg)), Comportamiento.Sobrescribir)
        Dim carpetaTiff = repo.GetPathDocumentoIdentidad("87654321X")
        Directory.CreateDirectory(carpetaTiff)
        File.Copy(Cara("c.tif", Color.Green, ImageFormat.Tiff), Path.Combine(carpetaTiff, "87654321X.tif"))

        Assert.True(repo.ExisteObtenDI("12345678Z"))
        Assert.True(repo.ExisteObtenDI("87654321X"))

        Assert.Equal(Path.Combine(carpetaTiff, "87654321X.tif"), repo.RutaImagenAnverso)
        Assert.Equal("", repo.RutaImagenoReverso)
    End Sub

End Class
