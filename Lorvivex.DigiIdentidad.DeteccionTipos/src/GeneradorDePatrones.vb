''' <summary>
''' Makes the shipped pattern set: draws a plain colour layout for each face below, takes its
''' hues with ImagesHelper and writes one ClusterVector per face to ClusterVectors.xml in the
''' given folder. Rebuild it with Generar(rutaCarpetaPatrones) (see README). The layouts stand in
''' for sample images of the real documents; a set made from scans is written the same way.
''' </summary>
Friend Module GeneradorDePatrones
    ''' <summary>
    ''' A card of 85.6 x 54 mm at about 127 dpi.
    ''' </summary>
    Friend Const AnchoImagen As Integer = 428
    Friend Const AltoImagen As Integer = 270
    Friend Const MinConfidencePatron As Double = 0.8

    ''' <summary>
    ''' Each face: its background colour, one area (left, top, width, height as fractions of the
    ''' card) and the colour of that area.
    ''' </summary>
    Friend ReadOnly Disenos As New Dictionary(Of ntnTipoCarasDocumento, Tuple(Of Color, RectangleF, Color)) From {
        {ntnTipoCarasDocumento.DNICaraA, Tuple.Create(Color.FromArgb(40, 80, 220), New RectangleF(0, 0.5, 1, 0.5), Color.FromArgb(230, 200, 40))},
        {ntnTipoCarasDocumento.DNICaraB, Tuple.Create(Color.FromArgb(40, 170, 60), New RectangleF(0.6, 0, 0.4, 1), Color.FromArgb(240, 140, 30))},
        {ntnTipoCarasDocumento.eDNICaraA, Tuple.Create(Color.FromArgb(40, 180, 200), New RectangleF(0, 0, 0.35, 0.6), Color.FromArgb(140, 60, 200))},
        {ntnTipoCarasDocumento.eDNICaraB, Tuple.Create(Color.FromArgb(200, 60, 160), New RectangleF(0.5, 0.5, 0.5, 0.5), Color.FromArgb(120, 200, 40))}
    }

    Friend Function Dibujar(Tipo As ntnTipoCarasDocumento) As Bitmap
        Dim diseno = Disenos(Tipo)
        Dim dibujo As New Bitmap(AnchoImagen, AltoImagen)
        Using g As Graphics = Graphics.FromImage(dibujo)
            g.Clear(diseno.Item1)
            Using pincel As New SolidBrush(diseno.Item3)
                g.FillRectangle(pincel, diseno.Item2.X * AnchoImagen, diseno.Item2.Y * AltoImagen,
                                diseno.Item2.Width * AnchoImagen, diseno.Item2.Height * AltoImagen)
            End Using
        End Using
        Return dibujo
    End Function

    Friend Sub Generar(rutaCarpetaPatrones As String)
        Dim vectores As New ClusterVectors
        For Each tipo In Disenos.Keys
            Using dibujo As Bitmap = Dibujar(tipo)
                Dim imagen As Integer = oGdPictureImaging.CreateGdPictureImageFromBitmap(dibujo)
                vectores.Clusters.Add(New ClusterVector With {.IdImageType = tipo, .MinConfidence = MinConfidencePatron,
                                      .Hues = New ImagesHelper().CalculateNormalizedHues(imagen)})
                oGdPictureImaging.ReleaseGdPictureImage(imagen)
            End Using
        Next
        Call New ClusterVectorsHelper(rutaCarpetaPatrones).SaveClusterVectors(vectores)
    End Sub
End Module
