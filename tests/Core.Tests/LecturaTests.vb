''' <summary>
''' Reading a document from its images (Procesar.ProcesarArchivo once the licence is granted), the
''' fields the readers take from OCR lines, and its barcodes.
''' </summary>
Public Class LecturaTests

    ''' <summary>
    ''' The readings take the engine's settings and dictionaries from the data folder Entorno
    ''' prepares, so it is prepared before any of them, even one that loads no image.
    ''' </summary>
    Public Sub New()
        Assert.True(Directory.Exists(Raiz))
    End Sub

    ''' <summary>
    ''' A passport data page, 12.5 x 8.8 cm at 300 dpi, with its two MRZ lines.
    ''' </summary>
    Private Shared Function Pasaporte(numero As String, apellidos As String, nombre As String, nacimiento As String, sexo As String, caducidad As String) As Bitmap
        Dim linea1 = ("P<ESP" & apellidos.Replace(" ", "<") & "<<" & nombre.Replace(" ", "<")).PadRight(44, "<"c)
        Dim personal = New String("<"c, 14)
        Dim datos = numero & Digito(numero) & "ESP" & nacimiento & Digito(nacimiento) & sexo & caducidad & Digito(caducidad) & personal & Digito(personal)
        Dim linea2 = datos & Digito(numero & Digito(numero) & nacimiento & Digito(nacimiento) & caducidad & Digito(caducidad) & personal & Digito(personal))
        Dim pagina = Entorno.Pagina(1476, 1039, Color.White)
        Escribir(pagina, "PASAPORTE   ESPAÑA", 420, 60, 40, FontStyle.Bold)
        Using g = Graphics.FromImage(pagina)
            g.FillRectangle(Brushes.Gray, 60, 180, 330, 420)
        End Using
        Escribir(pagina, linea1, 45, 880, 44)
        Escribir(pagina, linea2, 45, 950, 44)
        Return pagina
    End Function

    <Fact>
    Public Sub UnPasaporteSeLeeDeSuMRZ()
        Dim documento As New ntnDocumentoIdentidad With {
            .RutaImagenAnverso = Guardar(Pasaporte("PAB123456", "FERNANDEZ RODRIGUEZ", "MARIA CARMEN", "850312", "F", "290615"), "pasaporte.tif")}

        Dim resultado = Leer(documento)

        Assert.Equal(EResultado.Correcto, resultado.Codigo)
        Assert.Equal(ntnTipoDocumento.Pasaporte, documento.TipoDeDocumento)
        Assert.Equal("PAB123456", documento.NumeroDocumento)
        Assert.Equal("MARIA CARMEN", documento.NombrePropio)
        Assert.Equal("FERNANDEZ", documento.NombreApellidoPrimero)
        Assert.Equal("RODRIGUEZ", documento.NombreApellidoSegundo)
        Assert.Equal("ESP", documento.CodigoPais)
        Assert.Equal("ESPAÑOLA", documento.Nacionalidad)
        Assert.Equal("12/03/1985", documento.FechaNacimiento)
        Assert.Equal("15/06/2029", documento.FechaCaducidad)
        Assert.Equal(ntnSexo.Femenino, documento.Sexo)
    End Sub

    ''' <summary>
    ''' An eDNI card, 85.6 x 54 mm at 300 dpi, in the colours of the type patterns shipped with the
    ''' engine: the front with the holder's data and number, the back with the birthplace, address
    ''' and the three MRZ lines.
    ''' </summary>
    Private Shared Function Tarjeta(fondo As Color, zona As RectangleF, colorZona As Color) As Bitmap
        Dim cara = Entorno.Pagina(1011, 638, fondo)
        Using g = Graphics.FromImage(cara), pincel As New SolidBrush(colorZona)
            g.FillRectangle(pincel, zona.X * 1011, zona.Y * 638, zona.Width * 1011, zona.Height * 638)
        End Using
        Return cara
    End Function

    ''' <summary>
    ''' The pair of an eDNI numbered 12345678Z, saved as nombre-anverso.tif and nombre-reverso.tif.
    ''' </summary>
    Private Shared Function Dni(nombre As String) As ntnDocumentoIdentidad
        Dim numero = "12345678"
        Dim letra = "TRWAGMYFPDXBNJZSQVHLCKE"(CInt(numero) Mod 23)
        Dim anverso = Tarjeta(Color.FromArgb(40, 180, 200), New RectangleF(0, 0, 0.35, 0.6), Color.FromArgb(140, 60, 200))
        Escribir(anverso, "FERNANDEZ", 360, 90, 34, FontStyle.Bold)
        Escribir(anverso, "RODRIGUEZ", 360, 160, 34, FontStyle.Bold)
        Escribir(anverso, "CARMEN", 360, 230, 34, FontStyle.Bold)
        Escribir(anverso, "F  ESP", 360, 300, 34, FontStyle.Bold)
        Escribir(anverso, "12 03 1985", 360, 370, 34, FontStyle.Bold)
        Escribir(anverso, "BAA123456", 360, 440, 34, FontStyle.Bold)
        Escribir(anverso, "15 06 2029", 360, 510, 34, FontStyle.Bold)
        Escribir(anverso, numero & letra, 20, 560, 40, FontStyle.Bold)
        Dim reverso = Tarjeta(Color.FromArgb(200, 60, 160), New RectangleF(0.5, 0.5, 0.5, 0.5), Color.FromArgb(120, 200, 40))
        Escribir(reverso, "MADRID", 40, 40, 30, FontStyle.Bold)
        Escribir(reverso, "MADRID", 40, 90, 30, FontStyle.Bold)
        Escribir(reverso, "JUAN / MARIA", 40, 140, 30, FontStyle.Bold)
        Escribir(reverso, "C. MAYOR 1", 40, 190, 30, FontStyle.Bold)
        Escribir(reverso, "MOSTOLES", 40, 240, 30, FontStyle.Bold)
        Escribir(reverso, "MADRID", 40, 290, 30, FontStyle.Bold)
        Dim linea1 = ("IDESPBAA123456" & Digito("BAA123456") & numero & letra).PadRight(30, "<"c)
        Dim linea2 = ("850312" & Digito("850312") & "F" & "290615" & Digito("290615") & "ESP").PadRight(29, "<"c)
        linea2 &= Digito(linea1.Substring(5) & linea2.Substring(0, 7) & linea2.Substring(8, 7) & linea2.Substring(18))
        Escribir(reverso, linea1, 30, 400, 44, FontStyle.Bold)
        Escribir(reverso, linea2, 30, 470, 44, FontStyle.Bold)
        Escribir(reverso, "FERNANDEZ<RODRIGUEZ<<CARMEN<<<", 30, 540, 44, FontStyle.Bold)
        Return New ntnDocumentoIdentidad With {.RutaImagenAnverso = Guardar(anverso, nombre & "-anverso.tif"), .RutaImagenReverso = Guardar(reverso, nombre & "-reverso.tif")}
    End Function

    <Fact>
    Public Sub UnDniDaSuNumeroConLaLetraDeControl()
        Dim documento = Dni("dni")

        Dim resultado = Leer(documento)

        Assert.Equal(EResultado.Correcto, resultado.Codigo)
        Assert.Equal(ntnTipoDocumento.eDNI, documento.TipoDeDocumento)
        Assert.Equal("12345678Z", documento.NumeroDocumento)
        Assert.Equal("FERNANDEZ", documento.NombreApellidoPrimero)
        Assert.Equal("CARMEN", documento.NombrePropio)
        Assert.Equal("MOSTOLES", documento.Localidad)
        Assert.Equal("MADRID", documento.Provincia)
    End Sub

    <Fact>
    Public Sub SoloDetectarElTipoNoLeeLosDatos()
        Dim documento = Dni("tipo")

        ' What ProcesarArchivo copies from AlProcesarDetectarTipoDocumentNoLeerDoc (and
        ' TodosSonPasaportes sets) before it reads.
        ModProcesarDocumentos.glProcesarSoloDetectarTipoDoc = True
        Dim resultado As Resultado
        Try
            resultado = Leer(documento)
        Finally
            ModProcesarDocumentos.glProcesarSoloDetectarTipoDoc = False
        End Try

        Assert.Equal(EResultado.Correcto, resultado.Codigo)
        Assert.Equal(ntnTipoDocumento.eDNI, documento.TipoDeDocumento)
        Assert.True(String.IsNullOrEmpty(documento.NumeroDocumento))
        Assert.True(String.IsNullOrEmpty(documento.MRZ))
    End Sub

    <Fact>
    Public Sub ElLectorDeCodigosLeeUnCode128YUnQr()
        ' The reader's decoding, which its scan runs once the licence agent grants the feature.
        Dim lector As New Global.Lorvivex.BarcodeReader.BarcodeReader()
        Dim escritor As New ZXing.BarcodeWriter With {.Options = New ZXing.Common.EncodingOptions With {.Width = 600, .Height = 200, .Margin = 20}}
        escritor.Format = ZXing.BarcodeFormat.CODE_128
        Dim barras = Imaging.CreateGdPictureImageFromBitmap(escritor.Write("ES-12345678Z"))
        escritor.Format = ZXing.BarcodeFormat.QR_CODE
        ' The QR code alone on an A4 page at 300 dpi, as a scanned sheet gives it.
        Dim pagina = Entorno.Pagina(2480, 3508, Color.White)
        Using g = Graphics.FromImage(pagina), codigo = escritor.Write("12345678Z FERNANDEZ")
            g.DrawImage(codigo, New Rectangle(900, 1500, codigo.Width, codigo.Height))
        End Using
        Dim qr = Imaging.CreateGdPictureImageFromBitmap(pagina)

        Assert.Equal("ES-12345678Z", Assert.Single(lector.Leer(barras, EnumBarcodeType.Enum_BarcodeType_1D_Barcode)).Value)
        Assert.Equal("12345678Z FERNANDEZ", Assert.Single(lector.Leer(qr, EnumBarcodeType.Enum_BarcodeType_QRCode)).Value)
        ' A scan reads only the kind of code it is asked for.
        Assert.Empty(lector.Leer(qr, EnumBarcodeType.Enum_BarcodeType_1D_Barcode))
        Imaging.ReleaseGdPictureImage(barras)
        Imaging.ReleaseGdPictureImage(qr)
    End Sub

    <Fact>
    Public Sub UnaImagenDeOtroTamanoOEnBlancoNoSeTomaPorDocumento()
        Dim otroTamano As New ntnDocumentoIdentidad With {.RutaImagenAnverso = Guardar(Pagina(300, 1800, Color.LightBlue), "otro-tamano.tif")}
        Leer(otroTamano)
        Assert.Equal(ntnTipoDocumento.NoEsDocumentodeIdentidad, otroTamano.TipoDeDocumento)

        Dim enBlanco As New ntnDocumentoIdentidad With {.RutaImagenAnverso = Guardar(Pagina(1011, 638, Color.White), "en-blanco.tif")}
        Leer(enBlanco)
        Assert.Equal(ntnTipoDocumento.Desconocido, enBlanco.TipoDeDocumento)
        Assert.True(String.IsNullOrEmpty(enBlanco.NumeroDocumento))
    End Sub

    <Fact>
    Public Sub UnNumeroDelAnversoConUnaCifraMalLeidaConservaSusOchoCifras()
        ' The number line with its first 1 read as an I: repaired, it keeps its eight digits and
        ' its letter.
        Dim documento As New ntnDocumentoIdentidad

        Call New ClassDNIObtenerDatos(documento).ObtenerDatosDniA({"FERNANDEZ", "RODRIGUEZ", "CARMEN", "I2345686E"})

        Assert.Equal("12345686E", documento.NumerDocumentoCaraA)
    End Sub

    <Fact>
    Public Sub UnaMRZDeTresLineasLeidaDeArribaAbajoDaElNumeroDeLaPrimera()
        Dim documento As New ntnDocumentoIdentidad

        Call New Class_ExtranjerosObtenerDatos(documento).ObtenerDatos_Extrajeros_A(
            {"IDPRT1234567897<<<<<<<<<<<<<<<", "8503127F2906151PRT<<<<<<<<<<<4", "SILVA<<JOAO<<<<<<<<<<<<<<<<<<<"})

        Assert.Equal("123456789", documento.NumerDocumentoOCRB)
        Assert.Equal("7", documento.DigitoControl1NumDocOCRB)
    End Sub

    <Fact>
    Public Sub ElPieDelPermisoFrancesDaElNumeroDeSuLineaLarga()
        ' The long line at the bottom of the strip, shorter lines above it.
        Dim documento As New ntnDocumentoIdentidad

        Call New ClassPConducir_ObtenerDatos(documento).ObtenerPie_PConducir_NuevoFrances(
            {"REPUBLIQUE FRANCAISE", "PERMIS DE CONDUIRE", "1. MARTIN", "2. PAUL", "4c. PREF", "D1FRA13AA00002A290615MARTIN<<<"})

        Assert.Equal("13AA00002", documento.NumeroDocumento)
        Assert.Equal("15/06/2029", documento.FechaCaducidad)
    End Sub

    <Fact>
    Public Sub UnaLineaConRuidoDelanteDaLasPalabrasDelFinal()
        ' OCR noise before a locality of two words.
        Assert.Equal("DOS HERMANAS", ModFuncionesCadenas.EsCadenaSoloLetrasconSuciedadAlInicio("1 2 DOS HERMANAS"))
    End Sub

    <Fact>
    Public Sub UnaFechaDeNueveCifrasSinBarrasSeLeeBien()
        ' A date read without its slashes and with one digit too many.
        Assert.Equal("18/05/1970", ModTomaDecisionesFechas.SolucionarProblemaContrabarraFechasLongitud10("180519709"))
    End Sub

    <Fact>
    Public Sub UnaLineaVaciaNoEsLaDelSexo()
        ' An empty OCR line above the holder's data.
        Assert.False(ModExpresionesRegulares.EsLineaSexo_eDniCaraA(""))
    End Sub

    <Fact>
    Public Sub UnaCaraDeNieQueNoSeRecortaSeLeeSinLiberarLaImagenRecibida()
        ' Too narrow for the ICAO or data area, so the readers fall back to the whole face.
        Dim imagen = Imaging.CreateGdPictureImageFromBitmap(Entorno.Pagina(6, 40, Color.White))

        Dim reverso As New Obtener_NieAntiguo_CaraB With {.ResDocIdentidad = New ntnDocumentoIdentidad}
        reverso.Obtener_Datos_NieAntiguo_CaraB(imagen)
        Assert.Equal(6, Imaging.GetWidth(imagen))

        Dim verde As New Obtener_NIEVerde_CaraA With {.ResDocIdentidad = New ntnDocumentoIdentidad}
        verde.Obtener_Datos_NIEVerde_CaraA(imagen)
        Assert.Equal(6, Imaging.GetWidth(imagen))
        Imaging.ReleaseGdPictureImage(imagen)
    End Sub

    <Fact>
    Public Sub UnDniAntiguoSeMarcaSinMRZ()
        ' An old DNI card, 10.5 x 8 cm at 300 dpi: its type comes from its size.
        Dim documento As New ntnDocumentoIdentidad With {.RutaImagenAnverso = Guardar(Pagina(1240, 945, Color.White), "dni-antiguo.tif")}

        Leer(documento)

        Assert.Equal(ntnTipoDocumento.DNIAntiguo, documento.TipoDeDocumento)
        Assert.Equal("Sin M.R.Z.", documento.MRZ)
    End Sub

    <Fact>
    Public Sub LaMRZRehechaDeUnDniFrancesLlevaElDigitoDeLaFechaAntesDelSexo()
        ' What the French two-line reader leaves for the rebuild that ProcesarArchivo runs last.
        Dim documento As New ntnDocumentoIdentidad With {
            .TipoDeDocumento = ntnTipoDocumento.Extranjero, .CodigoPaisEmisor = "FRA", .NombreApellidoPrimero = "MARTIN",
            .NumeroDocumento = "880692", .DigitoControl1NumDocOCRB = "3", .NombrePropio = "PAUL",
            .FechaNacimiento = "12/03/1985", .digitoControl2FecNacOCRB = Digito("850312"), .Sexo = ntnSexo.Femenino}
        Dim mrz = ModProcesarDocumentos.glProcesarMRZ
        Try
            ModProcesarDocumentos.glProcesarMRZ = New ProcesarMRZ With {.MRZDosLineas = True, .DocId = documento}
            ModProcesarDocumentos.glProcesarMRZ.ReconstruirMRZs()
        Finally
            ModProcesarDocumentos.glProcesarMRZ = mrz
        End Try

        Assert.Equal("8806923PAUL<<<" & "850312" & Digito("850312") & "F", documento.MRZ.Split(ChrW(10))(1))
    End Sub

    <Fact>
    Public Sub UnaCaraJPGEnMayusculasGiradaSigueSiendoJpeg()
        Dim ruta = Path.Combine(Raiz, "girada.JPG")
        Dim imagen = Imaging.CreateGdPictureImageFromBitmap(Entorno.Pagina(1011, 638, Color.LightBlue))
        Imaging.SaveAsJPEG(imagen, ruta, 90)
        Dim documento As New ntnDocumentoIdentidad With {.RutaImagenAnverso = ruta}

        Assert.Equal(EResultado.Correcto, New RotarDocumentoidentidad(documento, True).RotarCara180Grados(imagen).Codigo)
        Assert.Equal(ruta, documento.RutaImagenAnverso)
        Assert.Equal(180, documento.RotacionCaraA)
        ' A JPEG file starts with the SOI marker FF D8.
        Assert.Equal(New Byte() {&HFF, &HD8}, File.ReadAllBytes(ruta).Take(2).ToArray())
        Imaging.ReleaseGdPictureImage(imagen)
    End Sub

    <Fact>
    Public Sub LaZonaICAODelReversoDelEDniLlegaHastaSuUltimaLinea()
        ' The binarized back of an eDNI whose last MRZ line sits a few rows above the bottom edge.
        Dim reverso = Entorno.Pagina(1011, 638, Color.White)
        Escribir(reverso, "IDESPBAA123456<12345678Z<<<<<<", 30, 448, 44, FontStyle.Bold)
        Escribir(reverso, "8503125F2906157ESP<<<<<<<<<<<4", 30, 518, 44, FontStyle.Bold)
        Escribir(reverso, "FERNANDEZ<RODRIGUEZ<<CARMEN<<<", 30, 586, 44, FontStyle.Bold)
        Dim ultimaFila = 0
        For fila = 0 To reverso.Height - 1
            For columna = 0 To reverso.Width - 1 Step 2
                If reverso.GetPixel(columna, fila).GetBrightness() < 0.5 Then ultimaFila = fila
            Next
        Next
        Dim imagen = Imaging.CreateGdPictureImageFromBitmap(reverso)
        reverso.Dispose()
        Assert.InRange(ultimaFila, 620, 632)

        Dim segmentador As ISegmentador = New Segmentador_eDNI_CaraB(Imaging)
        segmentador.PunteroAImagen = imagen
        Dim icao = segmentador.Segmentar()(0)

        Assert.InRange(icao.Top, 400, 448)
        Assert.True(icao.Bottom > ultimaFila, "La zona ICAO acaba en la fila " & icao.Bottom & ", sobre la última línea (fila " & ultimaFila & ")")
        Imaging.ReleaseGdPictureImage(imagen)
    End Sub

End Class
