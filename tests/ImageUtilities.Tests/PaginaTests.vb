Imports System.Xml.Serialization
Imports AForge
Imports Lorvivex.ImageUtilities.Configuracion
Imports Lorvivex.ImageUtilities.Interfaces
Imports Lorvivex.ImageUtilities.Interfaces.DataItems

''' <summary>
''' The page-splitting job as 021 runs it: settings from 007, the pipeline from 004's factory,
''' the work done by 016 (loaded by file name beside 004).
''' </summary>
Public Class PaginaTests

    Private Const Dpi As Integer = 200
    ' An ID-1 card (85.6 x 54 mm) at 200 dpi.
    Private Shared ReadOnly TamañoTarjeta As New Size(674, 425)

    ''' <summary>
    ''' A white 24 bpp page at 200 dpi with dark cards with 3 mm rounded corners, each turned by
    ''' its angle (clockwise on screen, in degrees) about the centre of its rectangle.
    ''' </summary>
    Friend Shared Function Pagina(ancho As Integer, alto As Integer, ParamArray tarjetas As (rect As Rectangle, angulo As Single)()) As Bitmap
        Dim bmp As New Bitmap(ancho, alto, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        bmp.SetResolution(Dpi, Dpi)
        Using g = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            g.SmoothingMode = SmoothingMode.AntiAlias
            For Each t In tarjetas
                Dim estado = g.Save()
                g.TranslateTransform(t.rect.X + t.rect.Width / 2.0F, t.rect.Y + t.rect.Height / 2.0F)
                g.RotateTransform(t.angulo)
                Dim r As Single = 24, x0 As Single = -t.rect.Width / 2.0F, y0 As Single = -t.rect.Height / 2.0F
                Using figura As New GraphicsPath(), pincel As New SolidBrush(Color.FromArgb(40, 40, 60))
                    figura.AddArc(x0, y0, 2 * r, 2 * r, 180, 90)
                    figura.AddArc(x0 + t.rect.Width - 2 * r, y0, 2 * r, 2 * r, 270, 90)
                    figura.AddArc(x0 + t.rect.Width - 2 * r, y0 + t.rect.Height - 2 * r, 2 * r, 2 * r, 0, 90)
                    figura.AddArc(x0, y0 + t.rect.Height - 2 * r, 2 * r, 2 * r, 90, 90)
                    figura.CloseFigure()
                    g.FillPath(pincel, figura)
                End Using
                g.Restore(estado)
            Next
        End Using
        Return bmp
    End Function

    ''' <summary>The four corners of the (sharp) rectangle turned as Pagina turns it.</summary>
    Private Shared Function EsquinasEsperadas(rect As Rectangle, angulo As Single) As System.Drawing.PointF()
        Dim puntos() As System.Drawing.PointF = {New PointF(rect.Left, rect.Top), New PointF(rect.Right, rect.Top),
                                                 New PointF(rect.Right, rect.Bottom), New PointF(rect.Left, rect.Bottom)}
        Using m As New Matrix()
            m.RotateAt(angulo, New PointF(rect.X + rect.Width / 2.0F, rect.Y + rect.Height / 2.0F))
            m.TransformPoints(puntos)
        End Using
        Return puntos
    End Function

    Private Shared Sub AssertEsquinas(esperadas As System.Drawing.PointF(), esquinas As IEsquinas, tolerancia As Single)
        For Each e In esperadas
            Dim masCercana = esquinas.ToList().Min(Function(p) p.DistanceTo(New IntPoint(CInt(e.X), CInt(e.Y))))
            Assert.True(masCercana <= tolerancia, $"No corner near {e}: {esquinas}")
        Next
    End Sub

    Private Shared Function FraccionOscura(bmp As Bitmap) As Double
        Dim oscuros As Integer = 0
        For y As Integer = 0 To bmp.Height - 1
            For x As Integer = 0 To bmp.Width - 1
                If bmp.GetPixel(x, y).GetBrightness() < 0.5 Then oscuros += 1
            Next
        Next
        Return oscuros / (bmp.Width * bmp.Height)
    End Function

    <Fact>
    Public Sub DosTarjetas_SeHallanYSeExtraenEnderezadasConSuTamaño()
        Dim recta As New Rectangle(150, 150, TamañoTarjeta.Width, TamañoTarjeta.Height)
        Dim girada As New Rectangle(300, 900, TamañoTarjeta.Width, TamañoTarjeta.Height)
        Using pagina = PaginaTests.Pagina(1300, 1600, (recta, 0F), (girada, 6.0F))
            Dim dividir As IDividir = ImageUtilitiesFactory.NewDividirImagen(New Config())

            Dim items = dividir.ObtenerInfoImagen(pagina)

            ' Sorted into rows from the top of the page.
            Assert.Equal(2, items.Count)
            Assert.All(items, Sub(i) Assert.True(i.Ok))
            AssertEsquinas(EsquinasEsperadas(recta, 0), items(0).Esquinas, 3)
            AssertEsquinas(EsquinasEsperadas(girada, 6.0F), items(1).Esquinas, 3)
            Assert.Equal(0, items(0).AnguloRotarClockWise, 1)
            Assert.Equal(-6, items(1).AnguloRotarClockWise, 0)

            Dim imagenes = dividir.ExtraerImagenes(pagina, items)

            Assert.Equal(2, imagenes.Count)
            For Each imagen In imagenes
                Assert.InRange(imagen.Width, TamañoTarjeta.Width - 4, TamañoTarjeta.Width + 4)
                Assert.InRange(imagen.Height, TamañoTarjeta.Height - 4, TamañoTarjeta.Height + 4)
                ' Straightened: the card fills the image; an unturned crop of the turned card
                ' would leave white wedges (about a fifth of its bounding box).
                Assert.True(FraccionOscura(imagen) > 0.97, $"Not straightened: {FraccionOscura(imagen)}")
                imagen.Dispose()
            Next
        End Using
    End Sub

    <Fact>
    Public Sub PaginaEnBlanco_NoDaNingunDocumento()
        Using pagina = PaginaTests.Pagina(1000, 1400)
            Dim dividir As IDividir = ImageUtilitiesFactory.NewDividirImagen(New Config())

            Assert.Empty(dividir.ObtenerInfoImagen(pagina))
            Assert.Empty(dividir.ExtraerImagenes(pagina))
        End Using
    End Sub

    ''' <summary>
    ''' As 021 builds it for cheques: settings loaded from the settings file, then AgruparPequeños
    ''' on. A card cut in two by a 1 cm gap is joined again because the whole matches a known size
    ''' from the settings file, which the grouping must use (not only the default sizes), and the
    ''' gap is within DistanciaMaxAgruparCm (1.5 cm) measured at the prepared image's resolution.
    ''' </summary>
    <Fact>
    Public Sub AgruparPequeños_UneLasPartesDeUnTamañoConocidoDeLaConfiguracion()
        Dim guardada As New Config()
        guardada.TamañosConocidosPersonalizados.Add(New TamañoConocido With {.Descripcion = "Tarjeta", .LadoLargoMm = 96, .LadoCortoMm = 54})
        Dim ruta = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".xml")
        Using f = File.Create(ruta)
            Dim serializador As New XmlSerializer(GetType(Config))
            serializador.Serialize(f, guardada)
        End Using

        Try
            Dim servicio As New ConfiguracionService With {.Path = ruta}
            Dim conf As Config = servicio.Cargar()
            conf.HallarPuntosInteres.AgruparPequeños = True

            ' Two halves of 43 x 54 mm, 1 cm apart.
            Dim mitad As New Size(339, 425)
            Using pagina = PaginaTests.Pagina(1300, 1000, (New Rectangle(200, 200, mitad.Width, mitad.Height), 0F), (New Rectangle(200 + mitad.Width + 79, 200, mitad.Width, mitad.Height), 0F))
                Dim items = ImageUtilitiesFactory.NewDividirImagen(conf).ObtenerInfoImagen(pagina)

                Dim item = Assert.Single(items)
                Assert.InRange(item.RectanguloContenedor.Width, 2 * mitad.Width + 79 - 6, 2 * mitad.Width + 79 + 6)
            End Using
        Finally
            File.Delete(ruta)
        End Try
    End Sub

End Class
