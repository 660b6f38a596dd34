''' <summary>
''' The data the engine keeps and hands out: export of a document, the dictionaries, the licence
''' status.
''' </summary>
Public Class DatosTests

    ''' <summary>
    ''' The dictionaries load from the data folder Entorno prepares, so it is prepared before any
    ''' test here, even one that writes no file.
    ''' </summary>
    Public Sub New()
        Assert.True(Directory.Exists(Raiz))
    End Sub

    <Fact>
    Public Sub UnDocumentoExportadoAXmlSeLeeIgual()
        Dim documento As New ntnDocumentoIdentidad With {
            .TipoDeDocumento = ntnTipoDocumento.eDNI, .TipoDeDocumentoAnverso = ntnTipoCarasDocumento.eDNICaraA,
            .NumeroDocumento = "12345678Z", .NumeroDocumentoConfianza = 100, .NombrePropio = "MARIA CARMEN",
            .NombreApellidoPrimero = "FERNANDEZ", .NombreApellidoSegundo = "NUÑEZ", .Sexo = ntnSexo.Femenino,
            .FechaNacimiento = "12/03/1985", .FechaCaducidad = "15/06/2029", .CodigoPais = "ESP", .Nacionalidad = "ESPAÑOLA",
            .Domicilio = "C MAYOR 1", .Localidad = "MOSTOLES", .Provincia = "MADRID",
            .MRZ = "IDESPBAA123456212345678Z<<<<<<" & vbLf & "8503127F2906151ESP<<<<<<<<<<<3"}
        Dim archivo = Path.Combine(Raiz, "documento.xml")

        documento.SerializaraXML(archivo)
        Dim leido As New ntnDocumentoIdentidad
        leido.DeserializarDesdeXML(archivo)

        Assert.True(documento.DatosDefinitivosIguales(leido))
        Assert.Equal("NUÑEZ", leido.NombreApellidoSegundo)
        Assert.Equal(ntnTipoCarasDocumento.eDNICaraA, leido.TipoDeDocumentoAnverso)
        Assert.Equal(ntnSexo.Femenino, leido.Sexo)
        Assert.Equal(documento.MRZ, leido.MRZ)
    End Sub

    <Fact>
    Public Sub UnDocumentoSeExportaAHtmlACsvYSusCarasABase64()
        Dim anverso = Guardar(Pagina(1011, 638, Color.LightBlue), "exportado-anverso.tif")
        Dim documento As New ntnDocumentoIdentidad With {
            .TipoDeDocumento = ntnTipoDocumento.eDNI, .NumeroDocumento = "12345678Z", .NombrePropio = "MARIA CARMEN",
            .NombreApellidoPrimero = "FERNANDEZ", .NombreApellidoSegundo = "NUÑEZ", .Localidad = "MOSTOLES", .RutaImagenAnverso = anverso}

        Dim html = documento.ToHTML()
        Assert.StartsWith("<HTML><TITLE>12345678Z</TITLE><BODY>", html)
        Assert.Contains("<STRONG>Apellidos</STRONG>: FERNANDEZ NUÑEZ<br/>", html)
        Assert.Contains("<STRONG>Localidad</STRONG>: MOSTOLES<br/>", html)
        Assert.Contains("<IMG SRC=""" & Path.GetTempPath() & "1.jpg"" Width=300", html)
        Assert.EndsWith("</BODY></HTML>", html)

        Dim csv = Path.Combine(Raiz, "documento.csv")
        documento.ExportaraCSV(csv)
        Dim lineas = File.ReadAllLines(csv)
        Assert.Equal(2, lineas.Length)
        Dim cabecera = lineas(0).Split(";"c), fila = lineas(1).Split(";"c)
        Assert.Equal(cabecera.Length, fila.Length)
        Assert.Equal("12345678Z", fila(Array.IndexOf(cabecera, "NumeroDocumento")))
        Assert.Equal("NUÑEZ", fila(Array.IndexOf(cabecera, "NombreApellidoSegundo")))

        Using imagen = Image.FromStream(New MemoryStream(Convert.FromBase64String(documento.GetCaraAbase64Image())))
            Assert.Equal(New Size(1011, 638), imagen.Size)
        End Using
        Assert.Equal("", documento.GetCaraBbase64Image())
    End Sub

    <Fact>
    Public Sub LosDiccionariosCorrigenUnaProvinciaMalEscrita()
        ' A misspelling the dictionary lists.
        Dim provincia = "MADRlD"
        Assert.Equal(100, ModTomaDecisionesGeneral.CorregirUnaProvincia(provincia, "MOSTOLES"))
        Assert.Equal("MADRID", provincia)

        ' No province read: the locality's province.
        provincia = ""
        Assert.Equal(100, ModTomaDecisionesGeneral.CorregirUnaProvincia(provincia, "DOS HERMANAS"))
        Assert.Equal("SEVILLA", provincia)

        ' A read that no dictionary knows stays as it was, with less confidence.
        provincia = "XQWZ"
        Assert.Equal(50, ModTomaDecisionesGeneral.CorregirUnaProvincia(provincia, ""))
        Assert.Equal("XQWZ", provincia)
    End Sub

    <Fact>
    Public Sub UnDiccionarioGuardadoSeLeeConSuSensibilidadYSinLaCorreccionBorrada()
        Dim archivo = Path.Combine(Raiz, "diccionario.xml")
        File.WriteAllText(archivo, "<?xml version=""1.0"" encoding=""utf-8""?><DiccionarioGenerico><DicTerminos><dictionary>" &
                          "<I><K>LA RIOJA</K><GDV /></I></dictionary></DicTerminos><Sensibilidad>0</Sensibilidad></DiccionarioGenerico>")
        Dim diccionario As New DiccionarioGenerico(archivo)
        diccionario.AnadirNuevaCorreccion("LA RIOJA", "LA R1OJA")
        diccionario.AnadirNuevaCorreccion("LA RIOJA", "LA RI0JA")
        ' Removed with the same text it was added with.
        diccionario.EliminarCorreccion("LA RIOJA", "LA R1OJA")
        diccionario.EstablecerSensibilidad(2)
        diccionario.Guardar()

        Dim leido As New DiccionarioGenerico(archivo)
        leido.ForzarCarga()

        Assert.Equal({"LARI0JA"}, leido.ObtenerArrayDeCorrecciones("LA RIOJA"))
        Assert.Equal(2, leido.Sensibilidad)
    End Sub

    <Fact>
    Public Sub UnTipoDeViaMalEscritoQueElDiccionarioListaSeCorrige()
        Dim direccion As New Class_Direccion("PZA MAYOR 3")
        direccion.CorregirDirección()

        Assert.Equal("PLAZA MAYOR 3", direccion.DireccionCorregida)
        Assert.Equal(95, direccion.IndiceConfianza)
    End Sub

    <Fact>
    Public Sub UnaOTrasElNombreDeLaViaSeLeeComoSuNumero()
        Dim direccion As New Class_Direccion("C MAYOR O")
        direccion.CorregirDirección()

        Assert.Equal("C MAYOR 6", direccion.DireccionCorregida)
    End Sub

    <Fact>
    Public Sub UnNombreDeTresPalabrasConArticuloGuardaSuApellido()
        Dim division As New DividirCadenaEnNombresApellidos
        division.DividirNombresApellidos("JUAN DEL RIO")

        Assert.Equal("JUAN", division.NombrePropio)
        Assert.Equal("DEL RIO", division.PrimerApellido)
    End Sub

    <Fact>
    Public Sub UnLugarDeNacimientoEnUnaLineaGuardaElPuebloDelanteDeMurcia()
        Dim lugar = "SAN JAVIER MURCIA"

        ModTomaDecisionesGeneral.DecidirLocalidadNacimiento(lugar)

        Assert.Equal("SAN JAVIER" & vbCr & "MURCIA", lugar)
    End Sub

    <Fact>
    Public Sub UnNombreCompuestoHechoDeDosLecturasNoPasaDeCien()
        ' Each reading has a misread letter, in a different word.
        Dim documento As New ntnDocumentoIdentidad With {.NombrePropioBis = "MARIA CARMEX", .NombrePropioCaraOCRB = "MARIX CARMEN"}

        ModTomaDecisionesGeneral.DecidirNombrePropio(documento)

        Assert.Equal("MARIA CARMEN", documento.NombrePropio)
        Assert.Equal(100, documento.NombrePropioConfianza)
    End Sub

    <Fact>
    Public Sub UnCodigoDeBarrasSinDatosExtendidosSeExportaAHtml()
        Dim documento As New ntnDocumentoIdentidad With {.TipoDeDocumento = ntnTipoDocumento.CodigoBarras1D, .NumeroDocumento = "8412345678905"}

        Dim html = documento.ToHTML()

        Assert.Contains("<STRONG>Valor:</STRONG>8412345678905<br/>", html)
        Assert.EndsWith("</BODY></HTML>", html)
    End Sub

    <Fact>
    Public Sub UnCodigoDeBarrasDeDosCarasGuardadoEnPdfQuedaEnUnArchivoAlQueApuntanLasDosCaras()
        Dim documento As New ntnDocumentoIdentidad With {.TipoDeDocumento = ntnTipoDocumento.CodigoBarras1D,
            .RutaImagenAnverso = Guardar(Pagina(1011, 638, Color.White), "barras-anverso.tif"),
            .RutaImagenReverso = Guardar(Pagina(1011, 638, Color.LightGray), "barras-reverso.tif")}

        Dim resultado = documento.GuardarImagenesComo(Path.Combine(Raiz, "barras"), Lorvivex.ImageUtilities.Interfaces.EnumFormatosImagen.PDF)

        Assert.Equal(EResultado.Correcto, resultado.Codigo)
        Dim unido = Path.Combine(Raiz, "barras.PDF")
        Assert.Equal(unido, documento.RutaImagenAnverso)
        Assert.Equal(unido, documento.RutaImagenReverso)
        Using pdf As New GdPicture9.GdPicturePDF
            Assert.Equal(GdPicture9.GdPictureStatus.OK, pdf.LoadFromFile(unido, True))
            Assert.Equal(2, pdf.GetPageCount())
        End Using
    End Sub

End Class
