''' <summary>
''' Turns a character box into a CMC-7 symbol. A CMC-7 character is seven vertical strokes; which
''' two of the six spaces between them are wide tells the symbol. The box is measured column by
''' column with IsBlank at each level that FactoriaDeUmbrales gives for a symbol, and the spaces
''' found are compared with that symbol's pattern. A symbol whose list of levels is empty (S4)
''' is never recognised.
''' </summary>
Friend Class ReconocedorDeCaracteres
    Private ReadOnly _PicImaging As GdPicture9.GdPictureImaging
    Private ReadOnly _Patrones As PatronesCMC7
    Private ReadOnly _FactUmbrales As FactoriaDeUmbrales
    Private ReadOnly _DistanciaMinima As Double

    Friend Sub New(PicImaging As GdPicture9.GdPictureImaging, Patrones As PatronesCMC7)
        _PicImaging = PicImaging
        _Patrones = Patrones
        _FactUmbrales = New FactoriaDeUmbrales(PicImaging)
        If Patrones IsNot Nothing Then _DistanciaMinima = Patrones.DistanciaMinima
    End Sub

    ''' <summary>
    ''' Returns the nearest symbol and, in Confianza, 1 for an exact match down to 0.5 at the
    ''' acceptance limit; NoDetectado with Confianza 0 when no symbol is near enough.
    ''' </summary>
    Friend Function Reconocer(Caja As DelimitacionDeCaracter, ByRef Confianza As Double) As EnumCMC7
        Dim huecosPorUmbral As New Dictionary(Of Single, Single())
        Dim mejor As EnumCMC7 = EnumCMC7.NoDetectado
        Dim mejorDistancia As Double = Double.MaxValue
        Confianza = 0
        For Each patron In _Patrones.Huecos
            For Each umbral In UmbralesDe(patron.Key)
                If Not huecosPorUmbral.ContainsKey(umbral) Then huecosPorUmbral(umbral) = MedirHuecos(Caja, umbral)
                Dim huecos As Single() = huecosPorUmbral(umbral)
                If huecos Is Nothing Then Continue For
                Dim distancia As Double = PatronesCMC7.Distancia(huecos, patron.Value)
                If distancia < mejorDistancia Then
                    mejorDistancia = distancia
                    mejor = patron.Key
                End If
            Next
        Next
        If mejor = EnumCMC7.NoDetectado OrElse mejorDistancia >= _DistanciaMinima / 2 Then Return EnumCMC7.NoDetectado
        Confianza = 1 - mejorDistancia / _DistanciaMinima
        Return mejor
    End Function

    ''' <summary>
    ''' Widths of the spaces between the strokes of the box, as fractions of their sum, seen at
    ''' the given IsBlank level; Nothing unless exactly seven strokes are found. The box is cut to
    ''' the image first.
    ''' </summary>
    Friend Function MedirHuecos(Caja As DelimitacionDeCaracter, Umbral As Single) As Single()
        Dim izquierda As Integer = Math.Max(0, Caja.Left)
        Dim derecha As Integer = Math.Min(_PicImaging.GetWidth(Caja.ParentImage), Caja.Left + Caja.Width)
        Dim arriba As Integer = Math.Max(0, Caja.Top)
        Dim abajo As Integer = Math.Min(_PicImaging.GetHeight(Caja.ParentImage), Caja.Top + Caja.Height)
        If derecha - izquierda < 7 OrElse abajo - arriba < 1 Then Return Nothing

        Dim trazos As Integer = 0
        Dim huecos As New List(Of Integer)
        Dim huecoActual As Integer = 0
        Dim anteriorConTinta As Boolean = False
        Dim imagenCaja As Integer = _PicImaging.CreateClonedGdPictureImageArea(Caja.ParentImage, izquierda, arriba, derecha - izquierda, abajo - arriba)
        For x As Integer = 0 To derecha - izquierda - 1
            Dim columna As Integer = _PicImaging.CreateClonedGdPictureImageArea(imagenCaja, x, 0, 1, abajo - arriba)
            Dim conTinta As Boolean = Not _PicImaging.IsBlank(columna, Umbral, False)
            _PicImaging.ReleaseGdPictureImage(columna)
            If conTinta Then
                If Not anteriorConTinta Then
                    trazos += 1
                    If trazos > 1 Then huecos.Add(huecoActual)
                End If
                huecoActual = 0
            ElseIf trazos > 0 Then
                huecoActual += 1
            End If
            anteriorConTinta = conTinta
        Next
        _PicImaging.ReleaseGdPictureImage(imagenCaja)
        If trazos <> 7 Then Return Nothing

        Dim total As Single = huecos.Sum()
        Return huecos.Select(Function(h) h / total).ToArray()
    End Function

    Private Function UmbralesDe(Simbolo As EnumCMC7) As List(Of Single)
        Select Case Simbolo
            Case EnumCMC7.Cero : Return _FactUmbrales.UmbralesRecon0
            Case EnumCMC7.Uno : Return _FactUmbrales.UmbralesRecon1
            Case EnumCMC7.Dos : Return _FactUmbrales.UmbralesRecon2
            Case EnumCMC7.Tres : Return _FactUmbrales.UmbralesRecon3
            Case EnumCMC7.Cuatro : Return _FactUmbrales.UmbralesRecon4
            Case EnumCMC7.Cinco : Return _FactUmbrales.UmbralesRecon5
            Case EnumCMC7.Seis : Return _FactUmbrales.UmbralesRecon6
            Case EnumCMC7.Siete : Return _FactUmbrales.UmbralesRecon7
            Case EnumCMC7.Ocho : Return _FactUmbrales.UmbralesRecon8
            Case EnumCMC7.Nueve : Return _FactUmbrales.UmbralesRecon9
            Case EnumCMC7.S1 : Return _FactUmbrales.UmbralesReconS1
            Case EnumCMC7.S2 : Return _FactUmbrales.UmbralesReconS2
            Case EnumCMC7.S3 : Return _FactUmbrales.UmbralesReconS3
            Case EnumCMC7.S4 : Return _FactUmbrales.UmbralesReconS4
            Case EnumCMC7.S5 : Return _FactUmbrales.UmbralesReconS5
            Case Else : Return New List(Of Single)
        End Select
    End Function
End Class
