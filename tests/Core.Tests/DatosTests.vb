''' <summary>
''' The data the engine keeps and hands out: export of a document, the dictionaries, the licence
''' status.
''' </summary>
Public Class DatosTests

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

End Class
