''' <summary>
''' Reads CMC-7 lines drawn here, behind the licence check (LeerLinea is what ReadCMC7 runs once
''' the licence is granted), with the patterns.bin shipped in 001. The strips follow 001's
''' reference drawing at 300 dpi: seven strokes 2 pixels wide, spaces of 2 pixels and two of 5
''' (which two tells the symbol), characters 40 pixels apart, digits 34 high and special symbols
''' 32, and a wider space after characters 14, 19 and 30.
''' </summary>
Public Class LectorCMC7Tests
    Private ReadOnly _imaging As New GdPicture9.GdPictureImaging
    Private ReadOnly _patrones As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Patrones", "patterns.bin")

    ' The two wide spaces of each symbol: digits 0 to 9, then S1 to S5 as "a" to "e".
    Private Shared ReadOnly Anchos As New Dictionary(Of Char, Integer()) From {
        {"0"c, {0, 1}}, {"1"c, {0, 2}}, {"2"c, {0, 3}}, {"3"c, {0, 4}}, {"4"c, {0, 5}},
        {"5"c, {1, 2}}, {"6"c, {1, 3}}, {"7"c, {1, 4}}, {"8"c, {1, 5}}, {"9"c, {2, 3}},
        {"a"c, {2, 4}}, {"b"c, {2, 5}}, {"c"c, {3, 4}}, {"d"c, {3, 5}}, {"e"c, {4, 5}}}

    ' Cheque 1234567 (check digit 8), bank 0049, office 1500 (check digit 2), account
    ' 0123456789 (check digit 7), type 02, identification check digit 5: S3 opens and closes
    ' the first field, S5 starts the second and S1 ends the line.
    Private Const Linea As String = "c12345678" & "0049c" & "e1500" & "20123456789" & "7025a"

    ''' <summary>
    ''' Draws the line on white, its top at Arriba, leaving Borrar (zero-based) as a solid block.
    ''' </summary>
    Private Shared Sub DibujarLinea(g As Graphics, Izquierda As Integer, Arriba As Integer, Optional Borrar As Integer = -1)
        Dim x As Integer = Izquierda
        For i As Integer = 0 To Linea.Length - 1
            Dim especial As Boolean = Char.IsLetter(Linea(i))
            Dim alto As Integer = If(especial, 32, 34)
            Dim y As Integer = Arriba + 34 - alto
            If i = Borrar Then
                g.FillRectangle(Brushes.Black, x, y, 32, alto)
            Else
                Dim xt As Integer = x
                For trazo As Integer = 0 To 6
                    g.FillRectangle(Brushes.Black, xt, y, 2, alto)
                    xt += 2 + If(Anchos(Linea(i)).Contains(trazo), 5, 2)
                Next
            End If
            x += If(i = 13 OrElse i = 18 OrElse i = 29, 72, 40)
        Next
    End Sub

    Private Function Tira(Optional Borrar As Integer = -1, Optional ConLinea As Boolean = True) As Integer
        Using bmp As New Bitmap(1560, 100)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                If ConLinea Then DibujarLinea(g, 25, 33, Borrar)
            End Using
            Return _imaging.CreateGdPictureImageFromBitmap(bmp)
        End Using
    End Function

    Private Function Lector() As LectorCMC7
        Return CType(New CMC7Factory().GetCMC7Reader(_patrones), LectorCMC7)
    End Function

    ''' <summary>
    ''' The symbol texts 021 sets before reading.
    ''' </summary>
    Private Shared Sub ConfigurarComo021(l As ICMC7Reader)
        l.ConfigureSpecialCharacter(EnumCMC7.SlashingSymbol, "/")
        l.ConfigureSpecialCharacter(EnumCMC7.DashSymbol, "-")
        l.ConfigureSpecialCharacter(EnumCMC7.LeftShevronSymbol, "«")
        l.ConfigureSpecialCharacter(EnumCMC7.Transit, "*")
    End Sub

    <Fact>
    Public Sub UnaTiraSeLeeConSusCampos()
        Dim l As LectorCMC7 = Lector()
        ConfigurarComo021(l)
        Dim imagen As Integer = Tira()
        Dim lectura = l.LeerLinea(imagen, True)

        Assert.False(lectura.Error)
        Assert.Equal("«12345678" & "0049«" & "*1500" & "20123456789" & "7025/", lectura.RawRead)
        Assert.True(lectura.GlobalConfidence >= 97, lectura.GlobalConfidence.ToString())
        Assert.Equal("1234567", lectura.CheckNumber)
        Assert.Equal("8", lectura.DCCheckNumber)
        Assert.Equal("0049", lectura.Bank)
        Assert.Equal("1500", lectura.Office)
        Assert.Equal("2", lectura.DCBankAndOffice)
        Assert.Equal("0123456789", lectura.AccountNumber)
        Assert.Equal("7", lectura.DCAccountNumber)
        Assert.Equal(EnumCheckType.CurrentAccount, lectura.EnumCheckType)
        Assert.Equal("5", lectura.DCIdentificationCode)
        ' Read again, as on a re-read: the first read must have left the strip as it was.
        Assert.Equal(lectura.RawRead, l.LeerLinea(imagen, True).RawRead)
    End Sub

    <Fact>
    Public Sub DeUnChequeEnteroSeLeeLaBandaInferior()
        Dim l As LectorCMC7 = Lector()
        ConfigurarComo021(l)
        Dim cheque As Integer
        Using bmp As New Bitmap(1600, 720)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                ' Dark printing above the code line, which the read must leave out.
                g.FillRectangle(Brushes.Black, 100, 120, 1300, 40)
                g.FillRectangle(Brushes.DarkBlue, 900, 300, 500, 60)
                DibujarLinea(g, 25, 600)
            End Using
            cheque = _imaging.CreateGdPictureImageFromBitmap(bmp)
        End Using

        Dim lectura = l.LeerLinea(cheque, False)
        Assert.Equal("«12345678" & "0049«" & "*1500" & "20123456789" & "7025/", lectura.RawRead)
        Assert.Equal(720, _imaging.GetHeight(cheque))
    End Sub

    <Fact>
    Public Sub UnCaracterIlegibleSaleComoGuionBajoYBajaLaConfianza()
        Dim l As LectorCMC7 = Lector()
        ConfigurarComo021(l)
        Dim lectura = l.LeerLinea(Tira(Borrar:=3), True)

        Assert.Equal("«12_45678", lectura.RawRead.Substring(0, 9))
        Assert.Equal("12_4567", lectura.CheckNumber)
        Assert.InRange(lectura.GlobalConfidence, 90, 98)
    End Sub

    <Fact>
    Public Sub SinLineaNoHayLectura()
        Dim lectura = Lector().LeerLinea(Tira(ConLinea:=False), True)

        Assert.False(lectura.Error)
        Assert.Equal(0, lectura.GlobalConfidence)
        Assert.Equal("", lectura.RawRead)
        Assert.Equal("", lectura.CheckNumber)
        Assert.NotEmpty(lectura.ErrorMessage)
    End Sub

    <Fact>
    Public Sub SinArchivoDePatronesNoSeLee()
        Dim l As New LectorCMC7 With {.PatternFilePath = Path.Combine(Path.GetTempPath(), "no-existe.bin")}
        Assert.Throws(Of FileNotFoundException)(Function() l.LeerLinea(Tira(), True))
    End Sub

    <Fact>
    Public Sub SinLicenciaLaLecturaDaError()
        Dim lectura = Lector().ReadCMC7FromPartialImage(Tira())

        Assert.True(lectura.Error)
        Assert.Equal("", lectura.RawRead)
    End Sub
End Class
