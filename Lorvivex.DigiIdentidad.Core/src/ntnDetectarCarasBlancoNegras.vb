' Decides whether a scanned page side is blank by converting a clone of the image to black and
' white and measuring what share of it is white, or black, against a percentage threshold.
' Detectar_CaraVacia works on the clone, so the caller's image is never modified.
' DetectarImagenesVacias is a preset call with a 97 percent threshold, trimmed borders and OCR
' confirmation. Both use the shared oGdPictureImaging instance, and its region of interest is
' reset before and after measuring.
Imports System.Drawing

Friend Class ntnDetectarCarasBlancoNegras
    Public Property _ImageId As Integer


    Private Property imageidClon As Integer

    ''' <summary>
    ''' Returns False when _ImageId is not positive or cloning fails. Images that are not bitonal
    ''' are converted to 1 bpp with threshold 125. The clone is released on every path that created
    ''' it, including the exception path.
    ''' </summary>
    Public Function Detectar_CaraVacia(Optional ByVal IntPorcentajeVacio As Integer = 99, _
                                        Optional ByVal QuitarBordes As Boolean = False, _
                                        Optional ByVal ConfirmarPorOCr As Boolean = False) As Boolean
        Dim bEsCaraVacia As Boolean = False
        Dim bEsBitonal As Boolean = False
        Try
            If Not IsNothing(_ImageId) And _ImageId > 0 Then
                imageidClon = oGdPictureImaging.CreateClonedGdPictureImage(_ImageId)
                If oGdPictureImaging.GetStat() <> GdPicture9.GdPictureStatus.OK Then
                    oGdPictureImaging.ReleaseGdPictureImage(imageidClon)

                    Return bEsCaraVacia
                End If

                oGdPictureImaging.ResetROI()

                If Not oGdPictureImaging.IsBitonal(imageidClon) Then
                    oGdPictureImaging.ConvertTo1Bpp(imageidClon, 125)
                Else
                    bEsBitonal = True
                End If

                If QuitarBordes Then
                    oGdPictureImaging.SetROI(10, 20, oGdPictureImaging.GetWidth(imageidClon) - 10, oGdPictureImaging.GetHeight(imageidClon) - 40)
                End If
                Dim lWCount As Integer = oGdPictureImaging.CountColor(imageidClon, Color.White)
                Dim lExtract As Integer = oGdPictureImaging.GetHeight(imageidClon) * oGdPictureImaging.GetWidth(imageidClon)
                ' The denominator leaves out the trimmed margins. A 1000 by 1400 image gives 990
                ' times 1360, which is 1,346,400 pixels, so 1,320,000 white pixels is about 98
                ' percent and passes a threshold of 97.
                If QuitarBordes Then
                    lExtract = (oGdPictureImaging.GetHeight(imageidClon) - 40) * (oGdPictureImaging.GetWidth(imageidClon) - 10)
                End If
                If CType(lWCount * 100 / lExtract, Single) > IntPorcentajeVacio Then
                    bEsCaraVacia = True
                End If

                ' A page that is almost entirely black also counts as empty. When the source was
                ' already bitonal, the black threshold drops to 94 whatever value was passed in.
                If bEsCaraVacia = False Then
                    Dim BFraction As Single = CType((CInt(oGdPictureImaging.CountColor(imageidClon, Color.Black)) * 100) / lExtract, Single)
                    If bEsBitonal = True Then
                        IntPorcentajeVacio = 94
                    End If

                    If BFraction > IntPorcentajeVacio Then
                        bEsCaraVacia = True
                    End If
                End If

                If ConfirmarPorOCr Then
                    ' OCR is consulted only for pages already judged empty, and the clone and the
                    ' flag are passed to OCrDetectar_CaraBlanco.
                    If bEsCaraVacia Then
                        Dim poOCr As New DetectarSiAnversoReversoCara
                        Call poOCr.OCrDetectar_CaraBlanco(imageidClon, bEsCaraVacia)

                    End If
                End If


                oGdPictureImaging.ResetROI()

                oGdPictureImaging.ReleaseGdPictureImage(imageidClon)
            End If

            Return bEsCaraVacia


        Catch ex As Exception
            oGdPictureImaging.ResetROI()
            oGdPictureImaging.ReleaseGdPictureImage(imageidClon)

        End Try

        Return bEsCaraVacia

    End Function
    Public Function DetectarImagenesVacias() As Boolean
        Dim ImageId_VerificarBlancoNegro As Integer
        Dim bEsCaraVacia As Boolean = False

        Try
            ' A non-positive id returns False without touching the imaging instance.
            If IsNothing(_ImageId) OrElse _ImageId <= 0 Then
                Return False
            End If

            bEsCaraVacia = Me.Detectar_CaraVacia(97, True, True)
            Return bEsCaraVacia
        Catch ex As Exception
            oGdPictureImaging.ReleaseGdPictureImage(ImageId_VerificarBlancoNegro)
        End Try
        Return bEsCaraVacia
    End Function


End Class
