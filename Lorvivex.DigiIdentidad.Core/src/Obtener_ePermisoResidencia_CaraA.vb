' Reads the front of an electronic residence permit by OCR in two independent reads of the
' caller's GdPicture image: a data read on the right two thirds from about a fifth of the height
' down, and a number read on a lower band of the right third. Each read crops into
' ImageRecortadaAreaICAO_O_Completa, or clones the whole image if the crop fails. It then prepares
' a working copy in imageid3, runs OCR into arrOCR, parses the lines into ResDocIdentidad through
' Class_ePResidenciaObtenerDatos and Class_ExtranjTomaDecisiones, and validates them. Validation
' leaves a code in intCorregirDocTipoCorrecion, and a nonzero code triggers a second pass with a
' different image treatment. That pass is parsed into SegundoDocIdentidad and merged field by
' field into ResDocIdentidad. All state lives in instance fields, so calls on one instance must
' run one at a time, and ResDocIdentidad must be set beforehand.
Imports GdPicture9
Imports Lorvivex.ImageUtilities.Configuracion.Entidades

Friend Class Obtener_ePermisoResidencia_CaraA

    'Imagenes que vamos a necesitar
    Dim ImageOriginalColor As Integer
    ''' <summary>
    ''' Holds either the crop or, after a failed crop, a copy of the caller's original image.
    ''' </summary>
    Dim ImageRecortadaAreaICAO_O_Completa As Integer

    'Textos obtenidos por el OCR
    Dim arrOCR() As String
    ''' <summary>
    ''' Retry code left by the validators, where 0 means the first pass is accepted. Each validator
    ''' resets it to 0 before setting a code. The number and data paths read the same values
    ''' differently in their Select Case.
    ''' </summary>
    Dim intCorregirDocTipoCorrecion As Short 'En que caso se encuentra la imagen
    ''' <summary>
    ''' Working image for OCR. Every binarize step assigns a new image here, so the previous one
    ''' must be freed first. The entry points free it after the first pass and again at the end.
    ''' </summary>
    Dim imageid3 As Integer = 0

    'El resultado que esperamos sea correcto
    Public ResDocIdentidad As obmezaDocumentoIdentidad
    ''' <summary>
    ''' Rebuilt on each second pass to hold that pass's parse, so its values can be compared field
    ''' by field with ResDocIdentidad.
    ''' </summary>
    Dim SegundoDocIdentidad As obmezaDocumentoIdentidad

    'Parámetros que se usan a tabla rasa entre tipos de documento
    Dim NumeroDNICorrecto As Boolean
    Dim TerceroIcaoOscuro As Boolean = True

    ''' <summary>
    ''' Crop rectangle of the last ObtenerImagenArea call, in pixels of the original image. Both
    ''' crop methods overwrite all four values.
    ''' </summary>
    Dim nTop As Integer = 0
    Dim nLeft As Integer = 0
    Dim nWidth As Integer = 0
    Dim nHeight As Integer = 0
    ''' <summary>
    ''' In the number path this is the SetContrast amount for the retry. In the data path
    ''' BinarizarSegundoDatos treats 0, 1, 2 and 4 as selectors of a fixed treatment and any other
    ''' value as a contrast amount.
    ''' </summary>
    Dim ValorContraste As Integer = 10
    ''' <summary>
    ''' Chooses HacerOcrCompleto over the segmented OCR. Once a crop fails or number case 5 runs,
    ''' later calls on the same instance also use the full-document OCR.
    ''' </summary>
    Dim EsCompleta As Boolean = False 'Saber si la imagen es una Ocr completa o segmentada. Es decir Números, etc en imagenes separadas


    Dim vHacerCorreccion As Boolean
    ''' <summary>
    ''' The empty Catch means an exception outside the two reads returns whatever result was last
    ''' assigned; each read catches its own exceptions.
    ''' </summary>
    Public Function Obtener_Datos_ePResidencia_CaraA(ByVal ImageIDCaraA As Integer) As Resultado

        Obtener_Datos_ePResidencia_CaraA = New Resultado
        Obtener_Datos_ePResidencia_CaraA.Codigo = EResultado.Correcto
        intCorregirDocTipoCorrecion = 0
        Try

            ' Data is read before the number. Both reads share the image fields, ValorContraste
            ' and EsCompleta. Neither read sets EsCompleta back to False, so a whole-image
            ' fallback in the data read also applies to the number read. The number read's
            ' result is returned unless the data read did not end Correcto.
            Dim ResultadoDatos As Resultado = Obtener_Datos_ePResidencia_CaraA_Datos(ImageIDCaraA)
            Obtener_Datos_ePResidencia_CaraA = Obtener_Datos_ePResidencia_CarA_Numero(ImageIDCaraA)
            If ResultadoDatos.Codigo <> EResultado.Correcto Then Obtener_Datos_ePResidencia_CaraA = ResultadoDatos

        Catch ex As Exception

        End Try


    End Function
    ''' <summary>
    ''' The returned code reflects the crop and its fallback, or ErrorOCR after an exception. OCR
    ''' and parse outcomes reach the caller only through the fields of ResDocIdentidad.
    ''' </summary>
    Public Function Obtener_Datos_ePResidencia_CarA_Numero(ByVal ImageIDCaraA As Integer) As Resultado

        Obtener_Datos_ePResidencia_CarA_Numero = New Resultado
        Obtener_Datos_ePResidencia_CarA_Numero.Codigo = EResultado.Correcto
        intCorregirDocTipoCorrecion = 0

        Try
            ' An image id of 0 is rejected with ErrorImagen before any field is touched.
            If IsNothing(ImageIDCaraA) OrElse ImageIDCaraA = 0 Then
                Obtener_Datos_ePResidencia_CarA_Numero.Codigo = EResultado.ErrorImagen
                Obtener_Datos_ePResidencia_CarA_Numero.Texto = "No ha pasado ninguna imagen del reverso de un ePermisoResidencia, para ser leída por OCR en la función Obtener_Datos_ePResidencia_CaraB"
                Exit Function
            End If

            ' This class frees only the crop and imageid3; the caller's image is left to the
            ' caller.
            ImageOriginalColor = ImageIDCaraA
            Obtener_Datos_ePResidencia_CarA_Numero = ObtenerImagenAreaNumero()

            ' When the crop fails, a copy of the whole original image is read instead, and EsCompleta
            ' selects the full-document OCR.
            If Obtener_Datos_ePResidencia_CarA_Numero.Codigo <> EResultado.Correcto Then
                oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
                ImageRecortadaAreaICAO_O_Completa = oGdPictureImaging.CreateClonedGdPictureImage(ImageOriginalColor)
                If oGdPictureImaging.GetStat = GdPictureStatus.OK Then Obtener_Datos_ePResidencia_CarA_Numero.Codigo = EResultado.Correcto
                EsCompleta = True
            End If

            ' The pass's own result is not kept. What matters afterwards is
            ' intCorregirDocTipoCorrecion and the fields written into ResDocIdentidad.
            ProcesarPrimeroSegmentado()
            ' Freed now because the retry's binarize step assigns a fresh clone to imageid3.
            oGdPictureImaging.ReleaseGdPictureImage(imageid3)

            ' If the fallback copy cannot be made, the code is still ErrorImagen, so the read
            ' stops after the first pass.
            If Obtener_Datos_ePResidencia_CarA_Numero.Codigo <> EResultado.Correcto Then
                oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
                Exit Function
            End If

            If intCorregirDocTipoCorrecion = 0 Then 'Entonces todo OK
                oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
                Exit Function
            End If

            ' Case 2 is tested first, so the Is < 5 arm takes the other small codes; both retry
            ' with contrast 10. Case 5 is set when OCR gave no lines, and it also switches the
            ' retry to HacerOcrCompleto, still on the same crop. Case 6 retries with contrast 180.
            Select Case intCorregirDocTipoCorrecion
                Case 2
                    ValorContraste = 10
                    ProcesarSegundoNumero()

                Case Is < 5
                    ValorContraste = 10
                    ProcesarSegundoNumero()
                Case 5
                    EsCompleta = True
                    ValorContraste = 10
                    ProcesarSegundoNumero()
                Case 6
                    ValorContraste = 180
                    ProcesarSegundoNumero()

            End Select
            ' The OCR passes are not assigned to the return value, so this still tests the code
            ' set by the crop or its fallback.
            If Obtener_Datos_ePResidencia_CarA_Numero.Codigo <> EResultado.Correcto Then
                oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
                oGdPictureImaging.ReleaseGdPictureImage(imageid3)
                Exit Function
            End If
        Catch ex As Exception
            Obtener_Datos_ePResidencia_CarA_Numero.Codigo = EResultado.ErrorOCR
            Obtener_Datos_ePResidencia_CarA_Numero.Texto = ex.Message
        End Try

        ' Reached after a retry or an exception. ResetROI clears any region of interest before
        ' both images are freed.
        oGdPictureImaging.ResetROI()

        oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
        oGdPictureImaging.ReleaseGdPictureImage(imageid3)


    End Function
    ''' <summary>
    ''' Crops the number band, rows from about 60% to 80% of the height in the right third. For a
    ''' 1500 x 1000 image: nTop = 1000 - Int(400) = 600, nHeight = 1000 - 600 - 200 = 200, nLeft =
    ''' 1000, and nWidth = 1500 - 1000 - 1 = 499.
    ''' </summary>
    Public Function ObtenerImagenAreaNumero() As Resultado

        ObtenerImagenAreaNumero = New Resultado
        ObtenerImagenAreaNumero.Codigo = EResultado.Correcto

        'NumeroSerieCaraA
        nTop = oGdPictureImaging.GetHeight(ImageOriginalColor)
        nTop = CInt(nTop - Int(nTop / 2.5))
        nHeight = CInt(oGdPictureImaging.GetHeight(ImageOriginalColor) - nTop - nTop / 3)
        nLeft = CInt(2 * oGdPictureImaging.GetWidth(ImageOriginalColor) / 3)
        nWidth = oGdPictureImaging.GetWidth(ImageOriginalColor) - nLeft - 1

        ' On a failed status the entry point replaces this with a clone of the whole image.
        ImageRecortadaAreaICAO_O_Completa = oGdPictureImaging.CreateClonedGdPictureImageArea(ImageOriginalColor, nLeft, nTop, nWidth, nHeight)

        If oGdPictureImaging.GetStat <> GdPictureStatus.OK Then
            ObtenerImagenAreaNumero.Codigo = EResultado.ErrorImagen
            Exit Function
        End If

        Exit Function

    End Function
    ''' <summary>
    ''' First number pass: binarize, OCR, then validate, which sets intCorregirDocTipoCorrecion. A
    ''' failure before validation leaves the code at the 0 set by the entry point, so no retry
    ''' follows.
    ''' </summary>
    Private Function ProcesarPrimeroSegmentado() As Resultado

        'Binarizamos Optimizamos Ambas
        ProcesarPrimeroSegmentado = New Resultado
        ProcesarPrimeroSegmentado.Codigo = EResultado.Correcto

        ProcesarPrimeroSegmentado = BinarizarPrimeroSegmentado()
        If ProcesarPrimeroSegmentado.Codigo <> EResultado.Correcto Then Exit Function

        'Obtenemos todo el texto de OCR MRZ
        If EsCompleta Then
            ProcesarPrimeroSegmentado = HacerOcrCompleto()
        Else
            ProcesarPrimeroSegmentado = HacerOcrSoloNumero()
        End If


        If ProcesarPrimeroSegmentado.Codigo <> EResultado.Correcto Then Exit Function

        ProcesarPrimeroSegmentado = ValidarPrimeroSegmentado()
        If ProcesarPrimeroSegmentado.Codigo = EResultado.ErrorNumero Then

        End If

    End Function
    Private Function BinarizarPrimeroSegmentado() As Resultado

        BinarizarPrimeroSegmentado = New Resultado
        BinarizarPrimeroSegmentado.Codigo = EResultado.Correcto

        ' Works on a clone, so binarizing and deskewing leave ImageRecortadaAreaICAO_O_Completa as
        ' it is for the retry to clone again.
        imageid3 = oGdPictureImaging.CreateClonedGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
        If oGdPictureImaging.GetStat <> GdPictureStatus.OK Then
            BinarizarPrimeroSegmentado.Codigo = EResultado.ErrorImagen
            Exit Function
        End If

        ' ResetROI makes the filters apply to the whole clone rather than to a region left set by
        ' earlier calls.
        oGdPictureImaging.ResetROI()
        oGdPictureImaging.FxBlackNWhite(imageid3, BitonalReduction.BitonalReductionNormal)
        oGdPictureImaging.AutoDeskew(imageid3)

    End Function
    ''' <summary>
    ''' Parses the number lines into ResDocIdentidad and lets Class_ExtranjTomaDecisions choose
    ''' between NIE candidates. It then asks for a retry when confidence is low.
    ''' </summary>
    Private Function ValidarPrimeroSegmentado() As Resultado

        'Validamos los datos de los numeros si son coherentes los retornamos 
        ValidarPrimeroSegmentado = New Resultado
        ValidarPrimeroSegmentado.Codigo = EResultado.Correcto
        intCorregirDocTipoCorrecion = 0

        Dim tOCR As New Class_ePResidenciaObtenerDatos(ResDocIdentidad)

        ' With no OCR lines, code 5 makes the retry use the full-document OCR.
        If arrOCR Is Nothing Then
            intCorregirDocTipoCorrecion = 5
            Exit Function
        End If

        ValidarPrimeroSegmentado = tOCR.ObtenerDatos_CaraA_Numero(arrOCR)
        ' A failed parse exits with the code still 0, so the entry point does not retry.
        If ValidarPrimeroSegmentado.Codigo <> EResultado.Correcto Then Exit Function

        Dim tToma As New Class_ExtranjTomaDecisiones(ResDocIdentidad)
        tToma.DecidirEntreNumerosNIE()
        ValidarSegundos_DatosNumero()



    End Function
    ''' <summary>
    ''' Full-document OCR with the same parameters as the number OCR, also allowing '(' and ')'.
    ''' Output is split on carriage returns and cleaned with LimpiarArrayOCR_eDniB.
    ''' </summary>
    Private Function HacerOcrCompleto() As Resultado

        HacerOcrCompleto = New Resultado
        HacerOcrCompleto.Codigo = EResultado.Correcto
        ReDim arrOCR(0)

        Dim strOCR As String = String.Empty


        HacerOcrCompleto = OCRDoc(imageid3, strOCR, 2, 16, 45, _
                                  "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ" & _
                                  "0123456789" & _
                                  "</}!¡?¿()", OCRContext.OCRContextDocument, 0)

        arrOCR = strOCR.Split(CChar(vbCr))
        arrOCR = LimpiarArrayOCR_eDniB(arrOCR)

    End Function
    ''' <summary>
    ''' Number OCR over imageid3. Its character set holds only capitals, digits and a few symbols
    ''' including '&lt;', so the parser sees uppercase text.
    ''' </summary>
    Private Function HacerOcrSoloNumero() As Resultado

        HacerOcrSoloNumero = New Resultado
        HacerOcrSoloNumero.Codigo = EResultado.Correcto


        Dim strOCR As String = String.Empty


        HacerOcrSoloNumero = OCRDoc(imageid3, strOCR, 2, 16, 45, _
                                  "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ" & _
                                  "0123456789" & _
                                  "</}!¡?¿", OCRContext.OCRContextDocument, 0)

        arrOCR = strOCR.Split(CChar(vbCr))
        arrOCR = LimpiarArrayOCR_eDniB(arrOCR)


    End Function

    ''' <summary>
    ''' Data OCR allowing capitals, digits, '/' and lowercase letters with accents, but no '&lt;'.
    ''' The line filter returns Nothing when no line is kept.
    ''' </summary>
    Private Function HacerOcrSoloDatos() As Resultado

        HacerOcrSoloDatos = New Resultado
        HacerOcrSoloDatos.Codigo = EResultado.Correcto

        Dim strOCR As String = String.Empty

        HacerOcrSoloDatos = OCRDoc(imageid3, strOCR, 2, 16, 45, _
                                  "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ" & _
                                  "0123456789" & _
                                  "/aábcdeéfghiíjklmnñoópqrstuúvwxyz", OCRContext.OCRContextDocument, 0)

        'Para que nos trunque las palabras no reconocidas, lo hace pero cambia las ñ
        Dim arrAux() As String = strOCR.Split(CChar(vbCr))
        arrAux = LimpiarArrayOCR_ePermisoRsidenciaDatosCaraA(arrAux)
        arrOCR = arrAux



    End Function


    ''' <summary>
    ''' Like HacerOcrSoloNumero, but passes 3 and 34 where the others pass 16 and 45, and also
    ''' allows 'Í' and '-'.
    ''' </summary>
    Private Function HacerOcrSoloDatosConGuion() As Resultado


        HacerOcrSoloDatosConGuion = New Resultado
        HacerOcrSoloDatosConGuion.Codigo = EResultado.Correcto



        Dim strOCR As String = String.Empty


        HacerOcrSoloDatosConGuion = OCRDoc(imageid3, strOCR, 2, 3, 34, _
                                  "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ" & _
                                  "0123456789" & _
                                  "</}!¡?¿Í()-", OCRContext.OCRContextDocument, 0)

        arrOCR = strOCR.Split(CChar(vbCr))
        arrOCR = LimpiarArrayOCR_eDniB(arrOCR)



    End Function

    ''' <summary>
    ''' Second number pass on the image the entry point chose, using the ValorContraste set by the
    ''' retry code. The merge runs whatever code the parse returned, and DecidirMejoresCamposNumero
    ''' skips an empty second number.
    ''' </summary>
    Private Function ProcesarSegundoNumero() As Resultado

        'Binarizamos Priumera y luego la Segunda
        ProcesarSegundoNumero = New Resultado
        ProcesarSegundoNumero.Codigo = EResultado.Correcto


        ProcesarSegundoNumero = BinarizarSegundoNumero()
        If ProcesarSegundoNumero.Codigo <> EResultado.Correcto Then Exit Function


        'Obtenemos todo el texto de OCR MRZ
        If EsCompleta Then
            ProcesarSegundoNumero = HacerOcrCompleto()
        Else
            ProcesarSegundoNumero = HacerOcrSoloNumero()
        End If
        If ProcesarSegundoNumero.Codigo <> EResultado.Correcto Then Exit Function

        ' A missing or empty array ends the pass with ErrorOCR before SegundoDocIdentidad is
        ' rebuilt, so ResDocIdentidad keeps its first-pass values.
        If IsNothing(arrOCR) OrElse arrOCR.Length < 1 Then
            ProcesarSegundoNumero.Codigo = EResultado.ErrorOCR
            Exit Function
        End If


        'Validamos los datos de la MRZ. Si son coherentes
        SegundoDocIdentidad = New obmezaDocumentoIdentidad
        Dim tOCR As New Class_ePResidenciaObtenerDatos(SegundoDocIdentidad)

        ProcesarSegundoNumero = tOCR.ObtenerDatos_CaraA_Numero(arrOCR)

        Dim tToma As New Class_ExtranjTomaDecisiones(SegundoDocIdentidad)
        tToma.DecidirEntreNumerosNIE()

        DecidirMejoresCamposNumero()


    End Function

    Private Function BinarizarSegundoNumero() As Resultado

        BinarizarSegundoNumero = New Resultado
        BinarizarSegundoNumero.Codigo = EResultado.Correcto

        imageid3 = oGdPictureImaging.CreateClonedGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
        If oGdPictureImaging.GetStat <> GdPictureStatus.OK Then
            BinarizarSegundoNumero.Codigo = EResultado.ErrorImagen
            Exit Function
        End If

        oGdPictureImaging.ResetROI()
        ' The retry contrast is applied before thresholding, and unlike the first pass there is no
        ' deskew.
        oGdPictureImaging.SetContrast(imageid3, ValorContraste)

        oGdPictureImaging.FxBlackNWhite(imageid3, BitonalReduction.BitonalReductionNormal)


    End Function

    ''' <summary>
    ''' Takes the second number when it is non-empty and its confidence is at least the first's. If
    ''' both reads agree and the second confidence is 0, confidence becomes 25; otherwise the second
    ''' confidence is copied. For example, both reads give the same number at confidence 0: the
    ''' number stays and confidence becomes 25.
    ''' </summary>
    Private Sub DecidirMejoresCamposNumero()

        'Elejimos el mejor candidato para cada campo
        Dim TomaDecision As New Class_ExtranjTomaDecisiones(ResDocIdentidad)


        If ResDocIdentidad.NumeroDocumentoConfianza <= SegundoDocIdentidad.NumeroDocumentoConfianza AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.NumeroDocumento) Then
            If ResDocIdentidad.NumeroDocumento = SegundoDocIdentidad.NumeroDocumento AndAlso SegundoDocIdentidad.NumeroDocumentoConfianza = 0 Then
                ResDocIdentidad.NumeroDocumentoConfianza = 25
            Else
                ResDocIdentidad.NumeroDocumentoConfianza = SegundoDocIdentidad.NumeroDocumentoConfianza
            End If

            ResDocIdentidad.NumeroDocumento = SegundoDocIdentidad.NumeroDocumento

        End If

    End Sub
    ''' <summary>
    ''' True when the OCR-B number passes the Spanish DNI check, or the front number does, or a NIE
    ''' decision leaves a nonzero confidence. An empty front number after a failed OCR-B check gives
    ''' False without the NIE attempt.
    ''' </summary>
    Private Function ValidarNumeroCorrecto() As Boolean

        If Not ModBasNIF.ComprobarNumDoc(ModBasNIF.TipoDNIEnum.DNI_ESPAÑOL, ResDocIdentidad.NumerDocumentoOCRB, "") Then
            If String.IsNullOrEmpty(ResDocIdentidad.NumerDocumentoCaraA) Then
                Return False
            End If

            If Not ModBasNIF.ComprobarNumDoc(ModBasNIF.TipoDNIEnum.DNI_ESPAÑOL, ResDocIdentidad.NumerDocumentoCaraA, "") Then
                'Probar si es NIE
                Dim tToma As New Class_ExtranjTomaDecisiones(ResDocIdentidad) 'Buscar NIE coincidente
                tToma.DecidirEntreNumerosNIE()
                If ResDocIdentidad.NumeroDocumentoConfianza = 0 Then
                    Return False
                End If
            End If
        End If
        Return True
    End Function


    Private Sub DebugPrintDatos(ByVal strTitulo As String)

    End Sub
    Private Sub DebugPrintOCR(ByVal strTitulo As String)

    End Sub

    ''' <summary>
    ''' Resets the code and sets 2 when NumeroDocumentoConfianza is under 50. A confidence of 49
    ''' gives 2 and a retry with contrast 10, while 50 leaves 0 and the first result stands.
    ''' </summary>
    Private Function ValidarSegundos_DatosNumero() As Resultado

        ValidarSegundos_DatosNumero = New Resultado
        ValidarSegundos_DatosNumero.Codigo = EResultado.Correcto
        intCorregirDocTipoCorrecion = 0

        If ResDocIdentidad.NumeroDocumentoConfianza < 50 Then
            intCorregirDocTipoCorrecion = 2
        End If


    End Function


    ''' <summary>
    ''' Reads names, dates, sex and country from the data area. The returned code reflects the crop
    ''' and its fallback, ImagenVolteada, or an exception, not the OCR passes.
    ''' </summary>
    Public Function Obtener_Datos_ePResidencia_CaraA_Datos(ByVal ImageIDCaraA As Integer) As Resultado

        Obtener_Datos_ePResidencia_CaraA_Datos = New Resultado
        Obtener_Datos_ePResidencia_CaraA_Datos.Codigo = EResultado.Correcto
        intCorregirDocTipoCorrecion = 0

        Try
            If IsNothing(ImageIDCaraA) OrElse ImageIDCaraA = 0 Then
                Obtener_Datos_ePResidencia_CaraA_Datos.Codigo = EResultado.ErrorImagen
                Obtener_Datos_ePResidencia_CaraA_Datos.Texto = "No ha pasado ninguna imagen del reverso de un ePermisoResidencia, para ser leída por OCR en la función Obtener_Datos_ePResidencia_CaraB"
                Exit Function
            End If

            ImageOriginalColor = ImageIDCaraA
            Obtener_Datos_ePResidencia_CaraA_Datos = ObtenerImagenAreaDatos()

            If Obtener_Datos_ePResidencia_CaraA_Datos.Codigo <> EResultado.Correcto Then
                oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
                ImageRecortadaAreaICAO_O_Completa = oGdPictureImaging.CreateClonedGdPictureImage(ImageOriginalColor)
                If oGdPictureImaging.GetStat = GdPictureStatus.OK Then Obtener_Datos_ePResidencia_CaraA_Datos.Codigo = EResultado.Correcto
                EsCompleta = True
            End If

            ProcesarPrimeroDatos()
            oGdPictureImaging.ReleaseGdPictureImage(imageid3)

            If Obtener_Datos_ePResidencia_CaraA_Datos.Codigo <> EResultado.Correcto Then
                oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
                Exit Function
            End If

            If intCorregirDocTipoCorrecion = 0 Then 'Entonces todo OK
                oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
                Exit Function
            End If

            ' Code 11 comes from EstaVolteado180Grados. The read stops without a retry and reports
            ' ImagenVolteada.
            If intCorregirDocTipoCorrecion = 11 Then 'La imagen está volteada
                Obtener_Datos_ePResidencia_CaraA_Datos.Codigo = EResultado.ImagenVolteada
                oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
                Exit Function
            End If

            DebugPrintDatos("ePermisoResidencia Primera Lectura")


            ' Maps codes 3 and 6 to mode 0 (brightness 50), 2 to plain Sauvola, and 4 to darkened
            ' Sauvola. Codes 1 and 7 give contrast -15, 5 gives -10, and 8, 9 and codes above 9
            ' give -45 or -40.
            Select Case intCorregirDocTipoCorrecion
                Case 2
                    ValorContraste = 2
                    ProcesarSegundoDatos()
                Case 1
                    ValorContraste = -15
                    ProcesarSegundoDatos()
                Case 4
                    ValorContraste = 4
                    ProcesarSegundoDatos()

                Case 3
                    ValorContraste = 0
                    ProcesarSegundoDatos()
                Case 8
                    ValorContraste = -45
                    ProcesarSegundoDatos()
                Case 9
                    ValorContraste = -45
                    ProcesarSegundoDatos()
                Case 5
                    ValorContraste = -10
                    ProcesarSegundoDatos()
                Case 6
                    ValorContraste = 0
                    ProcesarSegundoDatos()
                Case 7
                    ValorContraste = -15
                    ProcesarSegundoDatos()
                Case Is > 5
                    ValorContraste = -40
                    ProcesarSegundoDatos()
            End Select
            ' After the retry, a further pass with brightness 80 runs when the expiry date is
            ' still empty or below 75 confidence. The current imageid3 is freed first because
            ' BinarizarSegundoDatos replaces it.
            If String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) OrElse ResDocIdentidad.FechaCaducidadConfianza < 75 Then
                oGdPictureImaging.ReleaseGdPictureImage(imageid3)
                ValorContraste = 1
                ProcesarSegundoDatos()
            End If
            ' As in the number read, this tests the crop status, not the OCR passes.
            If Obtener_Datos_ePResidencia_CaraA_Datos.Codigo <> EResultado.Correcto Then
                oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
                oGdPictureImaging.ReleaseGdPictureImage(imageid3)
                Exit Function
            End If


        Catch ex As Exception
            Obtener_Datos_ePResidencia_CaraA_Datos.Codigo = EResultado.ErrorOCR
            Obtener_Datos_ePResidencia_CaraA_Datos.Texto = ex.Message
        End Try

        oGdPictureImaging.ResetROI()

        oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
        oGdPictureImaging.ReleaseGdPictureImage(imageid3)


    End Function
    ''' <summary>
    ''' For a 1500 x 1000 image: nTop = Int(200) - 15 = 185, nHeight = CInt(1000 - 647.5) = 352
    ''' (CInt rounds the half to even), nLeft = 500, and nWidth = 1500 - 500 - 2 = 998.
    ''' </summary>
    Public Function ObtenerImagenAreaDatos() As Resultado

        ObtenerImagenAreaDatos = New Resultado
        ObtenerImagenAreaDatos.Codigo = EResultado.Correcto

        'Datos
        nTop = oGdPictureImaging.GetHeight(ImageOriginalColor)
        ' Images under 75 pixels high give a negative top; a height of 70 gives 14 - 15 = -1.
        nTop = CInt(Int(nTop / 5) - 15)

        nHeight = CInt(oGdPictureImaging.GetHeight(ImageOriginalColor) - (nTop * 3.5))
        nLeft = CInt(oGdPictureImaging.GetWidth(ImageOriginalColor) / 3)
        nWidth = oGdPictureImaging.GetWidth(ImageOriginalColor) - nLeft - 2

        ImageRecortadaAreaICAO_O_Completa = oGdPictureImaging.CreateClonedGdPictureImageArea(ImageOriginalColor, nLeft, nTop, nWidth, nHeight)

        If oGdPictureImaging.GetStat <> GdPictureStatus.OK Then
            ObtenerImagenAreaDatos.Codigo = EResultado.ErrorImagen
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' First data pass: prepare the image, run OCR, then validate, which sets the retry code. A
    ''' failure before validation leaves the code at 0, so no retry runs.
    ''' </summary>
    Private Function ProcesarPrimeroDatos() As Resultado
        'Binarizamos Optimizamos Ambas
        ProcesarPrimeroDatos = New Resultado
        ProcesarPrimeroDatos.Codigo = EResultado.Correcto

        ProcesarPrimeroDatos = BinarizarPrimeroSegmentadoDatos()
        If ProcesarPrimeroDatos.Codigo <> EResultado.Correcto Then Exit Function

        'Obtenemos todo el texto de OCR MRZ
        If EsCompleta Then
            ProcesarPrimeroDatos = HacerOcrCompleto()
        Else
            ProcesarPrimeroDatos = HacerOcrSoloDatos()
        End If


        If ProcesarPrimeroDatos.Codigo <> EResultado.Correcto Then Exit Function


        'Validamos los datos de la MRZ. Si son coherentes
        ProcesarPrimeroDatos = ValidarPrimeroSegmentadoDatos()
        If ProcesarPrimeroDatos.Codigo = EResultado.ErrorNumero Then

        End If

    End Function
    Private Function BinarizarPrimeroSegmentadoDatos() As Resultado

        BinarizarPrimeroSegmentadoDatos = New Resultado
        BinarizarPrimeroSegmentadoDatos.Codigo = EResultado.Correcto

        ' Instead of a plain clone, this takes the K channel of the crop as imageid3. It then
        ' lowers contrast and deskews without thresholding.
        imageid3 = oGdPictureImaging.GetColorChannelFlagsK(ImageRecortadaAreaICAO_O_Completa)

        If oGdPictureImaging.GetStat <> GdPictureStatus.OK Then
            BinarizarPrimeroSegmentadoDatos.Codigo = EResultado.ErrorImagen
            Exit Function
        End If

        oGdPictureImaging.SetContrast(imageid3, -20)
        oGdPictureImaging.AutoDeskew(imageid3)


    End Function
    ''' <summary>
    ''' Sets code 1 for no lines and 11 for an upside-down read. Fewer than 3 lines sets 2.
    ''' Otherwise it parses, decides, and lets Validar_Datos pick the code.
    ''' </summary>
    Private Function ValidarPrimeroSegmentadoDatos() As Resultado


        'Validamos los datos de la MRZ. Si son coherentes
        ValidarPrimeroSegmentadoDatos = New Resultado
        ValidarPrimeroSegmentadoDatos.Codigo = EResultado.Correcto
        intCorregirDocTipoCorrecion = 0


        Dim tOCR As New Class_ePResidenciaObtenerDatos(ResDocIdentidad)


        If arrOCR Is Nothing Then
            intCorregirDocTipoCorrecion = 1
            Exit Function
        End If

        ' The flip test runs before the length test, so a short upside-down read still reports 11.
        If EstaVolteado180Grados(arrOCR) Then
            intCorregirDocTipoCorrecion = 11
            Exit Function
        End If
        If arrOCR.Length < 3 Then
            intCorregirDocTipoCorrecion = 2
            Exit Function
        End If

        ' A parse failure exits with code 0, so no retry runs.
        ValidarPrimeroSegmentadoDatos = tOCR.ObtenerDatos_ePResidenciaA(arrOCR, 1)
        If ValidarPrimeroSegmentadoDatos.Codigo <> EResultado.Correcto Then Exit Function

        Dim tToma As New Class_ExtranjTomaDecisiones(ResDocIdentidad)
        ValidarPrimeroSegmentadoDatos = tToma.TomaDecisiones()
        ' Replaces the TomaDecisiones result with Validar_Datos's, which is always Correcto. The
        ' outcome therefore matters only through intCorregirDocTipoCorrecion.
        ValidarPrimeroSegmentadoDatos = Validar_Datos()

    End Function

    Private Function Validar_Datos() As Resultado

        Validar_Datos = New Resultado
        Validar_Datos.Codigo = EResultado.Correcto
        ' Later checks overwrite earlier ones, so the retry reason ranks birth date (2) over names
        ' (5) over fewer than 4 lines (4) over expiry date (3). Characters 6 and 7 of the expiry
        ' date must read "20". A non-empty date shorter than 8 characters also sets 3.
        If String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) OrElse ResDocIdentidad.FechaCaducidadConfianza < 75 OrElse ResDocIdentidad.FechaCaducidad.Length < 8 OrElse ResDocIdentidad.FechaCaducidad.Substring(6, 2) <> "20" Then
            intCorregirDocTipoCorrecion = 3

        End If
        ' Only arrays of 3 or more lines reach this point, so this fires for exactly three lines.
        If arrOCR.Length < 4 Then
            intCorregirDocTipoCorrecion = 4
        End If
        If String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimero) AndAlso String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoSegundo) Then
            intCorregirDocTipoCorrecion = 5
        End If
        ' Checked last, so a missing birth date, or one below 50 confidence, overrides every other
        ' reason and leads to the Sauvola retry.
        If String.IsNullOrEmpty(ResDocIdentidad.FechaNacimiento) OrElse ResDocIdentidad.FechaNacimientoConfianza < 50 Then
            intCorregirDocTipoCorrecion = 2
        End If

    End Function
    ''' <summary>
    ''' Second data pass. It needs at least 2 lines, fewer than the first pass's 3. The parse result
    ''' is replaced by TomaDecisiones's, and the merge runs regardless.
    ''' </summary>
    Private Function ProcesarSegundoDatos() As Resultado

        'Binarizamos Priumera y luego la Segunda
        ProcesarSegundoDatos = New Resultado
        ProcesarSegundoDatos.Codigo = EResultado.Correcto


        ProcesarSegundoDatos = BinarizarSegundoDatos()
        If ProcesarSegundoDatos.Codigo <> EResultado.Correcto Then Exit Function


        'Obtenemos todo el texto de OCR MRZ
        If EsCompleta Then
            ProcesarSegundoDatos = HacerOcrCompleto()
        Else
            ProcesarSegundoDatos = HacerOcrSoloDatos()
            DebugPrintOCR("OCR DATOS 22222")
        End If
        If ProcesarSegundoDatos.Codigo <> EResultado.Correcto Then Exit Function

        If IsNothing(arrOCR) OrElse arrOCR.Length < 2 Then
            ProcesarSegundoDatos.Codigo = EResultado.ErrorOCR
            Exit Function
        End If


        'Validamos los datos de la MRZ. Si son coherentes
        SegundoDocIdentidad = New obmezaDocumentoIdentidad
        Dim tOCR As New Class_ePResidenciaObtenerDatos(SegundoDocIdentidad)

        ProcesarSegundoDatos = tOCR.ObtenerDatos_ePResidenciaA(arrOCR, 2)
        SegundoDocIdentidad.TipoDeDocumento = obmezaTipoDocumento.ePermisoResidencia
        Dim tToma As New Class_ExtranjTomaDecisiones(SegundoDocIdentidad)
        ProcesarSegundoDatos = tToma.TomaDecisiones()
        DecidirMejoresCamposDatos()

    End Function

    Private Function BinarizarSegundoDatos() As Resultado

        BinarizarSegundoDatos = New Resultado
        BinarizarSegundoDatos.Codigo = EResultado.Correcto

        imageid3 = oGdPictureImaging.CreateClonedGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
        If oGdPictureImaging.GetStat <> GdPictureStatus.OK Then
            BinarizarSegundoDatos.Codigo = EResultado.ErrorImagen
            Exit Function
        End If

        oGdPictureImaging.ResetROI()
        ' Modes 0 and 1 differ only in brightness (50 and 80) before thresholding. Modes 2 and 4
        ' use Sauvola with 0.2 and 0.18, the latter after darkening. Any other value is a contrast
        ' amount in the last branch, which also stretches contrast and applies a 4-neighbour
        ' bitonal dilation.
        If ValorContraste = 0 Then
            oGdPictureImaging.SetBrightness(imageid3, 50)
            oGdPictureImaging.FxBlackNWhite(imageid3, BitonalReduction.BitonalReductionNormal)
            oGdPictureImaging.AutoDeskew(imageid3)
        ElseIf ValorContraste = 1 Then
            oGdPictureImaging.SetBrightness(imageid3, 80)
            oGdPictureImaging.FxBlackNWhite(imageid3, BitonalReduction.BitonalReductionNormal)
            oGdPictureImaging.AutoDeskew(imageid3)
        ElseIf ValorContraste = 2 Then
            oGdPictureImaging.ConvertTo1BppSauvola(imageid3, 0.2F)
            oGdPictureImaging.AutoDeskew(imageid3)

        ElseIf ValorContraste = 4 Then
            oGdPictureImaging.SetBrightness(imageid3, -45)
            oGdPictureImaging.ConvertTo1BppSauvola(imageid3, 0.18F)
            oGdPictureImaging.AutoDeskew(imageid3)
        Else
            oGdPictureImaging.SetBrightness(imageid3, -15)
            oGdPictureImaging.SetContrast(imageid3, ValorContraste)
            oGdPictureImaging.FxBlackNWhite(imageid3, BitonalReduction.BitonalReductionNormal)
            oGdPictureImaging.FxStretchContrast(imageid3)
            oGdPictureImaging.AutoDeskew(imageid3)

            oGdPictureImaging.FxBitonalDilate4(imageid3)
        End If

    End Function
    ''' <summary>
    ''' AndAlso binds tighter than OrElse, so a date is replaced in three cases. The second date is
    ''' non-empty and parses after DarFormatoFeccha; or the first is empty and the second is not; or
    ''' the first is empty with lower confidence and a different value. For example, a first date at
    ''' 90 loses to a parseable second date at 40.
    ''' </summary>
    Private Sub DecidirMejoresCamposDatos()

        'Elejimos el mejor candidato para cada campo
        If ResDocIdentidad.FechaCaducidadConfianza < SegundoDocIdentidad.FechaCaducidadConfianza AndAlso ResDocIdentidad.FechaCaducidad <> SegundoDocIdentidad.FechaCaducidad AndAlso String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaCaducidad) AndAlso IsDate(DarFormatoFeccha(SegundoDocIdentidad.FechaCaducidad, True)) OrElse String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaCaducidad)) Then
            ResDocIdentidad.FechaCaducidad = SegundoDocIdentidad.FechaCaducidad
            ResDocIdentidad.FechaCaducidadConfianza = SegundoDocIdentidad.FechaCaducidadConfianza
        End If




        If ResDocIdentidad.FechaNacimientoConfianza < SegundoDocIdentidad.FechaNacimientoConfianza AndAlso ResDocIdentidad.FechaNacimiento <> SegundoDocIdentidad.FechaNacimiento AndAlso String.IsNullOrEmpty(ResDocIdentidad.FechaNacimiento) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaNacimiento) AndAlso IsDate(DarFormatoFeccha(SegundoDocIdentidad.FechaNacimiento, True)) OrElse String.IsNullOrEmpty(ResDocIdentidad.FechaNacimiento) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaNacimiento)) Then
            ResDocIdentidad.FechaNacimiento = SegundoDocIdentidad.FechaNacimiento
            ResDocIdentidad.FechaNacimientoConfianza = SegundoDocIdentidad.FechaNacimientoConfianza
            ResDocIdentidad.FechaNacimientoCaraA = SegundoDocIdentidad.FechaNacimientoCaraA
        End If
        ' Country, given name, both surnames and sex share one rule. An empty field is filled from
        ' a non-empty second value; otherwise the second wins only with strictly higher
        ' confidence, so ties keep the first pass.
        If String.IsNullOrEmpty(ResDocIdentidad.CodigoPais) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.CodigoPais) Then
            ResDocIdentidad.CodigoPaisCaraA = SegundoDocIdentidad.CodigoPaisCaraA
            ResDocIdentidad.CodigoPaisConfianza = SegundoDocIdentidad.CodigoPaisConfianza
            ResDocIdentidad.CodigoPais = SegundoDocIdentidad.CodigoPais
        Else
            If ResDocIdentidad.CodigoPaisConfianza < SegundoDocIdentidad.CodigoPaisConfianza Then
                ResDocIdentidad.CodigoPaisConfianza = SegundoDocIdentidad.CodigoPaisConfianza
                ResDocIdentidad.CodigoPaisCaraA = SegundoDocIdentidad.CodigoPaisCaraA
                ResDocIdentidad.CodigoPais = SegundoDocIdentidad.CodigoPais
            End If
        End If
        If String.IsNullOrEmpty(ResDocIdentidad.NombrePropio) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.NombrePropio) Then
            ResDocIdentidad.NombrePropioConfianza = SegundoDocIdentidad.NombrePropioConfianza
            ResDocIdentidad.NombrePropio = SegundoDocIdentidad.NombrePropio
            ResDocIdentidad.NombrePropioBis = SegundoDocIdentidad.NombrePropioBis

        Else
            If ResDocIdentidad.NombrePropioConfianza < SegundoDocIdentidad.NombrePropioConfianza Then
                ResDocIdentidad.NombrePropioConfianza = SegundoDocIdentidad.NombrePropioConfianza
                ResDocIdentidad.NombrePropio = SegundoDocIdentidad.NombrePropio
                ResDocIdentidad.NombrePropioBis = SegundoDocIdentidad.NombrePropioBis
            End If
        End If

        If String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimero) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.NombreApellidoPrimero) Then
            ResDocIdentidad.NombreApellidoPrimeroConfianza = SegundoDocIdentidad.NombreApellidoPrimeroConfianza
            ResDocIdentidad.NombreApellidoPrimero = SegundoDocIdentidad.NombreApellidoPrimero
            ResDocIdentidad.NombreApellidoPrimeroBis = SegundoDocIdentidad.NombreApellidoPrimeroBis

        Else
            If ResDocIdentidad.NombreApellidoPrimeroConfianza < SegundoDocIdentidad.NombreApellidoPrimeroConfianza Then
                ResDocIdentidad.NombreApellidoPrimeroConfianza = SegundoDocIdentidad.NombreApellidoPrimeroConfianza
                ResDocIdentidad.NombreApellidoPrimero = SegundoDocIdentidad.NombreApellidoPrimero
                ResDocIdentidad.NombreApellidoPrimeroBis = SegundoDocIdentidad.NombreApellidoPrimeroBis
            End If
        End If

        If String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoSegundo) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.NombreApellidoSegundo) Then
            ResDocIdentidad.NombreApellidoSegundoConfianza = SegundoDocIdentidad.NombreApellidoSegundoConfianza
            ResDocIdentidad.NombreApellidoSegundo = SegundoDocIdentidad.NombreApellidoSegundo
            ResDocIdentidad.NombreApellidoSegundoBis = SegundoDocIdentidad.NombreApellidoSegundoBis

        Else
            If ResDocIdentidad.NombreApellidoSegundoConfianza < SegundoDocIdentidad.NombreApellidoSegundoConfianza Then
                ResDocIdentidad.NombreApellidoSegundoConfianza = SegundoDocIdentidad.NombreApellidoSegundoConfianza
                ResDocIdentidad.NombreApellidoSegundo = SegundoDocIdentidad.NombreApellidoSegundo
                ResDocIdentidad.NombreApellidoSegundoBis = SegundoDocIdentidad.NombreApellidoSegundoBis
            End If
        End If
        If String.IsNullOrEmpty(CStr(ResDocIdentidad.Sexo)) AndAlso Not String.IsNullOrEmpty(CStr(SegundoDocIdentidad.Sexo)) Then
            ResDocIdentidad.SexoConfianza = SegundoDocIdentidad.SexoConfianza
            ResDocIdentidad.Sexo = SegundoDocIdentidad.Sexo
            ResDocIdentidad.SexoCaraB = SegundoDocIdentidad.SexoCaraB

        Else
            If ResDocIdentidad.SexoConfianza < SegundoDocIdentidad.SexoConfianza Then
                ResDocIdentidad.SexoConfianza = SegundoDocIdentidad.SexoConfianza
                ResDocIdentidad.Sexo = SegundoDocIdentidad.Sexo
                ResDocIdentidad.SexoCaraB = SegundoDocIdentidad.SexoCaraB
            End If
        End If

    End Sub
    ''' <summary>
    ''' Keeps lines that, after LimpiarCaracteresRaros, are longer than 3 characters when trimmed
    ''' and are not known junk; the stored text is not trimmed. The array grows one slot per kept
    ''' line and stays Nothing when none is kept, which ValidarPrimeroSegmentadoDatos turns into
    ''' code 1.
    ''' </summary>
    Private Function LimpiarArrayOCR_ePermisoRsidenciaDatosCaraA(ByVal arrOrig() As String) As String()

        Dim arrNuevo() As String = Nothing
        Dim ti As Integer = 0
        Dim tcad As String

        For tj As Integer = 0 To arrOrig.GetUpperBound(0)
            tcad = LimpiarCaracteresRaros(arrOrig(tj))
            ' For example, " AB " trims to 2 characters and is dropped, while "ABCD" is kept.
            If tcad.Trim.Length > 3 AndAlso _
            Not EsCadenaBasuraConocidaePermisoResidenciaCaraA(tcad) Then
                ReDim Preserve arrNuevo(ti)
                arrNuevo(ti) = tcad
                ti += 1
            End If
        Next

        Return arrNuevo
    End Function
End Class
