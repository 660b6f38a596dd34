''' <summary>
''' Clase responsable de determinar las dimensiones de los caracteres presentes en la imagen; y que determina 
''' las salidas correctas a almacenar en las instancias de DelimitacionDecaracter
''' </summary>
''' <remarks></remarks>
Friend Class DelimitadorDeCaracteres
#Region "Atributos"
    Private Property _PunteroAImagen As Integer
    Private Property _PicImaging As GdPicture9.GdPictureImaging
    ''' <summary>
    ''' Binarized clone used only for the left-edge and width searches; the top and height
    ''' searches measure the original image. It is released at the end of Delimitar.
    ''' </summary>
    Private Property _PunteroABinImage As Integer
    Private Property _FactUbrales As FactoriaDeUmbrales
#End Region

    Public Sub New(PicImaging As GdPicture9.GdPictureImaging, PunteroAImagen As Integer)
        _PunteroAImagen = PunteroAImagen
        _PicImaging = PicImaging
        _FactUbrales = New FactoriaDeUmbrales(_PicImaging)
    End Sub
    ''' <summary>
    ''' Realiza la evaluación de la llina base determinando la posicion de los caracteres, seguido de la determinación de los caracteres (Left, Top, Width, Height)
    ''' </summary>
    ''' <returns>Lista de DelimitaciondeCaracter </returns>
    ''' <remarks></remarks>
    Friend Function Delimitar(Optional LeftActual As Integer = 15) As List(Of DelimitacionDeCaracter)
        Dim Delimitaciones As New List(Of DelimitacionDeCaracter)
        Dim Width As Integer = InfoCaracter.MinAnchoCaracter
        Dim Height As Integer = InfoCaracter.MinAltoCaracter
        Dim k As Integer = 1
        Dim LargoImagen As Integer = _PicImaging.GetWidth(_PunteroAImagen)
        ' Previsualizador is not set on this search, so the baseline search draws nothing on
        ' the image.
        Dim Busqueda As New BuscadorLineasBase(_PicImaging, _PunteroAImagen)
        Busqueda.RealizarBusqueda()
        Dim Top As Integer = Busqueda.LineaBase
        Dim TopLineaAlta As Integer = Busqueda.LineaBaseAlta
        Dim TopLineaBaja As Integer = Busqueda.LineaBaseBaja
        _PunteroABinImage = _PicImaging.CreateClonedGdPictureImage(_PunteroAImagen)
        _PicImaging.SetContrast(_PunteroABinImage, 30)
        ' Contrast is raised on the clone before the adaptive 1 bpp conversion, leaving the
        ' original image unchanged.
        Dim EstadoUmbralAdaptativo As GdPicture9.GdPictureStatus = _PicImaging.ConvertTo1BppAT(_PunteroABinImage, 1)

        ' At most 35 boxes are produced, one per pass. The loop also stops once the left
        ' position passes the image width.
        While k < 36 And LeftActual < LargoImagen
            ' Slides right one column at a time across the whole band until it finds a
            ' non-blank column. It gives up after 120 columns and returns the column reached.
            LeftActual = BuscarIzqCaracter(LeftActual, TopLineaAlta, 1, TopLineaBaja - TopLineaAlta)
            'Antes de incrementar el width del caracter buscar el primer punto negro del caracter 
            Width = InfoCaracter.MinAnchoCaracter + BuscarAnchoCaracter(LeftActual + InfoCaracter.MinAnchoCaracter,
                                                                        TopLineaAlta, 2, TopLineaBaja - TopLineaAlta)
            ' Width is MinAnchoCaracter plus the number of non-blank 2-pixel columns found to
            ' the right of it (at most 30), capped here at MaxAnchoCaracter.
            If Width > InfoCaracter.MaxAnchoCaracter Then Width = InfoCaracter.MaxAnchoCaracter
            ' The top search runs from the upper bound of the band down to the baseline.
            Dim _TopActual As Integer = BuscarTopCaracter(LeftActual, TopLineaAlta, Top, Width, 1)
            Height = InfoCaracter.MinAltoCaracter + BuscarAltoCaracter(LeftActual, _TopActual + InfoCaracter.MinAltoCaracter, Width, 1)
            Dim Delimitacion As New DelimitacionDeCaracter With {.ParentImage = _PunteroAImagen, .Left = LeftActual, .Top = _TopActual,
                .Width = Width, .Height = Height}
            Delimitaciones.Add(Delimitacion)
            'NOTA : A partir de los S1 de las hembras hay que contar con la posición de los S4.

            Select Case k
                ' After the 14th box a fixed 30-pixel gap is added. After the 19th and 30th
                ' boxes, the gap measured between boxes 14 and 15 (Item(13) and Item(14),
                ' since indexes start at zero) is reused. For example, box 14 at Left 285 with
                ' Width 15 ends at 300, and box 15 at 340 gives an extra 39.
                Case 14, 19, 30
                    If k = 14 Then
                        LeftActual = LeftActual + Width + 30
                    End If

                    If k = 19 Then
                        LeftActual = LeftActual + Width + Delimitaciones.Item(14).Left - (Delimitaciones.Item(13).Left + Delimitaciones.Item(13).Width) - 1
                    End If

                    If k = 30 Then
                        LeftActual = LeftActual + Width + Delimitaciones.Item(14).Left - (Delimitaciones.Item(13).Left + Delimitaciones.Item(13).Width) - 1
                    End If

                Case Else
                    ' Every other character advances by its width plus 3 pixels.
                    LeftActual = LeftActual + Width + 3
            End Select
            k = k + 1

        End While
        CorregirDimensiones(Delimitaciones)
        _PicImaging.ReleaseGdPictureImage(_PunteroABinImage)
        Return Delimitaciones
    End Function
    Private Function BuscarIzqCaracter(LeftActual As Integer, Top As Integer, Width As Integer, Height As Integer) As Integer
        Dim k As Integer = 1
        Dim bOk As Boolean
        Dim PunteroAClonedImage As Integer
        Dim numFallos As Integer = 120
        'Obtener umbrales pertienentes en función de la versión de GDpicture
        Dim UmbralBuscarIzq As Single = _FactUbrales.BuscarIzqCaracter
        While (bOk = False) And (k <= numFallos)
            'El rectangulo en el que se delimita el caracter tiene 1 píxeles de ancho
            PunteroAClonedImage = _PicImaging.CreateClonedGdPictureImageArea(_PunteroABinImage, LeftActual, Top, Width, Height)
            If _PicImaging.IsBlank(PunteroAClonedImage, UmbralBuscarIzq, False) Then
                LeftActual = LeftActual + 1
                k = k + 1
            Else
                bOk = True
            End If
            _PicImaging.ReleaseGdPictureImage(PunteroAClonedImage)
        End While
        Return LeftActual
    End Function
    Private Function BuscarAnchoCaracter(Left As Integer, Top As Integer, Width As Integer, Height As Integer) As Integer
        Dim i As Integer = 0 'Ancho del carácter
        Dim bOk As Boolean = False
        Dim PunteroAClonedImage As Integer
        Dim UmbralBuscarAncho As Single = _FactUbrales.BuscarAnchoCaracter
        ' Counts at most 30 columns, so the extra width returned is between 0 and 30.
        While (bOk = False) And (i < 30)
            PunteroAClonedImage = _PicImaging.CreateClonedGdPictureImageArea(_PunteroABinImage, Left, Top, Width, Height)
            If Not _PicImaging.IsBlank(PunteroAClonedImage, UmbralBuscarAncho, False) Then
                i = i + 1
                Left = Left + 1 'para cada paso a la derecha, sumar 1 al Left
            Else
                bOk = True
            End If
            _PicImaging.ReleaseGdPictureImage(PunteroAClonedImage)
        End While
        Return i
    End Function

    Private Function BuscarTopCaracter(Left As Integer, Top As Integer, LimiteBusqueda As Integer, Width As Integer, Height As Integer) As Integer
        Dim bOk As Boolean = False
        Dim PunteroAClonedImage As Integer
        Dim UmbralBuscarNegro As Single = _FactUbrales.BuscarTopCaracter
        ' If no row up to LimiteBusqueda is non-blank, the loop ends one row past it and the
        ' result is LimiteBusqueda itself.
        While (bOk = False) And (Top <= LimiteBusqueda)
            PunteroAClonedImage = _PicImaging.CreateClonedGdPictureImageArea(_PunteroAImagen, Left, Top, Width, 1)
            'Usamos alfa 75 para quedarnos con partes de píxeles que faltan en el seguimiento de undupla
            If _PicImaging.IsBlank(PunteroAClonedImage, UmbralBuscarNegro, False) Then
                Top = Top + 1
            Else
                bOk = True
            End If
            _PicImaging.ReleaseGdPictureImage(PunteroAClonedImage)
        End While
        ' Leaves one row of margin above the first non-blank row.
        Top = Top - 1
        Return Top
    End Function
    Private Function BuscarAltoCaracter(Left As Integer, Top As Integer, Width As Integer, Height As Integer) As Integer
        Dim i As Integer = 0 'Alto del carácter
        Dim bOk As Boolean = False
        Dim PunteroAClonedImage As Integer
        Dim UmbralBuscarAlto As Single = _FactUbrales.BuscarAltoCaracter
        ' Each step moves the window one row down and makes it one row taller, for up to 31
        ' steps.
        While (bOk = False) And (i <= 30)
            PunteroAClonedImage = _PicImaging.CreateClonedGdPictureImageArea(_PunteroAImagen, Left, Top, Width, Height)
            If Not _PicImaging.IsBlank(PunteroAClonedImage, UmbralBuscarAlto, False) Then
                Top = Top + 1
                Height = Height + 1
                i = i + 1
            Else
                bOk = True
            End If
            _PicImaging.ReleaseGdPictureImage(PunteroAClonedImage)
        End While
        Return i
    End Function
    Private Sub CorregirDimensiones(delimitaciones As List(Of DelimitacionDeCaracter))
        ' Needed because the most-frequent-height calculation below ends in Single, which
        ' throws on an empty sequence.
        If delimitaciones.Count = 0 Then Exit Sub
        Dim Top As Integer
        Dim Height As Integer
        Dim NumeroCaracter As Integer = 0

        Top = delimitaciones.First.Top
        Height = delimitaciones.First.Height
        ' Most frequent height. On a tie, the height seen first wins, because GroupBy keeps
        ' first-occurrence order and OrderByDescending keeps the order of equal groups.
        Dim MasProbableHeight As Integer = delimitaciones.GroupBy(Function(d) d.Height) _
                                                         .OrderByDescending(Function(gp) gp.Count) _
                                                         .Take(1) _
                                                         .Select(Function(f) f.Key).Single

        ' A box taller than MaxAltoCaracter is cut to that height. Its Top is moved to the
        ' previous box's Top only when the two differ by more than 4 rows.
        For Each delimitacioncaracter In delimitaciones
            'Comprobar que la altura concuerde con la posición
            'Por ejemplo, la altura de los S3 y S4 es menor que los característicos
            If delimitacioncaracter.Height > InfoCaracter.MaxAltoCaracter Then
                'Nos podemos pasar mucho de altura debido a las columnas de píxeles situadas a lo largo del carácter
                If Math.Abs(delimitacioncaracter.Top - Top) > 4 Then
                    delimitacioncaracter.Top = Top
                End If
                delimitacioncaracter.Height = InfoCaracter.MaxAltoCaracter
            End If

            'Primer rectángulo mal formado arrojará totales erróneos
            'Altura de los 5 en función de su posición
            If Not InfoCaracter.PosicionesEspeciales.Contains(NumeroCaracter) Then

                ' The box right after a special position is kept as measured and becomes the
                ' reference Top and Height for the next box.
                If InfoCaracter.PosicionesEspeciales.Contains(NumeroCaracter - 1) Then
                    NumeroCaracter = NumeroCaracter + 1
                    Height = delimitacioncaracter.Height
                    Top = delimitacioncaracter.Top
                    Continue For
                End If
                ' Outside special positions, a box shorter than StdAltoCaracter takes the most
                ' frequent height and the previous box's Top.
                If delimitacioncaracter.Height < InfoCaracter.StdAltoCaracter Then
                    delimitacioncaracter.Height = MasProbableHeight
                    delimitacioncaracter.Top = Top
                End If
            End If
            Height = delimitacioncaracter.Height
            Top = delimitacioncaracter.Top
            NumeroCaracter = NumeroCaracter + 1

        Next
    End Sub
End Class
