''' <summary>
''' Makes the passport templates of the patterns folder (PassportTemplateA6.bin, PassportTemplateA5.bin
''' and their upside-down InvertedImages copies) that ModHelper_Pasaportes_DetectarZonaMZR loads: a
''' page of the template's size with a specimen MRZ drawn so that the first letters of its first
''' line ("P&lt;ES") fill the anchor rectangle of the Class_ZonasPlantillasPasaporte* classes. The
''' upside-down templates are the same page turned 180 degrees. The files are PNG images. Rebuild
''' them with Generar(rutaCarpetaPatrones) (see README).
''' </summary>
Friend Module GeneradorDePatrones
    Friend Const AnchoPagina As Integer = 1476
    Friend Const AltoPaginaA6 As Integer = 1156
    Friend Const AltoPaginaA5 As Integer = 2079
    Friend Const FuenteMRZ As String = "DejaVu Sans"
    Friend Const TamanoFuenteMRZ As Single = 44
    Friend Const InterlineadoMRZ As Integer = 70
    Friend ReadOnly LineasMRZ As String() = {"P<ESPESPANOLA<ESPANOLA<<CARMEN<<<<<<<<<<<<<<",
                                             "AAA0000000ESP8001014F3001019<<<<<<<<<<<<<<02"}

    ''' <summary>
    ''' A white page with the two MRZ lines; the ink of the first letter starts at (izquierda, arriba).
    ''' </summary>
    Friend Function Dibujar(alto As Integer, izquierda As Integer, arriba As Integer) As Bitmap
        Dim pagina As New Bitmap(AnchoPagina, alto)
        pagina.SetResolution(300, 300)
        Using fuente As New Font(FuenteMRZ, TamanoFuenteMRZ, FontStyle.Regular, GraphicsUnit.Pixel)
            ' Where the ink of a line drawn at (0, 0) begins.
            Dim inicio As Point
            Using prueba As New Bitmap(200, 100)
                Using g As Graphics = Graphics.FromImage(prueba)
                    g.Clear(Color.White)
                    g.DrawString(LineasMRZ(0).Substring(0, 1), fuente, Brushes.Black, 0, 0)
                End Using
                inicio = New Point(prueba.Width, prueba.Height)
                For y As Integer = 0 To prueba.Height - 1
                    For x As Integer = 0 To prueba.Width - 1
                        If prueba.GetPixel(x, y).GetBrightness < 0.5 Then
                            inicio.X = Math.Min(inicio.X, x)
                            inicio.Y = Math.Min(inicio.Y, y)
                        End If
                    Next
                Next
            End Using
            Using g As Graphics = Graphics.FromImage(pagina)
                g.Clear(Color.White)
                For i As Integer = 0 To LineasMRZ.Length - 1
                    g.DrawString(LineasMRZ(i), fuente, Brushes.Black, izquierda - inicio.X, arriba - inicio.Y + i * InterlineadoMRZ)
                Next
            End Using
        End Using
        Return pagina
    End Function

    Friend Sub Generar(rutaCarpetaPatrones As String)
        Dim a6 As New Class_ZonasPlantillasPasaporteA6
        Dim a5 As New Class_ZonasPlantillasPasaporteA5
        Dim a6Invertida As New Class_ZonasPlantillasPasaporteA6Invertidas
        Dim a5Invertida As New Class_ZonasPlantillasPasaporteA5Invertidas
        Guardar(Dibujar(AltoPaginaA6, a6.m_AnchorLeft, a6.m_AnchorTop), False, IO.Path.Combine(rutaCarpetaPatrones, "PassportTemplateA6.bin"))
        Guardar(Dibujar(AltoPaginaA5, a5.m_AnchorLeft, a5.m_AnchorTop), False, IO.Path.Combine(rutaCarpetaPatrones, "PassportTemplateA5.bin"))
        ' Turned 180 degrees, the rectangle (left, top, width, height) comes from the page's
        ' (width - left - width, height - top - height).
        Guardar(Dibujar(AltoPaginaA6, AnchoPagina - a6Invertida.m_AnchorLeft - a6Invertida.m_AnchorWidth, AltoPaginaA6 - a6Invertida.m_AnchorTop - a6Invertida.m_AnchorHeight),
                True, IO.Path.Combine(rutaCarpetaPatrones, "PassportTemplateA6InvertedImages.bin"))
        Guardar(Dibujar(AltoPaginaA5, AnchoPagina - a5Invertida.m_AnchorLeft - a5Invertida.m_AnchorWidth, AltoPaginaA5 - a5Invertida.m_AnchorTop - a5Invertida.m_AnchorHeight),
                True, IO.Path.Combine(rutaCarpetaPatrones, "PassportTemplateA5InvertedImages.bin"))
    End Sub

    Private Sub Guardar(pagina As Bitmap, invertida As Boolean, ruta As String)
        If invertida Then pagina.RotateFlip(RotateFlipType.Rotate180FlipNone)
        pagina.Save(ruta, System.Drawing.Imaging.ImageFormat.Png)
        pagina.Dispose()
    End Sub
End Module
