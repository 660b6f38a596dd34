' Finds a crop rectangle for an identity photo in a scanned bitmap. A default rectangle of the
' configured photo size is placed near the bottom-left corner, with anchoFoto and altoFoto in
' centimetres converted to pixels through the image resolution. An Accord Haar face detector then
' runs, and the largest qualifying face is chosen and grown to the photo size. Passport crops are
' then pushed inside fixed margins. Any exception is swallowed, and the rectangle is returned as
' it stood at that moment.
Imports System.Drawing
Imports Accord.Vision.Detection
Imports Accord.Vision.Detection.Cascades

Module ModObtenerFotoFaceDetection

    Public Property anchoFoto As Single = 3.39
    Public Property altoFoto As Single = 4.23


    <System.Runtime.ExceptionServices.HandleProcessCorruptedStateExceptions()> _
    Public Function ObtenerRectanguloImagen(ByVal imagen As System.Drawing.Bitmap, ByVal esPasaporte As Boolean) As System.Drawing.Rectangle
        Dim rectangulo As New System.Drawing.Rectangle()

        Dim hres As Single = imagen.HorizontalResolution
        Dim vres As Single = imagen.VerticalResolution


        ' With the default 4.23 × 3.39 at 300 dpi this gives about 499.6 × 400.4 pixels, stored in
        ' the integer Rectangle as 500 × 400.
        Dim alto1 As Double = altoFoto / 2.54 * vres
        Dim ancho1 As Double = anchoFoto / 2.54 * hres

        rectangulo.Width = ancho1
        rectangulo.Height = alto1

        rectangulo.X = 0.11811023622047244 * hres
        rectangulo.Y = imagen.Height - 2.5984251968503935 * vres

        Try
            Dim cascade As New FaceHaarCascade()

            Dim detector As New HaarObjectDetector(cascade, 30)

            detector.SearchMode = ObjectDetectorSearchMode.Default
            detector.ScalingMode = ObjectDetectorScalingMode.SmallerToGreater

            detector.ScalingFactor = 1.5F
            detector.UseParallelProcessing = True
            detector.Suppression = 2

            'Dead Zone: 1/4
            Dim zona_muerta As Single = imagen.Width / 4

            ' used in the search function
            Dim rectangulos As Rectangle() = Nothing

            ' Let's find a face in this image:
            rectangulos = detector.ProcessFrame(imagen)
            If (rectangulos IsNot Nothing) AndAlso (rectangulos.Length > 0) Then
                ' Zero area makes the first qualifying face win; if no passport face qualifies,
                ' the box stays at the origin and is expanded from there.
                rectangulo = New Rectangle()
                rectangulo.Height = 0
                rectangulo.Width = 0
                For Each face As Rectangle In rectangulos
                    If ((esPasaporte = True) AndAlso (face.X < zona_muerta) AndAlso (face.Y > 0.33464566929133854 * vres) AndAlso ((imagen.Height - face.Bottom) > 0.6653543307086613 * vres) AndAlso ((face.Height * face.Width) > (rectangulo.Height * rectangulo.Width))) Then
                        rectangulo = face
                    ElseIf ((esPasaporte = False) AndAlso ((face.Height * face.Width) > (rectangulo.Height * rectangulo.Width))) Then
                        rectangulo = face
                    End If
                Next
                ' The extra height is split two thirds above the face and one third below, while
                ' the width is centred. For example, a 200-pixel face in a 500-pixel photo moves
                ' up 200 and leaves 100 below.
                Dim difAlto As Single = alto1 - rectangulo.Height
                Dim difY As Single = (2 / 3) * difAlto
                rectangulo.Height = alto1
                rectangulo.Y = rectangulo.Y - difY

                Dim dif_ancho As Single = ancho1 - rectangulo.Width
                rectangulo.Width = ancho1
                rectangulo.X = rectangulo.X - (dif_ancho / 2)

                If esPasaporte Then
                    If ((imagen.Height - rectangulo.Bottom) > 1 * 1.4960629921259843 * vres) Then
                        rectangulo.Y = 0.33464566929133854 * vres
                        rectangulo.Height = rectangulo.Height - 0.23622047244094488 * vres
                    Else
                        If rectangulo.Y < 0.7677165354330708 * vres Then
                            rectangulo.Y = 0.7677165354330708 * vres
                        End If
                    End If
                    If rectangulo.X < 0.11811023622047244 * hres Then
                        rectangulo.X = 0.11811023622047244 * hres
                    End If
                End If

            End If

        Catch ex As Exception

        End Try
        Return rectangulo
    End Function
End Module
