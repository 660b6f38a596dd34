''' <summary>
''' Reads identity-card data by cropping regions of GdPicture images, running OCR on filtered clones
''' and merging the parsed fields into one ntnDocumentoIdentidad passed ByRef. ObtenereDniTarjeta30
''' sends each image either to the back-side reader or to ObtenereDniTarjerta30CaraA. That function
''' reads the upper data block and a lower number strip, then falls back to numbered filter passes
''' whose results are merged only when the Decidir helpers prefer them. Nine-character support
''' numbers found along the way are shared through a Collection and later voted on character by
''' character. The font limits set in ObtenereDniTarjerta30CaraA are kept in module fields and
''' reused by the retry passes, so that function must run first.
''' </summary>
Module ModOCReDNI30

    ''' <summary>
    ''' Default OCR font limits. ObtenereDniTarjerta30CaraA overwrites both from TamannosFuenteOCR
    ''' on every call, and ObtenereDniTarjerta30CaraAOtrasPasadas reads them without setting them. A
    ''' retry pass therefore uses whatever values the most recent front-side read left here.
    ''' </summary>
    Dim intMinAnchoFuenteOCR As Integer = 18
    Dim intMaxAltoFuenteOCR As Integer = 36
    ''' <summary>
    ''' Counts how many times the front-side reader had to fall back to the multi-pass retry on the
    ''' data block. It is incremented once per fallback and is not reset anywhere in this module.
    ''' </summary>
    Public vcopntadordoblespasadas As Integer = 0

    ''' <summary>
    ''' Reads the front side in up to four stages. First, one filtered OCR of the upper data block
    ''' and of the bottom number strip. Second, if the parsed personal data fails validation, filter
    ''' passes 2–6 on a tighter crop. Third, if the number is missing or fails ComprobarNumDoc, up
    ''' to ten filter passes on a fresh number strip. Fourth, support-number voting when that option
    ''' is on. Every stage writes into ResDocIdentidad. Failed retry chains are forced back to
    ''' Correcto, so only ImagenVolteada, an exception, or the last OCR or parse result reaches the
    ''' caller.
    ''' </summary>
    Public Function ObtenereDniTarjerta30CaraA(ByRef ResDocIdentidad As ntnDocumentoIdentidad, ByVal ImageIDCaraA As Integer) As Resultado

        Dim objResultado As New Resultado
        objResultado.Codigo = EResultado.Correcto

        Dim Texto As String = ""

        ' Works on a clone so the brightness, contrast and binarisation applied here never touch
        ' ImageIDCaraA. The later crops for the retry passes and the support number are cut from
        ' that original, unfiltered image.
        Dim imagedDniA As Integer = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)
        Dim imagedDniANumDNI As Integer
        Dim colNumSoporteDatos As New Collection
        Try

            ' A nonzero status only records ErrorImagen. Processing continues, and the OCRDoc call
            ' further down replaces objResultado.
            If oGdPictureImaging.GetStat() Then
                objResultado.Codigo = EResultado.ErrorImagen
            End If

            ' The imaging object is shared by every function here, so any ROI left by an earlier
            ' crop is cleared before the new one is set.
            oGdPictureImaging.ResetROI()

            ' Images flagged as coming from a phone are darkened by 20 before the contrast
            ' stretch. Other images only get the stretch.
            If (glProcesarArchivosdeMovil) Then
                oGdPictureImaging.SetBrightness(imagedDniA, -20)
                oGdPictureImaging.FxStretchContrast(imagedDniA)
            Else
                oGdPictureImaging.FxStretchContrast(imagedDniA)
            End If


            oGdPictureImaging.FxBlackNWhite(imagedDniA)


            Dim Tamannos As New TamannosFuenteOCR

            ' Loads the eDNI font-size limits, which are then copied into the module fields so the
            ' retry passes use the same limits.
            Tamannos.ObtenerTamannoFuenteOCR(ntnTipoDocumento.eDNI, False)

            intMinAnchoFuenteOCR = Tamannos.intMinAnchoFuenteOCR
            intMaxAltoFuenteOCR = Tamannos.intMaxAltoFuenteOCR

            Dim recorteX As Integer
            Dim recorteY As Integer
            Dim recorteAncho As Integer
            Dim recorteAlto As Integer

            'Parte superior
            recorteX = Int(oGdPictureImaging.GetWidth(imagedDniA) / 4.3)
            ' The upper crop skips the left part of the card, width/4.3. Example at 1000×640:
            ' recorteX = Int(232.56) = 232 and recorteY = 64, giving ROI (232, 64, 1000−348 = 652,
            ' 640−96 = 544). The single named client assembly instead uses a fixed 55-pixel top
            ' offset and keeps the full remaining width.
            If (My.Application.Info.AssemblyName = "Lorvivex.DigiIdentidad.BRANOLIO.Cliente") Then
                oGdPictureImaging.SetROI(recorteX, 55, oGdPictureImaging.GetWidth(imagedDniA) - recorteX, oGdPictureImaging.GetHeight(imagedDniA) - 55)
            Else
                recorteY = Int(oGdPictureImaging.GetHeight(imagedDniA) / 10)
                oGdPictureImaging.SetROI(recorteX, recorteY, oGdPictureImaging.GetWidth(imagedDniA) - recorteX * 1.5, oGdPictureImaging.GetHeight(imagedDniA) - recorteY * 1.5)
            End If

            ' Texto receives the recognised text. The character set allows letters, digits and a
            ' few symbols, and OCRDoc's return value replaces objResultado.
            objResultado = OCRDoc(imagedDniA, Texto, 2, intMinAnchoFuenteOCR, intMaxAltoFuenteOCR, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿")

            oGdPictureImaging.ResetROI()


            ' In single-side mode, "}}" in the upper text is treated as the sign of an upside-down
            ' card. The clone is released here because this early Return skips the releases at the
            ' end of the function. The caller passes ImagenVolteada straight on.
            If (ProcesarUnaSolaCara) Then
                If (Texto.Contains("}}")) Then

                    objResultado.Codigo = EResultado.ImagenVolteada

                    oGdPictureImaging.ReleaseGdPictureImage(imagedDniA)

                    Return objResultado
                End If

            End If


            Dim LineasDatosPersonal() As String = Texto.Split(vbCrLf)


            ' The front-side-specific cleaner is used here. The fallback read below uses the
            ' generic LimpiarArrayOCR instead.
            LineasDatosPersonal = LimpiarArrayOCReDniCaraA(LineasDatosPersonal)



            ' The number strip is cut from the bottom-left corner. At 200 DPI it is a fixed 110
            ' pixels high and half the width. Otherwise it is height/4.8 high, or height/4 when
            ' the height is 608 or less, and width/2.5 wide. Example at 1000×640: recorteY =
            ' Int(133.33) = 133 and recorteX = 400, giving ROI (8, 507, 400, 132).
            If (glImagenA_DPIOriginales = 200) Then

                recorteY = 110
                recorteX = Int(oGdPictureImaging.GetWidth(imagedDniA) / 2) - 1


                oGdPictureImaging.SetROI(6, oGdPictureImaging.GetHeight(imagedDniA) - recorteY, recorteX, recorteY - 1)

                ' Only the 200 DPI branch passes the OCRText context. Both branches use 22 as the
                ' font argument and leave the next optional argument out.
                objResultado = OCRDoc(imagedDniA, Texto, 2, 22, , "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿", GdPicture9.OCRContext.OCRText)

            Else

                recorteY = Int(oGdPictureImaging.GetHeight(imagedDniA) / 4.8)
                If oGdPictureImaging.GetHeight(imagedDniA) <= 608 Then
                    recorteY = Int(oGdPictureImaging.GetHeight(imagedDniA) / 4)
                End If

                recorteX = Int(oGdPictureImaging.GetWidth(imagedDniA) / 2.5)
                oGdPictureImaging.SetROI(8, oGdPictureImaging.GetHeight(imagedDniA) - recorteY, recorteX, recorteY - 1)

                objResultado = OCRDoc(imagedDniA, Texto, 2, 22, , "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿")

            End If

            oGdPictureImaging.ResetROI()

            ' These lines are parsed for the document number only after the personal-data stage,
            ' using the same ObtenerDatos instance.
            Dim LineasNumDNI() As String = Texto.Split(vbCrLf)

            ' The filtered clone is released before the fallback block, which builds its own fresh
            ' clone when needed.
            oGdPictureImaging.ReleaseGdPictureImage(imagedDniA)

            ' Fewer than four cleaned lines counts as a failed read of the data block. The block
            ' is read again from a new clone with brightness −10, contrast 40 and the full width,
            ' starting only at the top offset.
            If (LineasDatosPersonal Is Nothing OrElse LineasDatosPersonal.Length < 4) Then

                imagedDniA = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)

                If oGdPictureImaging.GetStat() Then
                    objResultado.Codigo = EResultado.ErrorImagen
                End If

                oGdPictureImaging.ResetROI()

                oGdPictureImaging.SetBrightness(imagedDniA, -10)
                oGdPictureImaging.SetContrast(imagedDniA, 40)
                oGdPictureImaging.FxBlackNWhite(imagedDniA)

                'Parte superior
                If (My.Application.Info.AssemblyName = "Lorvivex.DigiIdentidad.BRANOLIO.Cliente") Then
                    oGdPictureImaging.SetROI(0, 55, oGdPictureImaging.GetWidth(imagedDniA), oGdPictureImaging.GetHeight(imagedDniA) - 55)
                Else
                    recorteY = Int(oGdPictureImaging.GetHeight(imagedDniA) / 10)
                    oGdPictureImaging.SetROI(0, recorteY, oGdPictureImaging.GetWidth(imagedDniA), oGdPictureImaging.GetHeight(imagedDniA) - recorteY)
                End If

                objResultado = OCRDoc(imagedDniA, Texto, 2, intMinAnchoFuenteOCR, intMaxAltoFuenteOCR, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿")

                oGdPictureImaging.ReleaseGdPictureImage(imagedDniA)

                LineasDatosPersonal = Texto.Split(vbCrLf)


                LineasDatosPersonal = LimpiarArrayOCR(LineasDatosPersonal)


            End If

            ' The parser is built on ResDocIdentidad itself, so every field it finds is written
            ' straight into the caller's document.
            Dim ObtenerDatos As New Class_eDNI30ObtenerDatos(ResDocIdentidad)
            Dim SegundaDecision As Boolean = False

            If Not (LineasDatosPersonal Is Nothing) Then


                ' In single-side mode the first-pass decisions run before the stricter
                ' ValidarDatosConTomaDecisiones. Otherwise only ValidarDatos is checked. Either
                ' failure schedules the retry passes on the data block.
                objResultado = ObtenerDatos.ObtenerDatos_eDniA30(LineasDatosPersonal)


                If (ProcesarUnaSolaCara) Then

                    Dim Tomadesiciones As New ClassDNITomaDecisiones(ResDocIdentidad)

                    objResultado = Tomadesiciones.TomaDecisioneseDNI2030CaraAPrimeraPasada()

                    If (ValidarDatosConTomaDecisiones(ResDocIdentidad) = False) Then

                        SegundaDecision = True

                    End If
                Else

                    If (ValidarDatos(ResDocIdentidad) = False) Then

                        SegundaDecision = True

                    End If
                End If

                ' A support number of exactly nine characters from this first read becomes the
                ' first vote in colNumSoporteDatos. The retry passes add their readings to the
                ' same collection.
                If Not (String.IsNullOrEmpty(ResDocIdentidad.NumeroSoporteCaraA)) Then

                    If (ResDocIdentidad.NumeroSoporteCaraA.Length = 9) Then

                        colNumSoporteDatos.Add(ResDocIdentidad.NumeroSoporteCaraA)

                    End If

                End If
            Else

                SegundaDecision = True

            End If


            ' The retry crop is cut from the original image. The named client uses a fixed
            ' rectangle. Otherwise, at 1000×640: recorteY = Int(142.22) = 142, recorteX =
            ' Int(357.14) = 357, width = Int(1000 − 564.06) = 435 and height = Int(640 − 254.18) =
            ' 385, giving an area (357, 142, 435, 385).
            If (SegundaDecision) Then


                If (My.Application.Info.AssemblyName = "Lorvivex.DigiIdentidad.BRANOLIO.Cliente") Then

                    imagedDniANumDNI = oGdPictureImaging.CreateClonedGdPictureImageArea(ImageIDCaraA, 360, 142, 439, 380)

                Else

                    recorteY = Int(oGdPictureImaging.GetHeight(ImageIDCaraA) / 4.5)
                    If oGdPictureImaging.GetHeight(ImageIDCaraA) <= 608 Then
                        recorteY = Int(oGdPictureImaging.GetHeight(ImageIDCaraA) / 4)
                    End If

                    recorteX = Int(oGdPictureImaging.GetWidth(ImageIDCaraA) / 2.8)
                    Dim recorteWidth As Integer = Int(oGdPictureImaging.GetWidth(ImageIDCaraA) - (recorteX * 1.58))
                    Dim recorteHeitht As Integer = Int(oGdPictureImaging.GetHeight(ImageIDCaraA) - (recorteY * 1.79))

                    imagedDniANumDNI = oGdPictureImaging.CreateClonedGdPictureImageArea(ImageIDCaraA, recorteX, recorteY, recorteWidth, recorteHeitht)

                End If

                vcopntadordoblespasadas += 1

                ' Passes 2 to 6 run in order until one returns Correcto. Each pass merges into
                ' ResDocIdentidad and can add support-number votes. When all five fail, the code
                ' is forced to Correcto so that partial data does not fail the whole read.
                objResultado = ObtenereDniTarjerta30CaraAOtrasPasadas(ResDocIdentidad, imagedDniANumDNI, 2, colNumSoporteDatos)
                If (objResultado.Codigo <> EResultado.Correcto) Then

                    objResultado = ObtenereDniTarjerta30CaraAOtrasPasadas(ResDocIdentidad, imagedDniANumDNI, 3, colNumSoporteDatos)
                    If (objResultado.Codigo <> EResultado.Correcto) Then

                        objResultado = ObtenereDniTarjerta30CaraAOtrasPasadas(ResDocIdentidad, imagedDniANumDNI, 4, colNumSoporteDatos)
                        If (objResultado.Codigo <> EResultado.Correcto) Then

                            objResultado = ObtenereDniTarjerta30CaraAOtrasPasadas(ResDocIdentidad, imagedDniANumDNI, 5, colNumSoporteDatos)
                            If (objResultado.Codigo <> EResultado.Correcto) Then

                                objResultado = ObtenereDniTarjerta30CaraAOtrasPasadas(ResDocIdentidad, imagedDniANumDNI, 6, colNumSoporteDatos)
                                If (objResultado.Codigo <> EResultado.Correcto) Then

                                    objResultado.Codigo = EResultado.Correcto

                                End If
                            End If
                        End If
                    End If
                End If
            End If

            oGdPictureImaging.ReleaseGdPictureImage(imagedDniANumDNI)
            ' The flag is reused for the document-number stage. It is cleared so that the
            ' data-block outcome cannot trigger the number retries.
            SegundaDecision = False
            If Not (LineasNumDNI Is Nothing) Then

                ' The number counts as read only when it is present and ComprobarNumDoc accepts it
                ' as a standard DNI/NIE. Otherwise the number retries run.
                ObtenerDatos.ObtenerDatos_eDniA_Numero(LineasNumDNI)

                If (ResDocIdentidad.NumerDocumentoCaraA IsNot Nothing) Then
                    If (ComprobarNumDoc(ModBasNIF.TipoDNIEnum.eDNI_NIE_Estandar, ResDocIdentidad.NumerDocumentoCaraA) = True) Then

                    Else
                        SegundaDecision = True
                    End If
                Else
                    SegundaDecision = True
                End If
            Else

                SegundaDecision = True

            End If

            If (SegundaDecision) Then


                ' A fresh number strip is cut from the original image with the same geometry as
                ' the first strip. The one difference is that phone images use width/2.1, for
                ' example 476 instead of 400 pixels at a width of 1000.
                If (glImagenA_DPIOriginales = 200) Then

                    recorteY = 110
                    recorteX = Int(oGdPictureImaging.GetWidth(ImageIDCaraA) / 2) - 1

                    imagedDniANumDNI = oGdPictureImaging.CreateClonedGdPictureImageArea(ImageIDCaraA, 6, oGdPictureImaging.GetHeight(ImageIDCaraA) - recorteY, recorteX, recorteY - 1)

                Else

                    recorteY = Int(oGdPictureImaging.GetHeight(ImageIDCaraA) / 4.8)
                    If oGdPictureImaging.GetHeight(ImageIDCaraA) <= 608 Then
                        recorteY = Int(oGdPictureImaging.GetHeight(ImageIDCaraA) / 4)
                    End If

                    If (glProcesarArchivosdeMovil) Then
                        recorteX = Int(oGdPictureImaging.GetWidth(ImageIDCaraA) / 2.1)
                    Else
                        recorteX = Int(oGdPictureImaging.GetWidth(ImageIDCaraA) / 2.5)
                    End If


                    imagedDniANumDNI = oGdPictureImaging.CreateClonedGdPictureImageArea(ImageIDCaraA, 8, oGdPictureImaging.GetHeight(ImageIDCaraA) - recorteY, recorteX, recorteY - 1)

                End If

                ' A pass returns Correcto only when it finds a number that ComprobarNumDoc
                ' accepts. Passes 2 to 7 always run until a success. Passes 8 to 11, which are
                ' slower or deskew the image, run only if NumeroDocumento is still Nothing. A
                ' chain that fails all the way is forced back to Correcto.
                objResultado = ObtenereDniTarjerta30CaraANumDNI(ResDocIdentidad, imagedDniANumDNI, 2)
                If (objResultado.Codigo <> EResultado.Correcto) Then

                    objResultado = ObtenereDniTarjerta30CaraANumDNI(ResDocIdentidad, imagedDniANumDNI, 3)
                    If (objResultado.Codigo <> EResultado.Correcto) Then

                        objResultado = ObtenereDniTarjerta30CaraANumDNI(ResDocIdentidad, imagedDniANumDNI, 4)
                        If (objResultado.Codigo <> EResultado.Correcto) Then

                            objResultado = ObtenereDniTarjerta30CaraANumDNI(ResDocIdentidad, imagedDniANumDNI, 5)
                            If (objResultado.Codigo <> EResultado.Correcto) Then

                                objResultado = ObtenereDniTarjerta30CaraANumDNI(ResDocIdentidad, imagedDniANumDNI, 6)
                                If (objResultado.Codigo <> EResultado.Correcto) Then

                                    objResultado = ObtenereDniTarjerta30CaraANumDNI(ResDocIdentidad, imagedDniANumDNI, 7)
                                    If (objResultado.Codigo <> EResultado.Correcto) AndAlso ResDocIdentidad.NumeroDocumento Is Nothing Then

                                        objResultado = ObtenereDniTarjerta30CaraANumDNI(ResDocIdentidad, imagedDniANumDNI, 8)
                                        If (objResultado.Codigo <> EResultado.Correcto) Then
                                            objResultado = ObtenereDniTarjerta30CaraANumDNI(ResDocIdentidad, imagedDniANumDNI, 9)
                                            If (objResultado.Codigo <> EResultado.Correcto) Then
                                                objResultado = ObtenereDniTarjerta30CaraANumDNI(ResDocIdentidad, imagedDniANumDNI, 10)
                                                If (objResultado.Codigo <> EResultado.Correcto) Then
                                                    objResultado = ObtenereDniTarjerta30CaraANumDNI(ResDocIdentidad, imagedDniANumDNI, 11)
                                                    If (objResultado.Codigo <> EResultado.Correcto) Then
                                                        objResultado.Codigo = EResultado.Correcto
                                                    End If
                                                End If
                                            End If
                                        End If

                                    End If

                                End If
                            End If
                        End If
                    End If
                End If

            End If

            oGdPictureImaging.ReleaseGdPictureImage(imagedDniANumDNI)

            ' Support-number voting runs only when this option is enabled. Its own failure code is
            ' masked so it cannot fail the front-side read.
            If (glObtenerNumeroSoporteconConfianza) Then


                ' Datos del numero de soporte
                objResultado = ObtenereDniTarjerta30CaraANumSoporte(ResDocIdentidad, ImageIDCaraA, colNumSoporteDatos)

                If (objResultado.Codigo <> EResultado.Correcto) Then
                    objResultado.Codigo = EResultado.Correcto
                End If
            End If
        Catch ex As Exception
            ' Any exception becomes General with its message. Execution then falls through to the
            ' releases below.
            objResultado.Codigo = EResultado.General
            objResultado.Texto = ex.Message

        End Try

        oGdPictureImaging.ReleaseGdPictureImage(imagedDniA)
        oGdPictureImaging.ReleaseGdPictureImage(imagedDniANumDNI)

        Return objResultado

    End Function

    ''' <summary>
    ''' Entry point for one or two images. The first image is read as a back side when
    ''' TipoDeDocumentoAnverso says so, and as a front side otherwise. The second image is read only
    ''' when its id is positive, with TipoDeDocumentoReverso choosing the reader. Both readers share
    ''' one ObtenerDatos and one TomaDecisiones bound to ResDocIdentidad.
    ''' </summary>
    Public Function ObtenereDniTarjeta30(ByRef ResDocIdentidad As ntnDocumentoIdentidad, ByVal ImageIDCaraA As Integer, Optional ByVal ImageIDCaraB As Integer = Nothing) As Resultado

        Dim objResultado As New Resultado
        objResultado.Codigo = EResultado.Correcto
        Dim ObtenerDatos As New Obtener_eDNI30_CaraB
        Dim TomaDecisiones As New ClassDNITomaDecisiones(ResDocIdentidad)


        Try

            If (ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.eDNI30CaraB) Then

                ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.eDNI30CaraB

                ObtenerDatos.ResDocIdentidad = ResDocIdentidad
                objResultado = ObtenerDatos.Obtener_Datos_eDni30_CaraB(ImageIDCaraA)

                ' A back side reported upside down is rotated 180 degrees in place, then read
                ' exactly once more with YaVolteado set. There is no further retry.
                If objResultado.Codigo = EResultado.ImagenVolteada Then

                    Dim Girar As New RotarDocumentoidentidad(ResDocIdentidad, True)
                    objResultado = Girar.RotarCara180Grados(imageid:=ImageIDCaraA)

                    ObtenerDatos.YaVolteado = True
                    objResultado = ObtenerDatos.Obtener_Datos_eDni30_CaraB(ImageIDCaraA)

                End If

            Else

                objResultado = ObtenereDniTarjerta30CaraA(ResDocIdentidad, ImageIDCaraA)

                ' A front side reported upside down is returned at once, and the second image is
                ' not read.
                If (objResultado.Codigo = EResultado.ImagenVolteada) Then

                    Return objResultado

                End If

                ' With no usable second image, or in single-side mode, the decisions are made from
                ' the front side alone. NumeroDocumento is then normalised, with Nothing becoming
                ' an empty string and any other value cleaned of odd characters.
                If (ProcesarUnaSolaCara OrElse IsNothing(ImageIDCaraB) OrElse ImageIDCaraB = 0) Then

                    TomaDecisiones.TomaDecisionesSoloAeDNI2030()

                    If ResDocIdentidad.NumeroDocumento Is Nothing Then
                        ResDocIdentidad.NumeroDocumento = String.Empty
                    Else
                        ResDocIdentidad.NumeroDocumento = LimpiarCaracteresRaros(ResDocIdentidad.NumeroDocumento)
                    End If

                End If

            End If

            ' The optional parameter defaults to 0, so only a positive image id reaches the
            ' second-side reading.
            If Not (IsNothing(ImageIDCaraB)) And ImageIDCaraB > 0 Then

                If (ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.eDNI30CaraA) Then

                    ' The second image is itself a front side, so it is read as one, and the
                    ' single-side decisions run again on the merged data.
                    objResultado = ObtenereDniTarjerta30CaraA(ResDocIdentidad, ImageIDCaraB)
                    TomaDecisiones.TomaDecisionesSoloAeDNI2030()


                Else

                    ObtenerDatos.ResDocIdentidad = ResDocIdentidad
                    objResultado = ObtenerDatos.Obtener_Datos_eDni30_CaraB(ImageIDCaraB)

                    If objResultado.Codigo = EResultado.ImagenVolteada Then

                        Dim Girar As New RotarDocumentoidentidad(ResDocIdentidad, False)
                        objResultado = Girar.RotarCara180Grados(imageid:=ImageIDCaraB)

                        ObtenerDatos.YaVolteado = True
                        objResultado = ObtenerDatos.Obtener_Datos_eDni30_CaraB(ImageIDCaraB)

                    End If

                    ' AndAlso binds tighter than OrElse. The repair therefore runs when the expiry
                    ' date is present but not a date, or when the issue date is present but not a
                    ' date.
                    If Not String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) AndAlso Not IsDate(ResDocIdentidad.FechaCaducidad) OrElse Not String.IsNullOrEmpty(ResDocIdentidad.FechaExpedicion) AndAlso Not IsDate(ResDocIdentidad.FechaExpedicion) Then
                        DecidirFechaExpedYCaducidad(ResDocIdentidad)
                    End If

                    If Not String.IsNullOrEmpty(ResDocIdentidad.FechaNacimiento) AndAlso Not IsDate(ResDocIdentidad.FechaNacimiento) Then
                        DecidirEntreFechasNacimiento(ResDocIdentidad)
                    End If

                    ' Runs after both date repairs, so only the dates left after those decisions
                    ' are cleaned.
                    LimpiarFechasNoValidas(ResDocIdentidad)

                End If
            End If

        Catch ex As Exception
            objResultado.Codigo = EResultado.General
            objResultado.Texto = ex.Message

        End Try

        Return objResultado

    End Function
    ''' <summary>
    ''' Runs one retry of the data block. NumPasada picks the filter, 2 to 6, and any other value
    ''' applies none. The OCR uses a narrower character set and the cleaner from the other card
    ''' model. Results are parsed into a scratch pdAux, so a bad pass cannot overwrite good values
    ''' directly; the Decidir helpers decide what to merge. The function returns the parse result
    ''' unless the merged document still fails validation, in which case it returns ErrorOCR so the
    ''' caller tries the next pass.
    ''' </summary>
    Public Function ObtenereDniTarjerta30CaraAOtrasPasadas(ByRef ResDocIdentidad As ntnDocumentoIdentidad, ByVal ImageIDCaraA As Integer, ByVal NumPasada As Integer, ByRef colNumSoporteDatos As Collection) As Resultado

        Dim objResultado As New Resultado
        objResultado.Codigo = EResultado.Correcto

        Dim Texto As String = ""

        Dim imagedDniA As Integer


        Try

            imagedDniA = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)

            ' A nonzero status only records ErrorImagen, and OCRDoc's result replaces it.
            If oGdPictureImaging.GetStat() Then
                objResultado.Codigo = EResultado.ErrorImagen
            End If

            ' Each pass binarises differently. Pass 2 uses light contrast, pass 3 heavy contrast,
            ' pass 4 equalisation plus Sauvola, pass 5 adaptive thresholding with dilation, and
            ' pass 6 darkening plus contrast.
            Select Case NumPasada

                Case 2
                    oGdPictureImaging.SetContrast(imagedDniA, 10)
                    oGdPictureImaging.FxBlackNWhite(imagedDniA)
                Case 3
                    oGdPictureImaging.SetContrast(imagedDniA, 140)
                    oGdPictureImaging.FxBlackNWhite(imagedDniA)
                Case 4
                    oGdPictureImaging.FxEqualizeIntensity(imagedDniA)
                    oGdPictureImaging.SetContrast(imagedDniA, 10)
                    oGdPictureImaging.ConvertTo1BppSauvola(imagedDniA)

                Case 5
                    oGdPictureImaging.SetContrast(imagedDniA, 2)
                    oGdPictureImaging.ConvertTo1BppAT(imagedDniA)
                    oGdPictureImaging.FxBitonalDilate4(imagedDniA)
                Case 6
                    oGdPictureImaging.SetBrightness(imagedDniA, -10)
                    oGdPictureImaging.SetContrast(imagedDniA, 40)
                    oGdPictureImaging.FxBlackNWhite(imagedDniA)
            End Select



            ' The font limits come from the module fields set by the last front-side read.
            objResultado = OCRDoc(imagedDniA, Texto, 2, intMinAnchoFuenteOCR, intMaxAltoFuenteOCR, "ABCDEFGHIJKLMNÑOPQRSTUVWXYZ0123456789-<", GdPicture9.OCRContext.OCRText)

            Dim LineasDatosPersonal() As String = Texto.Split(vbCrLf)

            LineasDatosPersonal = LimpiarArrayOCR_eDNI40CaraA(LineasDatosPersonal)



            If Not (LineasDatosPersonal Is Nothing) Then

                Dim pdAux As New ntnDocumentoIdentidad
                Dim ObtenerDatos As New Class_eDNI30ObtenerDatos(pdAux)

                objResultado = ObtenerDatos.ObtenerDatos_eDniA30(LineasDatosPersonal)

                ' Any nine-character support number this pass finds is added as another vote, even
                ' if the pass fails validation.
                If Not String.IsNullOrEmpty(pdAux.NumeroSoporteCaraA) AndAlso pdAux.NumeroSoporteCaraA.Length = 9 Then

                    colNumSoporteDatos.Add(pdAux.NumeroSoporteCaraA)

                End If


                ' The same switch as the caller picks the merge style. Single-side mode uses the
                ' confidence-based merge and the stricter check. Otherwise empty fields are filled
                ' and ValidarDatos is checked.
                If (ProcesarUnaSolaCara) Then

                    DecidirMejoresCamposDatosEDNI30AConDecisiones(ResDocIdentidad, pdAux)

                    If Not (ValidarDatosConTomaDecisiones(ResDocIdentidad)) Then
                        objResultado.Codigo = EResultado.ErrorOCR
                    End If

                Else
                    DecidirMejoresCamposDatosEDNI30A(ResDocIdentidad, pdAux)

                    If Not (ValidarDatos(ResDocIdentidad)) Then
                        objResultado.Codigo = EResultado.ErrorOCR
                    End If
                End If

            Else
                objResultado.Codigo = EResultado.ErrorOCR
            End If

        Catch ex As Exception
            objResultado.Codigo = EResultado.General
            objResultado.Texto = ex.Message
        End Try

        oGdPictureImaging.ReleaseGdPictureImage(imagedDniA)

        Return objResultado

    End Function

    ''' <summary>
    ''' Runs one retry of the document-number strip with filter pass NumPasada, 2 to 11. If the
    ''' number read is accepted by ComprobarNumDoc, it is stored and the OCR result is returned.
    ''' Otherwise the pass may still improve the stored number, but it always ends with ErrorOCR so
    ''' the caller moves on to the next pass.
    ''' </summary>
    Public Function ObtenereDniTarjerta30CaraANumDNI(ByRef ResDocIdentidad As ntnDocumentoIdentidad, ByVal ImageIDCaraA As Integer, ByVal NumPasada As Integer) As Resultado

        Dim objResultado As New Resultado
        objResultado.Codigo = EResultado.Correcto

        Dim imagedDniA As Integer
        Dim Texto As String = ""


        Try

            imagedDniA = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)

            If oGdPictureImaging.GetStat() Then
                objResultado.Codigo = EResultado.ErrorImagen
            End If


            Select Case NumPasada
                Case 2

                    oGdPictureImaging.SetContrast(imagedDniA, 170)
                    oGdPictureImaging.FxBlackNWhite(imagedDniA)

                Case 3
                    oGdPictureImaging.SetContrast(imagedDniA, 10)
                    oGdPictureImaging.FxBlackNWhite(imagedDniA)
                Case 4
                    oGdPictureImaging.FxBlackNWhite(imagedDniA)
                    ' Pass 4 binarises and then thickens the strokes with a 4-neighbour dilation.
                    oGdPictureImaging.FxBitonalDilate4(imagedDniA) ' FX_D4
                Case 5
                    oGdPictureImaging.ConvertTo1BppSauvola(imagedDniA, 1)
                Case 6
                    oGdPictureImaging.SetContrast(imagedDniA, 180)
                    oGdPictureImaging.ConvertTo1Bpp(imagedDniA, 115)
                    oGdPictureImaging.FxBitonalDilate4(imagedDniA)
                Case 7
                    oGdPictureImaging.SetContrast(imagedDniA, 30)
                    oGdPictureImaging.ConvertTo1BppSauvola(imagedDniA)
                    'Esperamos un poco
                    Dim i As Integer = 1
                    Do While i <= 2500
                        i += 1
                    Loop
                Case 8
                    oGdPictureImaging.SetContrast(imagedDniA, 40)
                    oGdPictureImaging.ConvertTo1BppSauvola(imagedDniA)
                    'Esperamos un poco
                    Dim i As Integer = 1
                    Do While i <= 2500
                        i += 1
                    Loop
                Case 9
                    oGdPictureImaging.SetContrast(imagedDniA, 30)
                    oGdPictureImaging.ConvertTo1BppSauvola(imagedDniA)
                    ' Passes 9 to 11 add deskewing to counter a slightly rotated strip.
                    oGdPictureImaging.AutoDeskew(imagedDniA)
                Case 10
                    oGdPictureImaging.SetContrast(imagedDniA, 40)
                    oGdPictureImaging.ConvertTo1BppSauvola(imagedDniA)
                    oGdPictureImaging.AutoDeskew(imagedDniA)
                Case 11
                    ' For phone images, pass 11 only darkens and deskews, leaving the image in
                    ' grey. Other images get contrast 22 and Sauvola binarisation first.
                    If (glProcesarArchivosdeMovil) Then
                        oGdPictureImaging.SetBrightness(imagedDniA, -20)
                        oGdPictureImaging.AutoDeskew(imagedDniA)
                    Else
                        oGdPictureImaging.SetContrast(imagedDniA, 22)
                        oGdPictureImaging.ConvertTo1BppSauvola(imagedDniA)
                        oGdPictureImaging.AutoDeskew(imagedDniA)
                    End If

            End Select

            Texto = ""

            ' The 200 DPI strip is read with font argument 22 and the OCRText context. Other
            ' resolutions use 24 without a context.
            If (glImagenA_DPIOriginales = 200) Then

                objResultado = OCRDoc(imagedDniA, Texto, 2, 22, , "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿", GdPicture9.OCRContext.OCRText)
            Else
                objResultado = OCRDoc(imagedDniA, Texto, 2, 24, , "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿")
            End If

            oGdPictureImaging.ReleaseGdPictureImage(imagedDniA)

            Dim LineasDatosPersonal() As String = Texto.Split(vbCrLf)

            LineasDatosPersonal = LimpiarArrayOCR(LineasDatosPersonal)

            If Not (LineasDatosPersonal Is Nothing) Then

                Dim pdAux As New ntnDocumentoIdentidad
                Dim ObtenerDatos As New Class_eDNI30ObtenerDatos(pdAux)

                ObtenerDatos.ObtenerDatos_eDniA_Numero(LineasDatosPersonal)

                ' A valid number is stored, and Exit Try skips the ErrorOCR assignment, so
                ' OCRDoc's result is returned and the caller's chain stops.
                If pdAux.NumerDocumentoCaraA IsNot Nothing Then

                    If ComprobarNumDoc(ModBasNIF.TipoDNIEnum.eDNI_NIE_Estandar, pdAux.NumerDocumentoCaraA) = True Then

                        ResDocIdentidad.NumerDocumentoCaraA = pdAux.NumerDocumentoCaraA

                        Exit Try
                    End If
                End If

                ' An invalid nine-character read replaces a shorter stored number. For example, a
                ' stored seven-character read gives way to a nine-character one.
                If Not (pdAux.NumerDocumentoCaraA Is Nothing) AndAlso Not (ResDocIdentidad.NumerDocumentoCaraA Is Nothing) _
                    AndAlso (pdAux.NumerDocumentoCaraA.Length > ResDocIdentidad.NumerDocumentoCaraA.Length) AndAlso (pdAux.NumerDocumentoCaraA.Length = 9) Then
                    ResDocIdentidad.NumerDocumentoCaraA = pdAux.NumerDocumentoCaraA
                ElseIf Not (pdAux.NumerDocumentoCaraA Is Nothing) AndAlso (pdAux.NumerDocumentoCaraA.Length = 9) Then
                    ' The first eight characters are coerced to digits and the ninth to a letter,
                    ' and the result is checked again. If it is still invalid, it is stored only
                    ' when no number is stored yet or when the stored one contains characters that
                    ' LimpiarCaracteresRaros would remove.
                    Dim DNIArreglado = ArreglarPosibleNumero(pdAux.NumerDocumentoCaraA.Substring(0, 8)) & ArreglarPosibleLetras(pdAux.NumerDocumentoCaraA.Substring(8, 1))
                    If ComprobarNumDoc(ModBasNIF.TipoDNIEnum.eDNI_NIE_Estandar, DNIArreglado) = True Then
                        ResDocIdentidad.NumerDocumentoCaraA = DNIArreglado
                    Else
                        If (ResDocIdentidad.NumerDocumentoCaraA Is Nothing) Then
                            ResDocIdentidad.NumerDocumentoCaraA = DNIArreglado
                        Else
                            If (ResDocIdentidad.NumerDocumentoCaraA <> LimpiarCaracteresRaros(ResDocIdentidad.NumerDocumentoCaraA)) Then
                                ResDocIdentidad.NumerDocumentoCaraA = DNIArreglado
                            End If
                        End If
                    End If

                ElseIf (ResDocIdentidad.NumerDocumentoCaraA Is Nothing AndAlso Not pdAux.NumerDocumentoCaraA Is Nothing) Then
                    ResDocIdentidad.NumerDocumentoCaraA = pdAux.NumerDocumentoCaraA
                End If

                objResultado.Codigo = EResultado.ErrorOCR
            Else

                objResultado.Codigo = EResultado.ErrorOCR

            End If

        Catch ex As Exception
            objResultado.Codigo = EResultado.General
            objResultado.Texto = ex.Message
        End Try

        oGdPictureImaging.ReleaseGdPictureImage(imagedDniA)

        Return objResultado


    End Function

    ''' <summary>
    ''' Returns True only when all six fields are non-empty: expiry date, front-side birth date,
    ''' sex, and the Bis values of the given name and both surnames. No content is checked.
    ''' </summary>
    Public Function ValidarDatos(ByVal pResdocIdentidad As ntnDocumentoIdentidad) As Boolean

        Dim Resultado As Boolean = True

        If (String.IsNullOrEmpty(pResdocIdentidad.FechaCaducidad)) Then
            Return False
        End If

        If (String.IsNullOrEmpty(pResdocIdentidad.FechaNacimientoCaraA)) Then
            Return False
        End If

        If (String.IsNullOrEmpty(pResdocIdentidad.SexoCaraB)) Then
            Return False
        End If


        If (String.IsNullOrEmpty(pResdocIdentidad.NombrePropioBis)) Then
            Return False
        End If

        If (String.IsNullOrEmpty(pResdocIdentidad.NombreApellidoSegundoBis)) Then
            Return False
        End If

        If (String.IsNullOrEmpty(pResdocIdentidad.NombreApellidoPrimeroBis)) Then
            Return False
        End If

        Return Resultado

    End Function

    ''' <summary>
    ''' Merge without confidences. Empty surname, date and sex fields are filled from the second
    ''' read, and filled fields are kept. The given name can also be replaced when the current one
    ''' differs and is not in the name dictionary, and the candidate is letters only. The
    ''' name-confidence routine then runs on both reads. On equal confidence the candidate wins if
    ''' it is at least as long, and otherwise the higher confidence wins. For example, at 50 and 50
    ''' a five-letter candidate replaces a four-letter name.
    ''' </summary>
    Public Sub DecidirMejoresCamposDatosEDNI30A(ByRef ResDocIdentidad As ntnDocumentoIdentidad, ByVal SegundoDocIdentidad As ntnDocumentoIdentidad)


        If (String.IsNullOrEmpty(ResDocIdentidad.NombrePropioBis) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.NombrePropioBis)) Then

            ResDocIdentidad.NombrePropioBis = SegundoDocIdentidad.NombrePropioBis

        ElseIf (ResDocIdentidad.NombrePropioBis <> SegundoDocIdentidad.NombrePropioBis) _
            AndAlso Not Diccionarios.NombresPropios.ExisteClave(ResDocIdentidad.NombrePropioBis) _
            AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.NombrePropioBis) _
            AndAlso EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.NombrePropioBis) Then

            Dim TomadDecision1 As New NombresPropios_TomaDecisiones(ResDocIdentidad)
            TomadDecision1.AsignarConfianza_NombrePropioBis()

            Dim TomadDecision2 As New NombresPropios_TomaDecisiones(SegundoDocIdentidad)
            TomadDecision2.AsignarConfianza_NombrePropioBis()

            If ResDocIdentidad.NombrePropioConfianza = SegundoDocIdentidad.NombrePropioConfianza Then

                If ResDocIdentidad.NombrePropioBis.Length <= SegundoDocIdentidad.NombrePropioBis.Length Then
                    ResDocIdentidad.NombrePropioBis = SegundoDocIdentidad.NombrePropioBis
                End If

            ElseIf ResDocIdentidad.NombrePropioConfianza < SegundoDocIdentidad.NombrePropioConfianza Then
                ResDocIdentidad.NombrePropioBis = SegundoDocIdentidad.NombrePropioBis
            End If
            ' The decided name is cleared whenever the Bis value was reconsidered, so later
            ' decisions rebuild it from the Bis value.
            ResDocIdentidad.NombrePropio = ""
        End If


        If (String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimeroBis) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.NombreApellidoPrimeroBis)) Then
            ResDocIdentidad.NombreApellidoPrimeroBis = SegundoDocIdentidad.NombreApellidoPrimeroBis

        End If

        If (String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoSegundoBis) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.NombreApellidoSegundoBis)) Then
            ResDocIdentidad.NombreApellidoSegundoBis = SegundoDocIdentidad.NombreApellidoSegundoBis

        End If

        If (String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaCaducidad)) Then

            ResDocIdentidad.FechaCaducidad = SegundoDocIdentidad.FechaCaducidad

        End If

        If (String.IsNullOrEmpty(ResDocIdentidad.FechaNacimientoCaraA) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaNacimientoCaraA)) Then

            ResDocIdentidad.FechaNacimientoCaraA = SegundoDocIdentidad.FechaNacimientoCaraA

        End If

        If (String.IsNullOrEmpty(ResDocIdentidad.SexoCaraB) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.SexoCaraB)) Then

            ResDocIdentidad.SexoCaraB = SegundoDocIdentidad.SexoCaraB

        End If

    End Sub


    ''' <summary>
    ''' Confidence-based merge of one retry read into the decided document. For each name field, an
    ''' empty value is filled and decided. A value the retry agrees with gains 25, but only while
    ''' below 100. A low-confidence value the retry disagrees with is re-decided from the retry and
    ''' replaced when the retry scores higher. For example, a given name at 75 that is confirmed
    ''' twice goes 75 → 100 and then stays at 100. Dates and sex follow after the names.
    ''' </summary>
    Public Sub DecidirMejoresCamposDatosEDNI30AConDecisiones(ByRef ResDocIdentidad As ntnDocumentoIdentidad, ByVal SegundoDocIdentidad As ntnDocumentoIdentidad)

        Dim tDCI As New ClassDNITomaDecisiones(ResDocIdentidad)
        Dim BandTomadDecision As Boolean = False

        'NOMBRE PROPIO BISS
        If (String.IsNullOrEmpty(ResDocIdentidad.NombrePropioBis) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.NombrePropioBis)) Then

            ResDocIdentidad.NombrePropioBis = SegundoDocIdentidad.NombrePropioBis

            DecidirNombrePropio(ResDocIdentidad)


        ElseIf ResDocIdentidad.NombrePropioConfianza < 100 AndAlso Not String.IsNullOrEmpty(ResDocIdentidad.NombrePropioBis) AndAlso
                   ResDocIdentidad.NombrePropio = SegundoDocIdentidad.NombrePropioBis Then

            ' This is the only branch where agreement raises a confidence. Values already at 100
            ' fall through to the next checks, which require 75 or less.
            ResDocIdentidad.NombrePropioConfianza += 25

        ElseIf ResDocIdentidad.NombrePropioConfianza <= 75 AndAlso ResDocIdentidad.NombrePropio <> SegundoDocIdentidad.NombrePropioBis Then

            If String.IsNullOrEmpty(ResDocIdentidad.NombrePropioBis) OrElse
               (Not String.IsNullOrEmpty(SegundoDocIdentidad.NombrePropioBis) AndAlso EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.NombrePropioBis)) Then

                DecidirNombrePropio(SegundoDocIdentidad)

                If (ResDocIdentidad.NombrePropioConfianza < SegundoDocIdentidad.NombrePropioConfianza) Then
                    ResDocIdentidad.NombrePropioBis = SegundoDocIdentidad.NombrePropio
                    ResDocIdentidad.NombrePropio = SegundoDocIdentidad.NombrePropio
                    ResDocIdentidad.NombrePropioConfianza = SegundoDocIdentidad.NombrePropioConfianza
                End If

                ' The OCR-B variant of the name is cleared after a re-decision so that it does not
                ' feed stale text into later decisions.
                ResDocIdentidad.NombrePropioCaraOCRB = String.Empty

            End If

        End If

        'NOMBRE APELLIDO PRIMER
        If (String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimeroBis) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.NombreApellidoPrimeroBis)) Then

            ResDocIdentidad.NombreApellidoPrimeroBis = SegundoDocIdentidad.NombreApellidoPrimeroBis
            DecidirApellidoPrimero(ResDocIdentidad)

        ElseIf ResDocIdentidad.NombreApellidoPrimeroConfianza < 100 AndAlso Not String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimeroBis) AndAlso
        ResDocIdentidad.NombreApellidoPrimero = SegundoDocIdentidad.NombreApellidoPrimeroBis Then

            ResDocIdentidad.NombreApellidoPrimeroConfianza += 25

        Else
            If (ResDocIdentidad.NombreApellidoPrimeroConfianza < 75 AndAlso _
            ResDocIdentidad.NombreApellidoPrimero <> SegundoDocIdentidad.NombreApellidoPrimeroBis) AndAlso
                (String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimeroBis) OrElse
                    (Not String.IsNullOrEmpty(SegundoDocIdentidad.NombreApellidoPrimeroBis) AndAlso EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.NombreApellidoPrimeroBis))) Then


                ' This catches a retry whose first surname equals the current second surname,
                ' which suggests the surnames were swapped. It acts only when the current
                ' confidence is below 25. That confidence is then zeroed, so a retry decision
                ' scoring zero or more replaces it.
                If ResDocIdentidad.NombreApellidoPrimero <> SegundoDocIdentidad.NombreApellidoPrimeroBis _
                AndAlso SegundoDocIdentidad.NombreApellidoPrimeroBis = ResDocIdentidad.NombreApellidoSegundo _
                Then

                    If (ResDocIdentidad.NombreApellidoPrimeroConfianza < 25) Then
                        ResDocIdentidad.NombreApellidoPrimeroConfianza = 0

                        DecidirApellidoPrimero(SegundoDocIdentidad)

                        If ResDocIdentidad.NombreApellidoPrimeroConfianza <= SegundoDocIdentidad.NombreApellidoPrimeroConfianza Then

                            ResDocIdentidad.NombreApellidoPrimero = SegundoDocIdentidad.NombreApellidoPrimero
                            ResDocIdentidad.NombreApellidoPrimeroBis = SegundoDocIdentidad.NombreApellidoPrimero
                            ResDocIdentidad.NombreApellidoPrimeroConfianza = SegundoDocIdentidad.NombreApellidoPrimeroConfianza

                        End If
                    End If

                Else

                    DecidirApellidoPrimero(SegundoDocIdentidad)
                    If (ResDocIdentidad.NombreApellidoPrimeroConfianza < SegundoDocIdentidad.NombreApellidoPrimeroConfianza) Then

                        ResDocIdentidad.NombreApellidoPrimero = SegundoDocIdentidad.NombreApellidoPrimero
                        ResDocIdentidad.NombreApellidoPrimeroBis = SegundoDocIdentidad.NombreApellidoPrimero
                        ResDocIdentidad.NombreApellidoPrimeroConfianza = SegundoDocIdentidad.NombreApellidoPrimeroConfianza

                    End If

                    ResDocIdentidad.NombreApellidoPrimeroOCRB = String.Empty

                End If

            ElseIf (ResDocIdentidad.NombreApellidoPrimero <> SegundoDocIdentidad.NombreApellidoPrimeroBis _
                AndAlso SegundoDocIdentidad.NombreApellidoPrimeroBis <> ResDocIdentidad.NombreApellidoSegundo _
                AndAlso ResDocIdentidad.NombrePropio <> SegundoDocIdentidad.NombreApellidoSegundoBis) Then

                DecidirApellidoPrimero(SegundoDocIdentidad)

                If (SegundoDocIdentidad.NombreApellidoPrimeroConfianza > 75) Then

                    ResDocIdentidad.NombreApellidoPrimero = SegundoDocIdentidad.NombreApellidoPrimero
                    ResDocIdentidad.NombreApellidoPrimeroBis = SegundoDocIdentidad.NombreApellidoPrimero
                    ResDocIdentidad.NombreApellidoPrimeroConfianza = SegundoDocIdentidad.NombreApellidoPrimeroConfianza

                End If

            End If
        End If

        'NOMBRE APELLIDO SEGUNDO
        If (String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoSegundoBis) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.NombreApellidoSegundoBis)) Then

            ResDocIdentidad.NombreApellidoSegundoBis = SegundoDocIdentidad.NombreApellidoSegundoBis
            DecidirApellidoSegundo(ResDocIdentidad)

        ElseIf ResDocIdentidad.NombreApellidoSegundoConfianza < 100 AndAlso Not String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoSegundoBis) AndAlso
                ResDocIdentidad.NombreApellidoSegundo = SegundoDocIdentidad.NombreApellidoSegundoBis Then

            ResDocIdentidad.NombreApellidoSegundoConfianza += 25

        Else
            If (ResDocIdentidad.NombreApellidoSegundoConfianza < 75 AndAlso _
            ResDocIdentidad.NombreApellidoSegundo <> SegundoDocIdentidad.NombreApellidoSegundoBis) AndAlso
                (String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoSegundoBis) OrElse
                    (Not String.IsNullOrEmpty(SegundoDocIdentidad.NombreApellidoSegundoBis) AndAlso EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.NombreApellidoSegundoBis))) Then

                DecidirApellidoSegundo(SegundoDocIdentidad)
                If (ResDocIdentidad.NombreApellidoSegundoConfianza < SegundoDocIdentidad.NombreApellidoSegundoConfianza) Then

                    ResDocIdentidad.NombreApellidoSegundo = SegundoDocIdentidad.NombreApellidoSegundo
                    ResDocIdentidad.NombreApellidoSegundoBis = SegundoDocIdentidad.NombreApellidoSegundo
                    ResDocIdentidad.NombreApellidoSegundoConfianza = SegundoDocIdentidad.NombreApellidoSegundoConfianza

                End If

                ResDocIdentidad.NombreApellidoSegundoOCRB = String.Empty

            ElseIf (ResDocIdentidad.NombreApellidoSegundo <> SegundoDocIdentidad.NombreApellidoSegundoBis _
                AndAlso ResDocIdentidad.NombreApellidoSegundo = ResDocIdentidad.NombreApellidoPrimeroBis) Then

                ResDocIdentidad.NombreApellidoSegundoConfianza = 0

                DecidirApellidoSegundo(SegundoDocIdentidad)

                If ResDocIdentidad.NombreApellidoSegundoConfianza <= SegundoDocIdentidad.NombreApellidoSegundoConfianza Then

                    ResDocIdentidad.NombreApellidoSegundo = SegundoDocIdentidad.NombreApellidoSegundo
                    ResDocIdentidad.NombreApellidoSegundoBis = SegundoDocIdentidad.NombreApellidoSegundo
                    ResDocIdentidad.NombreApellidoSegundoConfianza = SegundoDocIdentidad.NombreApellidoSegundoConfianza

                End If

            End If

        End If

        'FECHA CADUCIDAD.
        If (ResDocIdentidad.FechaCaducidadConfianza < 75 AndAlso _
                    ResDocIdentidad.FechaCaducidad <> SegundoDocIdentidad.FechaCaducidad) Then

            If String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) OrElse
                (Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaCaducidad) _
                    AndAlso ResDocIdentidad.FechaCaducidad.Replace("/", "") <> SegundoDocIdentidad.FechaCaducidad _
                    AndAlso IsDate(DarFormatoFeccha(SegundoDocIdentidad.FechaCaducidad)) _
                    AndAlso Int(SegundoDocIdentidad.FechaCaducidad.Substring(4, 1)) < 3) Then

                ResDocIdentidad.FechaCaducidad = SegundoDocIdentidad.FechaCaducidad
                DecidirFechaExpedYCaducidad(ResDocIdentidad)

                BandTomadDecision = True

            End If
        End If

        'FECHA NACIMIENTO..........
        If (ResDocIdentidad.FechaNacimientoConfianza < 90 AndAlso _
                ResDocIdentidad.FechaNacimientoCaraA <> SegundoDocIdentidad.FechaNacimientoCaraA) Then

            If String.IsNullOrEmpty(ResDocIdentidad.FechaNacimientoCaraA) OrElse
                (Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaNacimientoCaraA) _
                AndAlso ResDocIdentidad.FechaNacimientoCaraA.Replace("/", "") <> SegundoDocIdentidad.FechaNacimientoCaraA _
                AndAlso IsDate(DarFormatoFeccha(ArreglarPosibleNumero(SegundoDocIdentidad.FechaNacimientoCaraA)))) Then

                ResDocIdentidad.FechaNacimientoOCRB = ArreglarPosibleNumero(SegundoDocIdentidad.FechaNacimientoCaraA)
                DecidirEntreFechasNacimiento(ResDocIdentidad)

                BandTomadDecision = True

                If (ResDocIdentidad.FechaNacimientoOCRB = ResDocIdentidad.FechaNacimiento.Replace("/", "")) Then
                    ResDocIdentidad.FechaNacimientoCaraA = ResDocIdentidad.FechaNacimiento
                End If

                ResDocIdentidad.FechaNacimientoOCRB = String.Empty

            End If
        End If

        ' After either date changed, the issue date is rebuilt from the expiry and birth dates
        ' when both are valid, provided the type is eDNI30 or no issue date exists. Invalid dates
        ' are then cleared.
        If BandTomadDecision = True Then

            If Not String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) AndAlso _
                            IsDate(ResDocIdentidad.FechaCaducidad) AndAlso _
                            Not String.IsNullOrEmpty(ResDocIdentidad.FechaNacimiento) AndAlso _
                            IsDate(ResDocIdentidad.FechaNacimiento) Then

                If ResDocIdentidad.TipoDeDocumento = ntnTipoDocumento.eDNI30 OrElse String.IsNullOrEmpty(ResDocIdentidad.FechaExpedicion) Then
                    ArreglarFechaExpConCaducidadyNacimiento(ResDocIdentidad)
                End If

            End If

            LimpiarFechasNoValidas(ResDocIdentidad)

        End If

        'SEXO.
        If (ResDocIdentidad.SexoConfianza < 90 AndAlso String.IsNullOrEmpty(ResDocIdentidad.SexoCaraB) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.SexoCaraB)) Then


            ResDocIdentidad.SexoCaraB = SegundoDocIdentidad.SexoCaraB
            DecidirSexo(ResDocIdentidad)

        End If

    End Sub

    ''' <summary>
    ''' The stricter check used in single-side mode. It runs ValidarDatos, then requires the decided
    ''' fields to be non-empty, then applies confidence thresholds. The name and surname rules work
    ''' together. For example, a given name at 80 with a second surname at 50 fails because 80 &lt;
    ''' 90 and 50 ≤ 50, while at 80 and 60 both rules pass.
    ''' </summary>
    Public Function ValidarDatosConTomaDecisiones(ByVal pResdocIdentidad As ntnDocumentoIdentidad) As Boolean

        Dim Resultado As Boolean = True

        If Not ValidarDatos(pResdocIdentidad) Then
            Return False
        End If

        If (String.IsNullOrEmpty(pResdocIdentidad.FechaCaducidad)) Then
            Return False
        End If

        If (String.IsNullOrEmpty(pResdocIdentidad.FechaNacimiento)) Then
            Return False
        End If

        If (String.IsNullOrEmpty(pResdocIdentidad.Sexo)) Then
            Return False
        End If

        If (String.IsNullOrEmpty(pResdocIdentidad.NombrePropio)) Then
            Return False
        End If

        If (String.IsNullOrEmpty(pResdocIdentidad.NombreApellidoSegundo)) Then
            Return False
        End If

        If (String.IsNullOrEmpty(pResdocIdentidad.NombreApellidoPrimero)) Then
            Return False
        End If

        If pResdocIdentidad.FechaCaducidadConfianza < 50 Then
            Return False
        End If

        If pResdocIdentidad.FechaNacimientoConfianza < 50 Then
            Return False
        End If

        If (pResdocIdentidad.NombrePropioConfianza <= 75 OrElse (pResdocIdentidad.NombrePropioConfianza < 90 AndAlso pResdocIdentidad.NombreApellidoSegundoConfianza <= 50)) Then
            Return False
        End If

        If (pResdocIdentidad.NombreApellidoSegundoConfianza < 50 OrElse (pResdocIdentidad.NombreApellidoSegundoConfianza <= 75 AndAlso pResdocIdentidad.NombrePropioConfianza <= 50)) Then
            Return False
        End If

        If (pResdocIdentidad.NombreApellidoPrimeroConfianza < 50 OrElse (pResdocIdentidad.NombreApellidoPrimeroConfianza <= 75 AndAlso pResdocIdentidad.NombrePropioConfianza <= 50)) Then
            Return False
        End If

        If pResdocIdentidad.SexoConfianza < 50 Then
            Return False
        End If

        Return Resultado

    End Function


    ''' <summary>
    ''' Builds the support number by voting. It crops the support-number area, OCRs it under up to
    ''' twelve filters, and pools those readings with the ones collected earlier. It then votes the
    ''' three-letter series and six-character block position by position, applies letter corrections
    ''' against readings seen in full, and scores confidence down from 100. The result and its
    ''' confidence are written to ResDocIdentidad, and the OCR outcome is not checked.
    ''' </summary>
    Public Function ObtenereDniTarjerta30CaraANumSoporte(ByRef ResDocIdentidad As ntnDocumentoIdentidad, ByVal ImageIDCaraA As Integer, ByVal NumSoporteDatosCol As Collection) As Resultado

        Dim objResultado As New Resultado
        objResultado.Codigo = EResultado.Correcto

        Dim imagedNumSoporte As Integer
        Dim Texto = ""

        Dim imagedNumSoporteAux As Integer
        Dim LineasNumSoporte() As String

        Try

            'Datos del numero de soporte
            Dim NumSoporteCol As New Collection

            ' Fewer passes run when earlier reads already supplied votes. Three earlier readings
            ' give passes 2–9, and none gives passes 2–13. Pass 13 therefore runs only when no
            ' earlier readings exist, and eleven or more earlier readings skip the loop entirely.
            Dim intNumPasadas As Integer = 12

            If Not (NumSoporteDatosCol Is Nothing) AndAlso NumSoporteDatosCol.Count > 0 Then

                intNumPasadas = intNumPasadas - NumSoporteDatosCol.Count

            Else

                intNumPasadas = 13

            End If


            Dim recorteX As Integer
            Dim recorteY As Integer

            Dim recorteAncho As Integer
            Dim recorteAlto As Integer

            ' In the computed crop, recorteAlto is used as the top edge and recorteY as the
            ' height. At 1000×640: recorteY = Int(107.56) = 107, recorteX = Int(361.01) = 361,
            ' width = Int(1000 − 785.54) = 214 and top = Int(640 − 208.65) = 431, giving an area
            ' (361, 431, 214, 107), close to the named client's fixed rectangle.
            If (My.Application.Info.AssemblyName = "Lorvivex.DigiIdentidad.BRANOLIO.Cliente") Then
                imagedNumSoporte = oGdPictureImaging.CreateClonedGdPictureImageArea(ImageIDCaraA, 360, 426, 215, 106)
            Else

                recorteY = Int(oGdPictureImaging.GetHeight(ImageIDCaraA) / 5.95)
                If oGdPictureImaging.GetHeight(ImageIDCaraA) <= 608 Then
                    recorteY = Int(oGdPictureImaging.GetHeight(ImageIDCaraA) / 5)
                End If

                recorteX = Int(oGdPictureImaging.GetWidth(ImageIDCaraA) / 2.77)

                recorteAncho = Int(oGdPictureImaging.GetWidth(ImageIDCaraA) - (recorteX * 2.176))
                recorteAlto = Int(oGdPictureImaging.GetHeight(ImageIDCaraA) - (recorteY * 1.95))

                imagedNumSoporte = oGdPictureImaging.CreateClonedGdPictureImageArea(ImageIDCaraA, recorteX, recorteAlto, recorteAncho, recorteY)

            End If

            oGdPictureImaging.ResetROI()

            For j As Integer = 2 To intNumPasadas


                ' Each pass filters its own clone of the cropped area, so the filters never stack
                ' from one pass to the next.
                imagedNumSoporteAux = oGdPictureImaging.CreateClonedGdPictureImage(imagedNumSoporte)


                If oGdPictureImaging.GetStat() Then
                    objResultado.Codigo = EResultado.ErrorImagen
                End If

                oGdPictureImaging.ResetROI()

                ' Each pass tries a different way to binarise: contrast levels, sharpening,
                ' Sauvola, adaptive thresholding, fixed thresholds of 150 and 115, dilation and
                ' deskewing.
                Select Case j

                    Case 2

                        oGdPictureImaging.SetContrast(imagedNumSoporteAux, 170)
                        oGdPictureImaging.FxBlackNWhite(imagedNumSoporteAux)

                    Case 3

                        oGdPictureImaging.FxSharpen(imagedNumSoporteAux)
                        oGdPictureImaging.FxSharpenMore(imagedNumSoporteAux)

                        oGdPictureImaging.ConvertTo1BppSauvola(imagedNumSoporteAux)


                    Case 4

                        oGdPictureImaging.FxEqualizeIntensity(imagedNumSoporteAux)
                        oGdPictureImaging.SetContrast(imagedNumSoporteAux, 10)
                        oGdPictureImaging.ConvertTo1BppSauvola(imagedNumSoporteAux)


                    Case 5

                        oGdPictureImaging.FxBlackNWhite(imagedNumSoporteAux)

                    Case 6


                        oGdPictureImaging.SetContrast(imagedNumSoporteAux, 20)
                        oGdPictureImaging.FxBlackNWhite(imagedNumSoporteAux)

                    Case 7
                        oGdPictureImaging.SetContrast(imagedNumSoporteAux, 170)

                        oGdPictureImaging.FxStretchContrast(imagedNumSoporteAux)

                        ' Convert the cleaned image to 1Bpp.
                        oGdPictureImaging.ConvertTo1BppAT(imagedNumSoporteAux)


                    Case 8
                        oGdPictureImaging.SetBrightness(imagedNumSoporteAux, -10)

                        oGdPictureImaging.SetContrast(imagedNumSoporteAux, 40)
                        oGdPictureImaging.FxBlackNWhite(imagedNumSoporteAux)
                    Case 9
                        oGdPictureImaging.ConvertTo1Bpp(imagedNumSoporteAux, 150)


                    Case 10

                        oGdPictureImaging.SetContrast(imagedNumSoporteAux, 180)
                        oGdPictureImaging.ConvertTo1Bpp(imagedNumSoporteAux, 115)
                        oGdPictureImaging.FxBitonalDilate4(imagedNumSoporteAux) ' FX_D4

                    Case 11
                        oGdPictureImaging.ConvertTo1BppAT(imagedNumSoporteAux)
                        oGdPictureImaging.AutoDeskew(imagedNumSoporteAux)

                    Case 12


                        oGdPictureImaging.SetContrast(imagedNumSoporteAux, 2)
                        oGdPictureImaging.ConvertTo1BppAT(imagedNumSoporteAux)

                        oGdPictureImaging.FxBitonalDilate4(imagedNumSoporteAux)

                    Case 13

                        oGdPictureImaging.FxStretchContrast(imagedNumSoporteAux)
                        oGdPictureImaging.FxBlackNWhite(imagedNumSoporteAux)

                End Select

                Texto = ""
                ' The support-number OCR allows only letters and digits, with font argument 16.
                objResultado = OCRDoc(imagedNumSoporteAux, Texto, 2, 16, , "ABCDEFGHIJKLMNÑOPQRSTUVWXYZ0123456789")
                oGdPictureImaging.ReleaseGdPictureImage(imagedNumSoporteAux)
                LineasNumSoporte = Texto.Split(vbCrLf)
                LineasNumSoporte = LimpiarArrayOCR(LineasNumSoporte)

                If Not (LineasNumSoporte Is Nothing) Then

                    For h As Integer = 0 To LineasNumSoporte.GetUpperBound(0)
                    Next

                    Dim pdNumSoporte As New ntnDocumentoIdentidad
                    Dim ObtenerDatos As New Class_eDNI30ObtenerDatos(pdNumSoporte)
                    ObtenerDatos.ObtenerDatos_eDniA30_NumeroSoporte(LineasNumSoporte)

                    ' Any non-empty parse counts as a reading, whatever its length. The
                    ' classification below decides how much of it is used.
                    If Not String.IsNullOrEmpty(pdNumSoporte.NumeroSoporteCaraA) Then
                        NumSoporteCol.Add(pdNumSoporte.NumeroSoporteCaraA)
                    End If

                End If

            Next

            Dim NumSoporteList As New List(Of String)
            Dim NumBlockList As New List(Of String)
            Dim Serie As New List(Of String)


            Dim NumSoporteEstimado As String = String.Empty

            Dim NumSoporteConfianza As Integer = 100
            ' A reading in full eDNI30 format feeds all three lists: full readings, block
            ' (characters 3–8) and series (characters 0–2). Another nine-character reading
            ' supplies only its block, plus its series if it starts with B and is followed by two
            ' letters.
            For Each NumSoporteLeido As String In NumSoporteDatosCol

                If EsCadenaNumeroSoportePorFormatoeDNI30(NumSoporteLeido) Then

                    NumSoporteList.Add(NumSoporteLeido)

                    NumBlockList.Add(NumSoporteLeido.Substring(3, 6))
                    Serie.Add(NumSoporteLeido.Substring(0, 3))

                ElseIf (NumSoporteLeido.Length = 9) Then

                    NumBlockList.Add(NumSoporteLeido.Substring(3, 6))

                    If NumSoporteLeido.StartsWith("B") AndAlso EsCadenaSoloLetras(NumSoporteLeido.Substring(1, 2)) Then

                        Serie.Add("B" & NumSoporteLeido.Substring(1, 2))

                    End If

                End If

            Next

            For Each NumSoporteLeido As String In NumSoporteCol

                If EsCadenaNumeroSoportePorFormatoeDNI30(NumSoporteLeido) Then

                    NumSoporteList.Add(NumSoporteLeido)
                    NumBlockList.Add(NumSoporteLeido.Substring(3, 6))
                    Serie.Add(NumSoporteLeido.Substring(0, 3))

                ElseIf (NumSoporteLeido.Length = 9) Then

                    NumBlockList.Add(NumSoporteLeido.Substring(3, 6))

                    If NumSoporteLeido.StartsWith("B") AndAlso EsCadenaSoloLetras(NumSoporteLeido.Substring(1, 2)) Then

                        Serie.Add("B" & NumSoporteLeido.Substring(1, 2))

                    End If

                ElseIf (NumSoporteLeido.Length < 9) AndAlso (NumSoporteLeido.Length >= 3) AndAlso EsCadenaSoloLetras(NumSoporteLeido.Substring(1, 2)) Then

                    Serie.Add("B" & NumSoporteLeido.Substring(1, 2))

                End If

            Next

            ' Without any series, characters 1–2 of every nine-character reading are accepted
            ' whatever they contain, at a cost of 5.
            If Serie.Count = 0 Then

                For Each NumSoporteLeido As String In NumSoporteCol

                    If NumSoporteLeido.Length = 9 Then

                        Serie.Add("B" & NumSoporteLeido.Substring(1, 2))

                    End If
                Next

                For Each NumSoporteLeido As String In NumSoporteDatosCol

                    If (NumSoporteLeido.Length = 9) Then

                        Serie.Add("B" & NumSoporteLeido.Substring(1, 2))

                    End If

                Next

                NumSoporteConfianza -= 5

            End If

            ' As a last resort, characters 1–2 of any reading longer than three characters are
            ' coerced to letters, at a further cost of 5.
            If Serie.Count = 0 Then

                For Each NumSoporteLeido As String In NumSoporteCol

                    If NumSoporteLeido.Length > 3 Then

                        Serie.Add("B" & ArreglarPosibleLetras(NumSoporteLeido.Substring(1, 2)))

                    End If

                Next

                For Each NumSoporteLeido As String In NumSoporteDatosCol

                    If (NumSoporteLeido.Length > 3) Then

                        Serie.Add("B" & ArreglarPosibleLetras(NumSoporteLeido.Substring(1, 2)))

                    End If

                Next

                NumSoporteConfianza -= 5

            End If

            ' Without any blocks, the six block characters of every nine-character reading are
            ' coerced to digits, at a cost of 10. The full-reading list is emptied so later
            ' lookups cannot match.
            If NumBlockList.Count = 0 Then

                NumSoporteList = New List(Of String)

                For Each NumSoporteLeido As String In NumSoporteDatosCol
                    If (NumSoporteLeido.Length = 9) Then
                        NumSoporteEstimado = NumSoporteLeido
                        NumSoporteEstimado = ArreglarPosibleNumero(NumSoporteEstimado.Substring(3, 6))
                        NumBlockList.Add(NumSoporteEstimado)
                    End If
                Next

                For Each NumSoporteLeido As String In NumSoporteCol
                    If (NumSoporteLeido.Length = 9) Then
                        NumSoporteEstimado = NumSoporteLeido
                        NumSoporteEstimado = ArreglarPosibleNumero(NumSoporteEstimado.Substring(3, 6))
                        NumBlockList.Add(NumSoporteEstimado)
                    End If
                Next

                NumSoporteConfianza -= 10


            End If


            Dim i As Integer = 0
            Dim SerieFinal As String = "B"

            ' Series positions 1 and 2 are voted separately over the series entries, counting only
            ' letters. If a position has no letters at all, every entry's character is coerced to
            ' a letter instead, at a cost of 5. The result always starts with B.
            For i = 1 To 2

                Dim PorSerie As New ListHelper

                For Each splita In Serie

                    Dim Car As Char = splita.Substring(i, 1)
                    If Char.IsLetter(Car) Then

                        PorSerie.ListaStringEntrada.Add(Car)

                    End If

                Next

                If PorSerie.ListaStringEntrada.Count = 0 Then
                    NumSoporteConfianza = NumSoporteConfianza - 5
                    For Each splita In Serie

                        Dim TmpChar As Char = ArreglarPosibleLetras(splita.Substring(i, 1))

                        PorSerie.ListaStringEntrada.Add(TmpChar)

                    Next

                End If


                PorSerie.ObtenerListaMasRepetidos()

                SerieFinal &= PorSerie.ElementoMasRepetido

            Next


            i = 0
            Dim NumSoporte As String = ""

            ' Block positions 0–5 are voted separately. Digits and other non-letters count as they
            ' are, Z counts as 2, and every other letter is dropped.
            For i = 0 To 5

                Dim PorNumBlock As New ListHelper

                For Each NumBlock In NumBlockList

                    Dim car As Char = NumBlock(i)

                    If Not Char.IsLetter(car) Then
                        PorNumBlock.ListaStringEntrada.Add(car)

                    ElseIf car = "Z" Then
                        PorNumBlock.ListaStringEntrada.Add("2")

                    End If

                Next

                PorNumBlock.ObtenerListaMasRepetidos()

                Dim PorNumBlock2 As New ListHelper(PorNumBlock.ListaStringEntrada)
                PorNumBlock2.ObtenerListaRepetidas()

                ' For positions 0–4, when the repeated-values list is not empty and the winner is
                ' 5 or 6, a 4 that was also repeated is taken instead.
                If (PorNumBlock2.ListaMasRepetida.Count > 0) AndAlso i < 5 Then

                    If (PorNumBlock.ElementoMasRepetido = "5" OrElse PorNumBlock.ElementoMasRepetido = "6") Then

                        If (PorNumBlock2.ListaMasRepetida.Contains("4")) Then
                            NumSoporte &= "4"
                        Else
                            NumSoporte &= PorNumBlock.ElementoMasRepetido
                        End If

                    Else
                        NumSoporte &= PorNumBlock.ElementoMasRepetido
                    End If

                ElseIf (PorNumBlock.ListaMasRepetida.Count > 1 AndAlso i = 5) Then

                    Dim NumSoporteBuscar As String
                    Dim Encontrado As Boolean = False

                    If NumSoporteList.Count > 0 Then
                        For Each car In PorNumBlock.ListaMasRepetida

                            NumSoporteBuscar = SerieFinal & NumSoporte & car

                            If NumSoporteList.Contains(NumSoporteBuscar) Then

                                NumSoporte &= car
                                Encontrado = True
                                Exit For

                            End If

                        Next
                    End If

                    If Encontrado = False Then
                        NumSoporte &= PorNumBlock.ElementoMasRepetido

                        NumSoporteConfianza = NumSoporteConfianza - 5

                    End If

                Else
                    NumSoporte &= PorNumBlock.ElementoMasRepetido

                End If

            Next

            ResDocIdentidad.NumeroSoporteCaraA = SerieFinal & NumSoporte

            If NumSoporteList.Count > 0 Then
                If ResDocIdentidad.NumeroSoporteCaraA.Substring(2, 1) = "H" Then

                    Dim NumSoporteBuscar As String = ResDocIdentidad.NumeroSoporteCaraA.Substring(0, 2) & "M" & ResDocIdentidad.NumeroSoporteCaraA.Substring(3, 6)

                    If NumSoporteList.Contains(NumSoporteBuscar) Then
                        ResDocIdentidad.NumeroSoporteCaraA = NumSoporteBuscar
                    End If

                    NumSoporteConfianza = NumSoporteConfianza - 5

                End If

                If NumSoporteList.Count > 0 AndAlso _
                    ResDocIdentidad.NumeroSoporteCaraA.Substring(2, 1) = "I" Then

                    Dim NumSoporteBuscar As String = ResDocIdentidad.NumeroSoporteCaraA.Substring(0, 2) & "M" & ResDocIdentidad.NumeroSoporteCaraA.Substring(3, 6)

                    If NumSoporteList.Contains(NumSoporteBuscar) Then
                        ResDocIdentidad.NumeroSoporteCaraA = NumSoporteBuscar
                    End If

                    NumSoporteConfianza = NumSoporteConfianza - 5

                End If


                If (NumSoporteList.Count > 0 AndAlso _
                    ResDocIdentidad.NumeroSoporteCaraA.Substring(2, 1) = "H") Then


                    Dim NumSoporteBuscar As String = ResDocIdentidad.NumeroSoporteCaraA.Substring(0, 2) & "W" & ResDocIdentidad.NumeroSoporteCaraA.Substring(3, 6)

                    If Serie.Contains(ResDocIdentidad.NumeroSoporteCaraA.Substring(0, 2) & "U") Then
                        ResDocIdentidad.NumeroSoporteCaraA = NumSoporteBuscar
                        NumSoporteConfianza = NumSoporteConfianza - 10

                    End If

                End If
            End If

            ' Any remaining H anywhere is switched to M if that exact variant was read in full, at
            ' a cost of 5.
            If Not String.IsNullOrEmpty(ResDocIdentidad.NumeroSoporteCaraA) _
                    AndAlso ResDocIdentidad.NumeroSoporteCaraA.Contains("H") _
                    AndAlso NumSoporteList.Contains(ResDocIdentidad.NumeroSoporteCaraA.Replace("H", "M")) Then

                ResDocIdentidad.NumeroSoporteCaraA = ResDocIdentidad.NumeroSoporteCaraA.Replace("H", "M")

                NumSoporteConfianza -= 5

            End If

            ' An uncorrected result supported by fewer than three full readings is capped at 95. A
            ' result that fails the eDNI30 format check gets 0, whatever deductions came before.
            If (NumSoporteConfianza = 100) AndAlso (NumSoporteList.Count < 3) Then

                NumSoporteConfianza = NumSoporteConfianza - 5

            End If

            If Not EsCadenaNumeroSoportePorFormatoeDNI30(ResDocIdentidad.NumeroSoporteCaraA) Then
                NumSoporteConfianza = 0
            End If

            ResDocIdentidad.NumeroSoporteCaraAConfianza = NumSoporteConfianza

        Catch ex As Exception
            objResultado.Codigo = EResultado.General
            objResultado.Texto = ex.Message
        End Try

        oGdPictureImaging.ReleaseGdPictureImage(imagedNumSoporte)
        oGdPictureImaging.ReleaseGdPictureImage(imagedNumSoporteAux)

        Return objResultado

    End Function

    Private Sub DebugRecorte(ByVal ImageBinarizadaPrimerPuntoCorte As Integer, ByVal ResDocIdentidad As ntnDocumentoIdentidad, numpasa As Integer)

    End Sub


    ''' <summary>
    ''' Returns True when support-number reading is disabled. Otherwise the number must be non-empty
    ''' and match the eDNI30 format.
    ''' </summary>
    Public Function ValidarNumSoporte(ByVal pResdocIdentidad As ntnDocumentoIdentidad) As Boolean

        Dim Resultado As Boolean = True

        If Not (glObtenerNumeroSoporteconConfianza) Then
            Return True
        End If

        If (String.IsNullOrEmpty(pResdocIdentidad.NumeroSoporteCaraA)) Then
            Return False
        End If

        If Not EsCadenaNumeroSoportePorFormatoeDNI30(pResdocIdentidad.NumeroSoporteCaraA) Then
            Return False
        End If

        Return Resultado

    End Function


    ''' <summary>
    ''' Merges a second support-number reading by rules tried in order, with the first match
    ''' deciding. An empty current value takes the candidate. A candidate in eDNI30 format, or in
    ''' the general format, replaces a current value not in eDNI30 format. Otherwise a longer
    ''' candidate of at most nine characters, or any candidate when the current value contains "/",
    ''' replaces it. Finally, when both have nine characters and both start with three letters, the
    ''' candidate replaces a current value whose last six characters are not all digits.
    ''' </summary>
    Public Sub DecidirMejoresNumSoporteEDNI30AConDecisiones(ByRef ResDocIdentidad As ntnDocumentoIdentidad, ByVal SegundoDocIdentidad As ntnDocumentoIdentidad)


        If (String.IsNullOrEmpty(ResDocIdentidad.NumeroSoporteCaraA) AndAlso (SegundoDocIdentidad.NumeroSoporteCaraA IsNot Nothing)) Then

            ResDocIdentidad.NumeroSoporteCaraA = SegundoDocIdentidad.NumeroSoporteCaraA

        ElseIf (Not (SegundoDocIdentidad.NumeroSoporteCaraA Is Nothing)) AndAlso (EsCadenaNumeroSoportePorFormatoeDNI30(SegundoDocIdentidad.NumeroSoporteCaraA) AndAlso Not EsCadenaNumeroSoportePorFormatoeDNI30(ResDocIdentidad.NumeroSoporteCaraA)) _
            Then


            ResDocIdentidad.NumeroSoporteCaraA = SegundoDocIdentidad.NumeroSoporteCaraA

        ElseIf (Not (SegundoDocIdentidad.NumeroSoporteCaraA Is Nothing)) AndAlso (EsCadenaNumeroSoportePorFormato(SegundoDocIdentidad.NumeroSoporteCaraA) AndAlso Not EsCadenaNumeroSoportePorFormatoeDNI30(ResDocIdentidad.NumeroSoporteCaraA)) _
           Then

            ResDocIdentidad.NumeroSoporteCaraA = SegundoDocIdentidad.NumeroSoporteCaraA

        ElseIf (Not (SegundoDocIdentidad.NumeroSoporteCaraA Is Nothing)) AndAlso (EsCadenaNumeroSoportePorFormato(SegundoDocIdentidad.NumeroSoporteCaraA) AndAlso Not EsCadenaNumeroSoportePorFormatoeDNI30(ResDocIdentidad.NumeroSoporteCaraA)) _
          Then

            ResDocIdentidad.NumeroSoporteCaraA = SegundoDocIdentidad.NumeroSoporteCaraA
        ElseIf (Not (SegundoDocIdentidad.NumeroSoporteCaraA Is Nothing)) AndAlso Not String.IsNullOrEmpty(ResDocIdentidad.NumeroSoporteCaraA) Then


            If ((SegundoDocIdentidad.NumeroSoporteCaraA.Length > ResDocIdentidad.NumeroSoporteCaraA.Length) AndAlso SegundoDocIdentidad.NumeroSoporteCaraA.Length <= 9) OrElse _
                       ResDocIdentidad.NumeroSoporteCaraA.Contains("/") Then

                ResDocIdentidad.NumeroSoporteCaraA = SegundoDocIdentidad.NumeroSoporteCaraA

            ElseIf SegundoDocIdentidad.NumeroSoporteCaraA.Length = 9 AndAlso ResDocIdentidad.NumeroSoporteCaraA.Length = 9 AndAlso _
                        Not EsCadenaSoloNumeros(ResDocIdentidad.NumeroSoporteCaraA.Substring(3, 6)) AndAlso _
                        EsCadenaSoloLetras(SegundoDocIdentidad.NumeroSoporteCaraA.Substring(0, 3)) AndAlso _
                        EsCadenaSoloLetras(ResDocIdentidad.NumeroSoporteCaraA.Substring(0, 3)) Then

                ResDocIdentidad.NumeroSoporteCaraA = SegundoDocIdentidad.NumeroSoporteCaraA
            End If

        End If

    End Sub
End Module
