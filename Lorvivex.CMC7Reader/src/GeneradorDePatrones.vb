''' <summary>
''' Makes patterns.bin: draws each symbol of the reference CMC-7 drawing below on a white image,
''' measures it with the recogniser and writes what it measured. Rebuild the shipped file with
''' Generar(ruta) (see README). Reference drawing, in pixels at 300 dpi: strokes 2 wide, narrow
''' spaces 2, wide spaces 5, so a character is 32 wide; digits 34 high, special symbols 32.
''' </summary>
Friend Module GeneradorDePatrones
    Friend Const AnchoTrazo As Integer = 2
    Friend Const HuecoEstrecho As Integer = 2
    Friend Const HuecoAncho As Integer = 5
    Friend Const AltoDigito As Integer = 34
    Friend Const AltoEspecial As Integer = 32

    ''' <summary>
    ''' The two wide spaces (0 to 5, left to right) of each symbol.
    ''' </summary>
    Friend ReadOnly HuecosAnchos As New Dictionary(Of EnumCMC7, Integer()) From {
        {EnumCMC7.Cero, {0, 1}}, {EnumCMC7.Uno, {0, 2}}, {EnumCMC7.Dos, {0, 3}}, {EnumCMC7.Tres, {0, 4}},
        {EnumCMC7.Cuatro, {0, 5}}, {EnumCMC7.Cinco, {1, 2}}, {EnumCMC7.Seis, {1, 3}}, {EnumCMC7.Siete, {1, 4}},
        {EnumCMC7.Ocho, {1, 5}}, {EnumCMC7.Nueve, {2, 3}}, {EnumCMC7.S1, {2, 4}}, {EnumCMC7.S2, {2, 5}},
        {EnumCMC7.S3, {3, 4}}, {EnumCMC7.S4, {3, 5}}, {EnumCMC7.S5, {4, 5}}}

    Friend Sub Generar(Ruta As String)
        Dim imaging As New GdPicture9.GdPictureImaging
        Dim reconocedor As New ReconocedorDeCaracteres(imaging, Nothing)
        Dim umbral As Single = New FactoriaDeUmbrales(imaging).BuscarIzqCaracter
        Dim patrones As New PatronesCMC7
        For Each simbolo In HuecosAnchos.Keys
            Dim alto As Integer = If(simbolo >= EnumCMC7.S1, AltoEspecial, AltoDigito)
            Using dibujo As New Bitmap(60, 60)
                Using g As Graphics = Graphics.FromImage(dibujo)
                    g.Clear(Color.White)
                    Dim x As Integer = 10
                    For trazo As Integer = 0 To 6
                        g.FillRectangle(Brushes.Black, x, 10, AnchoTrazo, alto)
                        x += AnchoTrazo + If(HuecosAnchos(simbolo).Contains(trazo), HuecoAncho, HuecoEstrecho)
                    Next
                End Using
                Dim imagen As Integer = imaging.CreateGdPictureImageFromBitmap(dibujo)
                Dim caja As New DelimitacionDeCaracter With {.ParentImage = imagen, .Left = 8, .Top = 8,
                    .Width = 7 * AnchoTrazo + 4 * HuecoEstrecho + 2 * HuecoAncho + 4, .Height = alto + 4}
                patrones.Huecos(simbolo) = reconocedor.MedirHuecos(caja, umbral)
                imaging.ReleaseGdPictureImage(imagen)
            End Using
        Next
        patrones.Guardar(Ruta)
    End Sub
End Module
