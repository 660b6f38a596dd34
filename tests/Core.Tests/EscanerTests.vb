''' <summary>
''' Scanning through TWAIN (the GdPicture9 stand-in's folder scanner) and splitting a sheet that
''' holds several cards.
''' </summary>
Public Class EscanerTests

    Private Shared Function Carta() As Bitmap
        Dim cara = Entorno.Pagina(1011, 638, Color.FromArgb(40, 180, 200))
        Escribir(cara, "FERNANDEZ", 360, 90, 34, FontStyle.Bold)
        Return cara
    End Function

    <Fact>
    Public Sub SeEligeElEscanerYSeEscaneaSinProcesar()
        Dim alimentador = Path.Combine(Raiz, "alimentador")
        Directory.CreateDirectory(alimentador)
        File.Move(Guardar(Carta(), "carta-a.tif"), Path.Combine(alimentador, "01.tif"))
        File.Move(Guardar(Carta(), "carta-b.tif"), Path.Combine(alimentador, "02.tif"))
        Environment.SetEnvironmentVariable(GdPicture9.GdPictureImaging.TwainFolderVariable, alimentador)
        Dim configuracion = New ntnFactoria().CrearIConfig()

        Assert.Contains("Folder Scanner", configuracion.ObtenerListaEscaneres())
        Assert.Equal(EResultado.Correcto, configuracion.EscanerSeleccionarPorNombre("Folder Scanner").Codigo)
        Assert.Equal("Folder Scanner", configuracion.EscanerNombre)

        ' What EscanearDi does once the licence is granted: scan into the temporary folder.
        Dim prefijo = ""
        Dim resultado = New ntnTwainIdentidad(IntPtr.Zero).EscanearTwain(prefijo, False, Nothing)

        Assert.Equal(EResultado.Correcto, resultado.Codigo)
        Dim escaneadas = Directory.GetFiles(Path.GetDirectoryName(prefijo.Replace("\", "/")), Path.GetFileName(prefijo.Replace("\", "/")) & "_*.jpg")
        Assert.Equal(2, escaneadas.Length)
        Dim imagen = Imaging.CreateGdPictureImageFromFile(escaneadas(0))
        Assert.Equal(8.56, Math.Round(Imaging.GetWidthInches(imagen) * 2.54, 2))
        Imaging.ReleaseGdPictureImage(imagen)
    End Sub

    ''' <summary>
    ''' An A4 sheet with two cards, as EscanerObtenerVariosDocumentos splits it.
    ''' </summary>
    Private Shared Function Hoja(Optional cartas As Boolean = True, Optional ancho As Integer = 1011, Optional alto As Integer = 638) As Integer
        Dim dibujo = Entorno.Pagina(2480, 3508, Color.White)
        If cartas Then
            Using g = Graphics.FromImage(dibujo), c = Carta()
                g.DrawImage(c, 200, 300, ancho, alto)
                g.DrawImage(c, 1300, 1800, ancho, alto)
            End Using
        End If
        Dim imagen = Imaging.CreateGdPictureImageFromBitmap(dibujo)
        dibujo.Dispose()
        Return imagen
    End Function

    <Fact>
    Public Sub UnaHojaSeDivideEnSusTarjetasYUnReversoEnBlancoOPequenoEsErrorDeImagen()
        ModProcesarDocumentos.ProcesarUnaSolaCara = False

        Dim division As New ntnDividirImagen With {._ImageId_A = Hoja(), ._ImageId_B = Hoja()}
        Assert.Equal(EResultado.Correcto, division.ObtenerArrayImagenes_DividirArchivo().Codigo)
        Assert.Equal(4, division.ArrayImagenes.Length)
        Assert.All(division.ArrayImagenes, Sub(pieza) Assert.InRange(Imaging.GetWidthInches(pieza) * 2.54, 8.5, 8.6))

        Dim enBlanco As New ntnDividirImagen With {._ImageId_A = Hoja(), ._ImageId_B = Hoja(cartas:=False)}
        Dim resultado = enBlanco.ObtenerArrayImagenes_DividirArchivo()
        Assert.Equal(EResultado.ErrorImagen, resultado.Codigo)
        Assert.Equal("NO se han podido encontrar las esquinas de las imágenes", resultado.Texto)

        Dim pequenas As New ntnDividirImagen With {._ImageId_A = Hoja(), ._ImageId_B = Hoja(ancho:=350, alto:=230)}
        Assert.Equal(EResultado.ErrorImagen, pequenas.ObtenerArrayImagenes_DividirArchivo().Codigo)
    End Sub

    ''' <summary>
    ''' Puts the sheets, in order, in a folder of their own for the folder scanner, and selects it.
    ''' </summary>
    Private Shared Sub Alimentar(nombre As String, ParamArray hojas() As Bitmap)
        Dim alimentador = Path.Combine(Raiz, nombre)
        Directory.CreateDirectory(alimentador)
        For i = 0 To hojas.Length - 1
            File.Move(Guardar(hojas(i), nombre & "-" & i & ".tif"), Path.Combine(alimentador, (i + 1).ToString("00") & ".tif"))
        Next
        Environment.SetEnvironmentVariable(GdPicture9.GdPictureImaging.TwainFolderVariable, alimentador)
        Assert.Equal(EResultado.Correcto, New ntnFactoria().CrearIConfig().EscanerSeleccionarPorNombre("Folder Scanner").Codigo)
    End Sub

    <Fact>
    Public Sub CincoPaginasIntercaladasConservanLaUltima()
        Alimentar("alimentador-impar", Carta(), Carta(), Carta(), Carta(), Carta())
        ModProcesarDocumentos.ProcesarUnaSolaCara = False
        ModProcesarDocumentos.glIntercalarVariosDocumentos = True
        Try
            ' The feeder takes the five pages in one pass; fronts come first, so 1 2 | 3 4 pair as
            ' 1 3 2 4 and the odd page stays last.
            Dim imagenes() As Integer = Nothing
            Dim escaner As New ntnTwainIdentidad(IntPtr.Zero) With {.ePaperSuply = eEscanerOrigenPapel.ADF_DUPLEX}
            Assert.Equal(EResultado.Correcto, escaner.EscanearTwain("", True, imagenes).Codigo)
            Assert.Equal(5, imagenes.Length)
            Assert.DoesNotContain(0, imagenes)
            Assert.Equal(5, imagenes.Distinct().Count())
            For Each imagen In imagenes
                Imaging.ReleaseGdPictureImage(imagen)
            Next
        Finally
            ModProcesarDocumentos.glIntercalarVariosDocumentos = False
        End Try
    End Sub

    ''' <summary>
    ''' A cheque, 7.8 x 17.25 cm, upright on a white page.
    ''' </summary>
    Private Shared Function ChequeEnVertical() As Bitmap
        Dim pagina = Entorno.Pagina(1200, 2400, Color.White)
        Using g = Graphics.FromImage(pagina), relleno As New SolidBrush(Color.FromArgb(40, 180, 200))
            g.FillRectangle(relleno, 140, 180, 921, 2037)
        End Using
        Escribir(pagina, "BANCO DE PRUEBAS", 300, 400, 40, FontStyle.Bold)
        Escribir(pagina, "PAGUESE POR ESTE CHEQUE", 250, 1200, 40)
        Return pagina
    End Function

    <Fact>
    Public Sub UnChequeEscaneadoEnVerticalSeRecortaASuTamano()
        Alimentar("alimentador-cheque", ChequeEnVertical(), ChequeEnVertical())

        Dim prefijo = ""
        Assert.Equal(EResultado.Correcto, New ntnTwainIdentidad(IntPtr.Zero).EscanearTwain(prefijo, False, Nothing).Codigo)

        Dim escaneadas = Directory.GetFiles(Path.GetDirectoryName(prefijo.Replace("\", "/")), Path.GetFileName(prefijo.Replace("\", "/")) & "_*.jpg")
        For Each escaneada In escaneadas
            Dim imagen = Imaging.CreateGdPictureImageFromFile(escaneada)
            Assert.Equal(7.8, Math.Round(Imaging.GetWidthInches(imagen) * 2.54, 1))
            Assert.Equal(17.2, Math.Round(Imaging.GetHeightInches(imagen) * 2.54, 1))
            Imaging.ReleaseGdPictureImage(imagen)
        Next
        ' Cut to its size, the front is not taken for a passport, so the back is scanned too.
        Assert.Equal(2, escaneadas.Length)
    End Sub

End Class
