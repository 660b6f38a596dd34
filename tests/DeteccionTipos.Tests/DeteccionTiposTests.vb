''' <summary>
''' Type detection against the pattern set shipped in 020's Patrones folder, with card images
''' drawn here: a face whose colour layout is that of a pattern is reported as its face.
''' </summary>
Public Class DeteccionTiposTests
    Private ReadOnly _imaging As New GdPicture9.GdPictureImaging
    Private ReadOnly _patrones As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Patrones")

    ''' <summary>
    ''' A card of 600 x 378 pixels: a background colour and one painted area, given in fractions.
    ''' </summary>
    Private Function Tarjeta(fondo As Color, zona As RectangleF, colorZona As Color) As Integer
        Using bmp As New Bitmap(600, 378)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(fondo)
                Using pincel As New SolidBrush(colorZona)
                    g.FillRectangle(pincel, zona.X * 600, zona.Y * 378, zona.Width * 600, zona.Height * 378)
                End Using
            End Using
            Return _imaging.CreateGdPictureImageFromBitmap(bmp)
        End Using
    End Function

    ' Blue card with a yellow lower half: the layout of the DNI front pattern.
    Private Function FrenteDNI() As Integer
        Return Tarjeta(Color.FromArgb(30, 70, 200), New RectangleF(0, 0.5, 1, 0.5), Color.FromArgb(220, 190, 50))
    End Function

    <Fact>
    Public Sub CadaCaraSeDetectaComoSuTipo()
        Dim detector As New Detector(_patrones)
        Dim reverso As Integer = Tarjeta(Color.FromArgb(50, 160, 70), New RectangleF(0.6, 0, 0.4, 1), Color.FromArgb(230, 130, 40))
        Dim frente As Integer = FrenteDNI()

        Dim girada As Boolean = True
        Dim resultado = detector.CheckImageType(frente, girada)
        Assert.Equal(CInt(ntnTipoCarasDocumento.DNICaraA), resultado.Single().IdImageType)
        Assert.Equal(100, resultado.Single().Confidence)
        Assert.False(girada)

        resultado = detector.CheckImageType(reverso, girada)
        Assert.Equal(CInt(ntnTipoCarasDocumento.DNICaraB), resultado.Single().IdImageType)
        Assert.False(girada)
    End Sub

    <Fact>
    Public Sub UnaCaraBocabajoSeDetectaGirada()
        Dim detector As New Detector(_patrones)
        Dim frente As Integer = FrenteDNI()
        _imaging.Rotate(frente, RotateFlipType.Rotate180FlipNone)

        Dim girada As Boolean = False
        Dim resultado = detector.CheckImageType(frente, girada)
        Assert.Equal(CInt(ntnTipoCarasDocumento.DNICaraA), resultado.Single().IdImageType)
        Assert.True(girada)
    End Sub

    <Fact>
    Public Sub UnaImagenQueNoSeParecePatronDaDesconocido()
        Dim detector As New Detector(_patrones)
        ' Violet card with an orange middle third, a layout no pattern has either way up.
        Dim otra As Integer = Tarjeta(Color.FromArgb(150, 60, 210), New RectangleF(1 / 3, 0, 1 / 3, 1), Color.FromArgb(240, 150, 30))

        Dim girada As Boolean
        Dim resultado = detector.CheckImageType(otra, girada)
        Assert.Equal(-1, resultado.Single().IdImageType)
    End Sub

    <Fact>
    Public Sub SinPatronesNoHayResultado()
        Dim detector As New Detector(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString()))
        Assert.Null(detector.CheckImageType(FrenteDNI(), False))
    End Sub
End Class
