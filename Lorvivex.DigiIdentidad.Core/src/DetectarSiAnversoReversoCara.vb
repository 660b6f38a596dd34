' Uses OCR to decide whether a scanned identity-card side is the front or the back, and whether a
' side is blank. OCrDetectar_EsCaraB clones the image, limits OCR to its lower band and binarizes
' it, then classifies the side from the recognized text. It also records in the Espannol and
' TipoDocEspannol properties whether the text looks Spanish and which document type it suggests,
' so callers should read those properties after that call. OCrDetectar_CaraBlanco reads the whole
' image instead. Both methods set OCR confidence thresholds from the global
' glImagenA_DPIOriginales and share the oGdPictureImaging ROI, which they reset around each OCR
' pass.
Option Strict Off
Option Explicit On
Imports GdPicture9


Class DetectarSiAnversoReversoCara

    ''' <summary>
    ''' Set to False and then recomputed on every OCR pass of OCrDetectar_EsCaraB that reaches the
    ''' text checks.
    ''' </summary>
    Private _EsEspannol As Boolean
    ''' <summary>
    ''' Not reset when the text is not Spanish, so it can keep the value from an earlier call.
    ''' </summary>
    Private _TipoDocEspannol As ntnTipoDocumento

    Property Espannol() As Boolean
        Get
            Return _EsEspannol

        End Get
        Set(value As Boolean)
            _EsEspannol = value
        End Set
    End Property
    Property TipoDocEspannol() As ntnTipoDocumento
        Get
            Return _TipoDocEspannol
        End Get
        Set(value As ntnTipoDocumento)
            _TipoDocEspannol = value
        End Set
    End Property

    Function OCrDetectar_EsCaraB(ByVal ImageIDCaraB As Integer, ByRef bEsCaraA As Boolean) As Resultado
        Dim objResultado As New Resultado
        objResultado.Codigo = EResultado.Correcto
        Dim Results1 As String = ""
        Dim Top1 As Integer
        Dim Left1 As Integer
        Dim Width1 As Integer
        Dim Height1 As Integer

        Dim MinConfidence1 As Integer = 18
        Dim MinConfidence As Integer = 55

        ' A non-positive image id skips all work, so the method returns Correcto with bEsCaraA
        ' still False.
        bEsCaraA = False
        If Not IsNothing(ImageIDCaraB) And ImageIDCaraB > 0 Then

            ' The clone takes the contrast and black-and-white changes, so the caller's image is
            ' not modified.
            Dim ImageIDAux2 As Integer = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraB)
            If oGdPictureImaging.GetStat() <> GdPictureStatus.OK Then
                objResultado.Codigo = EResultado.ErrorImagen
                Return objResultado
            End If
            oGdPictureImaging.ResetROI()
            Top1 = oGdPictureImaging.GetHeight(ImageIDAux2)
            ' Example: a height of 1000 gives Int(400), so Top1 is 600 and Height1 is
            ' 1000-600-5=395. The ROI is the bottom 40% of the image, less a 5 px margin.
            Top1 = Top1 - Int(Top1 / 2.5)
            Height1 = (oGdPictureImaging.GetHeight(ImageIDAux2)) - Top1 - 5
            Left1 = 5
            Width1 = (oGdPictureImaging.GetWidth(ImageIDAux2) - 7)

            ' The ROI belongs to the imaging object, not the image, which is why it is reset
            ' before and after OCR.
            oGdPictureImaging.SetROI(Left1, Top1, Width1, Height1)

            oGdPictureImaging.SetContrast(ImageIDAux2, 40)
            oGdPictureImaging.FxBlackNWhite(ImageIDAux2, BitonalReduction.HardBorders)

            Dim lsTexto(0) As String
            Results1 = ""


            ' Lower DPI relaxes the thresholds. For example, 250 DPI gives 12/55. The mobile
            ' branch is reached only at 300 DPI or more, where it gives 12/55 instead of 14/45.
            If glImagenA_DPIOriginales < 100 Then
                MinConfidence1 = 0
                MinConfidence = 0
            ElseIf glImagenA_DPIOriginales < 200 Then
                MinConfidence1 = 10
                MinConfidence = 0
            ElseIf glImagenA_DPIOriginales < 300 Then
                MinConfidence1 = 12
                MinConfidence = 55
            ElseIf glProcesarArchivosdeMovil Then
                MinConfidence1 = 12
                MinConfidence = 55
            Else
                MinConfidence1 = 14
                MinConfidence = 45
            End If

            ' OCRDoc fills Results1 by reference. Its returned Resultado replaces the Correcto
            ' one, so an OCR error reaches the caller.
            objResultado = OCRDoc(ImageIDAux2, Results1, 2, MinConfidence1, MinConfidence, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿")
            oGdPictureImaging.ResetROI()
            oGdPictureImaging.ReleaseGdPictureImage(ImageIDAux2)

            _EsEspannol = False
            If Not String.IsNullOrEmpty(Results1) Then
                ' Non-empty text means a front side unless EsCaraBPorTenerICAO accepts it.
                bEsCaraA = Not EsCaraBPorTenerICAO(Results1)

                ' "ESP" is searched in the first five characters or in characters 40 to 54. The
                ' length guards keep each Substring in range.
                If Results1.Length > 5 AndAlso Results1.Substring(0, 5).Contains("ESP") Then
                    _EsEspannol = True
                ElseIf Results1.Length > 60 AndAlso Results1.Substring(40, 15).Contains("ESP") Then
                    _EsEspannol = True
                End If
                If _EsEspannol Then
                    ' eDNI30 is the default. It is refined by the character at index 1 (X or R) or
                    ' at index 5 (A), and each index is within the lengths already checked.
                    _TipoDocEspannol = ntnTipoDocumento.eDNI30

                    If Results1.Substring(1, 1) = "X" Then
                        _TipoDocEspannol = ntnTipoDocumento.NIE
                    ElseIf Results1.Substring(1, 1) = "R" Then
                        _TipoDocEspannol = ntnTipoDocumento.PermisoResidencia
                    ElseIf Results1.Substring(5, 1) = "A" Then
                        _TipoDocEspannol = ntnTipoDocumento.eDNI
                    End If
                End If
            Else
                ' With no text, desktop scans count as a front side, while mobile files follow
                ' glProcesarUnaSolaCaraAnverso.
                If Not glProcesarArchivosdeMovil Then
                    bEsCaraA = True
                Else
                    bEsCaraA = glProcesarUnaSolaCaraAnverso

                End If
            End If
        End If

        Return objResultado

    End Function

    Function OCrDetectar_CaraBlanco(ByVal ImageIDCaraB As Integer, ByRef bEsCaraBlanca As Boolean) As Resultado
        Dim objResultado As New Resultado
        objResultado.Codigo = EResultado.Correcto
        Dim Results1 As String = ""
        Dim ImageId As Integer
        Dim MinConfidence1 As Integer = 14
        Dim MinConfidence As Integer = 55

        bEsCaraBlanca = False
        Dim bEsBitonal As Boolean = False
        Try
            If Not IsNothing(ImageIDCaraB) And ImageIDCaraB > 0 Then
                Dim lsTexto(0) As String
                Results1 = ""

                ' Same DPI table as OCrDetectar_EsCaraB, but without the mobile-file case.
                If glImagenA_DPIOriginales < 100 Then
                    MinConfidence1 = 0
                    MinConfidence = 0
                ElseIf glImagenA_DPIOriginales < 200 Then
                    MinConfidence1 = 10
                    MinConfidence = 0
                ElseIf glImagenA_DPIOriginales < 300 Then
                    MinConfidence1 = 12
                    MinConfidence = 55
                Else
                    MinConfidence1 = 14
                    MinConfidence = 45
                End If

                ' Bitonal images are passed to OCR as they are, without cloning, so they are not
                ' released afterward.
                If oGdPictureImaging.IsBitonal(ImageIDCaraB) Then
                    ImageId = ImageIDCaraB
                    oGdPictureImaging.ResetROI()
                    bEsBitonal = True

                Else

                    ImageId = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraB)
                    If oGdPictureImaging.GetStat() <> GdPictureStatus.OK Then
                        objResultado.Codigo = EResultado.ErrorImagen
                        Return objResultado
                    End If

                    oGdPictureImaging.ResetROI()
                    ' Contrast is raised only by 10 here, and no ROI is set, so the whole image is
                    ' read.
                    oGdPictureImaging.SetContrast(ImageId, 10)
                    oGdPictureImaging.FxBlackNWhite(ImageId, BitonalReduction.HardBorders)

                End If

                objResultado = OCRDoc(ImageId, Results1, 2, MinConfidence1, MinConfidence, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿")
                oGdPictureImaging.ResetROI()

                If Not bEsBitonal Then
                    oGdPictureImaging.ReleaseGdPictureImage(ImageId)
                End If


                ' A side counts as blank when OCR returns nothing or when three or fewer
                ' characters remain after QUITARCARACTERESNOVALIDOSNOMBREFILES.
                If String.IsNullOrEmpty(Results1) OrElse QUITARCARACTERESNOVALIDOSNOMBREFILES(Results1).Length <= 3 Then
                    bEsCaraBlanca = True
                End If
            End If 'Fin de if not image id <>0
        Catch ex As Exception
            ' On an exception, bEsCaraBlanca stays False and the message is passed back through
            ' Resultado.
            objResultado.Codigo = EResultado.General
            objResultado.Texto = ex.Message
        End Try

        Return objResultado

    End Function

End Class
