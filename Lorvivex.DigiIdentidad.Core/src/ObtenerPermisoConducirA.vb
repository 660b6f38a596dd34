' Reads the front face of a driving permit by OCR through GdPicture and fills the shared
' ResDocIdentidad record. Obtener_Datos_PConducir_CaraA dithers a copy of the caller's image,
' reads a number band and a data band, and chooses old-layout or new-layout parsing from the
' document type and from whether the number band came back empty. Each validator writes a retry
' code into intCorregirDocTipoCorrecion. The entry points then re-binarize with other contrast or
' brightness values until that code reaches 0 or the values run out, and DecidirMejoresCamposDatos
' merges each retry's reading by confidence. Images, zones and tuning values are shared instance
' fields, so the helpers depend on the call order the entry points use.
Imports GdPicture9
Imports Lorvivex.Imaging
Imports Lorvivex.ImageUtilities.Imaging

''' <summary>
''' The class only ever sets EsNuevo, EsExtranjero and FechaContraBarra to True and ConDeskew to
''' False, and ValorBrillo keeps its last value. A second call on the same instance therefore starts
''' from whatever the first call left behind.
''' </summary>
Friend Class ObtenerPermisoConducirA
    ''' <summary>
    ''' Image id handed in by the caller, read for its size and used as the clone source. The
    ''' inequality guards against ImagenCompletaBinarizada stop the entry point from releasing it
    ''' when the two ids coincide.
    ''' </summary>
    Dim ImageOriginalColor As Integer
    ''' <summary>
    ''' Holds an unprocessed clone of the caller's image, or the caller's image itself when cloning
    ''' failed. Every binarization clones from this, so contrast and brightness settings from one
    ''' pass never stack onto the next.
    ''' </summary>
    Dim ImagenCompletaBinarizada As Integer

    ''' <summary>
    ''' Lines from the latest data-band or new-layout OCR. Each OCR helper replaces it and the
    ''' validators and parsers read it, so an OCR call must refresh it before each validation.
    ''' </summary>
    Dim arrOCR As String()
    ''' <summary>
    ''' Number-band text. After the first pass an empty value is what switches Spanish and generic
    ''' foreign permits to the new-layout reading.
    ''' </summary>
    Dim strNumero As String = ""
    ''' <summary>
    ''' Retry code set by the validators and read by the entry points. 0 means no retry, 2 re-read
    ''' the data, 1 re-read the number, and 3 both (2 plus the number increment). 4 and 5 mark OCR
    ''' text that did not fit an expected shape, and 6 marks a three-line text starting with dates.
    ''' </summary>
    Dim intCorregirDocTipoCorrecion As Short
    ''' <summary>
    ''' Working bitonal image for the current pass; 0 means none is held. BinarizarSegundoICAO
    ''' releases any previous one before cloning, so only one is alive at a time.
    ''' </summary>
    Dim imageid3 As Integer = 0
    ''' <summary>
    ''' Accumulated result. The caller must assign it before the entry point runs, because the first
    ''' pass reads its TipoDeDocumento and TipoDeDocumentoAnverso and nothing here creates it.
    ''' </summary>
    Public ResDocIdentidad As ntnDocumentoIdentidad
    ''' <summary>
    ''' Scratch record filled by a retry pass and then merged into ResDocIdentidad. Each retry
    ''' creates a new one, so earlier passes leave nothing in it.
    ''' </summary>
    Dim SegundoDocIdentidad As ntnDocumentoIdentidad
    Dim NumeroDNICorrecto As Boolean

    Dim TerceroIcaoOscuro As Boolean = True
    Dim clsObtenerPConducir As ClassPConducir_ObtenerDatos

    ''' <summary>
    ''' Data band rectangle, computed from the image size in ObtenerImagenBinarizadaAsignarZonas.
    ''' HacerOcrConGuion_NuevoPConducir also enlarges nHeight in place.
    ''' </summary>
    Dim nTop, nLeft, nWidth, nHeight As Integer
    ''' <summary>
    ''' Number band rectangle along the bottom of the image. nHeightNum is recomputed together with
    ''' the other three before any OCR reads it.
    ''' </summary>
    Dim nTopnum, nLeftnum, nWidthnum As Integer
    Dim nHeightNum As Integer = oGdPictureImaging.GetHeight(ImageOriginalColor) - 10 - nTopnum
    ''' <summary>
    ''' Rebuilt before each decision call around the record being judged, so it points at either
    ''' ResDocIdentidad or the current SegundoDocIdentidad.
    ''' </summary>
    Dim ProcTomaDecisionesPConducir As Class_PConducir_TomaDecisiones

    ''' <summary>
    ''' Contrast and brightness applied by BinarizarSegundoICAO, which skips each adjustment when
    ''' its value is 0. The retry ladders assign them before each pass; the first pass's dithering
    ''' ignores them.
    ''' </summary>
    Dim ValorContraste As Int32 = 10
    Dim ValorBrillo As Int32 = 0
    Dim EsCompleta As Boolean = False
    ''' <summary>
    ''' EsNuevo selects new-layout parsing and sends retries to
    ''' Obtener_Datos_NuevoPConducir_CaraA_RestoPasadas. ConDeskew turns on AutoDeskew in each
    ''' re-binarization. EsExtranjero selects the foreign parser and charsets and removes the number
    ''' increment in ValidarSegundos_Nuevo.
    ''' </summary>
    Dim EsNuevo As Boolean = False
    Dim ConDeskew As Boolean = True
    Dim EsExtranjero As Boolean = False
    ''' <summary>
    ''' Both are read only by HacerOcrConGuion_NuevoPConducir and HacerOcrPie_NuevoPConducirFrances.
    ''' FechaContraBarra picks a charset that includes the slash, and intMinAltoFuente is passed
    ''' straight to OCRDoc.
    ''' </summary>
    Dim FechaContraBarra As Boolean = False
    Dim intMinAltoFuente As Int32 = 0

    Dim vHacerCorreccion As Boolean
    ''' <summary>
    ''' Entry point for one image. It runs the first pass, then, while the retry code stays
    ''' positive, re-binarizes at contrast 30 or 10 and then 40, -55, -10, 55, -30 and 180,
    ''' revalidating after each pass. Last, it retries the number alone if its confidence is still
    ''' low. New-layout and foreign permits leave after the first pass for
    ''' Obtener_Datos_NuevoPConducir_CaraA_RestoPasadas. The Resultado carries Correcto, ErrorImagen
    ''' or General.
    ''' </summary>
    Public Function Obtener_Datos_PConducir_CaraA(ByVal ImageIDCaraA As Integer) As Resultado

        Dim ResObtenerAnverso As New Resultado
        ResObtenerAnverso.Codigo = EResultado.Correcto
        intCorregirDocTipoCorrecion = 0

        Try
            ' An id of 0 means no image was handed in. Nothing has been allocated yet, so
            ' returning at once needs no cleanup.
            If IsNothing(ImageIDCaraA) OrElse ImageIDCaraA = 0 Then
                ResObtenerAnverso.Codigo = EResultado.ErrorImagen
                ResObtenerAnverso.Texto = "No ha pasado ninguna imagen del reverso de un Permiso de conducir, para ser leída por OCR en la función Obtener_Datos_PConducir_CaraA"
                Return ResObtenerAnverso
            End If

            ImageOriginalColor = ImageIDCaraA

            ' Computes both zones and clones the caller's image into ImagenCompletaBinarizada.
            ResObtenerAnverso = ObtenerImagenBinarizadaAsignarZonas()

            ' When cloning failed, the caller's image itself becomes the source and EsCompleta is
            ' set. The first pass below still runs on that image, but the setup error is what the
            ' next check returns.
            If ResObtenerAnverso.Codigo <> EResultado.Correcto Then
                oGdPictureImaging.ReleaseGdPictureImage(ImagenCompletaBinarizada)
                ImagenCompletaBinarizada = ImageOriginalColor
                EsCompleta = True
            End If

            ' The first pass's result is adopted only when setup succeeded, so a successful read
            ' never hides a setup error.
            Dim ResPrimeraPasada As Resultado = ProcesarPrimeroSegmentado()
            If ResObtenerAnverso.Codigo = EResultado.Correcto Then
                ResObtenerAnverso = ResPrimeraPasada
            End If

            ' The id is zeroed after release so that BinarizarSegundoICAO, which releases only a
            ' nonzero id, does not free this image a second time.
            oGdPictureImaging.ReleaseGdPictureImage(imageid3)
            imageid3 = 0

            If ResObtenerAnverso.Codigo <> EResultado.Correcto Then
                If ImagenCompletaBinarizada <> ImageOriginalColor Then
                    oGdPictureImaging.ReleaseGdPictureImage(ImagenCompletaBinarizada)
                End If
                Return ResObtenerAnverso
            End If

            ' Code 0 means the first pass needed no retry. Only the clone is released; the
            ' caller's image is left alone.
            If intCorregirDocTipoCorrecion = 0 Then
                oGdPictureImaging.ReleaseGdPictureImage(ImagenCompletaBinarizada)
                Return ResObtenerAnverso
            End If

            ' On this path a code of 5 or 6 marks a layout the first pass treated as foreign. The
            ' delegated method releases the images itself and its result is returned directly, so
            ' the cleanup after End Try is not reached.
            If EsNuevo OrElse EsExtranjero Then
                If intCorregirDocTipoCorrecion = 5 OrElse intCorregirDocTipoCorrecion = 6 Then
                    EsExtranjero = True
                    ResDocIdentidad.OcrB = "Extranjero"
                End If
                Return Obtener_Datos_NuevoPConducir_CaraA_RestoPasadas()
            Else
                ' The first retry depends on the code: number only at contrast 30 for 1, data only
                ' for 2, both for 3, 5 and 6. Code 4 has no case and goes straight to
                ' revalidation.
                Select Case intCorregirDocTipoCorrecion
                    Case 1
                        ValorContraste = 30
                        ResObtenerAnverso = ProcesarSegundoSoloNumero()
                    Case 2
                        ValorContraste = 10
                        ResObtenerAnverso = ProcesarSegundoSoloDatos()
                    Case 3
                        ValorContraste = 10
                        ResObtenerAnverso = ProcesarSegundoDatosNumero()
                    Case 5
                        ValorContraste = 10
                        ResObtenerAnverso = ProcesarSegundoDatosNumero()
                    Case 6
                        ValorContraste = 10
                        ResObtenerAnverso = ProcesarSegundoDatosNumero()
                End Select

                ' A Return inside the Try bypasses the shared cleanup after End Try, so each error
                ' exit releases both images itself.
                If ResObtenerAnverso.Codigo <> EResultado.Correcto Then
                    oGdPictureImaging.ReleaseGdPictureImage(ImagenCompletaBinarizada)
                    oGdPictureImaging.ReleaseGdPictureImage(imageid3)
                    Return ResObtenerAnverso
                End If
                ' Recomputes the retry code from the merged record; each later step checks that
                ' code before it runs.
                ValidarSegundos_DatosICAO()

                ' Each further pass takes the next contrast from 40, -55, -10, 55, -30, 180 and
                ' dispatches on the freshly computed code through ProcesarSegundosPConducir. As
                ' soon as a revalidation gives 0, Exit Try jumps to the cleanup and the
                ' number-only checks at the end are skipped.
                If intCorregirDocTipoCorrecion > 0 Then
                    ValorContraste = 40
                    ResObtenerAnverso = ProcesarSegundosPConducir()

                    If ResObtenerAnverso.Codigo <> EResultado.Correcto Then
                        oGdPictureImaging.ReleaseGdPictureImage(ImagenCompletaBinarizada)
                        oGdPictureImaging.ReleaseGdPictureImage(imageid3)
                        Return ResObtenerAnverso
                    End If
                    ValidarSegundos_DatosICAO()
                    If intCorregirDocTipoCorrecion > 0 Then
                        ValorContraste = -55
                        ResObtenerAnverso = ProcesarSegundosPConducir()
                        If ResObtenerAnverso.Codigo <> EResultado.Correcto Then
                            oGdPictureImaging.ReleaseGdPictureImage(ImagenCompletaBinarizada)
                            oGdPictureImaging.ReleaseGdPictureImage(imageid3)
                            Return ResObtenerAnverso
                        End If
                    Else
                        ' Exit Try continues after End Try, so the cleanup still runs but the
                        ' closing number checks do not.
                        Exit Try
                    End If
                    ValidarSegundos_DatosICAO()
                    If intCorregirDocTipoCorrecion > 0 Then
                        ValorContraste = -10
                        ResObtenerAnverso = ProcesarSegundosPConducir()
                        If ResObtenerAnverso.Codigo <> EResultado.Correcto Then
                            oGdPictureImaging.ReleaseGdPictureImage(ImagenCompletaBinarizada)
                            oGdPictureImaging.ReleaseGdPictureImage(imageid3)
                            Return ResObtenerAnverso
                        End If
                    Else
                        Exit Try
                    End If
                    ValidarSegundos_DatosICAO()
                    If intCorregirDocTipoCorrecion > 0 Then
                        ValorContraste = 55
                        ResObtenerAnverso = ProcesarSegundosPConducir()
                        If ResObtenerAnverso.Codigo <> EResultado.Correcto Then
                            oGdPictureImaging.ReleaseGdPictureImage(ImagenCompletaBinarizada)
                            oGdPictureImaging.ReleaseGdPictureImage(imageid3)
                            Return ResObtenerAnverso
                        End If
                    Else
                        Exit Try
                    End If
                    ValidarSegundos_DatosICAO()
                    If intCorregirDocTipoCorrecion > 0 Then
                        ValorContraste = -30
                        ResObtenerAnverso = ProcesarSegundosPConducir()
                        If ResObtenerAnverso.Codigo <> EResultado.Correcto Then
                            oGdPictureImaging.ReleaseGdPictureImage(ImagenCompletaBinarizada)
                            oGdPictureImaging.ReleaseGdPictureImage(imageid3)
                            Return ResObtenerAnverso
                        End If
                    Else
                        Exit Try
                    End If

                    ValidarSegundos_DatosICAO()
                    If intCorregirDocTipoCorrecion > 0 Then
                        ' Last value in the ladder. No revalidation follows it, and control falls
                        ' through to the number checks.
                        ValorContraste = 180
                        ResObtenerAnverso = ProcesarSegundosPConducir()
                        If ResObtenerAnverso.Codigo <> EResultado.Correcto Then
                            oGdPictureImaging.ReleaseGdPictureImage(ImagenCompletaBinarizada)
                            oGdPictureImaging.ReleaseGdPictureImage(imageid3)
                            Return ResObtenerAnverso
                        End If
                    Else
                        Exit Try
                    End If

                Else
                    ' Reached when the first revalidation already gave 0.
                    Exit Try
                End If
            End If

            ' Closing number retries. With confidence 85 both run: contrast 150 with the normal
            ' number OCR, then, if still at most 90, contrast 10 with the variant OCR. With
            ' exactly 90 only the variant runs, and above 90 neither does. Their Resultado values
            ' are discarded; they act only through ResDocIdentidad.
            If ResDocIdentidad.NumeroDocumentoConfianza < 90 Then
                ValorContraste = 150
                ProcesarSegundoSoloNumero()

                If ResDocIdentidad.NumeroDocumentoConfianza <= 90 Then
                    ValorContraste = 10
                    ProcesarSegundoSoloNumeroSinTamnnoFuenteyguion()
                End If

            ElseIf ResDocIdentidad.NumeroDocumentoConfianza = 90 Then
                ValorContraste = 10
                ProcesarSegundoSoloNumeroSinTamnnoFuenteyguion()
            End If

        Catch ex As Exception
            ResObtenerAnverso.Codigo = EResultado.General
            ResObtenerAnverso.Texto = ex.Message
        End Try

        ' Any exception from the passes lands here with ResObtenerAnverso set to General and the
        ' exception message. The ROI and both working images are released on every path that
        ' reaches this point.
        oGdPictureImaging.ResetROI()
        ' When ImagenCompletaBinarizada holds the caller's image id, this guard keeps it from
        ' being released.
        If ImagenCompletaBinarizada <> ImageOriginalColor Then
            oGdPictureImaging.ReleaseGdPictureImage(ImagenCompletaBinarizada)
        End If
        oGdPictureImaging.ReleaseGdPictureImage(imageid3)
        Return ResObtenerAnverso

    End Function

    ''' <summary>
    ''' Derives the two OCR zones from the image size and clones the image; no binarization happens
    ''' here. For a 1000 x 640 image the data band has nTop = 128 - 20 = 108, nLeft = Int(285.7) =
    ''' 285, nWidth = 1000 - 15 - 285 = 700 and nHeight = Int(266.7) = 266. The number band has
    ''' nTopnum = 106 * 5 = 530, nWidthnum = 333.3 + 9 stored as 342, and nHeightNum = 640 - 10 -
    ''' 530 = 100.
    ''' </summary>
    Public Function ObtenerImagenBinarizadaAsignarZonas() As Resultado

        Dim strOCR As String = ""
        Dim ResDevuelto As New Resultado
        ResDevuelto.Codigo = EResultado.Correcto

        nTop = Int(oGdPictureImaging.GetHeight(ImageOriginalColor) / 5) - 20
        nLeft = Int(oGdPictureImaging.GetWidth(ImageOriginalColor) / 3.5)
        nWidth = oGdPictureImaging.GetWidth(ImageOriginalColor) - 15 - nLeft
        nHeight = Int(oGdPictureImaging.GetHeight(ImageOriginalColor) / 2.4)

        ' Narrow scans shift the data band 25 pixels left; at width 900, nLeft goes from 257 to
        ' 232.
        If oGdPictureImaging.GetWidth(ImageOriginalColor) < 950 Then
            nLeft = nLeft - 25
        End If

        ' The number band starts at five sixths of the height and stops 10 pixels above the bottom
        ' edge. It starts 9 pixels from the left and is a third of the width plus 9 wide.
        nTopnum = Int(oGdPictureImaging.GetHeight(ImageOriginalColor) / 6) * 5
        nLeftnum = 9
        nWidthnum = oGdPictureImaging.GetWidth(ImageOriginalColor) / 3 + nLeftnum
        nHeightNum = oGdPictureImaging.GetHeight(ImageOriginalColor) - 10 - nTopnum

        ' ErrorImagen is returned without a message, and the entry point then falls back to the
        ' caller's image.
        ImagenCompletaBinarizada = oGdPictureImaging.CreateClonedGdPictureImage(ImageOriginalColor)
        If oGdPictureImaging.GetStat <> GdPictureStatus.OK Then
            ResDevuelto.Codigo = EResultado.ErrorImagen
            Return ResDevuelto
        End If
        Return ResDevuelto

    End Function

    ''' <summary>
    ''' First pass. It dithers the working image, reads the number band, then chooses the data
    ''' reading by document type. Spanish permits with a number use the old layout and those without
    ''' one use the new layout. French and Italian foreign faces get fixed steps of their own, and
    ''' other foreign faces follow the Spanish split. Most paths end in a validator that sets
    ''' intCorregirDocTipoCorrecion, while the French path sets it directly.
    ''' </summary>
    Private Function ProcesarPrimeroSegmentado() As Resultado
        Dim ResDevuelto As New Resultado
        ResDevuelto.Codigo = EResultado.Correcto

        ResDevuelto = BinarizarPrimeroSegmentado()
        If ResDevuelto.Codigo <> EResultado.Correcto Then
            Return ResDevuelto
        End If

        ' strNumero from this read decides the branch below: an empty value means no number was
        ' found in the number band.
        ResDevuelto = HacerOCRSoloNumero()

        If ResDevuelto.Codigo <> EResultado.Correcto Then
            Return ResDevuelto
        End If

        ' Any other document type falls into the empty Case Else. The code stays at 0, so the
        ' entry point returns after this pass.
        Select Case ResDocIdentidad.TipoDeDocumento
            Case ntnTipoDocumento.PermisoConducir
                ' For Spanish permits the country fields are fixed rather than read, with the
                ' confidence stored as the string "100".
                ResDocIdentidad.CodigoPaisEmisor = "ESP"
                ResDocIdentidad.CodigoPaisEmisorConfianza = "100"
                ResDocIdentidad.NacionEmisora = "ESPAÑA"
                ResDocIdentidad.OcrB = "1. Nacional"

                ' An empty number band marks the newer layout. OcrB records which reading path was
                ' taken: 1 old, 2 new, 3 foreign, 4 French.
                If String.IsNullOrEmpty(strNumero) Then
                    EsNuevo = True
                    ResDocIdentidad.OcrB = "2.Nacional Norma UE"

                    ResDevuelto = HacerOcrConGuion_NuevoPConducir()
                    If ResDevuelto.Codigo <> EResultado.Correcto Then
                        Return ResDevuelto
                    End If
                    ResDevuelto = ValidarPrimeroSegmentadoNuevo()
                    ' A 5 or 6 from the new-layout validator means the lines did not fit the
                    ' national new layout, so the face is read again as foreign. EsExtranjero
                    ' switches HacerOcrConGuion_NuevoPConducir to the foreign charsets.
                    If intCorregirDocTipoCorrecion = (5) OrElse intCorregirDocTipoCorrecion = 6 Then
                        EsExtranjero = True
                        ResDocIdentidad.OcrB = "3.Extranjero"

                        ' Code 6 (three lines starting with dates) gets a fresh binarization at
                        ' contrast 10, minimum font 10 and the slash charset. Code 5 re-reads the
                        ' existing working image with intMinAltoFuente unchanged.
                        If intCorregirDocTipoCorrecion = 6 Then
                            ValorContraste = 10
                            intMinAltoFuente = 10
                            FechaContraBarra = True
                            ResDevuelto = BinarizarSegundoICAO()
                            If ResDevuelto.Codigo <> EResultado.Correcto Then
                                Return ResDevuelto
                            End If
                        End If

                        ResDevuelto = HacerOcrConGuion_NuevoPConducir()
                        ' Reset right after the OCR, so later reads in
                        ' HacerOcrConGuion_NuevoPConducir start from 0 again.
                        intMinAltoFuente = 0
                        If ResDevuelto.Codigo <> EResultado.Correcto Then
                            Return ResDevuelto
                        End If
                        ResDevuelto = ValidarPrimeroSegmentadoNuevo()
                    Else
                        ' A new-layout result other than 5 or 6 still leads to the old-layout data
                        ' read and validation, which overwrites the code the new-layout validator
                        ' set. EsNuevo stays True, so retries still go to the new-layout ladder.
                        ResDevuelto = HacerOcrSoloDatosConGuion()
                        If ResDevuelto.Codigo <> EResultado.Correcto Then
                            Return ResDevuelto
                        End If
                        ResDevuelto = ValidarPrimeroSegmentado()
                    End If
                Else
                    ' A number was read, so the face is treated as the old layout.
                    ResDevuelto = HacerOcrSoloDatosConGuion()
                    If ResDevuelto.Codigo <> EResultado.Correcto Then
                        Return ResDevuelto
                    End If
                    ResDevuelto = ValidarPrimeroSegmentado()
                End If
            ' Foreign permits always set EsExtranjero, so the entry point hands their retries to
            ' Obtener_Datos_NuevoPConducir_CaraA_RestoPasadas whatever this branch decides.
            Case ntnTipoDocumento.PermisoConducirExtranjero
                EsExtranjero = True
                ResDocIdentidad.OcrB = "3.Extranjero"

                Select Case ResDocIdentidad.TipoDeDocumentoAnverso
                    Case ntnTipoCarasDocumento.PConducirFranciaCaraA
                        ResDocIdentidad.CodigoPaisEmisor = "FRA"
                        ResDocIdentidad.CodigoPaisEmisorConfianza = "100"
                        ResDocIdentidad.NacionEmisora = "FRANCIA"

                        ResDocIdentidad.ProvinciaNacimiento = "FRANCIA"
                        ResDocIdentidad.ProvinciaNacimientoEsUnPais = True
                        ResDocIdentidad.ProvinciaNacimientoConfianza = 100

                        EsNuevo = True
                        ResDocIdentidad.OcrB = "4.Extranjero Frances"

                        ' French faces read the footer over the number band at full width and
                        ' parse it with the French footer parser; no validator runs on this path.
                        ResDevuelto = HacerOcrPie_NuevoPConducirFrances()
                        If ResDevuelto.Codigo <> EResultado.Correcto Then
                            Return ResDevuelto
                        End If

                        clsObtenerPConducir = New ClassPConducir_ObtenerDatos(ResDocIdentidad)
                        ResDevuelto = clsObtenerPConducir.ObtenerPie_PConducir_NuevoFrances(arrOCR)

                        ' Forces a data-only retry after this pass.
                        intCorregirDocTipoCorrecion = 2
                        intMinAltoFuente = 22
                    Case ntnTipoCarasDocumento.PConducirItaliaCaraA
                        ' Italian faces are binarized again at contrast 20 and read with minimum
                        ' font 10. FechaContraBarra together with ProvinciaNacimiento ITALIA
                        ' selects the Italian charset. EsNuevo is not set here; EsExtranjero alone
                        ' sends retries to the new-layout ladder.
                        ValorContraste = 20
                        intMinAltoFuente = 10
                        FechaContraBarra = True

                        ResDocIdentidad.CodigoPaisEmisor = "ITA"
                        ResDocIdentidad.CodigoPaisEmisorConfianza = "100"
                        ResDocIdentidad.NacionEmisora = "ITALIA"
                        ResDocIdentidad.ProvinciaNacimiento = "ITALIA"
                        ResDocIdentidad.ProvinciaNacimientoEsUnPais = True
                        ResDocIdentidad.ProvinciaNacimientoConfianza = 100
                        EsExtranjero = True

                        ResDevuelto = BinarizarSegundoICAO()


                        If ResDevuelto.Codigo <> EResultado.Correcto Then
                            Return ResDevuelto
                        End If

                        ResDevuelto = HacerOcrConGuion_NuevoPConducir()
                        intMinAltoFuente = 0

                        If ResDevuelto.Codigo <> EResultado.Correcto Then
                            Return ResDevuelto
                        End If
                        ResDevuelto = ValidarPrimeroSegmentadoNuevo()

                    Case Else

                        ' Other foreign faces follow the same split as Spanish ones: an empty
                        ' number means the new-layout reading, otherwise the old-layout one.
                        If String.IsNullOrEmpty(strNumero) Then
                            ResDevuelto = HacerOcrConGuion_NuevoPConducir()
                            If ResDevuelto.Codigo <> EResultado.Correcto Then
                                Return ResDevuelto
                            End If
                            ResDevuelto = ValidarPrimeroSegmentadoNuevo()

                            If intCorregirDocTipoCorrecion = 5 OrElse intCorregirDocTipoCorrecion = 6 Then

                                ' On 5 or 6 the same OCR is repeated. Between the two reads the
                                ' only change is that HacerOcrConGuion_NuevoPConducir may have
                                ' enlarged nHeight by 25.
                                ResDevuelto = HacerOcrConGuion_NuevoPConducir()
                                intMinAltoFuente = 0
                                If ResDevuelto.Codigo <> EResultado.Correcto Then
                                    Return ResDevuelto
                                End If
                                ResDevuelto = ValidarPrimeroSegmentadoNuevo()

                            End If

                        Else
                            ResDevuelto = HacerOcrSoloDatosConGuion()
                            If ResDevuelto.Codigo <> EResultado.Correcto Then
                                Return ResDevuelto
                            End If
                            ResDevuelto = ValidarPrimeroSegmentado()

                        End If

                End Select

            Case Else

        End Select


        ' Both arms return ResDevuelto unchanged, so the entry point sees the code from the last
        ' parse or decision call.
        Select Case ResDevuelto.Codigo
            Case EResultado.Correcto
                Return ResDevuelto
            Case Else
                Return ResDevuelto
        End Select


    End Function


    ''' <summary>
    ''' Clones the source into imageid3 and dithers it straight to black and white with
    ''' Floyd-Steinberg. Unlike BinarizarSegundoICAO, it applies no contrast, brightness or deskew.
    ''' It assigns imageid3 without releasing it first, so imageid3 must be 0 or already released.
    ''' </summary>
    Private Function BinarizarPrimeroSegmentado() As Resultado
        Dim ResDevuelto As New Resultado
        ResDevuelto.Codigo = EResultado.Correcto

        imageid3 = oGdPictureImaging.CreateClonedGdPictureImage(ImagenCompletaBinarizada)

        If oGdPictureImaging.GetStat <> GdPictureStatus.OK Then
            ResDevuelto.Codigo = EResultado.ErrorImagen
            Return ResDevuelto
        End If

        ' Clears any region of interest before the whole-image filter runs.
        oGdPictureImaging.ResetROI()

        oGdPictureImaging.FxBlackNWhite(imageid3, BitonalReduction.BitonalReductionFloydSteinberg)
        Return ResDevuelto

    End Function


    ''' <summary>
    ''' Old-layout validation. It parses the number into ResDocIdentidad, then parses and judges the
    ''' data if the lines fit the old layout, and finally turns the remaining doubts into the retry
    ''' code. Only the last parse or decision call's Resultado is returned.
    ''' </summary>
    Private Function ValidarPrimeroSegmentado() As Resultado
        Dim ResDevuelto As New Resultado
        ResDevuelto.Codigo = EResultado.Correcto
        intCorregirDocTipoCorrecion = 0

        clsObtenerPConducir = New ClassPConducir_ObtenerDatos(ResDocIdentidad)
        ResDevuelto = clsObtenerPConducir.ObtenerNumero_PConducirA(strNumero)

        ProcTomaDecisionesPConducir = New Class_PConducir_TomaDecisiones(ResDocIdentidad)
        ResDevuelto = ProcTomaDecisionesPConducir.TomaDecisionesNumeroDoc(EsExtranjero)


        ' Missing OCR, fewer than two lines, or two numeric first lines give 5 at once, without
        ' the number increment. And binds tighter than OrElse, so the numeric test forms the third
        ' operand only.
        If arrOCR Is Nothing OrElse arrOCR.Length < 2 OrElse IsNumeric((arrOCR(0))) And IsNumeric((arrOCR(1))) Then
            intCorregirDocTipoCorrecion = 5
            Return ResDevuelto
        End If

        ' A layout mismatch folds the number into the code directly: 3 when number confidence is
        ' at most 90, otherwise 2.
        If Not ArrayValidoPConducirAntiguo(arrOCR) Then
            If ResDocIdentidad.NumeroDocumentoConfianza <= 90 Then
                intCorregirDocTipoCorrecion = 3
            Else
                intCorregirDocTipoCorrecion = 2
            End If

            Return ResDevuelto
        End If

        ' Parses the data lines into ResDocIdentidad. TomaDecisionesDatos then gets False where
        ' the other calls pass EsExtranjero.
        ResDevuelto = clsObtenerPConducir.ObtenerDatos_PConducirA(arrOCR)
        '***Procesar Tomas de decisiones en caso de que vaya bien la resolución
        ResDevuelto = ProcTomaDecisionesPConducir.TomaDecisionesDatos(False)

        '1. Evaluar Calidad de Información, para solicitar o no una nueva imagen para poder mejorar - Leer Segunda cara

        If String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) OrElse _
            String.IsNullOrEmpty(ResDocIdentidad.FechaExpedicion) OrElse _
            String.IsNullOrEmpty(ResDocIdentidad.FechaNacimiento) Then
            ' The rules are tried in order and the first match sets 2. They cover a missing date,
            ' a missing NombrePropioBis or first surname, any date confidence under 90, and weak
            ' surnames or given name on records born in ESPAÑA. Depending on the rule, weak means
            ' under 50 or at most 75, and some rules apply only to names containing a space. A
            ' zero name confidence or a zero birthplace confidence also matches.
            intCorregirDocTipoCorrecion = 2
        ElseIf String.IsNullOrEmpty(ResDocIdentidad.NombrePropioBis) Or String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimero) Then
            intCorregirDocTipoCorrecion = 2
        ElseIf ResDocIdentidad.FechaCaducidadConfianza < 90 OrElse _
            ResDocIdentidad.FechaExpedicionConfianza < 90 OrElse _
            ResDocIdentidad.FechaNacimientoConfianza < 90 Then
            intCorregirDocTipoCorrecion = 2
        ElseIf ResDocIdentidad.NombreApellidoSegundoConfianza < 50 AndAlso Not String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoSegundo) AndAlso _
            ResDocIdentidad.ProvinciaNacimiento = "ESPAÑA" Then
            intCorregirDocTipoCorrecion = 2
        ElseIf ResDocIdentidad.NombreApellidoPrimeroConfianza < 50 AndAlso Not String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimero) AndAlso _
        ResDocIdentidad.NombreApellidoPrimero.Contains(" ") AndAlso ResDocIdentidad.ProvinciaNacimiento = "ESPAÑA" Then
            intCorregirDocTipoCorrecion = 2
        ElseIf ResDocIdentidad.NombreApellidoSegundoConfianza <= 75 AndAlso Not String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoSegundo) AndAlso _
            ResDocIdentidad.NombreApellidoSegundo.Contains(" ") AndAlso ResDocIdentidad.ProvinciaNacimiento = "ESPAÑA" Then
            intCorregirDocTipoCorrecion = 2
        ElseIf ResDocIdentidad.NombreApellidoPrimeroConfianza <= 75 AndAlso Not String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimero) AndAlso _
                ResDocIdentidad.ProvinciaNacimiento = "ESPAÑA" Then
            intCorregirDocTipoCorrecion = 2
        ElseIf ResDocIdentidad.NombrePropioConfianza <= 75 AndAlso Not String.IsNullOrEmpty(ResDocIdentidad.NombrePropio) AndAlso _
        ResDocIdentidad.ProvinciaNacimiento = "ESPAÑA" Then
            intCorregirDocTipoCorrecion = 2

        ElseIf ResDocIdentidad.NombrePropioConfianza < 50 AndAlso ResDocIdentidad.NombreApellidoPrimeroConfianza < 50 AndAlso ResDocIdentidad.ProvinciaNacimiento = "ESPAÑA" Then
            intCorregirDocTipoCorrecion = 2
        ElseIf ResDocIdentidad.NombrePropioConfianza = 0 OrElse ResDocIdentidad.NombreApellidoPrimeroConfianza = 0 Then
            intCorregirDocTipoCorrecion = 2

        ElseIf ResDocIdentidad.ProvinciaNacimientoConfianza = 0 Then
            intCorregirDocTipoCorrecion = 2

        End If

        ' Adds the number retry. With every data rule passing and number confidence 90 the code
        ' becomes 1; with a missing date and confidence 80 it becomes 3.
        If ResDocIdentidad.NumeroDocumentoConfianza <= 90 Then
            intCorregirDocTipoCorrecion += 1
        End If

        Return ResDevuelto

    End Function


    ''' <summary>
    ''' Reads the number band of imageid3 into strNumero. The ROI is set just for this OCRDoc call
    ''' and cleared afterwards, so the next SetROI starts clean.
    ''' </summary>
    Private Function HacerOCRSoloNumero() As Resultado
        'Verificar si es o no de dni electronico y Hacer OCR de numero y posible nueva version 
        Dim ResDevuelto As New Resultado
        ResDevuelto.Codigo = EResultado.Correcto

        strNumero = ""
        oGdPictureImaging.SetROI(nLeftnum, nTopnum, nWidthnum, nHeightNum)

        ResDevuelto = OCRDoc(imageid3, strNumero, 2, 17, 0, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿-", 0, 0)

        ' Only reads longer than 7 characters are compacted: '1234 5678 Z' becomes '12345678Z'.
        ' Shorter reads are kept as returned, spaces included.
        If Not String.IsNullOrWhiteSpace(strNumero) AndAlso strNumero.Length > 7 Then
            strNumero = strNumero.Replace(vbCrLf, " ").Replace(" ", "")
        End If

        oGdPictureImaging.ResetROI()
        Return ResDevuelto

    End Function

    ''' <summary>
    ''' Reads the data band into arrOCR, splitting on carriage returns, and passes the lines through
    ''' LimpiarArrayOCR before any validator sees them.
    ''' </summary>
    Private Function HacerOcrSoloDatosConGuion() As Resultado
        Dim ResDevuelto As New Resultado
        ResDevuelto.Codigo = EResultado.Correcto

        Dim strOCR As String = String.Empty

        oGdPictureImaging.SetROI(nLeft, nTop, nWidth, nHeight)

        ResDevuelto = OCRDoc(imageid3, strOCR, 2, 14, 30, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿-", 0, 0)

        arrOCR = strOCR.Split(Chr(13))
        arrOCR = LimpiarArrayOCR(arrOCR)

        oGdPictureImaging.ResetROI()
        Return ResDevuelto

    End Function


    ''' <summary>
    ''' Old-layout retry for codes 3, 5 and 6, and the fallback of ProcesarSegundosPConducir. One
    ''' binarization serves both reads: the data band goes to arrOCR, and the number band is re-read
    ''' and parsed into ResDocIdentidad only when number confidence is under 90. Data lines that fit
    ''' the old layout are parsed into a fresh SegundoDocIdentidad and merged.
    ''' </summary>
    Private Function ProcesarSegundoDatosNumero() As Resultado
        Dim ResdevueltoOCR2 As New Resultado
        ResdevueltoOCR2.Codigo = EResultado.Correcto

        ResdevueltoOCR2 = BinarizarSegundoICAO()

        If ResdevueltoOCR2.Codigo <> EResultado.Correcto Then
            Return ResdevueltoOCR2
        End If

        ResdevueltoOCR2 = HacerOcrSoloDatosConGuion()
        ' When this branch runs, its Resultado replaces the data OCR's, so the check below sees
        ' only the number step's code.
        If ResDocIdentidad.NumeroDocumentoConfianza < 90 Then
            ResdevueltoOCR2 = HacerOCRSoloNumero()
            clsObtenerPConducir = New ClassPConducir_ObtenerDatos(ResDocIdentidad)
            ResdevueltoOCR2 = clsObtenerPConducir.ObtenerNumero_PConducirA(strNumero)

            ProcTomaDecisionesPConducir = New Class_PConducir_TomaDecisiones(ResDocIdentidad)
            ResdevueltoOCR2 = ProcTomaDecisionesPConducir.TomaDecisionesNumeroDoc(EsExtranjero)
        End If

        If ResdevueltoOCR2.Codigo <> EResultado.Correcto Then
            Return ResdevueltoOCR2
        End If

        ' Callers recompute the code with the validator before they read it again.
        If arrOCR Is Nothing OrElse arrOCR.Length < 2 OrElse IsNumeric((arrOCR(0))) And IsNumeric((arrOCR(1))) Then
            intCorregirDocTipoCorrecion = 4
            Return ResdevueltoOCR2
        End If

        If Not ArrayValidoPConducirAntiguo(arrOCR) Then
            If ResDocIdentidad.NumeroDocumentoConfianza <= 90 Then
                intCorregirDocTipoCorrecion = 3
            Else
                intCorregirDocTipoCorrecion = 2
            End If

            Return ResdevueltoOCR2
        End If

        ' A new record for each retry keeps this reading apart from ResDocIdentidad, so
        ' DecidirMejoresCamposDatos can compare the two.
        SegundoDocIdentidad = New ntnDocumentoIdentidad
        clsObtenerPConducir = New ClassPConducir_ObtenerDatos(SegundoDocIdentidad)

        ResdevueltoOCR2 = clsObtenerPConducir.ObtenerDatos_PConducirA(arrOCR)
        ProcTomaDecisionesPConducir = New Class_PConducir_TomaDecisiones(SegundoDocIdentidad)
        ResdevueltoOCR2 = ProcTomaDecisionesPConducir.TomaDecisionesDatos(False)

        DecidirMejoresCamposDatos()
        Return ResdevueltoOCR2

    End Function

    ''' <summary>
    ''' Rebuilds imageid3 for a retry. It releases the previous working image, clones the untouched
    ''' source, applies brightness and contrast when nonzero, dithers with Floyd-Steinberg, and
    ''' deskews when ConDeskew is set.
    ''' </summary>
    Private Function BinarizarSegundoICAO() As Resultado
        Dim ResDevuelto As New Resultado
        ResDevuelto.Codigo = EResultado.Correcto

        ' Zero means nothing is held, either at the start or after the entry point released and
        ' cleared the image.
        If imageid3 <> 0 Then
            oGdPictureImaging.ReleaseGdPictureImage(imageid3)
        End If

        ' Cloning from ImagenCompletaBinarizada rather than from imageid3 means each pass starts
        ' from the same pixels.
        imageid3 = oGdPictureImaging.CreateClonedGdPictureImage(ImagenCompletaBinarizada)
        If oGdPictureImaging.GetStat <> GdPictureStatus.OK Then
            ResDevuelto.Codigo = EResultado.ErrorImagen
            Return ResDevuelto
        End If

        oGdPictureImaging.ResetROI()

        If ValorBrillo <> 0 Then
            oGdPictureImaging.SetBrightness(imageid3, ValorBrillo)
        End If
        If ValorContraste <> 0 Then
            oGdPictureImaging.SetContrast(imageid3, ValorContraste)
        End If
        oGdPictureImaging.FxBlackNWhite(imageid3, BitonalReduction.BitonalReductionFloydSteinberg)
        ' The number checks at the end of the new-layout ladder clear ConDeskew, and nothing here
        ' sets it back.
        If ConDeskew Then
            oGdPictureImaging.AutoDeskew(imageid3)
        End If
        Return ResDevuelto

    End Function

    ''' <summary>
    ''' Number-only retry. An empty read returns early without touching the number fields, so a
    ''' blank result never replaces an earlier number.
    ''' </summary>
    Private Function ProcesarSegundoSoloNumero() As Resultado
        Dim ResdevueltoOCR2 As New Resultado
        ResdevueltoOCR2.Codigo = EResultado.Correcto

        ResdevueltoOCR2 = BinarizarSegundoICAO()

        If ResdevueltoOCR2.Codigo <> EResultado.Correcto Then
            Return ResdevueltoOCR2
        End If
        ResdevueltoOCR2 = HacerOCRSoloNumero()
        If String.IsNullOrEmpty(strNumero) Then
            Return ResdevueltoOCR2
        End If

        clsObtenerPConducir = New ClassPConducir_ObtenerDatos(ResDocIdentidad)
        ResdevueltoOCR2 = clsObtenerPConducir.ObtenerNumero_PConducirA(strNumero)

        ProcTomaDecisionesPConducir = New Class_PConducir_TomaDecisiones(ResDocIdentidad)
        ResdevueltoOCR2 = ProcTomaDecisionesPConducir.TomaDecisionesNumeroDoc(EsExtranjero)

        Return ResdevueltoOCR2

    End Function
    ''' <summary>
    ''' Data-only retry on the old layout. It re-binarizes, reads the data band, and merges a fresh
    ''' parse when the lines fit the old layout.
    ''' </summary>
    Private Function ProcesarSegundoSoloDatos() As Resultado
        Dim ResdevueltoOCR2 As New Resultado
        ResdevueltoOCR2.Codigo = EResultado.Correcto

        ResdevueltoOCR2 = BinarizarSegundoICAO()

        If ResdevueltoOCR2.Codigo <> EResultado.Correcto Then
            Return ResdevueltoOCR2
        End If

        ResdevueltoOCR2 = HacerOcrSoloDatosConGuion()

        If ResdevueltoOCR2.Codigo <> EResultado.Correcto Then
            Return ResdevueltoOCR2
        End If

        ' Unusable lines give 5 and a layout mismatch gives 2, without looking at number
        ' confidence; the entry point recomputes the code right after.
        If arrOCR Is Nothing OrElse arrOCR.Length < 2 OrElse IsNumeric((arrOCR(0))) And IsNumeric((arrOCR(1))) Then
            intCorregirDocTipoCorrecion = 5
            Return ResdevueltoOCR2
        End If

        If Not ArrayValidoPConducirAntiguo(arrOCR) Then
            intCorregirDocTipoCorrecion = 2
            Return ResdevueltoOCR2
        End If

        SegundoDocIdentidad = New ntnDocumentoIdentidad
        clsObtenerPConducir = New ClassPConducir_ObtenerDatos(SegundoDocIdentidad)

        ResdevueltoOCR2 = clsObtenerPConducir.ObtenerDatos_PConducirA(arrOCR)
        ProcTomaDecisionesPConducir = New Class_PConducir_TomaDecisiones(SegundoDocIdentidad)
        ResdevueltoOCR2 = ProcTomaDecisionesPConducir.TomaDecisionesDatos(False)

        DecidirMejoresCamposDatos()

        Return ResdevueltoOCR2

    End Function

    ''' <summary>
    ''' Merges SegundoDocIdentidad into ResDocIdentidad field by field. A retry value wins when the
    ''' stored one is empty or low in confidence and the retry value passes the checks shown. Given
    ''' names, and some surnames, go through the Decidir routines via their OCRB slots. Birthplace,
    ''' dates and surnames that win on confidence are copied together with their confidence.
    ''' </summary>
    Private Sub DecidirMejoresCamposDatos()

        Dim clsTDecisioneOCR2 As New Class_PConducir_TomaDecisiones(ResDocIdentidad)

        ' A birthplace under 90 that differs from the retry's is replaced outright when it is
        ' empty. Otherwise the retry's value is taken only if it is non-empty and passes
        ' EsCadenaCorrectaSoloLetras.
        If ResDocIdentidad.ProvinciaNacimientoConfianza < 90 AndAlso ResDocIdentidad.ProvinciaNacimiento <> SegundoDocIdentidad.ProvinciaNacimiento Then
            If String.IsNullOrEmpty(ResDocIdentidad.ProvinciaNacimiento) Then
                ResDocIdentidad.ProvinciaNacimiento = SegundoDocIdentidad.ProvinciaNacimiento
                ResDocIdentidad.ProvinciaNacimientoConfianza = SegundoDocIdentidad.ProvinciaNacimientoConfianza
            ElseIf Not String.IsNullOrEmpty(SegundoDocIdentidad.ProvinciaNacimiento) Then
                If EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.ProvinciaNacimiento) Then
                    ResDocIdentidad.ProvinciaNacimiento = SegundoDocIdentidad.ProvinciaNacimiento
                    ResDocIdentidad.ProvinciaNacimientoConfianza = SegundoDocIdentidad.ProvinciaNacimientoConfianza
                End If
            End If

        End If

        ' A retry birthplace read at 100 that is not ESPAÑA overrides the stored value, even a
        ' high-confidence one. A retry ESPAÑA at 100 never overrides here.
        If ResDocIdentidad.ProvinciaNacimiento <> SegundoDocIdentidad.ProvinciaNacimiento Then
            If SegundoDocIdentidad.ProvinciaNacimientoConfianza = 100 Then
                If SegundoDocIdentidad.ProvinciaNacimiento <> "ESPAÑA" Then
                    ResDocIdentidad.ProvinciaNacimiento = SegundoDocIdentidad.ProvinciaNacimiento
                    ResDocIdentidad.ProvinciaNacimientoConfianza = SegundoDocIdentidad.ProvinciaNacimientoConfianza
                End If
            End If
        End If

        ' When the given name is under 90 and both values are present but different, the retry's
        ' spelling goes to NombrePropioCaraOCRB and through DecidirNombrePropio. This needs it to
        ' pass EsCadenaCorrectaSoloLetras and to have at least the stored confidence.
        If ResDocIdentidad.NombrePropioConfianza < 90 Then
            If Not String.IsNullOrEmpty(ResDocIdentidad.NombrePropio) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.NombrePropio) AndAlso ResDocIdentidad.NombrePropio <> SegundoDocIdentidad.NombrePropio Then
                If String.IsNullOrEmpty(ResDocIdentidad.NombrePropio) OrElse _
                    (Not String.IsNullOrEmpty(SegundoDocIdentidad.NombrePropio) AndAlso EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.NombrePropio)) Then
                    If ResDocIdentidad.NombrePropioConfianza <= SegundoDocIdentidad.NombrePropioConfianza Then
                        ResDocIdentidad.NombrePropioBis = String.Empty
                        ResDocIdentidad.NombrePropioCaraOCRB = SegundoDocIdentidad.NombrePropio 'va en ocr
                        DecidirNombrePropio(ResDocIdentidad)
                        ' After this adoption the jump skips the H-for-M comparison, so that block
                        ' runs only when no adoption happened above.
                        GoTo saltoNombrePropio
                    End If
                End If
            End If
        End If
        '17/03/2020
        If Not String.IsNullOrEmpty(SegundoDocIdentidad.NombrePropio) AndAlso _
            Not String.IsNullOrEmpty(ResDocIdentidad.NombrePropio) _
            AndAlso ResDocIdentidad.NombrePropio <> SegundoDocIdentidad.NombrePropio Then
            ' When the stored given name, run through Cambiar_H_por_M, equals the retry's and both
            ' confidences are equal, the retry's spelling is sent through DecidirNombrePropio.
            If Cambiar_H_por_M(ResDocIdentidad.NombrePropio) = SegundoDocIdentidad.NombrePropio Then
                If ResDocIdentidad.NombrePropioConfianza = SegundoDocIdentidad.NombrePropioConfianza Then
                    ResDocIdentidad.NombrePropioBis = String.Empty
                    ResDocIdentidad.NombrePropioCaraOCRB = SegundoDocIdentidad.NombrePropio 'va en ocr
                    DecidirNombrePropio(ResDocIdentidad)
                End If
            End If
        Else
            ' Reached when either name is empty or the two match. Only a missing stored name with
            ' a present retry name leads to adoption here.
            If Not String.IsNullOrEmpty(SegundoDocIdentidad.NombrePropio) Then
                If String.IsNullOrEmpty(ResDocIdentidad.NombrePropio) Then
                    ResDocIdentidad.NombrePropioBis = String.Empty

                    ResDocIdentidad.NombrePropioCaraOCRB = SegundoDocIdentidad.NombrePropio 'va en ocr
                    DecidirNombrePropio(ResDocIdentidad)
                End If
            End If
        End If

saltoNombrePropio:
        ' An empty stored first surname takes the retry's through DecidirApellidoPrimero.
        ' Otherwise a stored surname at confidence at most 90 can be replaced in all three slots
        ' with its confidence. That needs both names present and different, and the retry's must
        ' pass EsCadenaCorrectaSoloLetras.
        If Not String.IsNullOrEmpty(SegundoDocIdentidad.NombreApellidoPrimero) AndAlso String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimero) Then
            ResDocIdentidad.NombreApellidoPrimeroBis = String.Empty
            ResDocIdentidad.NombreApellidoPrimeroOCRB = SegundoDocIdentidad.NombreApellidoPrimero 'va en ocr
            DecidirApellidoPrimero(ResDocIdentidad)
        ElseIf ResDocIdentidad.NombreApellidoPrimeroConfianza <= 90 AndAlso Not String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimero) AndAlso _
            Not String.IsNullOrEmpty(SegundoDocIdentidad.NombreApellidoPrimero) AndAlso _
            ResDocIdentidad.NombreApellidoPrimero <> SegundoDocIdentidad.NombreApellidoPrimero Then
            If String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimero) OrElse _
                (Not String.IsNullOrEmpty(SegundoDocIdentidad.NombreApellidoPrimero) AndAlso EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.NombreApellidoPrimero)) Then
                ' Example: stored 70, retry 85, and a stored second surname different from the
                ' retry's first surname; the first alternative passes. If the retry's first
                ' surname equals the stored second surname, only a retry confidence of 100 above
                ' the stored one can still adopt it.
                If (ResDocIdentidad.NombreApellidoPrimeroConfianza < SegundoDocIdentidad.NombreApellidoPrimeroConfianza AndAlso _
                        ResDocIdentidad.NombreApellidoSegundo <> SegundoDocIdentidad.NombreApellidoPrimero) OrElse _
                    (ResDocIdentidad.NombreApellidoPrimeroConfianza < SegundoDocIdentidad.NombreApellidoPrimeroConfianza AndAlso _
                        SegundoDocIdentidad.NombreApellidoPrimeroConfianza = 100) OrElse _
                    (ResDocIdentidad.NombreApellidoPrimeroConfianza = SegundoDocIdentidad.NombreApellidoPrimeroConfianza AndAlso _
                        SegundoDocIdentidad.NombreApellidoPrimeroConfianza = 100 AndAlso _
                        ResDocIdentidad.NombreApellidoSegundo <> SegundoDocIdentidad.NombreApellidoPrimero) OrElse _
                    (ResDocIdentidad.NombreApellidoPrimeroConfianza <= SegundoDocIdentidad.NombreApellidoPrimeroConfianza AndAlso _
                        ResDocIdentidad.NombreApellidoSegundo <> SegundoDocIdentidad.NombreApellidoPrimero AndAlso _
                        SegundoDocIdentidad.ProvinciaNacimiento <> "ESPAÑA") Then
                    ResDocIdentidad.NombreApellidoPrimeroOCRB = SegundoDocIdentidad.NombreApellidoPrimero
                    ResDocIdentidad.NombreApellidoPrimeroBis = SegundoDocIdentidad.NombreApellidoPrimero
                    ResDocIdentidad.NombreApellidoPrimero = SegundoDocIdentidad.NombreApellidoPrimero
                    ResDocIdentidad.NombreApellidoPrimeroConfianza = SegundoDocIdentidad.NombreApellidoPrimeroConfianza
                End If
            End If
        End If

        ' This applies to a second surname at confidence at most 90 with either side empty, on a
        ' record whose birthplace is not ESPAÑA. The stored second surname is cleared and all
        ' second-surname merging is skipped, but its confidence keeps its old value.
        If ResDocIdentidad.NombreApellidoSegundoConfianza <= 90 Then
            If String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoSegundo) OrElse String.IsNullOrEmpty(SegundoDocIdentidad.NombreApellidoSegundo) Then
                If ResDocIdentidad.ProvinciaNacimiento <> "ESPAÑA" Then
                    ResDocIdentidad.NombreApellidoSegundo = Nothing
                    GoTo salto
                End If
            End If
        End If


        ' Otherwise a differing second surname is considered when the stored one is empty or the
        ' retry's passes EsCadenaCorrectaSoloLetras. A higher retry confidence copies it outright,
        ' an equal one goes through DecidirApellidoSegundo, and a lower one is ignored.
        If ResDocIdentidad.NombreApellidoSegundoConfianza <= 90 AndAlso _
                ResDocIdentidad.NombreApellidoSegundo <> SegundoDocIdentidad.NombreApellidoSegundo Then
            If String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoSegundo) OrElse _
                (Not String.IsNullOrEmpty(SegundoDocIdentidad.NombreApellidoSegundo) AndAlso EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.NombreApellidoSegundo)) Then
                If SegundoDocIdentidad.NombreApellidoSegundoConfianza > ResDocIdentidad.NombreApellidoSegundoConfianza Then
                    ResDocIdentidad.NombreApellidoSegundo = SegundoDocIdentidad.NombreApellidoSegundo
                    ResDocIdentidad.NombreApellidoSegundoBis = SegundoDocIdentidad.NombreApellidoSegundo
                    ResDocIdentidad.NombreApellidoSegundoConfianza = SegundoDocIdentidad.NombreApellidoSegundoConfianza

                ElseIf SegundoDocIdentidad.NombreApellidoSegundoConfianza = ResDocIdentidad.NombreApellidoSegundoConfianza Then
                    ResDocIdentidad.NombreApellidoSegundoOCRB = SegundoDocIdentidad.NombreApellidoSegundo 'va en ocr
                    DecidirApellidoSegundo(ResDocIdentidad)

                End If
            End If
        End If
salto:
        ' AndAlso binds tighter than OrElse, so the retry's expedition date is taken in two cases.
        ' The first needs stored confidence at most 90, two differing dates, and either an empty
        ' stored date or a retry date that passes IsDate after DarFormatoFeccha. The second is
        ' whenever the stored date is empty and the retry's is not, whatever the confidences.
        If ResDocIdentidad.FechaExpedicionConfianza <= 90 AndAlso _
            ResDocIdentidad.FechaExpedicion <> SegundoDocIdentidad.FechaExpedicion AndAlso _
            (String.IsNullOrEmpty(ResDocIdentidad.FechaExpedicion) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaExpedicion) AndAlso _
            IsDate(DarFormatoFeccha(SegundoDocIdentidad.FechaExpedicion, True)))) OrElse _
            (String.IsNullOrEmpty(ResDocIdentidad.FechaExpedicion) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaExpedicion)) Then
            ResDocIdentidad.FechaExpedicion = SegundoDocIdentidad.FechaExpedicion
            ResDocIdentidad.FechaExpedicionConfianza = SegundoDocIdentidad.FechaExpedicionConfianza

        End If

        ' When both dates were read at 100 but differ, on a non-new permit a stored date before
        ' 2000 yields to the retry's. Example: stored 15/06/1998 and retry 15/06/2008, parsed day
        ' first, give a DateDiff in years to 01/01/2000 of 2, above 0, so 2008 is kept.
        If ResDocIdentidad.FechaExpedicionConfianza = 100 Then
            If SegundoDocIdentidad.FechaExpedicionConfianza = 100 Then
                If ResDocIdentidad.FechaExpedicion <> SegundoDocIdentidad.FechaExpedicion Then
                    If DateDiff(DateInterval.Year, CDate(ResDocIdentidad.FechaExpedicion), CDate("01/01/2000")) > 0 AndAlso Not EsNuevo Then
                        ResDocIdentidad.FechaExpedicion = SegundoDocIdentidad.FechaExpedicion
                        ResDocIdentidad.FechaExpedicionConfianza = SegundoDocIdentidad.FechaExpedicionConfianza
                    End If
                End If
            End If
        End If
        '*******************
        If ResDocIdentidad.FechaCaducidadConfianza <= 90 AndAlso _
            ResDocIdentidad.FechaCaducidad <> SegundoDocIdentidad.FechaCaducidad AndAlso _
            (String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaCaducidad) AndAlso _
            IsDate(DarFormatoFeccha(SegundoDocIdentidad.FechaCaducidad, True)))) OrElse _
            (String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaCaducidad)) Then
            ' The expiry date follows the same rule as the expedition date, with the same
            ' at-most-90 threshold.
            ResDocIdentidad.FechaCaducidad = SegundoDocIdentidad.FechaCaducidad
            ResDocIdentidad.FechaCaducidadConfianza = SegundoDocIdentidad.FechaCaducidadConfianza
        End If

        '*******************

        If ResDocIdentidad.FechaNacimientoConfianza < 90 AndAlso _
            ResDocIdentidad.FechaNacimiento <> SegundoDocIdentidad.FechaNacimiento AndAlso _
            (String.IsNullOrEmpty(ResDocIdentidad.FechaNacimiento) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaNacimiento) AndAlso _
            IsDate(DarFormatoFeccha(SegundoDocIdentidad.FechaNacimiento, True)))) OrElse _
            (String.IsNullOrEmpty(ResDocIdentidad.FechaNacimiento) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaNacimiento)) Then
            ' The birth date uses a strict under-90 threshold. A stored birth date at exactly 90
            ' is kept, while expedition and expiry dates at 90 can still be replaced.
            ResDocIdentidad.FechaNacimiento = SegundoDocIdentidad.FechaNacimiento
            ResDocIdentidad.FechaNacimientoConfianza = SegundoDocIdentidad.FechaNacimientoConfianza
        End If
    End Sub


    Private Sub DebugPrintDatos(ByVal strTitulo As String)
    End Sub

    Private Sub DebugPrintOCR(ByVal strTitulo As String)
    End Sub

    ''' <summary>
    ''' Revalidates ResDocIdentidad after an old-layout retry and rewrites
    ''' intCorregirDocTipoCorrecion from scratch. Unlike ValidarPrimeroSegmentado, it checks
    ''' emptiness only for the expiry date, adds the 'IVI' rules and uses a strict under-90 number
    ''' test. The Resultado it returns carries Correcto.
    ''' </summary>
    Private Function ValidarSegundos_DatosICAO() As Resultado
        'Verificar si_el 2 ocr del icao da valores diferentes
        Dim ResDevuelto As New Resultado
        ResDevuelto.Codigo = EResultado.Correcto

        intCorregirDocTipoCorrecion = 0
        ' Debug.WriteLine output appears only in builds with DEBUG defined.
        Debug.WriteLine("NumeroConfianza" & ResDocIdentidad.NumeroDocumentoConfianza.ToString) 'N
        Debug.WriteLine("FechaCaducidadConfianza" & ResDocIdentidad.FechaCaducidadConfianza.ToString) '2
        Debug.WriteLine("NombreApellidoPrimeroConfianza" & ResDocIdentidad.NombreApellidoPrimeroConfianza.ToString)
        Debug.WriteLine("NombreApellidoSegundoConfianza" & ResDocIdentidad.NombreApellidoSegundoConfianza.ToString) 'A
        Debug.WriteLine("NombrePropioConfianza" & ResDocIdentidad.NombrePropioConfianza.ToString)
        Debug.WriteLine("ProvinciaNacimientoConfianza" & ResDocIdentidad.ProvinciaNacimientoConfianza.ToString) 'P
        Debug.WriteLine("FechaExpedicionConfianza" & ResDocIdentidad.FechaExpedicionConfianza.ToString) 'E
        Debug.WriteLine("FechaNacimientoConfianza" & ResDocIdentidad.FechaNacimientoConfianza.ToString) 'F


        'Evaluar Calidad de Información, para solicitar o no una nueva imagen para poder mejorar
        If String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) OrElse _
            ResDocIdentidad.FechaCaducidadConfianza < 90 Then
            intCorregirDocTipoCorrecion = 2

        ElseIf ResDocIdentidad.FechaCaducidadConfianza < 90 OrElse _
            ResDocIdentidad.FechaExpedicionConfianza < 90 OrElse _
            ResDocIdentidad.FechaNacimientoConfianza < 90 Then
            intCorregirDocTipoCorrecion = 2

        ElseIf ResDocIdentidad.NombreApellidoSegundoConfianza < 50 AndAlso Not String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoSegundo) AndAlso _
            ResDocIdentidad.ProvinciaNacimiento = "ESPAÑA" Then
            intCorregirDocTipoCorrecion = 2

        ElseIf ResDocIdentidad.NombreApellidoPrimeroConfianza < 50 AndAlso Not String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimero) AndAlso _
            ResDocIdentidad.ProvinciaNacimiento = "ESPAÑA" Then
            intCorregirDocTipoCorrecion = 2

        ElseIf ResDocIdentidad.NombrePropioConfianza <= 75 AndAlso Not String.IsNullOrEmpty(ResDocIdentidad.NombrePropio) AndAlso _
            ResDocIdentidad.ProvinciaNacimiento = "ESPAÑA" Then
            intCorregirDocTipoCorrecion = 2
        ElseIf ResDocIdentidad.NombrePropioConfianza < 50 AndAlso ResDocIdentidad.NombreApellidoPrimeroConfianza < 50 AndAlso _
            ResDocIdentidad.ProvinciaNacimiento = "ESPAÑA" Then
            intCorregirDocTipoCorrecion = 2
        ElseIf ResDocIdentidad.NombreApellidoSegundoConfianza <= 75 AndAlso Not String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoSegundo) AndAlso _
        ResDocIdentidad.NombreApellidoSegundo.Contains(" ") AndAlso ResDocIdentidad.ProvinciaNacimiento = "ESPAÑA" Then
            intCorregirDocTipoCorrecion = 2

        ElseIf ResDocIdentidad.NombreApellidoPrimeroConfianza <= 75 AndAlso Not String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimero) AndAlso _
                ResDocIdentidad.ProvinciaNacimiento = "ESPAÑA" Then
            intCorregirDocTipoCorrecion = 2

        ElseIf ResDocIdentidad.NombrePropioConfianza = 0 OrElse ResDocIdentidad.NombreApellidoPrimeroConfianza = 0 Then
            intCorregirDocTipoCorrecion = 2

        ElseIf ResDocIdentidad.NombrePropio.Contains("IVI") AndAlso ResDocIdentidad.NombrePropioConfianza <= 50 Then
            ' A given name or first surname containing 'IVI' at confidence 50 or less asks for
            ' another data pass.
            intCorregirDocTipoCorrecion = 2
        ElseIf ResDocIdentidad.NombreApellidoPrimero.Contains("IVI") AndAlso ResDocIdentidad.NombreApellidoPrimeroConfianza <= 50 Then
            intCorregirDocTipoCorrecion = 2
        ElseIf ResDocIdentidad.ProvinciaNacimientoConfianza = 0 Then
            intCorregirDocTipoCorrecion = 2
        End If

        ' Uses under 90, so a number confidence of exactly 90 adds nothing here. The entry point's
        ' closing checks handle that case with ProcesarSegundoSoloNumeroSinTamnnoFuenteyguion.
        If ResDocIdentidad.NumeroDocumentoConfianza < 90 Then
            intCorregirDocTipoCorrecion += 1
        End If
        Return ResDevuelto

    End Function

    Private Sub DebugRecorte()

    End Sub


    ''' <summary>
    ''' Number-only retry through HacerOCRSoloNumeroSinTamannoFuente. As in
    ''' ProcesarSegundoSoloNumero, an empty read leaves the number fields untouched.
    ''' </summary>
    Private Function ProcesarSegundoSoloNumeroSinTamnnoFuenteyguion() As Resultado
        Dim ResdevueltoOCR2 As New Resultado
        ResdevueltoOCR2.Codigo = EResultado.Correcto

        ResdevueltoOCR2 = BinarizarSegundoICAO()

        If ResdevueltoOCR2.Codigo <> EResultado.Correcto Then
            Return ResdevueltoOCR2
        End If
        ResdevueltoOCR2 = HacerOCRSoloNumeroSinTamannoFuente()
        If String.IsNullOrEmpty(strNumero) Then
            Return ResdevueltoOCR2
        End If

        clsObtenerPConducir = New ClassPConducir_ObtenerDatos(ResDocIdentidad)
        ResdevueltoOCR2 = clsObtenerPConducir.ObtenerNumero_PConducirA(strNumero)

        ProcTomaDecisionesPConducir = New Class_PConducir_TomaDecisiones(ResDocIdentidad)
        ResdevueltoOCR2 = ProcTomaDecisionesPConducir.TomaDecisionesNumeroDoc(EsExtranjero)

        Return ResdevueltoOCR2

    End Function
    ''' <summary>
    ''' Variant of HacerOCRSoloNumero. It passes 0 to OCRDoc where that one passes 17, and it cleans
    ''' the text with ObtenerNumeroPCpnducirconGuion instead of stripping spaces.
    ''' </summary>
    Private Function HacerOCRSoloNumeroSinTamannoFuente() As Resultado
        'Verificar si es o no de dni electronico y Hacer OCR de numero y posible nueva version 
        Dim ResDevuelto As New Resultado
        ResDevuelto.Codigo = EResultado.Correcto

        strNumero = ""
        oGdPictureImaging.SetROI(nLeftnum, nTopnum, nWidthnum, nHeightNum)

        ResDevuelto = OCRDoc(imageid3, strNumero, 2, 0, 0, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿-", 0, 0)

        If Not String.IsNullOrWhiteSpace(strNumero) AndAlso strNumero.Length > 7 Then
            strNumero = ObtenerNumeroPCpnducirconGuion(strNumero)
        End If

        oGdPictureImaging.ResetROI()
        Return ResDevuelto

    End Function
    ''' <summary>
    ''' Keeps the last line of at least 9 characters, trims it and cuts it to 10 characters, then
    ''' drops every dash. With no such line the whole trimmed input is used. 'AB', a carriage return
    ''' and '12345678-Z' give '12345678-Z' and then '12345678Z'.
    ''' </summary>
    Public Function ObtenerNumeroPCpnducirconGuion(ByVal strcad As String) As String
        Dim Mascara As String = strcad.Trim
        Dim cadena As String
        Dim arrTemp() As String = Mascara.Split(Chr(13))
        For Each cadena In arrTemp
            ' The length test uses the untrimmed line, so leading spaces or a line feed count
            ' toward the 9.
            If cadena.Length >= 9 Then
                Mascara = cadena.Trim
                If Mascara.Length > 10 Then
                    Mascara = Mascara.Substring(0, 10)
                End If
            End If
        Next

        ' Dashes are removed after the cut to 10, so a dash inside those 10 characters leaves at
        ' most 9.
        Mascara = Mascara.Replace("-", "")

        Return Mascara
    End Function

    ''' <summary>
    ''' Reads the data band for the new layout, 50 pixels higher and 75 pixels taller than the zone.
    ''' The charset, minimum font and other OCRDoc arguments depend on EsExtranjero,
    ''' FechaContraBarra and ProvinciaNacimiento. The text is split on carriage returns without
    ''' cleaning, and ValidarPrimeroSegmentadoNuevo cleans its own copy.
    ''' </summary>
    Private Function HacerOcrConGuion_NuevoPConducir() As Resultado
        Dim ResDevuelto As New Resultado
        ResDevuelto.Codigo = EResultado.Correcto

        Dim strOCR As String = String.Empty

        ' nHeight is a field, so the growth persists across calls: 200 becomes 225, then 250 on
        ' the next call, then stays.
        If nHeight < 245 Then
            nHeight = nHeight + 25
        End If

        oGdPictureImaging.SetROI(nLeft, nTop - 50, nWidth, nHeight + 75)
        ' Italian faces with FechaContraBarra use uppercase letters with the slash. Other foreign
        ' faces with it add lowercase a to d, the dot and the slash. Without FechaContraBarra,
        ' French faces get minimum font 20.
        If EsExtranjero Then
            If FechaContraBarra Then
                If ResDocIdentidad.ProvinciaNacimiento = "ITALIA" Then
                    ResDevuelto = OCRDoc(imageid3, strOCR, 2, intMinAltoFuente, 0, "ABCDEFGHIJKLMNÑOPQRSTUVWXYZ0123456789-</", 2, 0)
                Else
                    ResDevuelto = OCRDoc(imageid3, strOCR, 2, intMinAltoFuente, 0, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789abcd-./", 2, 0)
                End If
            Else
                If ResDocIdentidad.ProvinciaNacimiento = "FRANCIA" Then
                    ' This writes the shared intMinAltoFuente, so later calls see 20 until another
                    ' step resets it.
                    intMinAltoFuente = 20
                    ResDevuelto = OCRDoc(imageid3, strOCR, 2, intMinAltoFuente, 0, "ABCDEFGHIJKLMNÑOPQRSTUVWXYZ0123456789-<", 2, 6)
                Else
                    ResDevuelto = OCRDoc(imageid3, strOCR, 2, intMinAltoFuente, 0, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789abcd-.", 2, 0)
                End If
            End If
        Else
            ' National new-layout faces always use minimum font 20 and the same uppercase charset
            ' as French faces.
            ResDevuelto = OCRDoc(imageid3, strOCR, 2, 20, 0, "ABCDEFGHIJKLMNÑOPQRSTUVWXYZ0123456789-<", 2, 6)
        End If
        arrOCR = strOCR.Split(Chr(13))

        oGdPictureImaging.ResetROI()
        Return ResDevuelto

    End Function

    ''' <summary>
    ''' New-layout validation. Texts with too few lines or the three- and four-line shapes below get
    ''' 5 or 6 and are not parsed. Otherwise number and data are parsed from the raw arrOCR, both
    ''' decisions run, and ValidarSegundos_Nuevo sets the retry code.
    ''' </summary>
    Private Function ValidarPrimeroSegmentadoNuevo() As Resultado
        Dim ResDevuelto As New Resultado
        ResDevuelto.Codigo = EResultado.Correcto
        intCorregirDocTipoCorrecion = 0

        If arrOCR Is Nothing OrElse arrOCR.Length < 2 OrElse IsNumeric((arrOCR(0))) And IsNumeric((arrOCR(1))) Then
            intCorregirDocTipoCorrecion = 5
            Return ResDevuelto
        End If

        ' The cleaned copy serves only these shape tests; the parsers below receive the raw
        ' arrOCR.
        Dim arrOCRlimpio() As String = LimpiarArrayOCR(arrOCR)

        If arrOCRlimpio Is Nothing OrElse arrOCRlimpio.Length < 3 Then
            intCorregirDocTipoCorrecion = 5 'ITA
            Return ResDevuelto
        ElseIf arrOCRlimpio.Length = 3 Then
            ' 1/01/2018    15/08/1984    15/08/2027
            If arrOCRlimpio(0).Contains("/") AndAlso arrOCRlimpio(1).Contains("/") Then
                ' Three lines whose first two contain a slash, with one of them parsing as a date,
                ' give 6. Any other three-line text gives 5.
                If IsDate((arrOCRlimpio(0))) OrElse IsDate((arrOCRlimpio(1))) Then
                    intCorregirDocTipoCorrecion = 6
                Else
                    GoTo salta
                End If
            Else
salta:
                intCorregirDocTipoCorrecion = 5 'ITA
            End If
            Return ResDevuelto
        ElseIf arrOCRlimpio.Length = 4 Then
            ' Four lines with a first line shorter than 3 characters and a numeric second line
            ' give 5; other four-line texts go on to be parsed.
            If arrOCRlimpio(0).Length < 3 AndAlso IsNumeric((arrOCRlimpio(1))) Then
                intCorregirDocTipoCorrecion = 5 'universidad carta

                Return ResDevuelto
            End If
        End If

        clsObtenerPConducir = New ClassPConducir_ObtenerDatos(ResDocIdentidad)
        ' Both the number parse and the choice of data parser depend on EsExtranjero.
        ResDevuelto = clsObtenerPConducir.ObtenerNumero_PConducir_NuevoA(arrOCR, EsExtranjero)

        If EsExtranjero Then
            ResDevuelto = clsObtenerPConducir.ObtenerDatos_PConducirExtranjero_NuevoA(arrOCR)
        Else
            ResDevuelto = clsObtenerPConducir.ObtenerDatos_PConducir_NuevoA(arrOCR)
        End If

        ProcTomaDecisionesPConducir = New Class_PConducir_TomaDecisiones(ResDocIdentidad)
        ResDevuelto = ProcTomaDecisionesPConducir.TomaDecisionesNumeroDoc(EsExtranjero)
        ' TomaDecisionesDatos receives EsExtranjero; ValidarSegundos_Nuevo then replaces the 0 set
        ' at the start.
        ResDevuelto = ProcTomaDecisionesPConducir.TomaDecisionesDatos(EsExtranjero)

        '1. Evaluar Calidad de Información, para solicitar o no una nueva imagen para poder mejorar - Leer Segunda cara
        ValidarSegundos_Nuevo()
        Return ResDevuelto

    End Function
    ''' <summary>
    ''' Retry ladder for new-layout and foreign faces, starting from the first pass's code at
    ''' contrast 10. Up to four more passes follow, each only while ValidarSegundos_Nuevo still
    ''' gives a positive code. The second uses brightness 120 for French faces and contrast 40 for
    ''' others. After that, French faces use brightness 180, 10 and 55, Italian faces contrast 80,
    ''' 120 and 0, and other faces contrast 55, -10 and -55. Number passes or a French date step
    ''' close it.
    ''' </summary>
    Public Function Obtener_Datos_NuevoPConducir_CaraA_RestoPasadas() As Resultado
        Dim ResDevuelto As New Resultado
        ResDevuelto.Codigo = EResultado.Correcto

        Try


            ' Code 4 has no case and falls straight to ValidarSegundos_Nuevo. Code 1 uses contrast
            ' 10 here, not 30 as in the old-layout ladder.
            Select Case intCorregirDocTipoCorrecion
                Case 1
                    ValorContraste = 10
                    ResDevuelto = ProcesarSegundoSoloNumeroNuevo()
                Case 2
                    ValorContraste = 10
                    ResDevuelto = ProcesarSegundoSoloDatos_Nuevo()
                Case 3
                    ValorContraste = 10
                    ResDevuelto = ProcesarSegundoDatosNumeroNuevo()
                Case 5
                    ValorContraste = 10
                    ResDevuelto = ProcesarSegundoDatosNumeroNuevo()
                Case 6
                    ValorContraste = 10
                    ResDevuelto = ProcesarSegundoDatosNumeroNuevo()
            End Select

            ' As in the entry point, each error exit releases both images before leaving, because
            ' the cleanup after End Try is bypassed.
            If ResDevuelto.Codigo <> EResultado.Correcto Then
                oGdPictureImaging.ReleaseGdPictureImage(ImagenCompletaBinarizada)
                oGdPictureImaging.ReleaseGdPictureImage(imageid3)
                Return ResDevuelto
            End If
            ValidarSegundos_Nuevo()
            If intCorregirDocTipoCorrecion > 0 Then

                ' French faces always retry data only, with contrast 0 and a varying brightness.
                ' ValorBrillo keeps each value until the next French step changes it.
                If ResDocIdentidad.ProvinciaNacimiento = "FRANCIA" Then 'si es verde
                    ValorContraste = 0
                    ValorBrillo = 120
                    ResDevuelto = ProcesarSegundoSoloDatos_Nuevo()

                Else
                    Select Case intCorregirDocTipoCorrecion
                        Case 1
                            ValorContraste = 40
                            ResDevuelto = ProcesarSegundoSoloNumeroNuevo()
                        Case 2
                            ValorContraste = 40
                            ResDevuelto = ProcesarSegundoSoloDatos_Nuevo()
                        Case Else ' 3, 5, 6
                            ValorContraste = 40
                            ResDevuelto = ProcesarSegundoDatosNumeroNuevo()
                    End Select
                End If

                If ResDevuelto.Codigo <> EResultado.Correcto Then
                    oGdPictureImaging.ReleaseGdPictureImage(ImagenCompletaBinarizada)
                    oGdPictureImaging.ReleaseGdPictureImage(imageid3)
                    Return ResDevuelto
                End If
                ValidarSegundos_Nuevo()

                If intCorregirDocTipoCorrecion > 0 Then

                    If ResDocIdentidad.ProvinciaNacimiento = "FRANCIA" Then 'si es verde
                        ValorContraste = 0
                        ValorBrillo = 180
                        ResDevuelto = ProcesarSegundoSoloDatos_Nuevo()

                    ElseIf ResDocIdentidad.ProvinciaNacimiento = "ITALIA" Then 'si es verde
                        ' Italian faces retry data only, with rising contrast and brightness reset
                        ' to 0.
                        ValorContraste = 80
                        ValorBrillo = 0

                        ResDevuelto = ProcesarSegundoSoloDatos_Nuevo()
                    Else
                        ' From here on, other faces read number and data together, whatever the
                        ' code.
                        ValorContraste = 55
                        ResDevuelto = ProcesarSegundoDatosNumeroNuevo()

                    End If


                    If ResDevuelto.Codigo <> EResultado.Correcto Then
                        oGdPictureImaging.ReleaseGdPictureImage(ImagenCompletaBinarizada)
                        oGdPictureImaging.ReleaseGdPictureImage(imageid3)
                        Return ResDevuelto
                    End If

                    ValidarSegundos_Nuevo()
                    If intCorregirDocTipoCorrecion > 0 Then

                        If ResDocIdentidad.ProvinciaNacimiento = "FRANCIA" Then 'si es verde
                            ValorContraste = 0
                            ValorBrillo = 10
                            ResDevuelto = ProcesarSegundoSoloDatos_Nuevo()
                        ElseIf ResDocIdentidad.ProvinciaNacimiento = "ITALIA" Then 'si es verde
                            ValorContraste = 120 'si es verde
                            ValorBrillo = 0
                            ResDevuelto = ProcesarSegundoSoloDatos_Nuevo()
                        Else

                            ValorContraste = -10
                            ResDevuelto = ProcesarSegundoDatosNumeroNuevo()
                        End If

                        If ResDevuelto.Codigo <> EResultado.Correcto Then
                            oGdPictureImaging.ReleaseGdPictureImage(ImagenCompletaBinarizada)
                            oGdPictureImaging.ReleaseGdPictureImage(imageid3)
                            Return ResDevuelto
                        End If

                        ValidarSegundos_Nuevo()
                        If intCorregirDocTipoCorrecion > 0 Then

                            If ResDocIdentidad.ProvinciaNacimiento = "FRANCIA" Then 'si es verde
                                ValorContraste = 0
                                ValorBrillo = 55
                                ResDevuelto = ProcesarSegundoSoloDatos_Nuevo()

                            ElseIf ResDocIdentidad.ProvinciaNacimiento = "ITALIA" Then 'si es verde
                                ValorContraste = 0
                                ValorBrillo = 0
                                ResDevuelto = ProcesarSegundoSoloDatos_Nuevo()

                            Else
                                ValorContraste = -55
                                ResDevuelto = ProcesarSegundoDatosNumeroNuevo()
                            End If

                            If ResDevuelto.Codigo <> EResultado.Correcto Then
                                oGdPictureImaging.ReleaseGdPictureImage(ImagenCompletaBinarizada)
                                oGdPictureImaging.ReleaseGdPictureImage(imageid3)
                                Return ResDevuelto
                            End If
                        End If
                    End If


                End If


            End If

            ' Non-French faces get up to three number-only passes, each only while number
            ' confidence is at most 90. The first uses contrast 150 with deskew as currently set,
            ' then 10 and 40 follow with deskew off. With confidences 85, 85, 92 after each check,
            ' the first two run and the third is skipped.
            If ResDocIdentidad.ProvinciaNacimiento <> "FRANCIA" Then
                If ResDocIdentidad.NumeroDocumentoConfianza <= 90 Then
                    ValorContraste = 150
                    ProcesarSegundoSoloNumeroNuevo()
                End If

                If ResDocIdentidad.NumeroDocumentoConfianza <= 90 Then
                    ValorContraste = 10
                    ' ConDeskew is never set back to True in this class, so every later
                    ' binarization on this instance also skips deskew.
                    ConDeskew = False
                    ProcesarSegundoSoloNumeroNuevo()
                End If

                If ResDocIdentidad.NumeroDocumentoConfianza <= 90 Then
                    ValorContraste = 40
                    ConDeskew = False
                    ProcesarSegundoSoloNumeroNuevo()
                End If

                ' If the number is still weak and the birthplace is empty or ESPAÑA,
                ' CorrecionesNumeroDocEspanna is applied and its Resultado becomes the return
                ' value.
                If ResDocIdentidad.NumeroDocumentoConfianza <= 90 AndAlso _
                (String.IsNullOrEmpty(ResDocIdentidad.ProvinciaNacimiento) OrElse ResDocIdentidad.ProvinciaNacimiento = "ESPAÑA") Then

                    ProcTomaDecisionesPConducir = New Class_PConducir_TomaDecisiones(ResDocIdentidad)
                    ResDevuelto = ProcTomaDecisionesPConducir.CorrecionesNumeroDocEspanna()

                End If
            Else
                ' French faces skip the number passes; instead CalcularFechaExpedicionXannosMenos
                ' is called on the record with 15.
                ModTomaDecisionesFechas.CalcularFechaExpedicionXannosMenos(ResDocIdentidad, 15)

            End If


        Catch ex As Exception
            ResDevuelto.Codigo = EResultado.General
            ResDevuelto.Texto = ex.Message
        End Try

        ' Both the normal exit and exceptions reach this cleanup. ImagenCompletaBinarizada is
        ' released without the entry point's guard; the entry point delegates here only after a
        ' successful clone.
        oGdPictureImaging.ResetROI()
        oGdPictureImaging.ReleaseGdPictureImage(ImagenCompletaBinarizada)
        oGdPictureImaging.ReleaseGdPictureImage(imageid3)
        Return ResDevuelto

    End Function

    ''' <summary>
    ''' Data-only retry for the new layout. It seeds the fresh SegundoDocIdentidad with the country
    ''' fields for French and Italian faces. For French faces it also copies the stored first
    ''' surname at confidence 100, so the merge finds matching values there unless the parser
    ''' replaces them.
    ''' </summary>
    Private Function ProcesarSegundoSoloDatos_Nuevo() As Resultado
        Dim ResdevueltoOCR2 As New Resultado
        ResdevueltoOCR2.Codigo = EResultado.Correcto

        ResdevueltoOCR2 = BinarizarSegundoICAO()

        If ResdevueltoOCR2.Codigo <> EResultado.Correcto Then
            Return ResdevueltoOCR2
        End If

        ResdevueltoOCR2 = HacerOcrConGuion_NuevoPConducir()
        If ResdevueltoOCR2.Codigo <> EResultado.Correcto Then
            Return ResdevueltoOCR2
        End If

        ' Unusable OCR gives 5 without merging, and ValidarSegundos_Nuevo recomputes the code
        ' afterwards.
        If arrOCR Is Nothing OrElse arrOCR.Length < 2 OrElse IsNumeric((arrOCR(0))) And IsNumeric((arrOCR(1))) Then
            intCorregirDocTipoCorrecion = 5
            Return ResdevueltoOCR2
        End If

        SegundoDocIdentidad = New ntnDocumentoIdentidad
        If ResDocIdentidad.ProvinciaNacimiento = "FRANCIA" Then
            SegundoDocIdentidad.ProvinciaNacimiento = "FRANCIA"
            SegundoDocIdentidad.CodigoPaisEmisor = "FRA"
            SegundoDocIdentidad.ProvinciaNacimientoEsUnPais = True
            SegundoDocIdentidad.ProvinciaNacimientoConfianza = 100
            SegundoDocIdentidad.CodigoPaisEmisorConfianza = "100"
            SegundoDocIdentidad.NacionEmisora = "FRANCIA"
            SegundoDocIdentidad.NombreApellidoPrimero = ResDocIdentidad.NombreApellidoPrimero
            SegundoDocIdentidad.NombreApellidoPrimeroConfianza = 100
            SegundoDocIdentidad.NombreApellidoPrimeroOCRB = ResDocIdentidad.NombreApellidoPrimero
            SegundoDocIdentidad.NombreApellidoPrimeroBis = ResDocIdentidad.NombreApellidoPrimero
        ElseIf ResDocIdentidad.ProvinciaNacimiento = "ITALIA" Then
            SegundoDocIdentidad.ProvinciaNacimiento = "ITALIA"
            SegundoDocIdentidad.CodigoPaisEmisor = "ITA"
            SegundoDocIdentidad.ProvinciaNacimientoEsUnPais = True
            SegundoDocIdentidad.ProvinciaNacimientoConfianza = 100
            SegundoDocIdentidad.CodigoPaisEmisorConfianza = "100"
            SegundoDocIdentidad.NacionEmisora = "ITALIA"
        End If

        clsObtenerPConducir = New ClassPConducir_ObtenerDatos(SegundoDocIdentidad)

        ' The same EsExtranjero switch as in ValidarPrimeroSegmentadoNuevo picks the data parser.
        If EsExtranjero Then
            ResdevueltoOCR2 = clsObtenerPConducir.ObtenerDatos_PConducirExtranjero_NuevoA(arrOCR)
        Else
            ResdevueltoOCR2 = clsObtenerPConducir.ObtenerDatos_PConducir_NuevoA(arrOCR)
        End If

        ProcTomaDecisionesPConducir = New Class_PConducir_TomaDecisiones(SegundoDocIdentidad)
        ResdevueltoOCR2 = ProcTomaDecisionesPConducir.TomaDecisionesDatos(EsExtranjero)

        DecidirMejoresCamposDatos()
        Return ResdevueltoOCR2

    End Function

    ''' <summary>
    ''' Number-only retry for the new layout. One binarization and the full new-layout read are
    ''' done, and the number is parsed from arrOCR straight into ResDocIdentidad. The OCR call's
    ''' Resultado is replaced by the parse result.
    ''' </summary>
    Private Function ProcesarSegundoSoloNumeroNuevo() As Resultado

        Dim ResdevueltoOCR2 As New Resultado
        ResdevueltoOCR2.Codigo = EResultado.Correcto

        ResdevueltoOCR2 = BinarizarSegundoICAO()

        If ResdevueltoOCR2.Codigo <> EResultado.Correcto Then
            Return ResdevueltoOCR2
        End If
        ResdevueltoOCR2 = HacerOcrConGuion_NuevoPConducir()

        clsObtenerPConducir = New ClassPConducir_ObtenerDatos(ResDocIdentidad)
        ResdevueltoOCR2 = clsObtenerPConducir.ObtenerNumero_PConducir_NuevoA(arrOCR, EsExtranjero)

        ProcTomaDecisionesPConducir = New Class_PConducir_TomaDecisiones(ResDocIdentidad)
        ResdevueltoOCR2 = ProcTomaDecisionesPConducir.TomaDecisionesNumeroDoc(EsExtranjero)

        Return ResdevueltoOCR2

    End Function

    ''' <summary>
    ''' Number and data retry for the new layout; the same OCR lines feed both. The number is
    ''' re-parsed into ResDocIdentidad only when its confidence is under 90, while the data always
    ''' go through a fresh record and the merge.
    ''' </summary>
    Private Function ProcesarSegundoDatosNumeroNuevo() As Resultado
        Dim ResdevueltoOCR2 As New Resultado
        ResdevueltoOCR2.Codigo = EResultado.Correcto

        ResdevueltoOCR2 = BinarizarSegundoICAO()

        If ResdevueltoOCR2.Codigo <> EResultado.Correcto Then
            Return ResdevueltoOCR2
        End If

        ResdevueltoOCR2 = HacerOcrConGuion_NuevoPConducir()
        If ResDocIdentidad.NumeroDocumentoConfianza < 90 Then
            clsObtenerPConducir = New ClassPConducir_ObtenerDatos(ResDocIdentidad)
            ResdevueltoOCR2 = clsObtenerPConducir.ObtenerNumero_PConducir_NuevoA(arrOCR, EsExtranjero)


            ProcTomaDecisionesPConducir = New Class_PConducir_TomaDecisiones(ResDocIdentidad)
            ResdevueltoOCR2 = ProcTomaDecisionesPConducir.TomaDecisionesNumeroDoc(EsExtranjero)
        End If
        If ResdevueltoOCR2.Codigo <> EResultado.Correcto Then
            Return ResdevueltoOCR2
        End If

        ' Code 4 marks unusable lines; the ladder recomputes the code with ValidarSegundos_Nuevo
        ' before it reads it again.
        If arrOCR Is Nothing OrElse arrOCR.Length < 2 OrElse IsNumeric((arrOCR(0))) And IsNumeric((arrOCR(1))) Then
            intCorregirDocTipoCorrecion = 4
            Return ResdevueltoOCR2
        End If


        SegundoDocIdentidad = New ntnDocumentoIdentidad
        clsObtenerPConducir = New ClassPConducir_ObtenerDatos(SegundoDocIdentidad)

        If EsExtranjero Then
            ResdevueltoOCR2 = clsObtenerPConducir.ObtenerDatos_PConducirExtranjero_NuevoA(arrOCR)
        Else
            ResdevueltoOCR2 = clsObtenerPConducir.ObtenerDatos_PConducir_NuevoA(arrOCR)
        End If

        ProcTomaDecisionesPConducir = New Class_PConducir_TomaDecisiones(SegundoDocIdentidad)
        ResdevueltoOCR2 = ProcTomaDecisionesPConducir.TomaDecisionesDatos(EsExtranjero)

        DecidirMejoresCamposDatos()

        Return ResdevueltoOCR2

    End Function
    ''' <summary>
    ''' Dispatches an old-layout retry on the current code: 1 number only, 2 data only, anything
    ''' else both. Every caller has already checked that the code is positive.
    ''' </summary>
    Private Function ProcesarSegundosPConducir() As Resultado
        Dim ResdevueltoOCR2 As New Resultado
        ResdevueltoOCR2.Codigo = EResultado.Correcto

        Select Case intCorregirDocTipoCorrecion
            Case 1
                ResdevueltoOCR2 = ProcesarSegundoSoloNumero()
            Case 2
                ResdevueltoOCR2 = ProcesarSegundoSoloDatos()
            Case Else
                ResdevueltoOCR2 = ProcesarSegundoDatosNumero()
        End Select

        Return ResdevueltoOCR2

    End Function
    ''' <summary>
    ''' Rewrites the retry code for the new layout. A missing expedition date counts only when the
    ''' birthplace is set and is not FRANCIA, so French or unplaced records tolerate it. The number
    ''' increment uses at most 90 and applies only to non-foreign records: with every data rule
    ''' passing and number confidence 90, a Spanish record gets 1 and a foreign one 0.
    ''' </summary>
    Private Sub ValidarSegundos_Nuevo()
        'Verificar si_el 2 ocr del icao da valores diferentes
        intCorregirDocTipoCorrecion = 0

        If String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) OrElse
            (String.IsNullOrEmpty(ResDocIdentidad.FechaExpedicion) AndAlso
             Not String.IsNullOrEmpty(ResDocIdentidad.ProvinciaNacimiento) AndAlso ResDocIdentidad.ProvinciaNacimiento <> "FRANCIA") Then
            intCorregirDocTipoCorrecion = 2
        ElseIf String.IsNullOrEmpty(ResDocIdentidad.NombrePropio) Or String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimero) Then
            intCorregirDocTipoCorrecion = 2
        ElseIf ResDocIdentidad.FechaCaducidadConfianza < 90 OrElse _
            ResDocIdentidad.FechaExpedicionConfianza < 90 OrElse _
            ResDocIdentidad.FechaNacimientoConfianza < 90 Then
            intCorregirDocTipoCorrecion = 2
        ElseIf ResDocIdentidad.NombreApellidoSegundoConfianza < 50 AndAlso Not String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoSegundo) AndAlso _
            ResDocIdentidad.ProvinciaNacimiento = "ESPAÑA" Then
            intCorregirDocTipoCorrecion = 2
        ElseIf ResDocIdentidad.NombreApellidoPrimeroConfianza < 50 AndAlso Not String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimero) AndAlso _
            ResDocIdentidad.ProvinciaNacimiento = "ESPAÑA" Then
            intCorregirDocTipoCorrecion = 2
        ElseIf ResDocIdentidad.NombrePropioConfianza <= 75 AndAlso Not String.IsNullOrEmpty(ResDocIdentidad.NombrePropio) AndAlso _
        ResDocIdentidad.ProvinciaNacimiento = "ESPAÑA" Then
            intCorregirDocTipoCorrecion = 2
        ElseIf ResDocIdentidad.NombrePropioConfianza < 50 AndAlso ResDocIdentidad.NombreApellidoPrimeroConfianza < 50 AndAlso _
            ResDocIdentidad.ProvinciaNacimiento = "ESPAÑA" Then
            intCorregirDocTipoCorrecion = 2
        ElseIf ResDocIdentidad.NombrePropioConfianza = 0 OrElse ResDocIdentidad.NombreApellidoPrimeroConfianza = 0 Then
            intCorregirDocTipoCorrecion = 2
        End If

        If ResDocIdentidad.NumeroDocumentoConfianza <= 90 And Not EsExtranjero Then
            intCorregirDocTipoCorrecion += 1
        End If

    End Sub

    ''' <summary>
    ''' Reads the French footer over the rows of the number band, starting 10 pixels in and 15
    ''' pixels narrower than the image. It uses a charset without the dash and splits the text into
    ''' arrOCR on carriage returns.
    ''' </summary>
    Private Function HacerOcrPie_NuevoPConducirFrances() As Resultado
        Dim ResDevuelto As New Resultado
        ResDevuelto.Codigo = EResultado.Correcto

        Dim strOCR As String = String.Empty

        oGdPictureImaging.SetROI(10, nTopnum, oGdPictureImaging.GetWidth(ImageOriginalColor) - 15, nHeightNum)
        ResDevuelto = OCRDoc(imageid3, strOCR, 2, intMinAltoFuente, 0, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿", 2, 0)

        arrOCR = strOCR.Split(Chr(13))

        oGdPictureImaging.ResetROI()
        Return ResDevuelto

    End Function


End Class
