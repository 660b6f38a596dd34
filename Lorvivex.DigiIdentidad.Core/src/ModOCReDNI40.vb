#Region " Imports "



Imports Lorvivex.DigiIdentidad.OMR
Imports Lorvivex.DigiIdentidad.Core.ModFuncionesCadenas
Imports Lorvivex.Data.ScanSnap.Entities
Imports Lorvivex.DigiIdentidad.Core.ModOCR
Imports Lorvivex.DigiIdentidad.Core.ModTomaDecisionesFechas
Imports Lorvivex.ImageUtilities.Configuracion
Imports Lorvivex.DigiIdentidad.Core.ModBasNIF


#End Region

''' <summary>
''' Modulo para la obtención de datos de la tarjeta eDNI 40.
''' </summary>
''' <remarks></remarks>
Friend Module ModOCReDNI40

    ''' <summary>
    ''' Minimum character width handed to every cara A OCR call. ObtenereDniTarjerta40CaraA
    ''' overwrites it with the value from TamannosFuenteOCR, and
    ''' ObtenereDniTarjerta40CaraAOtrasPasadas reads whatever value is current, so a retry run
    ''' before any cara A read uses 18.
    ''' </summary>
    Private intMinAnchoFuenteOCR As Integer = 18
    ''' <summary>
    ''' Maximum character height for the same OCR calls, overwritten together with the width above.
    ''' Its default of 36 stays in effect only until the first cara A read.
    ''' </summary>
    Private intMaxAltoFuenteOCR As Integer = 36
    ''' <summary>
    ''' Reduction to black and white of the reads below: the one the eDNI 3.0 reader gets by
    ''' giving none.
    ''' </summary>
    Private ReadOnly lDesEscalaGris As GdPicture9.BitonalReduction = GdPicture9.BitonalReduction.BitonalReductionAutomatic
    ''' <summary>
    ''' Public counter, incremented each time a cara A read falls into the retry passes. Nothing in
    ''' the module resets it, so it keeps counting across documents for the life of the process.
    ''' </summary>
    Public vcopntadordoblespasadas As Integer = 0
    'Método de obtención de datos de la cara A 
    Public Function ObtenereDniTarjerta40CaraA(ByRef ResDocIdentidad As ntnDocumentoIdentidad, ByVal ImageIDCaraA As Integer) As Resultado

#Region " Declaraciones "

        ' Resultado.
        Dim olReturn As New Resultado
        ' The read starts as Correcto. Most later steps replace the whole Resultado with the one
        ' returned by the OCR or parse call they make, so the code returned is that of the last
        ' step run.
        olReturn.Codigo = EResultado.Correcto
        ' Cadena con los resultados del OCR.
        Dim strDatosOcr As String = ""


        ' Array para guardar el contenido del DNI.
        Dim strSplitDNI_eDNI_CaraA() As String
        ' Lines of text from the document-number region, split but not cleaned. They are parsed by
        ' ObtenerDatos_CaraA_Numero only after the personal data stage.
        Dim strNumdocendosrilla() As String
        ' A single parser instance bound to ResDocIdentidad. It is used first for the personal
        ' data lines and later for the document number, so both write into the same document.
        Dim olClassObtencionDatos As Class_eDNI40ObtenerDatos
        ' Working clone for the main pass and for the low-yield fallback pass. It is released
        ' after each use and once more in the final region.
        Dim intImageCopyID As Integer
        ' Clone used only by the retry passes. It stays 0 when no retry is needed.
        Dim intImageCopy As Integer
        'Obtenemos el valores el altos y anchos de letra para el ODCR


        'DIGDNI-171
        oGdPictureImaging.AutoDeskew(ImageIDCaraA)

        ' Trabajamos sobre una copia de la imagen.
        intImageCopyID = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)

        ' Votes for the support number: every exactly-9-character support number read from the
        ' first pass and from each retry pass is added here and later handed to the support-number
        ' voting method.
        Dim vcolNumSoporteDatos As New Collection

#End Region

        ' Any exception below ends the read with EResultado.General and the exception message; the
        ' images are still released after End Try.
        Try

#Region " Inicialización de Imagenes "

            ' GetStat reports the status of the clone call just made. Processing does not stop
            ' here, and the code is replaced by the result of the OCR call further down.
            If oGdPictureImaging.GetStat <> GdPicture9.GdPictureStatus.OK Then
                olReturn.Codigo = EResultado.ErrorImagen
            End If

#End Region

            ' Resetear región de interés.
            oGdPictureImaging.ResetROI()

            'Para archivos de movil, el documento esta muy oscuro  DIGDNI-760
            If glProcesarArchivosdeMovil Then
                ' Images flagged as coming from a phone are darkened by 20 before the contrast
                ' stretch; scanned images get only the stretch.
                oGdPictureImaging.SetBrightness(intImageCopyID, -20)
                oGdPictureImaging.FxStretchContrast(intImageCopyID)
            Else
                oGdPictureImaging.FxStretchContrast(intImageCopyID)

            End If

            ' Binarization must come after the brightness and contrast changes, because the
            ' bitonal reduction works on the adjusted grey levels.
            oGdPictureImaging.FxBlackNWhite(intImageCopyID, lDesEscalaGris)
#Region "Seleccionar tamaño de fuente "
            ' Font sizes are looked up for the eDNI document type with False as the second
            ' argument. They are stored in the module fields so the retry passes OCR with the same
            ' limits.
            Dim objTamanosOCR As New TamannosFuenteOCR
            objTamanosOCR.ObtenerTamannoFuenteOCR(ntnTipoDocumento.eDNI, False)
            intMinAnchoFuenteOCR = objTamanosOCR.intMinAnchoFuenteOCR
            intMaxAltoFuenteOCR = objTamanosOCR.intMaxAltoFuenteOCR


#End Region

#Region " Aislar parte izquierda "


            ' The read region skips the left part of the card: with Int truncation, a 1000 pixel
            ' wide image gives 1000 / 4.3 = 232.56, so the offset is 232.
            Dim intDesplazamientoX As Integer = CInt(Int(oGdPictureImaging.GetWidth(intImageCopyID) / 4.3))
            Dim intDesplazamientoY As Integer
            ' Si es en Duplex Cara A siempre es la misma.
            'INICIO TAREA DIGDNI - 80
            'Si estamos trabajando con el pojecto del cliente BRANOLIO no hacemos el ROII
            If My.Application.Info.AssemblyName = "Lorvivex.DigiIdentidad.BRANOLIO.Cliente" Then
                ' For the one client assembly compared here, the region starts 55 pixels from the
                ' top and runs to the right and bottom edges, with no vertical trimming.
                oGdPictureImaging.SetROI(intDesplazamientoX, 55, oGdPictureImaging.GetWidth(intImageCopyID) - intDesplazamientoX, oGdPictureImaging.GetHeight(intImageCopyID) - 55)
            Else
                ' In every other build the region keeps the middle half vertically. For a 1000 x
                ' 640 image, y = 160, so the region is left 232, top 160, width 1000 - 232 - 2 =
                ' 766 and height 640 - 320 = 320.
                intDesplazamientoY = CInt(Int(oGdPictureImaging.GetHeight(intImageCopyID) / 4))
                oGdPictureImaging.SetROI(intDesplazamientoX, intDesplazamientoY, oGdPictureImaging.GetWidth(intImageCopyID) - intDesplazamientoX - 2, oGdPictureImaging.GetHeight(intImageCopyID) - intDesplazamientoY * 2)
            End If
            'FIN TAREA DIGDNI - 80
#End Region

#Region " Obtener datos "


            ' Single-line OCR with the character whitelist used for the data lines. The text is
            ' taken from strDatosOcr afterwards, and the returned Resultado replaces olReturn.
            olReturn = OCRDoc(intImageCopyID, strDatosOcr, 2, intMinAnchoFuenteOCR, intMaxAltoFuenteOCR, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿", GdPicture9.OCRContext.OCRContextSingleLine, 0)

            ' The region belongs to the shared imaging object, not to the image, so it is cleared
            ' before the number region is set.
            oGdPictureImaging.ResetROI()

            ' Partimos el resultado por líneas.
            If ProcesarUnaSolaCara AndAlso strDatosOcr.Contains("}}") Then
                ' In single-face mode, a double closing brace in the text is taken as the sign of
                ' an upside-down image. The clone is released here because the early return skips
                ' the release region at the end, and the caller returns this code at once.
                olReturn.Codigo = EResultado.ImagenVolteada
                oGdPictureImaging.ReleaseGdPictureImage(intImageCopyID)
                Return olReturn
            End If

            ' The OCR text is cut into one entry per line break and then cleaned by
            ' LimpiarArrayOCR_eDNI40CaraA, which can return Nothing; the checks below handle both
            ' Nothing and a short array.
            strSplitDNI_eDNI_CaraA = strDatosOcr.Split(vbCrLf)

            ' Limpiamos el resultado.
            strSplitDNI_eDNI_CaraA = LimpiarArrayOCR_eDNI40CaraA(strSplitDNI_eDNI_CaraA)

            'DIGDNI - 209.
            'Obtener numero de soporte que esta en la parte izquierda.
            intDesplazamientoY = CInt(Int(oGdPictureImaging.GetHeight(intImageCopyID) / 10))
            ' Document-number region: y = height / 10 and x = width / 3.8, both truncated, with
            ' width 2x and height 2.2y. For 1000 x 640 that gives left 263, top 64, width 526 and
            ' height 141, since CInt rounds 140.8 up.
            intDesplazamientoX = CInt(Int(oGdPictureImaging.GetWidth(intImageCopyID) / 3.8))
            oGdPictureImaging.SetROI(intDesplazamientoX, intDesplazamientoY, intDesplazamientoX * 2, CInt(intDesplazamientoY * 2.2))
            ' This OCR uses a smaller whitelist (capitals, digits, dash and '<'), a minimum width
            ' of 22 and 0 as the maximum height. It overwrites the Resultado of the data pass.
            olReturn = OCRDoc(intImageCopyID, strDatosOcr, 2, 22, 0, "ABCDEFGHIJKLMNÑOPQRSTUVWXYZ0123456789-<", GdPicture9.OCRContext.OCRContextSingleLine, 0)
            ' Cleared so the fallback and retry code below start without this region.
            oGdPictureImaging.ResetROI()

            ' The raw lines are kept for the number stage further down.
            strNumdocendosrilla = strDatosOcr.Split(vbCrLf)

#End Region

#Region " Seleccionar cara con mas datos "

            ' The first working copy is no longer needed. The fallback below makes a fresh clone
            ' because this one is already binarized.
            oGdPictureImaging.ReleaseGdPictureImage(intImageCopyID)

            ' Si no hemos obtenido ningún dato, probamos con el otro algoritmo.
            If strSplitDNI_eDNI_CaraA Is Nothing OrElse strSplitDNI_eDNI_CaraA.Length < 4 Then

                ' Fallback when cleaning left no lines or fewer than 4. A fresh clone of the
                ' deskewed original is read with a different filter set: brightness -10, contrast
                ' 40, then binarization.
                intImageCopyID = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)

                If oGdPictureImaging.GetStat <> GdPicture9.GdPictureStatus.OK Then
                    olReturn.Codigo = EResultado.ErrorImagen
                End If

                ' Resetear Región de interés.
                oGdPictureImaging.ResetROI()

                oGdPictureImaging.SetBrightness(intImageCopyID, -10)
                oGdPictureImaging.SetContrast(intImageCopyID, 40)
                oGdPictureImaging.FxBlackNWhite(intImageCopyID, lDesEscalaGris)

                ' The region here reuses intDesplazamientoX, which at this point still holds width
                ' / 3.8 from the number region. For a 1000 pixel wide image this pass therefore
                ' starts at 263 rather than 232.
                If My.Application.Info.AssemblyName = "Lorvivex.DigiIdentidad.BRANOLIO.Cliente" Then
                    ' Aislar parte izquierda.
                    oGdPictureImaging.SetROI(intDesplazamientoX, 55, oGdPictureImaging.GetWidth(intImageCopyID) - intDesplazamientoX, oGdPictureImaging.GetHeight(intImageCopyID) - 55)
                Else
                    ' The vertical offset is recomputed as height / 4, because the number region
                    ' left it at height / 10.
                    intDesplazamientoY = CInt(Int(oGdPictureImaging.GetHeight(intImageCopyID) / 4))
                    oGdPictureImaging.SetROI(intDesplazamientoX, intDesplazamientoY, oGdPictureImaging.GetWidth(intImageCopyID) - intDesplazamientoX - 2, oGdPictureImaging.GetHeight(intImageCopyID) - intDesplazamientoY * 2)
                End If

                ' Same OCR settings as the first pass, so the only differences are the filters and
                ' the left edge.
                olReturn = OCRDoc(intImageCopyID, strDatosOcr, 2, intMinAnchoFuenteOCR, intMaxAltoFuenteOCR, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿", GdPicture9.OCRContext.OCRContextSingleLine, 0)

                ' The copy is released before parsing. The shared region is not cleared here; it
                ' is replaced by the next SetROI call or ResetROI.
                oGdPictureImaging.ReleaseGdPictureImage(intImageCopyID)

                ' The fallback lines replace the first result whatever their count, even when they
                ' are fewer.
                strSplitDNI_eDNI_CaraA = strDatosOcr.Split(vbCrLf)

                ' Limpiamos el resultado.
                strSplitDNI_eDNI_CaraA = LimpiarArrayOCR_eDNI40CaraA(strSplitDNI_eDNI_CaraA)

                For x As Integer = 0 To strSplitDNI_eDNI_CaraA.GetUpperBound(0)

                Next

            End If

#End Region

#Region " Tomar Decisiones y obtener datos "

            ' From here on, the parser writes the name, dates, sex and support number fields
            ' straight into the caller's document.
            olClassObtencionDatos = New Class_eDNI40ObtenerDatos(ResDocIdentidad)


            ' Set when the parsed data fail validation. It decides whether the five filtered retry
            ' passes run.
            Dim bExisteErrorValidacion As Boolean = False

            If Not strSplitDNI_eDNI_CaraA Is Nothing Then
                ' Parses the cleaned lines. A returned ErrorOCR is treated as a validation
                ' failure.
                olReturn = olClassObtencionDatos.ObtenerDatos_eDniA40(strSplitDNI_eDNI_CaraA)

                If olReturn.Codigo = EResultado.ErrorOCR Then
                    bExisteErrorValidacion = True
                Else
                    ' In single-face mode, the first-pass decisions resolve the final fields and
                    ' confidences, and the stricter confidence-based validation applies. In duplex
                    ' mode, only the presence checks of ValidarDatos apply.
                    If ProcesarUnaSolaCara Then
                        Dim oClassTomaDecisones As New ClassDNITomaDecisiones(ResDocIdentidad)
                        olReturn = oClassTomaDecisones.TomaDecisioneseDNI40CaraAPrimeraPasada()

                        If Not ValidarDatosConTomaDecisiones(ResDocIdentidad) Then
                            bExisteErrorValidacion = True
                        End If
                    Else
                        If Not ValidarDatos(ResDocIdentidad) Then
                            bExisteErrorValidacion = True
                        End If
                    End If
                End If

                ' Only support numbers of exactly 9 characters count as a vote for the later
                ' support-number voting.
                If Not String.IsNullOrEmpty(ResDocIdentidad.NumeroSoporteCaraA) AndAlso ResDocIdentidad.NumeroSoporteCaraA.Length = 9 Then
                    vcolNumSoporteDatos.Add(ResDocIdentidad.NumeroSoporteCaraA)
                End If
            Else
                ' With no lines at all, the retries are the only source of data.
                bExisteErrorValidacion = True
            End If

            ' Tratamos de reintentar la obtención de datos.
            If bExisteErrorValidacion Then

                ' The retry clone is taken from the deskewed original and left unfiltered, because
                ' each retry pass clones it again and applies its own filter.
                intImageCopy = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)
                ' Aislar parte izquierda.
                'INICIO TAREA DIGDNI - 80
                'Si estamos trabajando con el pojecto del cliente BRANOLIO no hacemos el ROII
                If My.Application.Info.AssemblyName = "Lorvivex.DigiIdentidad.BRANOLIO.Cliente" Then
                    ' Client build: same region as the first pass, with the left edge from the
                    ' current intDesplazamientoX value. The region is not reset before the passes
                    ' below, and they set none of their own, so their OCR reads this area.
                    oGdPictureImaging.SetROI(intDesplazamientoX, 55, oGdPictureImaging.GetWidth(intImageCopy) - intDesplazamientoX, oGdPictureImaging.GetHeight(intImageCopy) - 55)

                Else
                    ' Other builds recompute the first-pass geometry from the retry clone, so the
                    ' retries read the same area as the first pass.
                    intDesplazamientoX = CInt(Int(oGdPictureImaging.GetWidth(intImageCopy) / 4.3))
                    intDesplazamientoY = CInt(Int(oGdPictureImaging.GetHeight(intImageCopy) / 4))
                    oGdPictureImaging.SetROI(intDesplazamientoX, intDesplazamientoY, oGdPictureImaging.GetWidth(intImageCopy) - intDesplazamientoX - 2, oGdPictureImaging.GetHeight(intImageCopy) - intDesplazamientoY * 2)
                End If
                'FIN TAREA DIGDNI - 80

                vcopntadordoblespasadas = vcopntadordoblespasadas + 1
                ' Passes 2 to 6 run in order, each merging its best fields into ResDocIdentidad
                ' and adding its support number votes. The chain stops at the first pass that
                ' returns Correcto, meaning its merged data validated.
                olReturn = ObtenereDniTarjerta40CaraAOtrasPasadas(ResDocIdentidad, intImageCopy, 2, vcolNumSoporteDatos)
                If olReturn.Codigo <> EResultado.Correcto Then
                    olReturn = ObtenereDniTarjerta40CaraAOtrasPasadas(ResDocIdentidad, intImageCopy, 3, vcolNumSoporteDatos)
                    If olReturn.Codigo <> EResultado.Correcto Then
                        olReturn = ObtenereDniTarjerta40CaraAOtrasPasadas(ResDocIdentidad, intImageCopy, 4, vcolNumSoporteDatos)
                        If olReturn.Codigo <> EResultado.Correcto Then
                            olReturn = ObtenereDniTarjerta40CaraAOtrasPasadas(ResDocIdentidad, intImageCopy, 5, vcolNumSoporteDatos)
                            If olReturn.Codigo <> EResultado.Correcto Then
                                olReturn = ObtenereDniTarjerta40CaraAOtrasPasadas(ResDocIdentidad, intImageCopy, 6, vcolNumSoporteDatos)
                                If olReturn.Codigo <> EResultado.Correcto Then
                                    ' When all five passes fail validation, the code is still set
                                    ' to Correcto, so incomplete data never fail the whole read.
                                    olReturn.Codigo = EResultado.Correcto
                                End If
                            End If
                        End If
                    End If
                End If

            End If
            ' The retry clone is released once all passes are done, because every pass worked on
            ' its own copy of it.
            oGdPictureImaging.ReleaseGdPictureImage(intImageCopy)
#End Region

#Region " Tomar decisiones y obtener numero DNI "

            ' Reused for the document-number stage, which is independent of the data validation
            ' result.
            bExisteErrorValidacion = False
            ' Validar si existe "NumDocumento".
            If Not strNumdocendosrilla Is Nothing Then
                ' Fills NumerDocumentoCaraA from the number lines read earlier. The value must
                ' pass the eDNI check digit test of ComprobarNumDoc to skip the retries.
                olClassObtencionDatos.ObtenerDatos_CaraA_Numero(strNumdocendosrilla)
                If Not ResDocIdentidad.NumerDocumentoCaraA Is Nothing AndAlso
                    ComprobarNumDoc(TipoDNIEnum.eDNI, ResDocIdentidad.NumerDocumentoCaraA, "") Then
                    ' Todo OK.

                Else
                    ' El número de documento no es válido.
                    bExisteErrorValidacion = True
                End If
            Else
                ' Hay error en los datos obtenidos con el primer método.
                bExisteErrorValidacion = True
            End If

            ' Reintentos para números de cara A.
            If bExisteErrorValidacion Then


                ' Number retries 2 to 7 run in order until one reports Correcto. Each may still
                ' store a best candidate in NumerDocumentoCaraA even when it fails.
                olReturn = ObtenereDniTarjerta40CaraANumDNI(ResDocIdentidad, ImageIDCaraA, 2)
                If olReturn.Codigo <> EResultado.Correcto Then

                    olReturn = ObtenereDniTarjerta40CaraANumDNI(ResDocIdentidad, ImageIDCaraA, 3)
                    If olReturn.Codigo <> EResultado.Correcto Then

                        olReturn = ObtenereDniTarjerta40CaraANumDNI(ResDocIdentidad, ImageIDCaraA, 4)
                        If olReturn.Codigo <> EResultado.Correcto Then

                            olReturn = ObtenereDniTarjerta40CaraANumDNI(ResDocIdentidad, ImageIDCaraA, 5)
                            If olReturn.Codigo <> EResultado.Correcto Then

                                olReturn = ObtenereDniTarjerta40CaraANumDNI(ResDocIdentidad, ImageIDCaraA, 6)
                                If olReturn.Codigo <> EResultado.Correcto Then

                                    olReturn = ObtenereDniTarjerta40CaraANumDNI(ResDocIdentidad, ImageIDCaraA, 7)

                                    ' Passes 8 to 11 run only if pass 7 also failed and
                                    ' NumeroDocumento, a field other than the one the passes fill,
                                    ' is still Nothing.
                                    If olReturn.Codigo <> EResultado.Correcto AndAlso ResDocIdentidad.NumeroDocumento Is Nothing Then
                                        olReturn = ObtenereDniTarjerta40CaraANumDNI(ResDocIdentidad, ImageIDCaraA, 8)
                                        If olReturn.Codigo <> EResultado.Correcto Then
                                            olReturn = ObtenereDniTarjerta40CaraANumDNI(ResDocIdentidad, ImageIDCaraA, 9)
                                            If olReturn.Codigo <> EResultado.Correcto Then
                                                olReturn = ObtenereDniTarjerta40CaraANumDNI(ResDocIdentidad, ImageIDCaraA, 10)
                                                If olReturn.Codigo <> EResultado.Correcto Then
                                                    olReturn = ObtenereDniTarjerta40CaraANumDNI(ResDocIdentidad, ImageIDCaraA, 11)
                                                    If olReturn.Codigo <> EResultado.Correcto Then
                                                        ' An unreadable number after every pass still leaves
                                                        ' the read as Correcto.
                                                        olReturn.Codigo = EResultado.Correcto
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
            oGdPictureImaging.ReleaseGdPictureImage(intImageCopy)
#End Region
            ' Si tenemos parametrizado obtener número de soporte.
            If glObtenerNumeroSoporteconConfianza Then
                ' The support number is voted only when glObtenerNumeroSoporteconConfianza is set,
                ' using the votes gathered above. Its failure is turned into Correcto so it cannot
                ' fail the read.
                olReturn = ObtenereDniTarjerta30CaraANumSoporte(ResDocIdentidad, ImageIDCaraA, vcolNumSoporteDatos)
                If olReturn.Codigo <> EResultado.Correcto Then
                    olReturn.Codigo = EResultado.Correcto
                End If
            End If


        Catch ex As Exception
            ' The exception message goes to the caller in Texto, and the data filled so far stay
            ' in ResDocIdentidad.
            olReturn.Codigo = EResultado.General
            olReturn.Texto = ex.Message

        End Try


#Region " Finalizar (liberar imagenes de memoria) "
        ' Both clones are released here, after both normal and exception paths, since most paths
        ' do not release them before reaching this point.
        oGdPictureImaging.ReleaseGdPictureImage(intImageCopyID)
        oGdPictureImaging.ReleaseGdPictureImage(intImageCopy)
#End Region

        Return olReturn

    End Function

    ''' <summary>
    ''' Comprobaciones especiales de datos para el anverso de eDNI 40.
    ''' </summary>
    ''' <param name="ResDocIdentidad"></param>
    ''' <remarks>
    ''' Para Validar si es correcto las nombre y el apellido del documento se asume que tenga un confianza mayor a 75 o estea vacio el nombre o el apellido (nombre)
    ''' </remarks>
    Public Function ObtenereDniTarjeta40(ByRef ResDocIdentidad As ntnDocumentoIdentidad,
                                    ByVal ImageIDCaraA As Integer,
                                    Optional ByVal ImageIDCaraB As Integer = 0) As Resultado

        ' Starts as Correcto; each branch replaces it with the Resultado of the reader it calls.
        Dim olReturn As New Resultado
        olReturn.Codigo = EResultado.Correcto
        ' One back-face reader shared by both images. Its ResDocIdentidad property is set before
        ' each use so it writes into the caller's document.
        Dim oClassObtenerGeneralCaraB As New Obtener_eDNI30_CaraB

        ' The decision helper is bound to the caller's document, so its general decisions act on
        ' the merged data from every face read.
        Dim oClassTomaDecisonesGeneral_DNI As New ClassDNITomaDecisiones(ResDocIdentidad)

        Try
            ' Si es solo doble cara A.
            ' INICIO DIGDNI - 171
            If ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.eDNI40CaraB Then

                ResDocIdentidad.TipoDeDocumentoAnverso = ntnTipoCarasDocumento.eDNI40CaraB
                ' FIN DIGDNI - 171
                oClassObtenerGeneralCaraB.ResDocIdentidad = ResDocIdentidad

                ' When the first image is classed as the 4.0 back face, it is read with the eDNI
                ' 3.0 back-face reader and the cara A OCR is skipped.
                olReturn = oClassObtenerGeneralCaraB.Obtener_Datos_eDni30_CaraB(ImageIDCaraA)

                ' Si la imagen está volteada porque ruido en la parte derecha.
                If olReturn.Codigo = EResultado.ImagenVolteada Then
                    ' On an upside-down result the image is turned 180 degrees and read once more.
                    ' The code from the rotate call is overwritten by that second read, and
                    ' YaVolteado is set before it.
                    Dim oClass As New RotarDocumentoidentidad(ResDocIdentidad, True)

                    olReturn = oClass.RotarCara180Grados(ImageIDCaraA)
                    oClassObtenerGeneralCaraB.YaVolteado = True
                    olReturn = oClassObtenerGeneralCaraB.Obtener_Datos_eDni30_CaraB(ImageIDCaraA)

                End If


            Else
                ' En cualquier otro caso.

#Region " Obtener datos "

                ' Obtenemos los datos que tenemos en la cara A.
                olReturn = ObtenereDniTarjerta40CaraA(ResDocIdentidad, ImageIDCaraA)

                ' An upside-down cara A ends the whole read with that code, without processing the
                ' second image.
                If olReturn.Codigo = EResultado.ImagenVolteada Then
                    Return olReturn
                End If

                ' Si no hay darrera cara o es proceso de archivo solo cara anverso.
                If ProcesarUnaSolaCara OrElse IsNothing(ImageIDCaraB) OrElse ImageIDCaraB = 0 Then
                    'Tomamos decisiones generales de la cara A.
                    oClassTomaDecisonesGeneral_DNI.TomaDecisionesSoloAeDNI2030()
                    If ResDocIdentidad.NumeroDocumento Is Nothing Then
                        ResDocIdentidad.NumeroDocumento = String.Empty
                    Else
                        ResDocIdentidad.NumeroDocumento = LimpiarCaracteresRaros(ResDocIdentidad.NumeroDocumento)
                    End If
                End If

#End Region

            End If

#Region " Si hay segunda imagen para procesar entonces procesamos los datos "

            ' A second image is processed only when its ID is above 0, which is also the default
            ' of the optional parameter.
            If IsNothing(ImageIDCaraB) = False And ImageIDCaraB > 0 Then

                ' When the reverse image is classed as cara A, the cards were fed the other way
                ' round, so it gets the full cara A read followed by the general cara A decisions.
                If ResDocIdentidad.TipoDeDocumentoReverso = ntnTipoCarasDocumento.eDNI40CaraA Then
                    olReturn = ObtenereDniTarjerta40CaraA(ResDocIdentidad, ImageIDCaraB)
                    oClassTomaDecisonesGeneral_DNI.TomaDecisionesSoloAeDNI2030()
                Else
                    ' Para el eDNI 2030 la Cara B no necesita doble pasada y siempre proceso normal o duplex.
                    oClassObtenerGeneralCaraB.ResDocIdentidad = ResDocIdentidad
                    ' The back face is read once with the normal path, with no retry passes.
                    olReturn = oClassObtenerGeneralCaraB.Obtener_Datos_eDni30_CaraB(ImageIDCaraB)

                    'Si la imagen está volteada porque el OCR o los datos no se ha podido reconocer.
                    If olReturn.Codigo = EResultado.ImagenVolteada Then
                        ' Same 180-degree turn and second read as for the first image, here with
                        ' False passed to the rotation helper.
                        Dim oClass As New RotarDocumentoidentidad(ResDocIdentidad, False)
                        olReturn = oClass.RotarCara180Grados(ImageIDCaraB)
                        oClassObtenerGeneralCaraB.YaVolteado = True
                        olReturn = oClassObtenerGeneralCaraB.Obtener_Datos_eDni30_CaraB(ImageIDCaraB)
                    End If

                    ' Date repair runs only when an issue or expiry value is present but not
                    ' parseable, so empty dates are left to the final cleanup.
                    If (Not String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) AndAlso Not IsDate(ResDocIdentidad.FechaCaducidad)) OrElse
            (Not String.IsNullOrEmpty(ResDocIdentidad.FechaExpedicion) AndAlso Not IsDate(ResDocIdentidad.FechaExpedicion)) Then

                        ' Decidir mejores datos de fecha.
                        DecidirFechaExpedYCaducidad(ResDocIdentidad)

                    End If

                    ' A present but unparseable birth date is resolved by
                    ' DecidirEntreFechasNacimiento, before the final pass over all dates.
                    If Not String.IsNullOrEmpty(ResDocIdentidad.FechaNacimiento) AndAlso Not IsDate(ResDocIdentidad.FechaNacimiento) Then
                        ' Arreglar Fecha Nac.
                        DecidirEntreFechasNacimiento(ResDocIdentidad)
                    End If

                    ' FINAL: Buscar una fecha válida.
                    ' =================================================================
                    LimpiarFechasNoValidas(ResDocIdentidad)

                End If

            End If
#End Region


        Catch ex As Exception
            ' An exception in either branch ends the read with EResultado.General and the message.
            olReturn.Codigo = EResultado.General
            olReturn.Texto = ex.Message
        End Try

        ' The code returned is that of the last reader or decision call made.
        Return olReturn

    End Function

    ''' <summary>
    ''' Segundas pasadas de OCR sobre la cara A con distintos filtros de imagen.
    ''' </summary>
    ''' <param name="ResDocIdentidad"></param>
    ''' <param name="ImageIDCaraA"></param>
    ''' <param name="NumPasada"></param>
    ''' <param name="colNumSoporteDatos"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ObtenereDniTarjerta40CaraAOtrasPasadas(ByRef ResDocIdentidad As ntnDocumentoIdentidad,
                                                          ByVal ImageIDCaraA As Integer,
                                                          ByVal NumPasada As Integer,
                                                          ByRef colNumSoporteDatos As Collection) As Resultado

        ' Resultado.
        Dim olReturn As New Resultado
        ' Starts as Correcto; the OCR and parse calls below replace it, and failed validation
        ' turns it into ErrorOCR.
        olReturn.Codigo = EResultado.Correcto
        ' Cadena con los resultados del OCR.
        Dim strDatosOcr As String = ""
        Dim strSplitDNI_eDNI_CaraA() As String
        Dim intImageCopy As Integer

        ' Any exception gives EResultado.General. The copy is still released after the Catch.
        Try
            ' Creamos una copia de la imagen.
            intImageCopy = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)
            ' Status of the clone call. It is recorded but not acted on, and the OCR result below
            ' replaces it.
            If oGdPictureImaging.GetStat <> GdPicture9.GdPictureStatus.OK Then
                olReturn.Codigo = EResultado.ErrorImagen
            End If

            ' Each pass number selects one filter set. 2, 3, 4 and 6 set contrast to 10, 140, 80
            ' and 150 and then binarize automatically; 5 sets contrast 2, converts with
            ' ConvertTo1BppAT and dilates. Any other number leaves the clone unfiltered.
            Select Case NumPasada
                Case 2
                    oGdPictureImaging.SetContrast(intImageCopy, 10)
                    oGdPictureImaging.FxBlackNWhite(intImageCopy, lDesEscalaGris)
                Case 3
                    oGdPictureImaging.SetContrast(intImageCopy, 140)
                    oGdPictureImaging.FxBlackNWhite(intImageCopy, lDesEscalaGris)
                Case 4
                    oGdPictureImaging.SetContrast(intImageCopy, 80)
                    oGdPictureImaging.FxBlackNWhite(intImageCopy, lDesEscalaGris)
                Case 5
                    oGdPictureImaging.SetContrast(intImageCopy, 2)
                    oGdPictureImaging.ConvertTo1BppAT(intImageCopy)
                    oGdPictureImaging.FxBitonalDilate4(intImageCopy)
                Case 6
                    oGdPictureImaging.SetContrast(intImageCopy, 150)
                    oGdPictureImaging.FxBlackNWhite(intImageCopy, lDesEscalaGris)
            End Select

            ' The OCR uses the module font-size fields and the same whitelist as the main pass. No
            ' region is set here, so whatever region the shared object holds applies.
            olReturn = OCRDoc(intImageCopy, strDatosOcr, 2, intMinAnchoFuenteOCR, intMaxAltoFuenteOCR, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿", GdPicture9.OCRContext.OCRContextSingleLine, 0)

            ' Split and cleaned the same way as the main pass, so the parser sees comparable
            ' input.
            strSplitDNI_eDNI_CaraA = strDatosOcr.Split(vbCrLf)

            ' Limpiamos el resultado.
            strSplitDNI_eDNI_CaraA = LimpiarArrayOCR_eDNI40CaraA(strSplitDNI_eDNI_CaraA)

            ' A pass counts only if it keeps at least 5 cleaned lines. It is parsed into a fresh
            ' document so nothing reaches the caller's data until the merge below.
            If Not strSplitDNI_eDNI_CaraA Is Nothing AndAlso strSplitDNI_eDNI_CaraA.Length >= 5 Then
                Dim objSegundoDocIdentidad As New ntnDocumentoIdentidad
                Dim olClassObtencionDatos As New Class_eDNI40ObtenerDatos(objSegundoDocIdentidad)
                olReturn = olClassObtencionDatos.ObtenerDatos_eDniA40(strSplitDNI_eDNI_CaraA)

                ' Support numbers of exactly 9 characters are added to the caller's collection, so
                ' votes build up across passes.
                If Not String.IsNullOrEmpty(objSegundoDocIdentidad.NumeroSoporteCaraA) AndAlso objSegundoDocIdentidad.NumeroSoporteCaraA.Length = 9 Then
                    colNumSoporteDatos.Add(objSegundoDocIdentidad.NumeroSoporteCaraA)
                End If

                ' Decidimos los mejores datos entre las dos pasadas.
                If ProcesarUnaSolaCara Then
                    ' Single-face mode merges through the decision-based rules and validates with
                    ' confidences; duplex mode merges by filling gaps and validates only presence.
                    ' A failed validation returns ErrorOCR so the caller moves to the next pass.
                    DecidirMejoresCamposDatosEDNI40AConDecisiones(ResDocIdentidad, objSegundoDocIdentidad)
                    If Not ValidarDatosConTomaDecisiones(ResDocIdentidad) Then
                        olReturn.Codigo = EResultado.ErrorOCR
                    End If
                Else
                    DecidirMejoresCamposDatosEDNI40A(ResDocIdentidad, objSegundoDocIdentidad)
                    If Not ValidarDatos(ResDocIdentidad) Then
                        olReturn.Codigo = EResultado.ErrorOCR
                    End If
                End If
            Else
                ' Too few lines also count as a failed pass.
                olReturn.Codigo = EResultado.ErrorOCR
            End If

        Catch ex As Exception
            olReturn.Codigo = EResultado.General
            olReturn.Texto = ex.Message
        End Try

        ' Always releases this pass's copy, including after an exception.
        oGdPictureImaging.ReleaseGdPictureImage(intImageCopy)

        Return olReturn

    End Function

    ''' <summary>
    ''' Reintentos de obtención del número de DNI de la cara A con distintos filtros de imagen.
    ''' </summary>
    ''' <param name="ResDocIdentidad"></param>
    ''' <param name="ImageIDCaraA"></param>
    ''' <param name="NumPasada"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ObtenereDniTarjerta40CaraANumDNI(ByRef ResDocIdentidad As ntnDocumentoIdentidad,
                                                    ByVal ImageIDCaraA As Integer,
                                                    ByVal NumPasada As Integer) As Resultado

        Dim intImageCopy As Integer
        ' Resultado.
        Dim olReturn As New Resultado
        olReturn.Codigo = EResultado.Correcto
        ' Cadena con los resultados del OCR.
        Dim strDatosOcr As String = ""

        Try
            ' Cleared because this method crops the clone instead of setting a region, and a
            ' region left from an earlier step would otherwise restrict the OCR.
            oGdPictureImaging.ResetROI()
            intImageCopy = oGdPictureImaging.CreateClonedGdPictureImage(ImageIDCaraA)

            Dim strSplitNumero() As String
            Dim intDesplazamientoX As Integer
            ' Same geometry as the number region of the main pass: height / 10 and width / 3.8,
            ' truncated, with the crop sized 2x by 2.2y.
            Dim intDesplazamientoY As Integer = CInt(Int(oGdPictureImaging.GetHeight(intImageCopy) / 10))
            intDesplazamientoX = CInt(Int(oGdPictureImaging.GetWidth(intImageCopy) / 3.8))

            ' Recortamos la zona del número de documento.
            oGdPictureImaging.Crop(intImageCopy, intDesplazamientoX, intDesplazamientoY, intDesplazamientoX * 2, CInt(intDesplazamientoY * 2.2))

            ' Status of the crop. It is recorded but processing continues, and the OCR result
            ' below replaces it.
            If oGdPictureImaging.GetStat <> GdPicture9.GdPictureStatus.OK Then
                olReturn.Codigo = EResultado.ErrorImagen
            End If

            ' Ten filter sets for passes 2 to 11. Contrast 170, 10, 80, 40 or 125 with automatic
            ' binarization; binarization plus dilation; contrast 5 with Sauvola; a fixed threshold
            ' of 115; contrast -10 with binarization and deskew; and for pass 11, brightness -20
            ' on phone images or contrast 22 otherwise, then binarization.
            Select Case NumPasada
                Case 2
                    oGdPictureImaging.SetContrast(intImageCopy, 170)
                    oGdPictureImaging.FxBlackNWhite(intImageCopy, lDesEscalaGris)
                Case 3
                    oGdPictureImaging.FxBlackNWhite(intImageCopy, lDesEscalaGris)
                    oGdPictureImaging.FxBitonalDilate4(intImageCopy)
                Case 4
                    oGdPictureImaging.SetContrast(intImageCopy, 10)
                    oGdPictureImaging.FxBlackNWhite(intImageCopy, lDesEscalaGris)
                Case 5
                    oGdPictureImaging.SetContrast(intImageCopy, 5)
                    oGdPictureImaging.ConvertTo1BppSauvola(intImageCopy, 1)
                Case 6
                    oGdPictureImaging.ConvertTo1Bpp(intImageCopy, 115)
                Case 7
                    oGdPictureImaging.SetContrast(intImageCopy, 80)
                    oGdPictureImaging.FxBlackNWhite(intImageCopy, lDesEscalaGris)
                Case 8
                    oGdPictureImaging.SetContrast(intImageCopy, 40)
                    oGdPictureImaging.FxBlackNWhite(intImageCopy, lDesEscalaGris)
                Case 9
                    oGdPictureImaging.SetContrast(intImageCopy, 125)
                    oGdPictureImaging.FxBlackNWhite(intImageCopy, lDesEscalaGris)
                Case 10
                    oGdPictureImaging.SetContrast(intImageCopy, -10)
                    oGdPictureImaging.FxBlackNWhite(intImageCopy, lDesEscalaGris)
                    oGdPictureImaging.AutoDeskew(intImageCopy)
                Case 11
                    'Para archivos de movil, el documento esta muy oscuro
                    If glProcesarArchivosdeMovil Then
                        oGdPictureImaging.SetBrightness(intImageCopy, -20)
                    Else
                        oGdPictureImaging.SetContrast(intImageCopy, 22)
                    End If
                    oGdPictureImaging.FxBlackNWhite(intImageCopy, lDesEscalaGris)
            End Select

            strDatosOcr = ""
            ' Images whose original resolution is 200 DPI use a minimum width of 22 and the wide
            ' data whitelist. All others use a width of 24 and only capitals, digits, dash and
            ' '<'.
            If glImagenA_DPIOriginales = 200 Then
                olReturn = OCRDoc(intImageCopy, strDatosOcr, 2, 22, 0, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿", GdPicture9.OCRContext.OCRContextSingleLine, 0)
            Else
                olReturn = OCRDoc(intImageCopy, strDatosOcr, 2, 24, 0, "ABCDEFGHIJKLMNÑOPQRSTUVWXYZ0123456789-<", GdPicture9.OCRContext.OCRContextSingleLine, 0)
            End If
            ' Liberamos la memoria de la copia.
            oGdPictureImaging.ReleaseGdPictureImage(intImageCopy)

            ' Cleaned with the generic LimpiarArrayOCR, not the cara A version used for the data
            ' lines.
            strSplitNumero = strDatosOcr.Split(vbCrLf)
            strSplitNumero = LimpiarArrayOCR(strSplitNumero)

            If Not strSplitNumero Is Nothing Then
                ' Parsed into a fresh document, so the caller's number changes only through the
                ' rules below.
                Dim objResDocNumero As New ntnDocumentoIdentidad
                Dim olClassObtencionDatos As New Class_eDNI40ObtenerDatos(objResDocNumero)
                olClassObtencionDatos.ObtenerDatos_CaraA_Numero(strSplitNumero)

                ' A candidate that passes the eDNI check replaces the stored number. The returned
                ' code is then that of the OCR call.
                If Not objResDocNumero.NumerDocumentoCaraA Is Nothing AndAlso
                    ComprobarNumDoc(TipoDNIEnum.eDNI, objResDocNumero.NumerDocumentoCaraA, "") Then
                    ' Número de documento válido.
                    ResDocIdentidad.NumerDocumentoCaraA = objResDocNumero.NumerDocumentoCaraA
                Else
                    ' For a candidate that fails the check, a 9-character one still replaces a
                    ' shorter stored number.
                    If Not objResDocNumero.NumerDocumentoCaraA Is Nothing AndAlso Not ResDocIdentidad.NumerDocumentoCaraA Is Nothing AndAlso
                        objResDocNumero.NumerDocumentoCaraA.Length > ResDocIdentidad.NumerDocumentoCaraA.Length AndAlso
                        objResDocNumero.NumerDocumentoCaraA.Length = 9 Then
                        ResDocIdentidad.NumerDocumentoCaraA = objResDocNumero.NumerDocumentoCaraA
                    ElseIf Not objResDocNumero.NumerDocumentoCaraA Is Nothing AndAlso objResDocNumero.NumerDocumentoCaraA.Length = 9 Then
                        ' Arreglamos los posibles errores de OCR en números y letra.
                        Dim strNumeroArreglado As String = ArreglarPosibleNumero(objResDocNumero.NumerDocumentoCaraA.Substring(0, 8)) & ArreglarPosibleLetras(objResDocNumero.NumerDocumentoCaraA.Substring(8, 1))
                        ' Otherwise a 9-character candidate is rebuilt, with its first 8
                        ' characters put through ArreglarPosibleNumero and its last one through
                        ' ArreglarPosibleLetras. The rebuilt value is stored if it passes the
                        ' check, or if nothing is stored yet, or if the stored number contains
                        ' characters that LimpiarCaracteresRaros would remove.
                        If ComprobarNumDoc(TipoDNIEnum.eDNI, strNumeroArreglado, "") Then
                            ResDocIdentidad.NumerDocumentoCaraA = strNumeroArreglado
                        ElseIf ResDocIdentidad.NumerDocumentoCaraA Is Nothing Then
                            ResDocIdentidad.NumerDocumentoCaraA = strNumeroArreglado
                        ElseIf ResDocIdentidad.NumerDocumentoCaraA <> LimpiarCaracteresRaros(ResDocIdentidad.NumerDocumentoCaraA) Then
                            ResDocIdentidad.NumerDocumentoCaraA = strNumeroArreglado
                        End If
                    ElseIf ResDocIdentidad.NumerDocumentoCaraA Is Nothing AndAlso Not objResDocNumero.NumerDocumentoCaraA Is Nothing Then
                        ' Any candidate at all is stored when the document has no number yet, so
                        ' at least one value survives the passes.
                        ResDocIdentidad.NumerDocumentoCaraA = objResDocNumero.NumerDocumentoCaraA
                    End If
                    ' Every branch without a valid candidate reports ErrorOCR, even after storing
                    ' a candidate, so the caller keeps trying.
                    olReturn.Codigo = EResultado.ErrorOCR
                End If
            Else
                ' No lines after cleaning: nothing changes in the document.
                olReturn.Codigo = EResultado.ErrorOCR
            End If

        Catch ex As Exception
            olReturn.Codigo = EResultado.General
            olReturn.Texto = ex.Message
        End Try

        ' Releases the copy again at the end, so exception paths also free it.
        oGdPictureImaging.ReleaseGdPictureImage(intImageCopy)

        Return olReturn

    End Function

    ''' <summary>
    ''' Presence check used in duplex mode: returns False at the first empty value among expiry
    ''' date, cara A birth date, issue date, SexoCaraB and the three Bis name fields. The issue date
    ''' must also format to a date that is not after today.
    ''' </summary>
    Private Function ValidarDatos(pResdocIdentidad As ntnDocumentoIdentidad) As Boolean
        Dim bValidacion As Boolean = True

        If String.IsNullOrEmpty(pResdocIdentidad.FechaCaducidad) Then
            Return False
        End If
        If String.IsNullOrEmpty(pResdocIdentidad.FechaNacimientoCaraA) Then
            Return False
        End If
        If String.IsNullOrEmpty(pResdocIdentidad.FechaExpedicion) Then
            Return False
        End If

        If String.IsNullOrEmpty(pResdocIdentidad.SexoCaraB) Then
            Return False
        End If

        If String.IsNullOrEmpty(pResdocIdentidad.NombrePropioBis) Then
            Return False
        End If

        If String.IsNullOrEmpty(pResdocIdentidad.NombreApellidoSegundoBis) Then
            Return False
        End If


        If String.IsNullOrEmpty(pResdocIdentidad.NombreApellidoPrimeroBis) Then
            Return False
        End If

        If String.IsNullOrEmpty(pResdocIdentidad.FechaExpedicion) Then
            Return False
        ElseIf Not IsDate(DarFormatoFeccha(pResdocIdentidad.FechaExpedicion, True)) Then
            Return False
        Else
            ' Comprobar si la fecha de expedición es posterior a la de hoy (no valida).
            Dim fecha As DateTime
            ' IsDate on the same formatted text was checked just above, so this parse is expected
            ' to succeed.
            DateTime.TryParse(DarFormatoFeccha(pResdocIdentidad.FechaExpedicion, True), fecha)
            ' DateDiff counts days from the issue date to today, so an issue date one day after
            ' today gives -1 and fails validation, while today itself gives 0 and passes.
            If DateDiff(DateInterval.Day, fecha, Date.Today) < 0 Then
                Return False
            End If
        End If

        ' Reached only when every check passed, so the result is True.
        Return bValidacion
    End Function
    ''' <summary>
    ''' Merge used in duplex mode: mostly fills empty fields of the main document from a retry pass.
    ''' Only the first name and the issue date can replace an existing value.
    ''' </summary>
    Public Sub DecidirMejoresCamposDatosEDNI40A(ByRef ResDocIdentidad As ntnDocumentoIdentidad, SegundoDocIdentidad As ntnDocumentoIdentidad)

        ' An empty first name is filled from the retry when the retry has one.
        If String.IsNullOrEmpty(ResDocIdentidad.NombrePropioBis) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.NombrePropioBis) Then
            ResDocIdentidad.NombrePropioBis = SegundoDocIdentidad.NombrePropioBis
        ElseIf ResDocIdentidad.NombrePropioBis <> SegundoDocIdentidad.NombrePropioBis AndAlso
                Not Diccionarios.NombresPropios.ExisteClave(ResDocIdentidad.NombrePropioBis) AndAlso
                (Not String.IsNullOrEmpty(SegundoDocIdentidad.NombrePropioBis) AndAlso EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.NombrePropioBis)) Then
            ' Reached when the two names differ, the current one is not in the NombresPropios
            ' dictionary, and the retry's name is letters only. Both names are scored before
            ' comparing.
            Dim oNombresResDoc As New NombresPropios_TomaDecisiones(ResDocIdentidad)
            oNombresResDoc.AsignarConfianza_NombrePropioBis()
            Dim oNombresSegundoDoc As New NombresPropios_TomaDecisiones(SegundoDocIdentidad)
            oNombresSegundoDoc.AsignarConfianza_NombrePropioBis()
            ' On equal confidence the retry's name wins when it is at least as long, so ties in
            ' length go to the retry; otherwise the higher confidence wins.
            If ResDocIdentidad.NombrePropioConfianza = SegundoDocIdentidad.NombrePropioConfianza Then
                If ResDocIdentidad.NombrePropioBis.Length <= SegundoDocIdentidad.NombrePropioBis.Length Then
                    ResDocIdentidad.NombrePropioBis = SegundoDocIdentidad.NombrePropioBis
                End If
            ElseIf ResDocIdentidad.NombrePropioConfianza < SegundoDocIdentidad.NombrePropioConfianza Then
                ResDocIdentidad.NombrePropioBis = SegundoDocIdentidad.NombrePropioBis
            End If
            ' NombrePropio is emptied after a contested first name, leaving only NombrePropioBis
            ' set by this merge.
            ResDocIdentidad.NombrePropio = ""
        End If

        ' The surnames, expiry date, birth date and sex are only filled when empty, never
        ' replaced.
        If String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimeroBis) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.NombreApellidoPrimeroBis) Then
            ResDocIdentidad.NombreApellidoPrimeroBis = SegundoDocIdentidad.NombreApellidoPrimeroBis
        End If

        If String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoSegundoBis) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.NombreApellidoSegundoBis) Then
            ResDocIdentidad.NombreApellidoSegundoBis = SegundoDocIdentidad.NombreApellidoSegundoBis
        End If

        If String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaCaducidad) Then
            ResDocIdentidad.FechaCaducidad = SegundoDocIdentidad.FechaCaducidad
        End If

        If String.IsNullOrEmpty(ResDocIdentidad.FechaNacimientoCaraA) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaNacimientoCaraA) Then
            ResDocIdentidad.FechaNacimientoCaraA = SegundoDocIdentidad.FechaNacimientoCaraA
        End If
        If String.IsNullOrEmpty(ResDocIdentidad.SexoCaraB) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.SexoCaraB) Then
            ResDocIdentidad.SexoCaraB = SegundoDocIdentidad.SexoCaraB
        End If

        ' The retry's issue date is taken when the main one is empty, or when the main one does
        ' not format to a date but the retry's does.
        If (String.IsNullOrEmpty(ResDocIdentidad.FechaExpedicion) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaExpedicion)) OrElse
          (Not IsDate(DarFormatoFeccha(ResDocIdentidad.FechaExpedicion, True)) AndAlso IsDate(DarFormatoFeccha(SegundoDocIdentidad.FechaExpedicion, True))) Then
            ResDocIdentidad.FechaExpedicion = SegundoDocIdentidad.FechaExpedicion
        Else
            If Not String.IsNullOrEmpty(ResDocIdentidad.FechaExpedicion) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaExpedicion) Then
                ' Despite its name, moMonths holds a day count from DateDiff.
                Dim moMonths As Long
                ' Comprobar si la fecha de expedicion es posterior a la fecha de hoy.
                Dim fecha As DateTime
                DateTime.TryParse(DarFormatoFeccha(ResDocIdentidad.FechaExpedicion, True), fecha)
                moMonths = DateDiff(DateInterval.Day, fecha, Date.Today)
                ' A main issue date after today is replaced by the retry's value even though that
                ' value is not checked in turn.
                If moMonths < 0 Then
                    ResDocIdentidad.FechaExpedicion = SegundoDocIdentidad.FechaExpedicion
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Merge used in single-face mode: for each field, a retry value that agrees raises the main
    ''' confidence, and a differing retry value is scored and replaces the main one only under
    ''' confidence limits. Date changes set a flag that triggers the final date cleanup.
    ''' </summary>
    Public Sub DecidirMejoresCamposDatosEDNI40AConDecisiones(ByRef ResDocIdentidad As ntnDocumentoIdentidad, SegundoDocIdentidad As ntnDocumentoIdentidad)

        Dim oClassDNITomaDesiciones As New ClassDNITomaDecisiones(ResDocIdentidad)
        ' Set whenever a date field is replaced. It controls the issue-date reconstruction and
        ' date cleanup at the end.
        Dim bDecidirFechaYNacimiento As Boolean = False

        ' Nombre propio BIS.
        ' =================================================================
        If String.IsNullOrEmpty(ResDocIdentidad.NombrePropioBis) AndAlso
            Not String.IsNullOrEmpty(SegundoDocIdentidad.NombrePropioBis) Then

            ' An empty Bis name is filled from the retry, and DecidirNombrePropio then resolves
            ' NombrePropio and its confidence on the main document.
            ResDocIdentidad.NombrePropioBis = SegundoDocIdentidad.NombrePropioBis
            DecidirNombrePropio(ResDocIdentidad)

        ElseIf ResDocIdentidad.NombrePropioConfianza < 100 AndAlso Not String.IsNullOrEmpty(ResDocIdentidad.NombrePropioBis) AndAlso
            ResDocIdentidad.NombrePropio = SegundoDocIdentidad.NombrePropioBis Then

            ' A retry that reads the same name as the resolved one adds 25 to its confidence.
            ' There is no cap, so 80 becomes 105.
            ResDocIdentidad.NombrePropioConfianza = ResDocIdentidad.NombrePropioConfianza + 25 'DIGDNI-233

        ElseIf ResDocIdentidad.NombrePropioConfianza <= 90 AndAlso ResDocIdentidad.NombrePropio <> SegundoDocIdentidad.NombrePropioBis Then

            If String.IsNullOrEmpty(ResDocIdentidad.NombrePropioBis) OrElse
                (Not String.IsNullOrEmpty(SegundoDocIdentidad.NombrePropioBis) AndAlso EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.NombrePropioBis)) Then

                ' For a name at 90 or less that differs, the retry's own name is resolved first
                ' and replaces the main name, Bis field and confidence only when its confidence is
                ' strictly higher.
                DecidirNombrePropio(SegundoDocIdentidad)
                ' ESTO HAY QUE COMPROBARLO.
                If ResDocIdentidad.NombrePropioConfianza < SegundoDocIdentidad.NombrePropioConfianza Then
                    ResDocIdentidad.NombrePropioBis = SegundoDocIdentidad.NombrePropio
                    ResDocIdentidad.NombrePropio = SegundoDocIdentidad.NombrePropio
                    ResDocIdentidad.NombrePropioConfianza = SegundoDocIdentidad.NombrePropioConfianza
                End If

                ' Emptied whenever the retry was considered, whether or not its name was taken.
                ResDocIdentidad.NombrePropioCaraOCRB = String.Empty

            End If

        End If

        ' Nombre propio BIS.
        ' =================================================================
        ' Nombre Apellido 1 BIS.
        ' =================================================================

        ' Error en la captura del primer apellido, y sucede que aparece el primer apellido en el segundo campo.
        If String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimeroBis) AndAlso
            Not String.IsNullOrEmpty(SegundoDocIdentidad.NombreApellidoPrimeroBis) Then

            ' Same pattern as the first name: an empty first surname is filled and resolved.
            ResDocIdentidad.NombreApellidoPrimeroBis = SegundoDocIdentidad.NombreApellidoPrimeroBis
            DecidirApellidoPrimero(ResDocIdentidad)

        ElseIf ResDocIdentidad.NombreApellidoPrimeroConfianza < 100 AndAlso
        Not String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimeroBis) AndAlso
        ResDocIdentidad.NombreApellidoPrimero = SegundoDocIdentidad.NombreApellidoPrimeroBis Then

            ' Agreement adds 25 to the first-surname confidence, with no cap.
            ResDocIdentidad.NombreApellidoPrimeroConfianza =
                    ResDocIdentidad.NombreApellidoPrimeroConfianza + 25 'DIGDNI-233

        Else
            'DIGDNI-132
            'Solo reemplazamos si tenemos menos de 75 de confianza
            If ResDocIdentidad.NombreApellidoPrimeroConfianza < 75 AndAlso ResDocIdentidad.NombreApellidoPrimero <> SegundoDocIdentidad.NombreApellidoPrimeroBis AndAlso
                (String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimeroBis) OrElse
                (Not String.IsNullOrEmpty(SegundoDocIdentidad.NombreApellidoPrimeroBis) AndAlso EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.NombreApellidoPrimeroBis))) Then
                ' A retry whose first surname equals the main second surname is taken only when
                ' the main confidence is below 25. With the main confidence set to 0 first, the
                ' candidate wins unless its resolved confidence is below zero.
                If ResDocIdentidad.NombreApellidoPrimero <> SegundoDocIdentidad.NombreApellidoPrimeroBis AndAlso SegundoDocIdentidad.NombreApellidoPrimeroBis = ResDocIdentidad.NombreApellidoSegundo Then
                    If ResDocIdentidad.NombreApellidoPrimeroConfianza < 25 Then 'DIGDNI-244
                        ResDocIdentidad.NombreApellidoPrimeroConfianza = 0 'DIGDNI-233
                        DecidirApellidoPrimero(SegundoDocIdentidad)
                        If ResDocIdentidad.NombreApellidoPrimeroConfianza <= SegundoDocIdentidad.NombreApellidoPrimeroConfianza Then
                            ResDocIdentidad.NombreApellidoPrimero = SegundoDocIdentidad.NombreApellidoPrimero
                            ResDocIdentidad.NombreApellidoPrimeroBis = SegundoDocIdentidad.NombreApellidoPrimero
                            ResDocIdentidad.NombreApellidoPrimeroConfianza = SegundoDocIdentidad.NombreApellidoPrimeroConfianza
                        End If
                    End If


                Else
                    ' Otherwise the retry's first surname is resolved and taken when strictly more
                    ' confident, and NombreApellidoPrimeroOCRB is emptied.
                    DecidirApellidoPrimero(SegundoDocIdentidad)
                    If ResDocIdentidad.NombreApellidoPrimeroConfianza < SegundoDocIdentidad.NombreApellidoPrimeroConfianza Then
                        ResDocIdentidad.NombreApellidoPrimero = SegundoDocIdentidad.NombreApellidoPrimero
                        ResDocIdentidad.NombreApellidoPrimeroBis = SegundoDocIdentidad.NombreApellidoPrimero
                        ResDocIdentidad.NombreApellidoPrimeroConfianza = SegundoDocIdentidad.NombreApellidoPrimeroConfianza
                    End If
                    ResDocIdentidad.NombreApellidoPrimeroOCRB = String.Empty
                End If

            Else
                ' At confidence 75 or more, a different retry surname is still taken when its
                ' resolved confidence exceeds 75, unless it matches the main second surname or the
                ' main first name matches the retry's second surname.
                If ResDocIdentidad.NombreApellidoPrimero <> SegundoDocIdentidad.NombreApellidoPrimeroBis AndAlso
            SegundoDocIdentidad.NombreApellidoPrimeroBis <> ResDocIdentidad.NombreApellidoSegundo AndAlso
            ResDocIdentidad.NombrePropio <> SegundoDocIdentidad.NombreApellidoSegundoBis Then

                    DecidirApellidoPrimero(SegundoDocIdentidad)
                    If SegundoDocIdentidad.NombreApellidoPrimeroConfianza > 75 Then 'DIGDNI-69
                        ResDocIdentidad.NombreApellidoPrimero = SegundoDocIdentidad.NombreApellidoPrimero
                        ResDocIdentidad.NombreApellidoPrimeroBis = SegundoDocIdentidad.NombreApellidoPrimero
                        ResDocIdentidad.NombreApellidoPrimeroConfianza = SegundoDocIdentidad.NombreApellidoPrimeroConfianza
                    End If

                End If
            End If
        End If

        ' Nombre Apellido 1 BIS.
        ' =================================================================
        ' Nombre Apellido 2 BIS.
        ' =================================================================

        ' No existe nombre de segundo apellido en el resultados de la primera cara.
        If String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoSegundoBis) AndAlso
            Not String.IsNullOrEmpty(SegundoDocIdentidad.NombreApellidoSegundoBis) Then

            ' Cogemos el resultado del segundo documento.
            ResDocIdentidad.NombreApellidoSegundoBis = SegundoDocIdentidad.NombreApellidoSegundoBis
            ' An empty second surname is filled from the retry and resolved.
            DecidirApellidoSegundo(ResDocIdentidad)

        ElseIf ResDocIdentidad.NombreApellidoSegundoConfianza < 100 AndAlso
        Not String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoSegundoBis) AndAlso
        ResDocIdentidad.NombreApellidoSegundo = SegundoDocIdentidad.NombreApellidoSegundoBis Then 'DIGDNI-233

            ' Agreement adds 25 to the second-surname confidence, with no cap.
            ResDocIdentidad.NombreApellidoSegundoConfianza =
                ResDocIdentidad.NombreApellidoSegundoConfianza + 25 'DIGDNI-233

        Else
            'DIGDNI-132
            'Solo reemplazamos si tenemos menos de 75 de confianza
            If ResDocIdentidad.NombreApellidoSegundoConfianza < 75 AndAlso ResDocIdentidad.NombreApellidoSegundo <> SegundoDocIdentidad.NombreApellidoSegundoBis AndAlso
                (String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoSegundoBis) OrElse
                (Not String.IsNullOrEmpty(SegundoDocIdentidad.NombreApellidoSegundoBis) AndAlso EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.NombreApellidoSegundoBis))) Then

                ' Decidimos el mejor NombreApellidoSegundo.
                DecidirApellidoSegundo(SegundoDocIdentidad)
                ' The retry wins on higher confidence. On a tie it also wins when both the main
                ' first surname and the retry's second surname are longer than 3 characters and
                ' their first 3 characters differ, so a tie never swaps in a value that starts
                ' like the first surname.
                If ResDocIdentidad.NombreApellidoSegundoConfianza < SegundoDocIdentidad.NombreApellidoSegundoConfianza OrElse
            (ResDocIdentidad.NombreApellidoSegundoConfianza = SegundoDocIdentidad.NombreApellidoSegundoConfianza AndAlso
            ResDocIdentidad.NombreApellidoPrimero.Length > 3 AndAlso SegundoDocIdentidad.NombreApellidoSegundo.Length > 3 AndAlso
            Left(ResDocIdentidad.NombreApellidoPrimero, 3) <> Left(SegundoDocIdentidad.NombreApellidoSegundo, 3)) Then
                    ' A candidate contained in the main first name is never taken as the second
                    ' surname.
                    If Not ResDocIdentidad.NombrePropio.Contains(SegundoDocIdentidad.NombreApellidoSegundo) Then

                        ResDocIdentidad.NombreApellidoSegundo = SegundoDocIdentidad.NombreApellidoSegundo
                        ResDocIdentidad.NombreApellidoSegundoBis = SegundoDocIdentidad.NombreApellidoSegundo
                        ResDocIdentidad.NombreApellidoSegundoConfianza = SegundoDocIdentidad.NombreApellidoSegundoConfianza
                    End If
                End If

                ' Emptied once the retry was considered, whichever value was kept.
                ResDocIdentidad.NombreApellidoSegundoOCRB = String.Empty

            Else
                'DIGDNI-39
                ' Arreglar errores OCR cuando dos campos contienen mismo nombre.
                If ResDocIdentidad.NombreApellidoSegundo <> SegundoDocIdentidad.NombreApellidoSegundoBis AndAlso
            ResDocIdentidad.NombreApellidoSegundo = ResDocIdentidad.NombreApellidoPrimeroBis Then

                    ' When the main second surname equals the first surname Bis, the same word was
                    ' read into two fields. Its confidence is set to 0, so the resolved retry
                    ' value wins unless that value scores below zero.
                    ResDocIdentidad.NombreApellidoSegundoConfianza = 0
                    DecidirApellidoSegundo(SegundoDocIdentidad)

                    If ResDocIdentidad.NombreApellidoSegundoConfianza <=
                        SegundoDocIdentidad.NombreApellidoSegundoConfianza Then

                        ResDocIdentidad.NombreApellidoSegundo = SegundoDocIdentidad.NombreApellidoSegundo
                        ResDocIdentidad.NombreApellidoSegundoBis = SegundoDocIdentidad.NombreApellidoSegundo
                        ResDocIdentidad.NombreApellidoSegundoConfianza =
                            SegundoDocIdentidad.NombreApellidoSegundoConfianza
                    End If

                ElseIf ResDocIdentidad.NombreApellidoSegundo <> SegundoDocIdentidad.NombreApellidoSegundoBis AndAlso
                (SegundoDocIdentidad.NombreApellidoSegundoBis.Length > ResDocIdentidad.NombreApellidoSegundo.Length _
                AndAlso EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.NombreApellidoSegundoBis)) Then
                    ' Arreglar errores OCR cuando el nombre anterior estaba cortado.
                    DecidirApellidoSegundo(SegundoDocIdentidad)
                    ' A longer, letters-only retry reading replaces a cut-off one when its
                    ' resolved confidence is at least equal.
                    If ResDocIdentidad.NombreApellidoSegundoConfianza <=
                        SegundoDocIdentidad.NombreApellidoSegundoConfianza Then

                        ResDocIdentidad.NombreApellidoSegundo = SegundoDocIdentidad.NombreApellidoSegundo
                        ResDocIdentidad.NombreApellidoSegundoBis = SegundoDocIdentidad.NombreApellidoSegundo
                        ResDocIdentidad.NombreApellidoSegundoConfianza =
                            SegundoDocIdentidad.NombreApellidoSegundoConfianza
                    End If

                End If
            End If

        End If
        ' Nombre Apellido 2 BIS.
        ' =================================================================
        ' Fecha expedición.
        ' =================================================================
        If ResDocIdentidad.FechaExpedicionConfianza < 75 AndAlso
            ResDocIdentidad.FechaExpedicion <> SegundoDocIdentidad.FechaExpedicion Then
            ' The digit test reads index 4 of the candidate's FechaExpedicion; "15062021"
            ' gives '2', which passes. A shorter string or a
            ' non-digit there throws, and the calling pass ends in its Catch with
            ' EResultado.General.
            If String.IsNullOrEmpty(ResDocIdentidad.FechaExpedicion) OrElse
                (Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaExpedicion) AndAlso
                    Not ResDocIdentidad.FechaExpedicion.Replace("/", "") = SegundoDocIdentidad.FechaExpedicion AndAlso
                    IsDate(DarFormatoFeccha(SegundoDocIdentidad.FechaExpedicion, True)) AndAlso
                    Int(SegundoDocIdentidad.FechaExpedicion.Substring(4, 1)) < 3) Then

                ' Issue dates are only replaced below confidence 75. The main value loses its
                ' slashes before comparing, so a retry holding the same digits without separators
                ' is not counted as different.
                ResDocIdentidad.FechaExpedicion = SegundoDocIdentidad.FechaExpedicion
                bDecidirFechaYNacimiento = True

            End If

        End If
        ' Fecha expedición.
        ' =================================================================
        ' Fecha Caducidad.
        ' =================================================================
        If ResDocIdentidad.FechaCaducidadConfianza < 75 AndAlso
            ResDocIdentidad.FechaCaducidad <> SegundoDocIdentidad.FechaCaducidad Then

            If String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) OrElse
                (Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaCaducidad) AndAlso
                    Not ResDocIdentidad.FechaCaducidad.Replace("/", "") = SegundoDocIdentidad.FechaCaducidad AndAlso
                    IsDate(DarFormatoFeccha(SegundoDocIdentidad.FechaCaducidad, True)) AndAlso
                    Int(SegundoDocIdentidad.FechaCaducidad.Substring(4, 1)) < 3) Then
                ' The expiry date uses the same acceptance test as the issue date, and then
                ' DecidirFechaExpedYCaducidad runs at once on the pair.
                ResDocIdentidad.FechaCaducidad = SegundoDocIdentidad.FechaCaducidad
                ' Decidir mejores datos de fecha.
                DecidirFechaExpedYCaducidad(ResDocIdentidad)
                bDecidirFechaYNacimiento = True
            End If
        End If
        ' Fecha Caducidad.
        ' =================================================================
        ' Fecha Nacimiento.
        ' =================================================================
        If ResDocIdentidad.FechaNacimientoConfianza <= 90 AndAlso
            ResDocIdentidad.FechaNacimiento <> SegundoDocIdentidad.FechaNacimientoCaraA Then
            ' Birth dates are reconsidered up to confidence 90. The retry value must format to a
            ' date after ArreglarPosibleNumero has corrected it.
            If String.IsNullOrEmpty(ResDocIdentidad.FechaNacimientoCaraA) OrElse
                (Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaNacimientoCaraA) AndAlso
                Not ResDocIdentidad.FechaNacimientoCaraA.Replace("/", "") = SegundoDocIdentidad.FechaNacimientoCaraA AndAlso
                IsDate(DarFormatoFeccha(ArreglarPosibleNumero(SegundoDocIdentidad.FechaNacimientoCaraA), True))) Then

                ' A birth-date candidate equal to the issue or expiry digits is rejected, since
                ' another date read into the birth field would otherwise pass.
                If SegundoDocIdentidad.FechaNacimientoCaraA <> ResDocIdentidad.FechaExpedicion.Replace("/", "") AndAlso
                    SegundoDocIdentidad.FechaNacimientoCaraA <> ResDocIdentidad.FechaCaducidad.Replace("/", "") Then
                    ' The corrected candidate is offered through FechaNacimientoOCRB so
                    ' DecidirEntreFechasNacimiento can choose between it and the current birth
                    ' date.
                    ResDocIdentidad.FechaNacimientoOCRB = ArreglarPosibleNumero(SegundoDocIdentidad.FechaNacimientoCaraA)

                    DecidirEntreFechasNacimiento(ResDocIdentidad)

                    bDecidirFechaYNacimiento = True

                    ' The cara A birth field follows the decision only when the chosen date is the
                    ' candidate; FechaNacimientoOCRB is then emptied.
                    If ResDocIdentidad.FechaNacimientoOCRB = ResDocIdentidad.FechaNacimiento.Replace("/", "") Then ResDocIdentidad.FechaNacimientoCaraA = ResDocIdentidad.FechaNacimiento

                    ResDocIdentidad.FechaNacimientoOCRB = String.Empty
                End If

            End If

        End If

        ' After any date change, a missing issue date is rebuilt from valid expiry and birth
        ' dates, and LimpiarFechasNoValidas then runs over all the dates.
        If bDecidirFechaYNacimiento Then
            If Not String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) AndAlso IsDate(ResDocIdentidad.FechaCaducidad) AndAlso
                Not String.IsNullOrEmpty(ResDocIdentidad.FechaNacimiento) AndAlso IsDate(ResDocIdentidad.FechaNacimiento) AndAlso
                String.IsNullOrEmpty(ResDocIdentidad.FechaExpedicion) Then

                ArreglarFechaExpConCaducidadyNacimiento(ResDocIdentidad)

            End If

            LimpiarFechasNoValidas(ResDocIdentidad)
        End If

        ' Sex is only filled when the main value is empty and its confidence is under 90, and
        ' DecidirSexo then resolves it.
        If ResDocIdentidad.SexoConfianza < 90 AndAlso
        String.IsNullOrEmpty(ResDocIdentidad.SexoCaraB) AndAlso
        Not String.IsNullOrEmpty(SegundoDocIdentidad.SexoCaraB) Then
            ResDocIdentidad.SexoCaraB = SegundoDocIdentidad.SexoCaraB

            DecidirSexo(ResDocIdentidad)
        End If

    End Sub


    ''' <summary>
    ''' Stricter validation for single-face mode: it first applies ValidarDatos, then requires the
    ''' resolved fields, then minimum confidences. It returns False at the first failure.
    ''' </summary>
    Private Function ValidarDatosConTomaDecisiones(pResdocIdentidad As ntnDocumentoIdentidad) As Boolean
        Dim bValidacion As Boolean = True

        If Not ValidarDatos(pResdocIdentidad) Then
            Return False
        End If

        If String.IsNullOrEmpty(pResdocIdentidad.FechaCaducidad) Then
            Return False
        End If
        If String.IsNullOrEmpty(pResdocIdentidad.FechaNacimiento) Then
            Return False
        End If

        'DIGDNI-29
        'DIGDNI-132

        If String.IsNullOrEmpty(pResdocIdentidad.Sexo) Then
            Return False
        End If

        If String.IsNullOrEmpty(pResdocIdentidad.NombrePropio) Then
            Return False
        End If

        If String.IsNullOrEmpty(pResdocIdentidad.NombreApellidoSegundo) Then
            Return False
        End If


        If String.IsNullOrEmpty(pResdocIdentidad.NombreApellidoPrimero) Then
            Return False
        End If

        If String.IsNullOrEmpty(pResdocIdentidad.FechaExpedicion) Then
            Return False
        End If

        ' Expiry and birth dates need a confidence of at least 50.
        If pResdocIdentidad.FechaCaducidadConfianza < 50 Then
            Return False
        End If
        If pResdocIdentidad.FechaNacimientoConfianza < 50 Then
            Return False
        End If

        ' The first name must score above 75, and below 90 the second surname must score above 50.
        ' For example, 80 with 50 fails, while 80 with 60 passes.
        If pResdocIdentidad.NombrePropioConfianza <= 75 OrElse
            (pResdocIdentidad.NombrePropioConfianza < 90 AndAlso pResdocIdentidad.NombreApellidoSegundoConfianza <= 50) Then
            ' CASO NORMAL, QUE EL NOMBRE PROPIO TENGA CONFIANZA MAYOR A 75. PERO SI EL NOMBRE PROPIO TIENE CONFIANZA MENOR A 90,
            ' HAY QUE COMPROBAR QUE EL NOMBRE APELLIDO SEGUNDO SU CONFIANZA ES SUPERIOR AL 50
            Return False
        End If

        ' AndAlso binds tighter than OrElse, so this fails when the second surname is below 50, or
        ' when it is 75 or less while the first name is 50 or less, or in the last grouped case.
        If pResdocIdentidad.NombreApellidoSegundoConfianza < 50 OrElse
                pResdocIdentidad.NombreApellidoSegundoConfianza <= 75 AndAlso pResdocIdentidad.NombrePropioConfianza <= 50 OrElse
                (pResdocIdentidad.NombreApellidoSegundoConfianza <= 50 AndAlso
                (glProcesarUnaSolaCaraAnverso AndAlso pResdocIdentidad.NombrePropioConfianza <= 50)) Then
            Return False
        End If

        ' Same layout for the first surname. A score of 50 or less fails whenever
        ' glProcesarUnaSolaCaraAnverso is set, with no other field involved.
        If pResdocIdentidad.NombreApellidoPrimeroConfianza < 50 OrElse
                pResdocIdentidad.NombreApellidoPrimeroConfianza <= 75 AndAlso pResdocIdentidad.NombrePropioConfianza <= 50 OrElse
                (pResdocIdentidad.NombreApellidoPrimeroConfianza <= 50 AndAlso
                (glProcesarUnaSolaCaraAnverso)) Then
            Return False
        End If

        ' Sex and issue date also need at least 50.
        If pResdocIdentidad.SexoConfianza < 50 Then
            Return False
        End If

        If pResdocIdentidad.FechaExpedicionConfianza < 50 Then
            Return False
        End If

        ' Only reached when every check passed, so the result is True.
        Return bValidacion
    End Function

    ''' <summary>
    ''' Obtiene el numero de soporte del DNi con confianza.
    ''' </summary>
    ''' <param name="ResDocIdentidad"></param>
    ''' <param name="ImageIDCaraA"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ObtenereDniTarjerta40CaraANumSoporte(ByRef ResDocIdentidad As ntnDocumentoIdentidad,
                                                       ByVal ImageIDCaraA As Integer, NumSoporteDatosCol As Collection) As Resultado

#Region " Declaraciones "
        ' Resultado.
        Dim olReturn As New Resultado
        ' Starts as Correcto. Each OCR call in the loop replaces it, so the code returned is
        ' normally that of the last pass.
        olReturn.Codigo = EResultado.Correcto
        ' Cadena con los resultados del OCR.
        Dim strDatosOcr As String = ""

        Dim strSplitDNI_eDNI_CaraA() As String
        Dim intDesplazamientoY As Integer
        Dim intAnchoSplit As Integer

        Dim intImageDNINumeroSoporte As Integer

        ' Crop of the support-number area, cut once. Each pass clones it into
        ' intImageDNINumeroSoporte, filters the clone and releases it.
        Dim intimageDNINumeroSoporteOriginal As Integer

        ' Support numbers read by this method's own passes, kept apart from the caller's votes.
        Dim vcolNumeroSoporteLetras As Collection
        Dim intNumIntentosOCR As Integer
#End Region

        Try

            vcolNumeroSoporteLetras = New Collection
            ' Earlier votes reduce the number of OCR passes. The loop runs from 2 to 12 minus the
            ' vote count, or to 13 when there are none: 3 earlier votes give passes 2 to 9, and 11
            ' or more give none.
            intNumIntentosOCR = 12
            If Not NumSoporteDatosCol Is Nothing AndAlso NumSoporteDatosCol.Count > 0 Then
                intNumIntentosOCR = intNumIntentosOCR - NumSoporteDatosCol.Count
            Else
                intNumIntentosOCR = 13
            End If
            'REcortar la imagen para las procesos
            If My.Application.Info.AssemblyName = "Lorvivex.DigiIdentidad.BRANOLIO.Cliente" Then
                ' For the one client assembly compared here, the area is fixed: left 360, top 426,
                ' width 215 and height 106 pixels.
                intimageDNINumeroSoporteOriginal = oGdPictureImaging.CreateClonedGdPictureImageArea(ImageIDCaraA, 360, 426, 215, 106)
            Else
                ' Area height is height / 5.95, or height / 5 for images 608 pixels tall or less.
                ' For example, 640 gives 107, while 600 gives 120.
                intDesplazamientoY = CInt(Int(oGdPictureImaging.GetHeight(ImageIDCaraA) / 5.95))
                If (oGdPictureImaging.GetHeight(ImageIDCaraA) <= 608) Then
                    intDesplazamientoY = CInt(Int(oGdPictureImaging.GetHeight(ImageIDCaraA) / 5))
                End If

                ' For a 1000 x 640 image: left = 361, width = Int(1000 - 361 x 2.176) = 214, top =
                ' Int(640 - 107 x 1.95) = 431 and height 107. This lands close to the fixed client
                ' area.
                intAnchoSplit = CInt(Int(oGdPictureImaging.GetWidth(ImageIDCaraA) / 2.77))
                Dim intNumAnchoFinalSplit As Integer
                Dim intNumAltoFinalSplit As Integer
                intNumAnchoFinalSplit = CInt(Int(oGdPictureImaging.GetWidth(ImageIDCaraA) - intAnchoSplit * 2.176))
                intNumAltoFinalSplit = CInt(Int(oGdPictureImaging.GetHeight(ImageIDCaraA) - intDesplazamientoY * 1.95))
                intimageDNINumeroSoporteOriginal = oGdPictureImaging.CreateClonedGdPictureImageArea(ImageIDCaraA, intAnchoSplit, intNumAltoFinalSplit, intNumAnchoFinalSplit, intDesplazamientoY)
            End If


            ' Cleared so that a region left by an earlier step does not restrict the OCR of the
            ' cropped copies.
            oGdPictureImaging.ResetROI()

            For NumPasada As Integer = 2 To intNumIntentosOCR


                ' Creamos una copia de la imagen.Grises
                intImageDNINumeroSoporte = oGdPictureImaging.CreateClonedGdPictureImage(intimageDNINumeroSoporteOriginal)

                If oGdPictureImaging.GetStat <> GdPicture9.GdPictureStatus.OK Then
                    olReturn.Codigo = EResultado.ErrorImagen
                End If
                ' Resetear Región de interés.
                oGdPictureImaging.ResetROI()

                ' Twelve filter sets mixing contrast changes, sharpening, intensity equalization,
                ' Sauvola conversion, ConvertTo1BppAT, fixed thresholds of 150 and 115, dilation
                ' and deskew.
                Select Case NumPasada


                    Case 2
                        oGdPictureImaging.SetContrast(intImageDNINumeroSoporte, 170)
                        oGdPictureImaging.FxBlackNWhite(intImageDNINumeroSoporte, lDesEscalaGris)
                    Case 3
                        oGdPictureImaging.FxSharpen(intImageDNINumeroSoporte)
                        oGdPictureImaging.FxSharpenMore(intImageDNINumeroSoporte)
                        oGdPictureImaging.ConvertTo1BppSauvola(intImageDNINumeroSoporte, 1)
                    Case 4
                        oGdPictureImaging.FxEqualizeIntensity(intImageDNINumeroSoporte)
                        oGdPictureImaging.SetContrast(intImageDNINumeroSoporte, 10)
                        oGdPictureImaging.ConvertTo1BppSauvola(intImageDNINumeroSoporte, 1)
                    Case 5
                        oGdPictureImaging.FxBlackNWhite(intImageDNINumeroSoporte, lDesEscalaGris)
                    Case 6
                        oGdPictureImaging.SetContrast(intImageDNINumeroSoporte, 20)
                        oGdPictureImaging.FxBlackNWhite(intImageDNINumeroSoporte, lDesEscalaGris)
                    Case 7
                        oGdPictureImaging.SetContrast(intImageDNINumeroSoporte, 170)
                        oGdPictureImaging.FxStretchContrast(intImageDNINumeroSoporte)
                        oGdPictureImaging.ConvertTo1BppAT(intImageDNINumeroSoporte)
                    Case 8
                        oGdPictureImaging.SetBrightness(intImageDNINumeroSoporte, -10)
                        ' Para el nivel de brillo-contraste establecido aplicamos el filtro
                        oGdPictureImaging.SetContrast(intImageDNINumeroSoporte, 40)
                        oGdPictureImaging.FxBlackNWhite(intImageDNINumeroSoporte, lDesEscalaGris)
                    Case 9
                        oGdPictureImaging.ConvertTo1Bpp(intImageDNINumeroSoporte, 150)
                    Case 10
                        oGdPictureImaging.SetContrast(intImageDNINumeroSoporte, 180)
                        oGdPictureImaging.ConvertTo1Bpp(intImageDNINumeroSoporte, 115)
                        oGdPictureImaging.FxBitonalDilate4(intImageDNINumeroSoporte)
                    Case 11
                        oGdPictureImaging.ConvertTo1BppAT(intImageDNINumeroSoporte)
                        oGdPictureImaging.AutoDeskew(intImageDNINumeroSoporte)

                    Case 12
                        oGdPictureImaging.SetContrast(intImageDNINumeroSoporte, 2)
                        oGdPictureImaging.ConvertTo1BppAT(intImageDNINumeroSoporte)
                        oGdPictureImaging.FxBitonalDilate4(intImageDNINumeroSoporte)
                    Case 13
                        oGdPictureImaging.FxStretchContrast(intImageDNINumeroSoporte)
                        oGdPictureImaging.FxBlackNWhite(intImageDNINumeroSoporte, lDesEscalaGris)
                End Select

                strDatosOcr = ""
                ' Document-context OCR with a minimum width of 16 and only capitals and digits,
                ' since support numbers contain no punctuation.
                olReturn = OCRDoc(intImageDNINumeroSoporte, strDatosOcr, 2, 16, 0, "ABCDEFGHIJKLMNÑOPQRSTUVWXYZ0123456789", GdPicture9.OCRContext.OCRContextDocument, 0)
                ' Liberamos la memoria de la copia.
                oGdPictureImaging.ReleaseGdPictureImage(intImageDNINumeroSoporte)

                ' Split and cleaned with the generic cleaner; Nothing means the pass gave no
                ' lines.
                strSplitDNI_eDNI_CaraA = strDatosOcr.Split(vbCrLf)
                strSplitDNI_eDNI_CaraA = LimpiarArrayOCR(strSplitDNI_eDNI_CaraA)

                If Not strSplitDNI_eDNI_CaraA Is Nothing Then

                    For x As Integer = 0 To strSplitDNI_eDNI_CaraA.GetUpperBound(0)


                    Next
                    ' Parsed with the eDNI 3.0 support-number parser into a fresh document. Any
                    ' non-empty result is kept, whatever its length, and sorted out in the lists
                    ' below.
                    Dim objResDocNumeroSoporte As New ntnDocumentoIdentidad
                    Dim oobjClassObtenerDatos As New Class_eDNI30ObtenerDatos(objResDocNumeroSoporte)
                    oobjClassObtenerDatos.ObtenerDatos_eDniA30_NumeroSoporte(strSplitDNI_eDNI_CaraA)
                    If Not String.IsNullOrEmpty(objResDocNumeroSoporte.NumeroSoporteCaraA) Then
                        vcolNumeroSoporteLetras.Add(objResDocNumeroSoporte.NumeroSoporteCaraA)
                    End If

                End If

            Next

            ' listResultaado holds complete well-formed numbers, lstNumeroSoporte their
            ' 6-character number parts and lstNumSoporteLetras their 3-character letter parts. The
            ' confidence starts at 100 and loses points for each fallback used.
            Dim listResultaado As List(Of String)
            Dim lstNumeroSoporte As List(Of String)
            Dim lstNumSoporteLetras As List(Of String)
            Dim numSoporteMejores As String
            numSoporteMejores = String.Empty
            Dim contador As Integer = 100

            listResultaado = New List(Of String)
            lstNumeroSoporte = New List(Of String)
            lstNumSoporteLetras = New List(Of String)


            ' Caller votes that match the eDNI 3.0 format feed all three lists. Other 9-character
            ' votes give their last 6 characters, plus a letter part only when they start with B
            ' and characters 1 and 2 are letters.
            For Each elemento As String In NumSoporteDatosCol
                If EsCadenaNumeroSoportePorFormatoeDNI30(elemento) Then
                    listResultaado.Add(elemento)
                    lstNumeroSoporte.Add(elemento.Substring(3, 6))
                    lstNumSoporteLetras.Add(elemento.Substring(0, 3))
                Else
                    ' Si se obtiene un número de soporte sin 3 primeros números (Ha pasado).
                    If elemento.Length = 9 Then

                        lstNumeroSoporte.Add(elemento.Substring(3, 6))
                        If elemento.StartsWith("B") AndAlso EsCadenaSoloLetras(elemento.Substring(1, 2)) Then
                            lstNumSoporteLetras.Add("B" & elemento.Substring(1, 2))
                        End If
                    End If
                End If
            Next

            ' Añadimos los numeros de soporte detectados en las pasadas.
            For Each numero As String In vcolNumeroSoporteLetras
                ' Same sorting for this method's own votes, except that shorter reads can still
                ' provide letters.
                If EsCadenaNumeroSoportePorFormatoeDNI30(numero) Then
                    listResultaado.Add(numero)
                    lstNumeroSoporte.Add(numero.Substring(3, 6))
                    lstNumSoporteLetras.Add(numero.Substring(0, 3))
                Else
                    ' Si se obtiene un número de soporte sin 3 primeros números (Ha pasado).
                    If numero.Length = 9 Then

                        lstNumeroSoporte.Add(numero.Substring(3, 6))
                        If numero.StartsWith("B") AndAlso EsCadenaSoloLetras(numero.Substring(1, 2)) Then
                            lstNumSoporteLetras.Add("B" & numero.Substring(1, 2))
                        End If
                    Else
                        'DIGDNI-21
                        'EXISTE UN ERROR A LA HORA DE OBTENER EL NÚMERO DE SOPORTE CON VARIAS PASADAS
                        'Y NACEN NÚMEROS DE SOPORTE DE 8 CARACTERES EXEDENTES QUE SE TIENEN QUE TRATAR
                        If numero.Length < 9 AndAlso numero.Length >= 3 AndAlso EsCadenaSoloLetras(numero.Substring(1, 2)) Then
                            ' Shorter strings contribute only "B" plus their characters at
                            ' positions 1 and 2; a string under 3 characters is skipped.
                            lstNumSoporteLetras.Add("B" & numero.Substring(1, 2))
                        End If
                    End If
                End If
            Next

#Region " Si no existe ninguno con el patron de soporte DNI 3.0 se busca en OCR Dos pasos. "


            ' With no letter part at all, every 9-character read gives B plus its characters 1 and
            ' 2 without the letter test, costing 5 points.
            If lstNumSoporteLetras.Count = 0 Then

                'DIGDNI-106 Si no ha encontrado nignuna letra posible por el OCR de 3.0 Inicia el proceso de sacar lo datos por cuatro letras. 
                For Each elemento As String In vcolNumeroSoporteLetras
                    If elemento.Length = 9 Then

                        lstNumSoporteLetras.Add("B" & elemento.Substring(1, 2))
                    End If
                Next
                For Each elemento As String In NumSoporteDatosCol
                    If elemento.Length = 9 Then

                        lstNumSoporteLetras.Add("B" & elemento.Substring(1, 2))

                    End If
                Next

                contador = contador - 5
            End If
#End Region

            ' Still none: any read longer than 3 characters gives B plus its characters 1 and 2
            ' passed through ArreglarPosibleLetras, costing another 5.
            If lstNumSoporteLetras.Count = 0 Then

                For Each elemento As String In vcolNumeroSoporteLetras
                    If elemento.Length > 3 Then

                        lstNumSoporteLetras.Add("B" & ArreglarPosibleLetras(elemento.Substring(1, 2)))
                    End If


                Next
                For Each elemento As String In NumSoporteDatosCol
                    If elemento.Length > 3 Then

                        lstNumSoporteLetras.Add("B" & ArreglarPosibleLetras(elemento.Substring(1, 2)))
                    End If


                Next

                contador = contador - 5
            End If
            ' With no number parts, the last 6 characters of every 9-character read are corrected
            ' by ArreglarPosibleNumero, costing 10. listResultaado is emptied, so the exact-match
            ' steps below are all skipped.
            If lstNumeroSoporte.Count = 0 Then

                listResultaado = New List(Of String)
                For Each elemento As String In NumSoporteDatosCol
                    If elemento.Length = 9 Then

                        numSoporteMejores = elemento
                        numSoporteMejores = ArreglarPosibleNumero(numSoporteMejores.Substring(3, 6))
                        lstNumeroSoporte.Add(numSoporteMejores)
                    End If
                Next

                For Each numero As String In vcolNumeroSoporteLetras
                    If numero.Length = 9 Then

                        numSoporteMejores = numero
                        numSoporteMejores = ArreglarPosibleNumero(numSoporteMejores.Substring(3, 6))
                        lstNumeroSoporte.Add(numSoporteMejores)
                    End If
                Next

                contador = contador - 10
            End If

            Dim letras As String
            Dim numeros As String
            ' Primero las letras.
            letras = "B"


            Dim contadorPosicionLista As Integer = 0
            ' Each letter position is voted over all letter parts, counting only characters that
            ' are letters. If none is a letter, every character is corrected by
            ' ArreglarPosibleLetras and counted instead, costing 5.
            For x As Integer = 1 To 2

                Dim objLimp As New ListHelper

                For Each item As String In lstNumSoporteLetras
                    Dim ch As Char
                    ch = item.Substring(x, 1)
                    'DIGDNI-364. Se cae en numeros de soporte erroneos, tras OCR.
                    'Si el caracter es un número no se incluye en la lista a comprobar (C879KHQN)

                    If Char.IsLetter(ch) Then
                        objLimp.ListaStringEntrada.Add(ch)
                    End If

                Next
                'DIGDNI-21
                If objLimp.ListaStringEntrada.Count = 0 Then
                    contador = contador - 5
                    For Each item As String In lstNumSoporteLetras
                        Dim ch As Char
                        ch = ArreglarPosibleLetras(item.Substring(x, 1))

                        objLimp.ListaStringEntrada.Add(ch)


                    Next
                End If
                objLimp.ObtenerListaMasRepetidos()

                ' The most frequent character from ListHelper is appended.
                letras &= objLimp.ElementoMasRepetido
            Next

            ' Segundo los numeros.

            contadorPosicionLista = 0
            numeros = ""
            ' Each of the 6 digit positions is voted over all number parts. Non-letters count as
            ' read, a Z counts as 2, and any other letter is dropped.
            For x As Integer = 0 To 5
                Dim objNum As New ListHelper
                For Each item As String In lstNumeroSoporte
                    Dim ch As Char
                    ch = item.Chars(x)
                    If Not Char.IsLetter(ch) Then
                        objNum.ListaStringEntrada.Add(CStr(ch))
                    Else
                        ' Si el numero de soporte es una Z lo transformamos en 2
                        If CStr(ch) = "Z" Then
                            objNum.ListaStringEntrada.Add("2")
                        End If
                    End If
                Next
                objNum.ObtenerListaMasRepetidos()
                Dim objNumeroRep As New ListHelper(objNum.ListaStringEntrada)
                objNumeroRep.ObtenerListaRepetidas()
                ' For positions 0 to 4, when the winner is 5 or 6 and 4 is in the repeated list, 4
                ' is used. For example, reads of 4, 6, 6 at one position give 4.
                If objNumeroRep.ListaMasRepetida.Count > 0 AndAlso x < 5 Then
                    'Aumentar peso sobretodo con los num de soporte que son numeros
                    If objNum.ElementoMasRepetido = "5" OrElse objNum.ElementoMasRepetido = "6" Then

                        If objNumeroRep.ListaMasRepetida.Contains("4") Then
                            numeros &= "4"
                        Else
                            numeros &= objNum.ElementoMasRepetido
                        End If
                    Else
                        numeros &= objNum.ElementoMasRepetido
                    End If

                Else
                    ' When the last digit has more than one top candidate, each is tried with the
                    ' letters and digits chosen so far, and the first full number found among the
                    ' well-formed reads wins. Otherwise the ListHelper winner is used and 5 points
                    ' are lost.
                    If objNum.ListaMasRepetida.Count > 1 AndAlso x = 5 Then

                        Dim encontrada As Boolean = False
                        Dim numeroSoporteFinalGeneral As String
                        If listResultaado.Count > 0 Then
                            For Each numCol As String In objNum.ListaMasRepetida

                                numeroSoporteFinalGeneral = letras & numeros & numCol
                                If listResultaado.Contains(numeroSoporteFinalGeneral) Then
                                    numeros &= numCol
                                    encontrada = True
                                    Exit For
                                End If
                            Next
                        End If
                        If Not encontrada Then
                            numeros &= objNum.ElementoMasRepetido
                            contador = contador - 5
                        End If
                    Else
                        numeros &= objNum.ElementoMasRepetido
                    End If
                End If

            Next

            ' The result is always B, two voted letters and six voted digits, so it has 9
            ' characters and the Substring calls below stay in range.
            ResDocIdentidad.NumeroSoporteCaraA = letras & numeros
            'Añadimos una condición para que cuando el num de soporte contenga una H y si existe en la lista
            ' listado final cambiar la H por la M.
            If listResultaado.Count > 0 AndAlso ResDocIdentidad.NumeroSoporteCaraA.Substring(2, 1) = "H" Then
                Dim numeroSoporteH As String
                numeroSoporteH = ResDocIdentidad.NumeroSoporteCaraA.Substring(0, 2) & "M" & ResDocIdentidad.NumeroSoporteCaraA.Substring(3, 6)
                If listResultaado.Contains(numeroSoporteH) Then
                    ResDocIdentidad.NumeroSoporteCaraA = numeroSoporteH
                End If
                contador = contador - 5
            End If

            'DIGDNI-333
            If listResultaado.Count > 0 AndAlso ResDocIdentidad.NumeroSoporteCaraA.Substring(2, 1) = "I" Then
                Dim numeroSoporteH As String
                numeroSoporteH = ResDocIdentidad.NumeroSoporteCaraA.Substring(0, 2) & "M" & ResDocIdentidad.NumeroSoporteCaraA.Substring(3, 6)
                If listResultaado.Contains(numeroSoporteH) Then
                    ResDocIdentidad.NumeroSoporteCaraA = numeroSoporteH
                End If
                contador = contador - 5
            End If
            ' A remaining H in the third position becomes W when some letter part reads the first
            ' two letters followed by U, costing 10.
            If listResultaado.Count > 0 AndAlso ResDocIdentidad.NumeroSoporteCaraA.Substring(2, 1) = "H" Then
                Dim numeroSoporteH As String
                numeroSoporteH = ResDocIdentidad.NumeroSoporteCaraA.Substring(0, 2) & "W" & ResDocIdentidad.NumeroSoporteCaraA.Substring(3, 6)
                If lstNumSoporteLetras.Contains(ResDocIdentidad.NumeroSoporteCaraA.Substring(0, 2) & "U") Then
                    ResDocIdentidad.NumeroSoporteCaraA = numeroSoporteH
                    contador = contador - 10
                End If

            End If

            'DIGDNI-333
            'Para numeros de soporte donde el orden de la H y M la M se puede leer con una H cuando no tiene marca de corte,
            'al ser un numerio de soporte prestamos mas atencion a la secuencia de números que se ha obetido en los diferentes 
            'OCT con diferentes pasadas y damos mas relevancia a lo que se ha obtenido y no ha sido tratado como una letra erronea,
            'siempre y cuando el numero M312341 es prioritario frente al numero H312341

            If Not String.IsNullOrEmpty(ResDocIdentidad.NumeroSoporteCaraA) AndAlso ResDocIdentidad.NumeroSoporteCaraA.Contains("H") _
                    AndAlso listResultaado.Contains(ResDocIdentidad.NumeroSoporteCaraA.Replace("H", "M")) Then
                ' Any H anywhere becomes M when the fully replaced number is among the well-formed
                ' reads.
                ResDocIdentidad.NumeroSoporteCaraA = ResDocIdentidad.NumeroSoporteCaraA.Replace("H", "M")
                contador = contador - 5
            End If

            ' Even with no fallback used, fewer than 3 well-formed reads costs 5, so 2 agreeing
            ' reads give 95.
            If contador = 100 AndAlso listResultaado.Count < 3 Then
                contador = contador - 5
            End If
            ' A result that fails the eDNI 3.0 format gets confidence 0 whatever the vote gave.
            If Not EsCadenaNumeroSoportePorFormatoeDNI30(ResDocIdentidad.NumeroSoporteCaraA) Then
                contador = 0
            End If

            ' The confidence is written only on success. An exception leaves the number and
            ' confidence as they were before the voting.
            ResDocIdentidad.NumeroSoporteCaraAConfianza = contador

        Catch ex As Exception
            olReturn.Codigo = EResultado.General
            olReturn.Texto = ex.Message
        End Try

        ' Releases the crop and the last pass copy, also after an exception.
        oGdPictureImaging.ReleaseGdPictureImage(intimageDNINumeroSoporteOriginal)
        oGdPictureImaging.ReleaseGdPictureImage(intImageDNINumeroSoporte)

        Return olReturn

    End Function

    'DIGDNI-347  No hacemos la funcion para hacer el recorte del usuario
    'Teniamos un recorte innecesario
    Private Sub DebugRecorte(ImageBinarizadaPrimerPuntoCorte As Integer, ResDocIdentidad As ntnDocumentoIdentidad, numpasa As Integer)
    End Sub

    ''' <summary>
    ''' Returns True when support numbers are not requested. Otherwise the cara A support number
    ''' must be non-empty and match the eDNI 3.0 format.
    ''' </summary>
    Private Function ValidarNumSoporte(pResdocIdentidad As ntnDocumentoIdentidad) As Boolean
        Dim bValidacion As Boolean = True

        ' Si no hay que obtener número de soporte.
        If Not glObtenerNumeroSoporteconConfianza Then
            Return True
        End If


        If String.IsNullOrEmpty(pResdocIdentidad.NumeroSoporteCaraA) Then
            Return False
        ElseIf Not EsCadenaNumeroSoportePorFormatoeDNI30(pResdocIdentidad.NumeroSoporteCaraA) Then
            Return False
        End If


        Return bValidacion
    End Function

    ''' <summary>
    ''' Chooses between two support number readings. The retry wins when the main one is empty, when
    ''' only the retry matches a support format, or by length and shape rules; otherwise the main
    ''' one stays.
    ''' </summary>
    Public Sub DecidirMejoresNumSoporteEDNI40AConDecisiones(ByRef ResDocIdentidad As ntnDocumentoIdentidad, SegundoDocIdentidad As ntnDocumentoIdentidad)

        If String.IsNullOrEmpty(ResDocIdentidad.NumeroSoporteCaraA) AndAlso Not SegundoDocIdentidad.NumeroSoporteCaraA Is Nothing Then
            ' A retry value that is empty but not Nothing also replaces an empty main value.
            ResDocIdentidad.NumeroSoporteCaraA = SegundoDocIdentidad.NumeroSoporteCaraA
        ElseIf Not SegundoDocIdentidad.NumeroSoporteCaraA Is Nothing AndAlso
            EsCadenaNumeroSoportePorFormatoeDNI30(SegundoDocIdentidad.NumeroSoporteCaraA) AndAlso
            Not EsCadenaNumeroSoportePorFormatoeDNI30(ResDocIdentidad.NumeroSoporteCaraA) Then
            'Dando posibilidades a los dos DNI nos quedamos con el numero de soports
            'que tenga un orden de letras correcto
            ResDocIdentidad.NumeroSoporteCaraA = SegundoDocIdentidad.NumeroSoporteCaraA
        ElseIf Not SegundoDocIdentidad.NumeroSoporteCaraA Is Nothing AndAlso
            EsCadenaNumeroSoportePorFormato(SegundoDocIdentidad.NumeroSoporteCaraA) AndAlso
            Not EsCadenaNumeroSoportePorFormatoeDNI30(ResDocIdentidad.NumeroSoporteCaraA) Then
            ' Si de alguna forma el numero de soporte se ha salido de SS
            ResDocIdentidad.NumeroSoporteCaraA = SegundoDocIdentidad.NumeroSoporteCaraA
        ElseIf Not SegundoDocIdentidad.NumeroSoporteCaraA Is Nothing AndAlso
            EsCadenaNumeroSoportePorFormato(SegundoDocIdentidad.NumeroSoporteCaraA) AndAlso
            Not EsCadenaNumeroSoportePorFormatoeDNI30(ResDocIdentidad.NumeroSoporteCaraA) Then
            ' Si de alguna forma el numero de soporte se ha salido de SS
            ResDocIdentidad.NumeroSoporteCaraA = SegundoDocIdentidad.NumeroSoporteCaraA
        ElseIf Not SegundoDocIdentidad.NumeroSoporteCaraA Is Nothing AndAlso
               Not String.IsNullOrEmpty(ResDocIdentidad.NumeroSoporteCaraA) Then
            ' With both present, AndAlso binds first: the retry wins when it is longer and at most
            ' 9 characters, or whenever the main value contains a slash.
            If SegundoDocIdentidad.NumeroSoporteCaraA.Length > ResDocIdentidad.NumeroSoporteCaraA.Length AndAlso
                SegundoDocIdentidad.NumeroSoporteCaraA.Length <= 9 OrElse
                (
                    ResDocIdentidad.NumeroSoporteCaraA.Contains("/")
                    ) Then
                ResDocIdentidad.NumeroSoporteCaraA = SegundoDocIdentidad.NumeroSoporteCaraA
            ElseIf SegundoDocIdentidad.NumeroSoporteCaraA.Length = 9 AndAlso ResDocIdentidad.NumeroSoporteCaraA.Length = 9 AndAlso
                Not EsCadenaSoloNumeros(ResDocIdentidad.NumeroSoporteCaraA.Substring(3, 6)) AndAlso
                EsCadenaSoloLetras(SegundoDocIdentidad.NumeroSoporteCaraA.Substring(0, 3)) AndAlso
                EsCadenaSoloLetras(ResDocIdentidad.NumeroSoporteCaraA.Substring(0, 3)) Then
                ' Between two 9-character readings that both start with 3 letters, the retry
                ' replaces a main one whose last 6 characters are not all digits.
                ResDocIdentidad.NumeroSoporteCaraA = SegundoDocIdentidad.NumeroSoporteCaraA
            End If
        End If
    End Sub


End Module
