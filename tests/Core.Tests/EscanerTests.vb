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

End Class
