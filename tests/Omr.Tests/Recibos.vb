Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

''' <summary>
''' Draws, with System.Drawing, a delivery receipt that fits a model: its two columns of boxes
''' (rows sharing their dividing lines), its loose boxes, a Code 128 barcode inside the model's
''' barcode area, and a pen-drawn X in each box to be marked. Sizes are in millimetres.
''' </summary>
Friend Class ReciboDibujado
    Public Property Imagen As Bitmap
    ''' <summary>Interior drawn for each box of the model, in pixels.</summary>
    Public Property Interiores As New Dictionary(Of Casilla, Rectangle)
End Class

Friend Module Recibos

    Private Const Linea As Single = 0.25
    Private Const AnchoCasilla As Single = 4
    Private Const AltoCasilla As Single = 3.5
    Private Const IzquierdaPrimeraCasilla As Single = 45
    Private Const ArribaPrimeraCasilla As Single = 55
    Private Const SeparacionColumnas As Single = 40

    Public Function Dibujar(modelo As AcuseRecibo, marcadas As IEnumerable(Of Casilla), codigo As String, dpiX As Single, dpiY As Single) As ReciboDibujado
        Dim px = Function(mm As Single) CInt(Math.Round(mm * dpiX / 25.4))
        Dim py = Function(mm As Single) CInt(Math.Round(mm * dpiY / 25.4))
        Dim pagina As New Bitmap(px(130), py(120), PixelFormat.Format24bppRgb)
        pagina.SetResolution(dpiX, dpiY)
        Dim recibo As New ReciboDibujado With {.Imagen = pagina}
        Using g = Graphics.FromImage(pagina)
            g.Clear(Color.White)
            g.SmoothingMode = SmoothingMode.None
            g.InterpolationMode = InterpolationMode.NearestNeighbor

            Dim casilla = Sub(c As Casilla, interior As Rectangle)
                              Dim lx = px(Linea), ly = py(Linea)
                              g.FillRectangle(Brushes.Black, interior.X - lx, interior.Y - ly, interior.Width + 2 * lx, interior.Height + 2 * ly)
                              g.FillRectangle(Brushes.White, interior)
                              If marcadas.Contains(c) Then
                                  Using pen As New Pen(Color.Black, 4)
                                      g.DrawLine(pen, interior.Left + 2, interior.Top + 2, interior.Right - 3, interior.Bottom - 3)
                                      g.DrawLine(pen, interior.Left + 2, interior.Bottom - 3, interior.Right - 3, interior.Top + 2)
                                  End Using
                              End If
                              recibo.Interiores(c) = interior
                          End Sub

            ' Columns: each row's interior starts one line below the previous one's.
            For i = 0 To modelo.Casillas.Filas.Count - 1
                Dim fila = modelo.Casillas.Filas(i)
                Dim arriba = ArribaPrimeraCasilla + i * (AltoCasilla + Linea)
                For Each lado In {New With {.C = fila.CasillaIzqda, .X = IzquierdaPrimeraCasilla},
                                  New With {.C = fila.CasillaDcha, .X = IzquierdaPrimeraCasilla + SeparacionColumnas}}
                    If lado.C.TipoCasilla <> CasillaTypeEnum.No_definida Then
                        casilla(lado.C, New Rectangle(px(lado.X), py(arriba), px(AnchoCasilla), py(AltoCasilla)))
                    End If
                Next
            Next

            ' Loose boxes: the model gives the outer box, placed from the first left box.
            For Each suelta In modelo.Casillas.CasillasSueltas
                Dim x = IzquierdaPrimeraCasilla + suelta.DesplazamientoX + Linea
                Dim y = ArribaPrimeraCasilla + suelta.DesplazamientoY + Linea
                casilla(suelta, New Rectangle(px(x), py(y), px(suelta.AnchoCasilla - 2 * Linea), py(suelta.AltoCasilla - 2 * Linea)))
            Next

            ' Barcode: inside the model's area, below the boxes when the model looks there.
            With modelo.CodigoBarras.Localizacion
                Dim finColumnas = ArribaPrimeraCasilla + modelo.Casillas.Filas.Count * (AltoCasilla + Linea)
                Dim arriba = If(modelo.CodigoBarras.DebajoDeCasillas, finColumnas + 6, ArribaPrimeraCasilla + .DesplazamientoVerticalCodigoBarras_mm + (.AlturaCodigoBarras_mm - 12) / 2)
                Dim izquierda = IzquierdaPrimeraCasilla + .DesplazamientoHorizontalCodigoBarras_mm + 10
                Dim escritor As New ZXing.BarcodeWriter With {
                    .Format = ZXing.BarcodeFormat.CODE_128,
                    .Options = New ZXing.Common.EncodingOptions With {.Width = px(60), .Height = py(12), .Margin = 0, .PureBarcode = True}}
                Using barras = escritor.Write(codigo)
                    g.DrawImage(barras, New Rectangle(px(izquierda), py(arriba), barras.Width, barras.Height))
                End Using
            End With
        End Using
        Return recibo
    End Function

End Module
