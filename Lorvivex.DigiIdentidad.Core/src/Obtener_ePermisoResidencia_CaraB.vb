' Reads the back side of a residence permit in two stages using GdPicture imaging and OCR. The
' first stage reads the machine-readable ICAO zone at the bottom of the image, and the second
' reads the printed data area above it. Each stage crops the caller's image, binarizes a working
' copy, OCRs it, parses the lines into ResDocIdentidad and then sets intCorregirDocTipoCorrecion
' to show what still looks weak. The entry methods turn that code into a contrast value for retry
' passes, which parse into a fresh SegundoDocIdentidad and merge field by field back into
' ResDocIdentidad under confidence rules. The image IDs, crop rectangle, OCR lines and correction
' code are instance fields shared by every step, so calls on one instance must not overlap.
Imports GdPicture9

Friend Class Obtener_ePermisoResidencia_CaraB

    ''' <summary>
    ''' GdPicture ID of the caller's image. It is only read and cloned here and never released, so
    ''' the caller keeps ownership of it.
    ''' </summary>
    Dim ImageOriginalColor As Integer
    ''' <summary>
    ''' ID of the working crop: the ICAO zone, the data area, or a clone of the whole image when
    ''' cropping fails. This class creates it and releases it on every exit path of the entry
    ''' methods.
    ''' </summary>
    Dim ImageRecortadaAreaICAO_O_Completa As Integer
    ''' <summary>
    ''' Lines of the most recent OCR pass. Each HacerOcr method overwrites it, and the validators
    ''' and parsers read it straight afterwards.
    ''' </summary>
    Private arrOCR() As String
    ''' <summary>
    ''' Correction code left by the validators. 0 means the reading is good enough, 11 means the
    ''' image is upside down, and other values choose the contrast of the next pass. The code also
    ''' steers several merge rules in DecidirMejoresCamposDatos.
    ''' </summary>
    Dim intCorregirDocTipoCorrecion As Int16
    ''' <summary>
    ''' ID of the binarized copy that is OCRed. Every Binarizar method replaces it, and 0 marks it
    ''' as already released.
    ''' </summary>
    Private imageid3 As Integer = 0
    ''' <summary>
    ''' Accumulated reading handed back to the caller. It must be assigned before either entry point
    ''' runs, because the parsers, the decision helpers and the merges write straight into it.
    ''' </summary>
    Public ResDocIdentidad As obmezaDocumentoIdentidad
    ''' <summary>
    ''' Result of the latest retry pass. It is recreated on every pass and is only used as the
    ''' source for the DecidirMejoresCampos merges.
    ''' </summary>
    Dim SegundoDocIdentidad As obmezaDocumentoIdentidad
    Dim NumeroDNICorrecto As Boolean
    Dim TerceroIcaoOscuro As Boolean = True
    ''' <summary>
    ''' Last crop rectangle. Each ObtenerImagenArea method recomputes it before cloning.
    ''' </summary>
    Dim nTop As Integer = 0
    Dim nLeft As Integer = 0
    Dim nWidth As Integer = 0
    Dim nHeight As Integer = 0
    ''' <summary>
    ''' Contrast passed to SetContrast by the second-pass binarizers. The entry methods set it just
    ''' before each retry.
    ''' </summary>
    Dim ValorContraste As Integer = 10
    ''' <summary>
    ''' When True, the OCR steps run HacerOcrCompleto instead of the zone-specific variant. Nothing
    ''' in the class sets it back to False, so after one fallback every later pass on this instance
    ''' reads the whole image.
    ''' </summary>
    Dim EsCompleta As Boolean = False
    Dim vHacerCorreccion As Boolean

    ''' <summary>
    ''' Función para leer por OCR el reverso de un ePermisoResidencia
    ''' </summary>
    ''' <param name="ImageIDCaraB">Números de imagen en gestor de imagen GdPicture</param>
    ''' <returns>Instancia al tipo Resultado con los valores de la lectura</returns>
    Function Obtener_Datos_ePResidencia_CaraB(ByVal ImageIDCaraB As Integer) As Resultado
        Dim res As New Resultado
        res.Codigo = EResultado.Correcto
        intCorregirDocTipoCorrecion = 0
        Try
            ' Runs the MRZ stage and then the data stage on the same image. Only the data stage's
            ' Resultado is returned; the MRZ stage contributes through the fields it already wrote
            ' into ResDocIdentidad. An exception escaping either stage is swallowed, and the last
            ' assigned res is returned.
            res = Obtener_Datos_ePResidencia_CaraB_MRZ(ImageIDCaraB)
            res = Obtener_Datos_ePResidencia_CaraB_Datos(ImageIDCaraB)
        Catch ex As Exception

        End Try
        Return res
    End Function

    ''' <summary>
    ''' Función para leer por OCR el reverso de un ePermisoResidencia
    ''' </summary>
    ''' <param name="ImageIDCaraB">Números de imagen en gestor de imagen GdPicture</param>
    ''' <returns>Instancia al tipo Resultado con los valores de la lectura</returns>
    Function Obtener_Datos_ePResidencia_CaraB_MRZ(ByVal ImageIDCaraB As Integer) As Resultado
        ' Up to four OCR passes run over the ICAO crop. The first is a plain pass and the second
        ' is chosen from its correction code. A third runs at contrast 40 if the merged fields
        ' still fail validation, and a fourth at contrast 150 if the number confidence stays below
        ' 90. Each later pass only merges improvements into ResDocIdentidad.
        Dim res As New Resultado
        res.Codigo = EResultado.Correcto
        intCorregirDocTipoCorrecion = 0
        Try
            ' An ID of 0 means no image was given, so ErrorImagen is returned before any GdPicture
            ' image is created.
            If IsNothing(ImageIDCaraB) OrElse ImageIDCaraB = 0 Then
                res.Codigo = EResultado.ErrorImagen
                res.Texto = "No ha pasado ninguna imagen del reverso de un ePermisoResidencia, para ser leída por OCR en la función Obtener_Datos_ePResidencia_CaraB"
                Return res
            End If
            ImageOriginalColor = ImageIDCaraB
            ' Crops the lower part of the image where the ICAO lines are; ObtenerImagenAreaICAO
            ' holds the arithmetic.
            res = ObtenerImagenAreaICAO()
            If res.Codigo <> EResultado.Correcto Then
                ' If the crop failed, whatever ID was left is released and a clone of the whole
                ' image is used instead. EsCompleta is set so that OCR uses the whole-page
                ' variant.
                oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
                ImageRecortadaAreaICAO_O_Completa = oGdPictureImaging.CreateClonedGdPictureImage(ImageOriginalColor)
                EsCompleta = True
            End If
            res = ProcesarPrimeroSegmentado()
            ' The first-pass image is released here and zeroed so that BinarizarSegundoICAO does
            ' not release it a second time.
            oGdPictureImaging.ReleaseGdPictureImage(imageid3)
            imageid3 = 0
            If res.Codigo <> EResultado.Correcto Then
                oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
                Return res
            End If
            ' Code 0 means the first reading passed validation, so the crop is released and no
            ' retry runs.
            If intCorregirDocTipoCorrecion = 0 Then
                oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
                Return res
            End If
            ' Code 11 means the OCR lines looked rotated by 180 degrees. The caller gets
            ' ImagenVolteada and no retries run.
            If intCorregirDocTipoCorrecion = 11 Then
                res.Codigo = EResultado.ImagenVolteada
                oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
                Return res
            End If
            DebugPrintDatos("eDNI Primera Lectura")
            ' Codes 1 to 4 retry at low contrast on the same crop, code 5 (no OCR output) switches
            ' to the whole image, and code 6 retries at high contrast. Any other code goes on
            ' without a retry here. Example: code 6 sets contrast 180 before ProcesarSegundoICAO
            ' binarizes a fresh copy.
            Select Case intCorregirDocTipoCorrecion
                Case Is < 5
                    ValorContraste = 10
                    ProcesarSegundoICAO()
                Case 5
                    EsCompleta = True
                    ValorContraste = 10
                    ProcesarSegundoICAO()
                Case 6
                    ValorContraste = 180
                    ProcesarSegundoICAO()
            End Select

            If res.Codigo <> EResultado.Correcto Then
                oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
                oGdPictureImaging.ReleaseGdPictureImage(imageid3)
                Return res
            End If
            ' Recomputes the correction code from the merged fields. A nonzero result triggers one
            ' more pass at contrast 40.
            ValidarSegundos_DatosICAO()
            If intCorregirDocTipoCorrecion > 0 Then
                ValorContraste = 40
                ProcesarSegundoICAO()
                If res.Codigo <> EResultado.Correcto Then
                    oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
                    oGdPictureImaging.ReleaseGdPictureImage(imageid3)
                    Return res
                End If
            End If

            ' A last pass at contrast 150 runs whenever the document number confidence is still
            ' below 90, whatever the correction code says.
            If ResDocIdentidad.NumeroDocumentoConfianza < 90 Then
                ValorContraste = 150
                ProcesarSegundoICAO()
                DebugPrintDatos("eDNI Tercera Lectura")
            End If

        Catch ex As Exception

        End Try
        ' Reached after a normal finish or a swallowed exception. The ROI is reset and both
        ' working images are released, while the caller's image is left alone.
        oGdPictureImaging.ResetROI()
        oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
        oGdPictureImaging.ReleaseGdPictureImage(imageid3)
        Return res
    End Function

#Region "Datos MRZ"

    Public Function ObtenerImagenAreaICAO() As Resultado
        Dim res As New Resultado
        res.Codigo = EResultado.Correcto
        ' The crop keeps roughly the bottom 40 percent of the image, less a 5-pixel bottom margin
        ' and small side margins. Example: for a 1500 x 1000 image, nTop = 1000 - Int(400) = 600,
        ' nHeight = 1000 - 600 - 5 = 395, nLeft = 5 and nWidth = 1493.
        nTop = oGdPictureImaging.GetHeight(ImageOriginalColor)
        nTop = nTop - Int(nTop / 2.5)
        nHeight = oGdPictureImaging.GetHeight(ImageOriginalColor) - nTop - 5
        nLeft = 5
        nWidth = oGdPictureImaging.GetWidth(ImageOriginalColor) - 7
        ImageRecortadaAreaICAO_O_Completa = oGdPictureImaging.CreateClonedGdPictureImageArea(ImageOriginalColor, nLeft, nTop, nWidth, nHeight)
        ' GetStat reports the status of the last GdPicture call, here the crop. A failed crop
        ' becomes ErrorImagen, and the caller then falls back to the whole image.
        If oGdPictureImaging.GetStat <> GdPictureStatus.OK Then
            res.Codigo = EResultado.ErrorImagen
            Return res
        End If
        Return res
    End Function

    Private Function ProcesarPrimeroSegmentado() As Resultado
        Dim res As New Resultado
        res.Codigo = EResultado.Correcto
        ' Binarizing, OCR and validation run in that order and stop at the first result that is
        ' not Correcto. Validation is the step that sets the correction code the caller acts on.
        res = BinarizarPrimeroSegmentado()
        If res.Codigo <> EResultado.Correcto Then
            Return res
        End If
        ' EsCompleta selects the whole-image OCR variant, whose character whitelist also allows
        ' parentheses.
        If EsCompleta Then
            res = HacerOcrCompleto()
        Else
            res = HacerOcrSoloICAO()
        End If

        If res.Codigo <> EResultado.Correcto Then
            Return res
        End If
        res = ValidarPrimeroSegmentado()
        If res.Codigo <> EResultado.Correcto Then
            Return res
        Else
            Return res
        End If
    End Function

    Private Function BinarizarPrimeroSegmentado() As Resultado
        Dim res As New Resultado
        res.Codigo = EResultado.Correcto
        ' A fresh clone is binarized so the crop stays untouched for later passes. This first pass
        ' applies no contrast change and no dilation, unlike BinarizarSegundoICAO.
        imageid3 = oGdPictureImaging.CreateClonedGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
        If oGdPictureImaging.GetStat <> GdPictureStatus.OK Then
            res.Codigo = EResultado.ErrorImagen
            Return res
        End If
        ' ResetROI clears any region of interest so the effects below apply to the whole clone.
        oGdPictureImaging.ResetROI()
        oGdPictureImaging.FxBlackNWhite(imageid3, 1)

        oGdPictureImaging.AutoDeskew(imageid3)
        Return res
    End Function

    Private Function ValidarPrimeroSegmentado() As Resultado
        Dim res As New Resultado
        res.Codigo = EResultado.Correcto
        ' The code is reset first so that each branch below defines it. The order matters: no OCR
        ' output gives 5, an upside-down reading gives 11, and more than three ICAO lines gives 1,
        ' each returning before any parsing.
        intCorregirDocTipoCorrecion = 0
        Dim objObtenerDatos As New Class_NIEObtenerDatos(ResDocIdentidad)
        If arrOCR Is Nothing Then
            intCorregirDocTipoCorrecion = 5
            Return res
        End If
        If ModArrayOCR.EstaVolteado180Grados(arrOCR) Then
            intCorregirDocTipoCorrecion = 11
            Return res
        End If
        ' Fewer than three ICAO lines marks code 6, but parsing still goes ahead. When parsing
        ' succeeds, ValidarSegundos_DatosICAO below recomputes the code.
        If objObtenerDatos.NumeroLineasIcao_NIE(arrOCR) < 3 Then
            intCorregirDocTipoCorrecion = 6
        End If

        If objObtenerDatos.NumeroLineasIcao_NIE(arrOCR) > 3 Then
            intCorregirDocTipoCorrecion = 1
            Return res
        End If
        ' Three lines or fewer are parsed into ResDocIdentidad, and a parsing failure is returned
        ' as it is.
        res = objObtenerDatos.ObtenerDatos_NIEB(arrOCR)
        If res.Codigo <> EResultado.Correcto Then
            Return res
        End If
        ' After the decision helper settles the fields, ValidarSegundos_DatosICAO sets the final
        ' correction code. Its own Resultado is ignored, so res keeps the decision result.
        Dim objTomaDecisiones As New Class_ExtranjTomaDecisiones(ResDocIdentidad)
        res = objTomaDecisiones.TomaDecisiones
        ValidarSegundos_DatosICAO()
        Return res
    End Function

    Private Function HacerOcrCompleto() As Resultado
        Dim res As New Resultado
        res.Codigo = EResultado.Correcto
        ' OCRs imageid3 with a whitelist of capital letters including Ñ, Ó and Ú, digits, the ICAO
        ' filler and a few punctuation signs, plus parentheses. The text is split on vbCrLf and
        ' cleaned by LimpiarArrayOCR_eDniB before it replaces arrOCR.
        ReDim arrOCR(0)
        Dim strDocumentoIdentidad As String = String.Empty
        res = OCRDoc(imageid3, strDocumentoIdentidad, 2, 16, 45, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿()", 0, 0)
        arrOCR = strDocumentoIdentidad.Split(vbCrLf)
        arrOCR = LimpiarArrayOCR_eDniB(arrOCR)
        Return res
    End Function

    Private Function HacerOcrSoloICAO() As Resultado
        Dim res As New Resultado
        res.Codigo = EResultado.Correcto
        Dim strdocumentoIdentidad As String = String.Empty
        ' Uses the same settings as HacerOcrCompleto, except that parentheses are left out of the
        ' whitelist.
        res = OCRDoc(imageid3, strdocumentoIdentidad, 2, 16, 45, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿", 0, 0)
        arrOCR = strdocumentoIdentidad.Split(vbCrLf)
        arrOCR = LimpiarArrayOCR_eDniB(arrOCR)
        Return res
    End Function

    Private Function HacerOcrSoloDatos() As Resultado
        Dim res As New Resultado
        res.Codigo = EResultado.Correcto
        Dim documentoIdentidad As String = String.Empty
        Dim acumResultado() As String
        ' Differs from the ICAO variants in the numeric arguments given to OCRDoc and in cleaning
        ' the lines with LimpiarArrayOCR_ePermisoRsidenciaDatos. arrOCR is only replaced once
        ' cleaning is done.
        res = OCRDoc(imageid3, documentoIdentidad, 2, 18, 34, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿()", 2, 0)
        acumResultado = documentoIdentidad.Split(vbCrLf)
        acumResultado = LimpiarArrayOCR_ePermisoRsidenciaDatos(acumResultado)
        arrOCR = acumResultado

        Return res
    End Function

    Private Function HacerOcrSoloDatosConGuion() As Resultado
        Dim res As New Resultado
        res.Codigo = EResultado.Correcto
        Dim strdocumentoIdentidad As String = String.Empty
        res = OCRDoc(imageid3, strdocumentoIdentidad, 2, 3, 34, "ABCDEFGHIJKLMNÑOPQÓRSTUÚVWXYZ0123456789</}!¡?¿Í()-", 0, 0)
        arrOCR = strdocumentoIdentidad.Split(vbCrLf)
        arrOCR = LimpiarArrayOCR_eDniB(arrOCR)
        Return res
    End Function

    Private Function ProcesarSegundoICAO() As Resultado
        Dim res As New Resultado
        res.Codigo = EResultado.Correcto
        ' Retry pass that binarizes with the current ValorContraste, runs OCR, parses into a new
        ' SegundoDocIdentidad and merges the better fields into ResDocIdentidad. An empty OCR
        ' result returns ErrorOCR before anything is merged.
        res = BinarizarSegundoICAO()
        If res.Codigo <> EResultado.Correcto Then
            Return res
        End If
        If EsCompleta Then
            res = HacerOcrCompleto()
        Else
            res = HacerOcrSoloICAO()
        End If
        If res.Codigo <> EResultado.Correcto Then
            Return res
        End If
        If IsNothing(arrOCR) OrElse arrOCR.Length < 1 Then
            res.Codigo = EResultado.ErrorOCR
            Return res
        End If
        ' The retry always parses into a fresh object, so a weak pass cannot overwrite
        ' ResDocIdentidad directly; only DecidirMejoresCamposICAO moves values across. The
        ' document type is set after parsing so that the decision helpers treat the reading as a
        ' residence permit.
        SegundoDocIdentidad = New obmezaDocumentoIdentidad
        Dim objObtenerDatos As New Class_NIEObtenerDatos(SegundoDocIdentidad)
        res = objObtenerDatos.ObtenerDatos_NIEB(arrOCR)
        SegundoDocIdentidad.TipoDeDocumento = obmezaTipoDocumento.ePermisoResidencia
        Dim objTomaDecisiones As New Class_ExtranjTomaDecisiones(SegundoDocIdentidad)
        ' Only the number and support-number decisions run on the retry result. They give it the
        ' NumeroDocumentoConfianza and NumeroSoporteConfianza values that the merge compares.
        objTomaDecisiones.DecidirEntreNumerosNIE()
        objTomaDecisiones.AsignarNumeroSoporteConfianzaNIE()
        DecidirMejoresCamposICAO()
        Return res
    End Function

    Private Function BinarizarSegundoICAO() As Resultado
        Dim res As New Resultado
        res.Codigo = EResultado.Correcto
        ' The previous working image is released before being replaced, and a zero ID means it was
        ' already released.
        If imageid3 <> 0 Then oGdPictureImaging.ReleaseGdPictureImage(imageid3)
        imageid3 = oGdPictureImaging.CreateClonedGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
        If oGdPictureImaging.GetStat <> GdPictureStatus.OK Then
            res.Codigo = EResultado.ErrorImagen
            Return res
        End If
        oGdPictureImaging.ResetROI()
        ' Unlike the first pass, contrast is adjusted before binarizing, and the bitonal result is
        ' dilated after deskewing.
        oGdPictureImaging.SetContrast(imageid3, ValorContraste)
        oGdPictureImaging.FxBlackNWhite(imageid3, 1)
        oGdPictureImaging.AutoDeskew(imageid3)
        oGdPictureImaging.FxBitonalDilate4(imageid3)
        Return res
    End Function

    Private Sub DecidirMejoresCamposICAO()
        ' Merges the retry's ICAO fields into ResDocIdentidad one field at a time. A field is only
        ' touched when its current confidence is at or below a threshold and the two readings
        ' differ. Names and dates are then rerun through the Decidir helpers instead of being
        ' copied together with their confidence.
        Dim objTomaDecisiones As New Class_ExtranjTomaDecisiones(ResDocIdentidad)

        ' This local shadows the field of the same name and records whether any date changed.
        Dim vHacerCorreccion As Boolean = False
        ' The number is taken only when the readings differ, the retry found one, and the retry's
        ' confidence is at least as high, so ties go to the retry. Example: a current 60 against a
        ' retry 80 takes the retry, while 95 against 80 keeps the current number.
        If ResDocIdentidad.NumeroDocumentoConfianza < 100 AndAlso ResDocIdentidad.NumerDocumentoOCRB <> SegundoDocIdentidad.NumerDocumentoOCRB AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.NumerDocumentoOCRB) Then
            If ResDocIdentidad.NumeroDocumentoConfianza <= SegundoDocIdentidad.NumeroDocumentoConfianza Then
                ResDocIdentidad.NumeroDocumento = SegundoDocIdentidad.NumeroDocumento
                ResDocIdentidad.NumeroDocumentoConfianza = SegundoDocIdentidad.NumeroDocumentoConfianza
            End If
        End If

        ' Nombre propio
        If ResDocIdentidad.NombrePropioConfianza < 90 AndAlso ResDocIdentidad.NombrePropio <> SegundoDocIdentidad.NombrePropioCaraOCRB Then
            ' The retry's name is used when there is no current side-B name, or when the retry's
            ' name is non-empty and letters only. DecidirNombrePropio then rebuilds NombrePropio
            ' and its confidence from the updated source field.
            If String.IsNullOrEmpty(ResDocIdentidad.NombrePropioCaraOCRB) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.NombrePropioCaraOCRB) AndAlso EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.NombrePropioCaraOCRB)) Then
                ResDocIdentidad.NombrePropioCaraOCRB = SegundoDocIdentidad.NombrePropioCaraOCRB
                DecidirNombrePropio(ResDocIdentidad)
            End If
        End If

        'Primer Apellido
        If ResDocIdentidad.NombreApellidoPrimeroConfianza <= 90 AndAlso ResDocIdentidad.NombreApellidoPrimero <> SegundoDocIdentidad.NombreApellidoPrimeroOCRB Then
            If String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimeroOCRB) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.NombreApellidoPrimeroOCRB) AndAlso EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.NombreApellidoPrimeroOCRB)) Then
                ResDocIdentidad.NombreApellidoPrimeroOCRB = SegundoDocIdentidad.NombreApellidoPrimeroOCRB
                If ProcesarUnaSolaCara Then ResDocIdentidad.NombreApellidoPrimeroBis = String.Empty
                DecidirApellidoPrimero(ResDocIdentidad)
            End If
        End If

        ' Segundo Apellido
        If ResDocIdentidad.NombreApellidoSegundoConfianza <= 90 AndAlso ResDocIdentidad.NombreApellidoSegundo <> SegundoDocIdentidad.NombreApellidoSegundoOCRB Then
            If String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoSegundoOCRB) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.NombreApellidoSegundoOCRB) AndAlso EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.NombreApellidoSegundoOCRB)) Then
                ResDocIdentidad.NombreApellidoSegundoOCRB = SegundoDocIdentidad.NombreApellidoSegundoOCRB
                DecidirApellidoSegundo(ResDocIdentidad)
            End If
        End If

        ' Fecha de Caducidad
        If ResDocIdentidad.FechaCaducidadConfianza <= 90 AndAlso ResDocIdentidad.FechaCaducidadOCRB <> SegundoDocIdentidad.FechaCaducidadOCRB AndAlso ((String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidadOCRB) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaCaducidadOCRB) AndAlso IsDate(DarFormatoFeccha(SegundoDocIdentidad.FechaCaducidadOCRB, True))))) OrElse (String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidadOCRB) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaCaducidadOCRB)) Then
            ResDocIdentidad.FechaCaducidadOCRB = SegundoDocIdentidad.FechaCaducidadOCRB
            DecidirFechaExpedYCaducidad(ResDocIdentidad)
            vHacerCorreccion = True
        End If

        ' Fecha de Nacimiento
        If ResDocIdentidad.FechaNacimientoConfianza < 90 AndAlso ResDocIdentidad.FechaNacimientoOCRB <> SegundoDocIdentidad.FechaNacimientoOCRB AndAlso ((String.IsNullOrEmpty(ResDocIdentidad.FechaNacimientoOCRB) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaNacimientoOCRB) AndAlso IsDate(DarFormatoFeccha(SegundoDocIdentidad.FechaNacimientoOCRB, True))))) OrElse (String.IsNullOrEmpty(ResDocIdentidad.FechaNacimientoOCRB) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaNacimientoOCRB)) Then
            ResDocIdentidad.FechaNacimientoOCRB = SegundoDocIdentidad.FechaNacimientoOCRB
            DecidirEntreFechasNacimiento(ResDocIdentidad)
            vHacerCorreccion = True
        End If

        'Compruebo que la fecha de caducidad no sea menor que la de expedicion
        If vHacerCorreccion Then
            ' Both dates must be present and parse as dates before the expedition date is repaired
            ' from them. That repair runs for eDNI documents or when no expedition date exists
            ' yet. LimpiarFechasNoValidas runs after any date change either way.
            If Not String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) AndAlso IsDate(ResDocIdentidad.FechaCaducidad) _
                AndAlso Not String.IsNullOrEmpty(ResDocIdentidad.FechaNacimiento) AndAlso IsDate(ResDocIdentidad.FechaNacimiento) Then
                If ResDocIdentidad.TipoDeDocumento = obmezaTipoDocumento.eDNI OrElse String.IsNullOrEmpty(ResDocIdentidad.FechaExpedicion) Then
                    ArreglarFechaExpConCaducidadyNacimiento(ResDocIdentidad)
                End If
            End If
            LimpiarFechasNoValidas(ResDocIdentidad)
        End If

        ' Sexo
        If ResDocIdentidad.SexoConfianza < 90 AndAlso String.IsNullOrEmpty(ResDocIdentidad.SexoOCRB) Then
            If Not String.IsNullOrEmpty(SegundoDocIdentidad.SexoOCRB) Then
                ResDocIdentidad.SexoOCRB = SegundoDocIdentidad.SexoOCRB
                DecidirSexo(ResDocIdentidad)
            End If
        End If

        'Numero de soporte
        If ResDocIdentidad.NumeroSoporteConfianza < 100 Then
            If Not String.IsNullOrEmpty(SegundoDocIdentidad.NumeroSoporte) Then
                If ResDocIdentidad.NumeroSoporteConfianza <= SegundoDocIdentidad.NumeroSoporteConfianza Then
                    ResDocIdentidad.NumeroSoporte = SegundoDocIdentidad.NumeroSoporte
                    ResDocIdentidad.NumeroSoporteConfianza = SegundoDocIdentidad.NumeroSoporteConfianza
                End If
            End If
        End If

    End Sub

    Private Sub InicializarCampos_ICAO()
        ResDocIdentidad.NumerDocumentoOCRB = ""
        ResDocIdentidad.NombrePropioCaraOCRB = ""
        ResDocIdentidad.NombreApellidoPrimeroOCRB = ""
        ResDocIdentidad.NombreApellidoSegundoOCRB = ""
        ResDocIdentidad.FechaCaducidadOCRB = ""
        ResDocIdentidad.FechaNacimientoOCRB = ""
        ResDocIdentidad.SexoOCRB = ""
    End Sub

    Private Function ValidarNumeroCorrecto() As Boolean
        If Not ComprobarNumDoc(TipoDNIEnum.eDNI_Extranjero, ResDocIdentidad.NumerDocumentoOCRB) Then
            If String.IsNullOrEmpty(ResDocIdentidad.NumerDocumentoCaraA) Then
                Return False
            End If
            If Not ComprobarNumDoc(TipoDNIEnum.eDNI_Extranjero, ResDocIdentidad.NumerDocumentoCaraA) Then
                Dim objTomaDecisiones As New Class_ExtranjTomaDecisiones(ResDocIdentidad)
                objTomaDecisiones.DecidirEntreNumerosNIE()
                If ResDocIdentidad.NumeroDocumentoConfianza = 0 Then
                    Return False
                End If

            End If
        End If
        Return True
    End Function

    Private Sub DebugPrintDatos(strTitulo As String)

    End Sub

    Private Sub DebugPrintOCR(strTitulo As String)

    End Sub

    Private Function ValidarSegundos_DatosICAO() As Resultado
        Dim res As New Resultado
        res.Codigo = EResultado.Correcto

        ' The first failing check sets the code and returns. A weak document number gives 2, a
        ' missing or weak expiry or birth date gives 3, and missing or weak names give 4. The
        ' returned Resultado is always Correcto, so callers only read intCorregirDocTipoCorrecion.
        intCorregirDocTipoCorrecion = 0
        If ResDocIdentidad.NumeroDocumentoConfianza < 90 Then
            intCorregirDocTipoCorrecion = 2
            Return res
        End If
        If String.IsNullOrEmpty(ResDocIdentidad.FechaCaducidad) OrElse ResDocIdentidad.FechaCaducidadConfianza < 90 Then
            intCorregirDocTipoCorrecion = 3
            Return res
        End If
        ' The birth date uses <=, so a confidence of exactly 90 still gives code 3, while an
        ' expiry date at 90 passes the check above.
        If String.IsNullOrEmpty(ResDocIdentidad.FechaNacimiento) OrElse ResDocIdentidad.FechaNacimientoConfianza <= 90 Then
            intCorregirDocTipoCorrecion = 3
            Return res
        End If
        If String.IsNullOrEmpty(ResDocIdentidad.NombreApellidoPrimero) Then
            intCorregirDocTipoCorrecion = 4
            Return res
        End If
        If String.IsNullOrEmpty(ResDocIdentidad.NombrePropio) Then
            intCorregirDocTipoCorrecion = 4
            Return res
        End If
        ' The names fail together only when both confidences are below 50; one weak name on its
        ' own is accepted.
        If ResDocIdentidad.NombreApellidoPrimeroConfianza < 50 AndAlso ResDocIdentidad.NombrePropioConfianza < 50 Then
            intCorregirDocTipoCorrecion = 4
            Return res
        End If
        'Validacion Nombre Apellido
        If ResDocIdentidad.NombrePropio.Contains("IVI") AndAlso ResDocIdentidad.NombrePropioConfianza <= 50 Then
            intCorregirDocTipoCorrecion = 4
            Return res
        End If
        If ResDocIdentidad.NombreApellidoPrimero.Contains("IVI") AndAlso ResDocIdentidad.NombreApellidoPrimeroConfianza <= 50 Then
            intCorregirDocTipoCorrecion = 4
        End If
        Return res
    End Function

#End Region

#Region "Datos visual"

    ''' <summary>
    ''' Función para leer por OCR la "cara B" de un ePermisoResidencia
    ''' </summary>
    ''' <param name="ImageIDCaraB">Números de imagen en gestor de imagen GdPicture</param>
    ''' <returns>Instancia al tipo Resultado con los valores de la lectura</returns>
    Function Obtener_Datos_ePResidencia_CaraB_Datos(ByVal ImageIDCaraB As Integer) As Resultado
        ' Reads the printed data area above the ICAO zone. The first pass uses the K channel at a
        ' fixed contrast. Retries then depend on the correction code and on which fields are still
        ' empty or weak, and each retry merges through DecidirMejoresCamposDatos. Unlike the ICAO
        ' stage, an exception here becomes ErrorOCR carrying the exception message.
        Dim res As New Resultado
        res.Codigo = EResultado.Correcto
        intCorregirDocTipoCorrecion = 0
        Try
            If IsNothing(ImageIDCaraB) OrElse ImageIDCaraB = 0 Then
                res.Codigo = EResultado.ErrorImagen
                res.Texto = "No ha pasado ninguna imagen del reverso de un ePermisoResidencia, para ser leída por OCR en la función Obtener_Datos_ePResidencia_CaraB"
                Return res
            End If
            ImageOriginalColor = ImageIDCaraB
            ' Crops the data area. On failure the whole image is cloned and EsCompleta is set, as
            ' in the ICAO stage.
            res = ObtenerImagenAreaDatos()
            If res.Codigo <> EResultado.Correcto Then
                oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
                ImageRecortadaAreaICAO_O_Completa = oGdPictureImaging.CreateClonedGdPictureImage(ImageOriginalColor)
                EsCompleta = True
            End If
            res = ProcesarPrimeroDatos()
            oGdPictureImaging.ReleaseGdPictureImage(imageid3)
            ' Zeroing keeps BinarizarSegundoDatos from releasing the first-pass image again.
            imageid3 = 0
            If res.Codigo <> EResultado.Correcto Then
                oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
                Return res
            End If
            If intCorregirDocTipoCorrecion = 0 Then
                oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
                Return res
            End If
            If intCorregirDocTipoCorrecion = 11 Then
                res.Codigo = EResultado.ImagenVolteada
                oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
                Return res
            End If
            DebugPrintDatos("ePermisoResidencia Primera Lectura")
            ' Maps each correction code to the contrast for the retry. Negative values lower the
            ' contrast, and 0 binarizes without any contrast step. Case Is > 5 only receives
            ' values above 5 that are not listed earlier, since 11 has already returned. Example:
            ' code 3 (weak locality or province) retries at -20.
            Select Case intCorregirDocTipoCorrecion
                Case 1
                    ValorContraste = 40
                    ProcesarSegundoDatos()
                Case 2
                    ValorContraste = -15
                    ProcesarSegundoDatos()
                Case 4
                    ValorContraste = -18
                    ProcesarSegundoDatos()
                Case 3
                    ValorContraste = -20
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
                Case 10
                    ValorContraste = 80
                    ProcesarSegundoDatos()
                Case Is > 5
                    ValorContraste = -40
                    ProcesarSegundoDatos()

            End Select
            ' The retries below depend on fields rather than on the code. The code is set to 12 or
            ' 9 first because DecidirMejoresCamposDatos reads it. Code 12 lets the retry's address
            ' replace one that already has confidence 100, and code 9 closes one of the ways the
            ' birthplace can be taken. With neither birth province nor country code found, a pass
            ' at 125 runs.
            If String.IsNullOrEmpty(ResDocIdentidad.ProvinciaNacimiento) AndAlso String.IsNullOrEmpty(ResDocIdentidad.CodigoPais) Then
                intCorregirDocTipoCorrecion = 12
                ValorContraste = 125
                ProcesarSegundoDatos()
            End If

            ' A missing birth province, or one below 75, gets another pass at -10, even right
            ' after the pass at 125.
            If String.IsNullOrEmpty(ResDocIdentidad.ProvinciaNacimiento) OrElse ResDocIdentidad.ProvinciaNacimientoConfianza < 75 Then
                intCorregirDocTipoCorrecion = 12
                ValorContraste = -10
                ProcesarSegundoDatos()
            End If
            ' An empty locality always gets a pass at -45. A present locality is retried too when
            ' its confidence is 0 and the current code is 9 or it is not letters only. It is also
            ' retried when its confidence is 50 under code 3 and it ends in ÑI or is not letters
            ' only.
            If String.IsNullOrEmpty(ResDocIdentidad.Localidad) Then
                intCorregirDocTipoCorrecion = 9
                ValorContraste = -45
                ProcesarSegundoDatos()
            ElseIf (ResDocIdentidad.LocalidadConfianza = 0 AndAlso (intCorregirDocTipoCorrecion = 9 OrElse Not EsCadenaCorrectaSoloLetras(ResDocIdentidad.Localidad))) OrElse
                       (ResDocIdentidad.LocalidadConfianza = 50 AndAlso intCorregirDocTipoCorrecion = 3 AndAlso (ResDocIdentidad.Localidad.EndsWith("ÑI") OrElse Not EsCadenaCorrectaSoloLetras(ResDocIdentidad.Localidad))) Then
                intCorregirDocTipoCorrecion = 9
                ValorContraste = -45
                ProcesarSegundoDatos()
            End If
            If res.Codigo <> EResultado.Correcto Then
                oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
                oGdPictureImaging.ReleaseGdPictureImage(imageid3)
                Return res
            End If

            ' A document number below 85 confidence triggers one ICAO-style pass and one data
            ' pass, both at contrast 80. Both work on the data-area crop that
            ' ImageRecortadaAreaICAO_O_Completa holds at this point.
            If ResDocIdentidad.NumeroDocumentoConfianza < 85 Then
                ValorContraste = 80
                ProcesarSegundoICAO()
                ProcesarSegundoDatos()
                DebugPrintDatos("eDNI Tercera Lectura")
            End If

        Catch ex As Exception
            ' Exceptions are reported as ErrorOCR with the exception message, and the cleanup
            ' below still runs.
            res.Codigo = EResultado.ErrorOCR
            res.Texto = ex.Message
        End Try
        oGdPictureImaging.ResetROI()
        oGdPictureImaging.ReleaseGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
        oGdPictureImaging.ReleaseGdPictureImage(imageid3)
        Return res
    End Function

    ''' <summary>
    ''' Función que recorta el área de datos de la cara B de un ePermisoResidencia en el gestor de imagen GdPicture.
    ''' </summary>
    ''' <returns>Instancia al tipo Resultado con el estado del recorte</returns>
    Function ObtenerImagenAreaDatos() As Resultado
        Dim res As New Resultado
        res.Codigo = EResultado.Correcto
        ' The crop starts about a fifth of the way down, and its height is reduced by 2.9 times
        ' that offset. Example: for a height of 1000, nTop = Int(200) - 15 = 185 and nHeight =
        ' 1000 - 536.5 = 463.5, which becomes 464 when stored in the Integer field. The width
        ' margins match the ICAO crop.
        nTop = oGdPictureImaging.GetHeight(ImageOriginalColor)
        nTop = (Int(nTop / 5)) - 15
        nHeight = (oGdPictureImaging.GetHeight(ImageOriginalColor) - (nTop * 2.9))
        nLeft = 5
        nWidth = oGdPictureImaging.GetWidth(ImageOriginalColor) - 7
        ImageRecortadaAreaICAO_O_Completa = oGdPictureImaging.CreateClonedGdPictureImageArea(ImageOriginalColor, nLeft, nTop, nWidth, nHeight)
        If oGdPictureImaging.GetStat <> GdPictureStatus.OK Then
            res.Codigo = EResultado.ErrorImagen
            Return res
        End If
        Return res
    End Function



    Private Function ProcesarPrimeroDatos() As Resultado
        Dim res As New Resultado
        res.Codigo = EResultado.Correcto

        ' Follows the same binarize, OCR and validate sequence as the ICAO first pass, but with
        ' the data-area binarizer, OCR variant and validator.
        res = BinarizarPrimeroSegmentadoDatos()
        If res.Codigo <> EResultado.Correcto Then
            Return res
        End If
        If EsCompleta Then
            res = HacerOcrCompleto()
        Else
            res = HacerOcrSoloDatos()
        End If
        If res.Codigo <> EResultado.Correcto Then
            Return res
        End If
        res = ValidarPrimeroSegmentadoDatos()
        If res.Codigo <> EResultado.Correcto Then
            Return res
        Else
            Return res
        End If
    End Function

    Private Function BinarizarPrimeroSegmentadoDatos() As Resultado
        Dim res As New Resultado
        res.Codigo = EResultado.Correcto
        ' The working image is built from the crop's K channel and only gets a fixed -20 contrast
        ' and a deskew; this first pass has no black-and-white conversion.
        imageid3 = oGdPictureImaging.GetColorChannelFlagsK(ImageRecortadaAreaICAO_O_Completa)
        If oGdPictureImaging.GetStat <> GdPictureStatus.OK Then
            res.Codigo = EResultado.ErrorImagen
            Return res
        End If
        oGdPictureImaging.SetContrast(imageid3, -20)
        oGdPictureImaging.AutoDeskew(imageid3)
        Return res
    End Function

    Private Function ValidarPrimeroSegmentadoDatos() As Resultado
        Dim res As New Resultado
        res.Codigo = EResultado.Correcto
        ' No OCR output gives 5, a single line gives 1 and an upside-down reading gives 11, all
        ' before parsing. After parsing, a province confidence of exactly 72 marks code 8. Code 8
        ' becomes 9 when the OCR produced four lines or fewer; for example, four entries have an
        ' upper bound of 3.
        intCorregirDocTipoCorrecion = 0
        Dim objObtenerDatos As New Class_ePResidenciaObtenerDatos(ResDocIdentidad)
        If arrOCR Is Nothing Then
            intCorregirDocTipoCorrecion = 5
            Return res
        End If
        If arrOCR.Length = 1 Then
            intCorregirDocTipoCorrecion = 1
            Return res
        End If
        If ModArrayOCR.EstaVolteado180Grados(arrOCR) Then
            intCorregirDocTipoCorrecion = 11
            Return res
        End If
        res = objObtenerDatos.ObtenerSoloDatos_ePResidenciaB(arrOCR)
        If res.Codigo <> EResultado.Correcto Then
            Return res
        End If
        If ResDocIdentidad.ProvinciaConfianza = 72 Then intCorregirDocTipoCorrecion = 8
        If intCorregirDocTipoCorrecion = 8 AndAlso arrOCR.GetUpperBound(0) <= 3 Then
            intCorregirDocTipoCorrecion = 9
        End If
        Dim objTomaDecisiones As New Class_ExtranjTomaDecisiones(ResDocIdentidad)
        res = objTomaDecisiones.TomaDecisiones
        ' Codes 8 and 9 are kept for the caller. In every other case Validar_Datos replaces both
        ' the code and the decision result.
        If Not intCorregirDocTipoCorrecion = 8 AndAlso Not intCorregirDocTipoCorrecion = 9 Then res = Validar_Datos()
        Return res
    End Function

    Private Function Validar_Datos() As Resultado
        Dim res As New Resultado
        res.Codigo = EResultado.Correcto
        ' The code comes from the number of OCR lines first. Fewer than four lines gives 1, and
        ' exactly four gives 3 without a locality or 2 with one. With five or more lines, the
        ' first weak field in the ElseIf chain picks the code.
        intCorregirDocTipoCorrecion = 0
        If arrOCR.GetUpperBound(0) < 3 Then
            intCorregirDocTipoCorrecion = 1
            Return res
        ElseIf arrOCR.GetUpperBound(0) < 4 Then
            If String.IsNullOrEmpty(ResDocIdentidad.Localidad) Then
                intCorregirDocTipoCorrecion = 3
            Else
                intCorregirDocTipoCorrecion = 2
            End If

            Return res
        Else
            ' The chain runs in this order: a locality that is not letters only gives 4, a missing
            ' or weak locality or province gives 3, then the expedition date gives 5, the birth
            ' province 6 and the address 7. If every check passes, the code stays 0.
            If Not String.IsNullOrEmpty(ResDocIdentidad.Localidad) AndAlso Not EsCadenaCorrectaSoloLetras(ResDocIdentidad.Localidad) Then
                intCorregirDocTipoCorrecion = 4
            ElseIf String.IsNullOrEmpty(ResDocIdentidad.Localidad) OrElse ResDocIdentidad.LocalidadConfianza < 50 Then
                intCorregirDocTipoCorrecion = 3
            ElseIf String.IsNullOrEmpty(ResDocIdentidad.Provincia) OrElse ResDocIdentidad.ProvinciaConfianza < 90 Then
                intCorregirDocTipoCorrecion = 3
            ElseIf String.IsNullOrEmpty(ResDocIdentidad.FechaExpedicion) OrElse ResDocIdentidad.FechaExpedicionConfianza < 75 Then
                intCorregirDocTipoCorrecion = 5
            ElseIf String.IsNullOrEmpty(ResDocIdentidad.ProvinciaNacimiento) OrElse ResDocIdentidad.ProvinciaNacimientoConfianza < 90 Then
                intCorregirDocTipoCorrecion = 6
            ElseIf String.IsNullOrEmpty(ResDocIdentidad.Domicilio) OrElse ResDocIdentidad.DomicilioConfianza < 80 Then
                intCorregirDocTipoCorrecion = 7
            End If

            ' A code 4 together with a missing or weak province becomes 10, which the caller maps
            ' to contrast 80.
            If (String.IsNullOrEmpty(ResDocIdentidad.Provincia) OrElse ResDocIdentidad.ProvinciaConfianza < 90) AndAlso intCorregirDocTipoCorrecion = 4 Then
                intCorregirDocTipoCorrecion = 10
                Return res
            End If
            Return res
        End If

    End Function

    Private Function ProcesarSegundoDatos() As Resultado
        Dim res As New Resultado
        res.Codigo = EResultado.Correcto
        ' Retry pass for the data area. It needs at least three OCR lines; otherwise ErrorOCR is
        ' returned and nothing is merged. The full TomaDecisiones runs on the retry result before
        ' DecidirMejoresCamposDatos compares it with ResDocIdentidad.
        res = BinarizarSegundoDatos()
        If res.Codigo <> EResultado.Correcto Then
            Return res
        End If
        If EsCompleta Then
            res = HacerOcrCompleto()
        Else
            res = HacerOcrSoloDatos()
        End If
        If res.Codigo <> EResultado.Correcto Then
            Return res
        End If
        If IsNothing(arrOCR) OrElse arrOCR.Length < 3 Then
            res.Codigo = EResultado.ErrorOCR
            Return res
        End If
        SegundoDocIdentidad = New obmezaDocumentoIdentidad
        Dim objObtenerDatos As New Class_ePResidenciaObtenerDatos(SegundoDocIdentidad)
        res = objObtenerDatos.ObtenerSoloDatos_ePResidenciaB(arrOCR)
        Dim objTomaDecisiones As New Class_ExtranjTomaDecisiones(SegundoDocIdentidad)
        SegundoDocIdentidad.TipoDeDocumento = obmezaTipoDocumento.ePermisoResidencia
        res = objTomaDecisiones.TomaDecisiones
        DecidirMejoresCamposDatos()
        Return res
    End Function

    Private Function BinarizarSegundoDatos() As Resultado
        Dim res As New Resultado
        res.Codigo = EResultado.Correcto

        If imageid3 <> 0 Then oGdPictureImaging.ReleaseGdPictureImage(imageid3)
        imageid3 = oGdPictureImaging.CreateClonedGdPictureImage(ImageRecortadaAreaICAO_O_Completa)
        If oGdPictureImaging.GetStat <> GdPictureStatus.OK Then
            res.Codigo = EResultado.ErrorImagen
            Return res
        End If

        oGdPictureImaging.ResetROI()
        ' Contrast 0 (code 6) skips the contrast, stretch and dilation steps, and only binarizes
        ' and deskews.
        If Not ValorContraste = 0 Then
            oGdPictureImaging.SetContrast(imageid3, ValorContraste)
            oGdPictureImaging.FxBlackNWhite(imageid3, 1)
            oGdPictureImaging.FxStretchContrast(imageid3)
            oGdPictureImaging.AutoDeskew(imageid3)
            oGdPictureImaging.FxBitonalDilate4(imageid3)
        Else
            oGdPictureImaging.FxBlackNWhite(imageid3, 1)
            oGdPictureImaging.AutoDeskew(imageid3)
        End If

        Return res
    End Function

    Private Sub DecidirMejoresCamposDatos()
        ' lugar de nacimiento
        If ResDocIdentidad.LugarNacimiento <> SegundoDocIdentidad.LugarNacimiento Then
            If String.IsNullOrEmpty(ResDocIdentidad.LugarNacimiento) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.LugarNacimiento)) Then
                If String.IsNullOrEmpty(ResDocIdentidad.LugarNacimiento) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.LugarNacimiento) Then
                    ResDocIdentidad.LugarNacimiento = SegundoDocIdentidad.LugarNacimiento
                    ResDocIdentidad.LugarNacimientoConfianza = SegundoDocIdentidad.LugarNacimientoConfianza
                ElseIf ResDocIdentidad.LugarNacimientoConfianza <= SegundoDocIdentidad.LugarNacimientoConfianza OrElse (ResDocIdentidad.LugarNacimientoConfianza = 50 AndAlso SegundoDocIdentidad.LugarNacimientoConfianza = 45) Then
                    If (EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.LugarNacimiento)) Then
                        If Diccionarios.Provincias.ExisteClave(SegundoDocIdentidad.LugarNacimiento) AndAlso ResDocIdentidad.LugarNacimientoConfianza < 90 Then
                            ResDocIdentidad.LugarNacimiento = SegundoDocIdentidad.LugarNacimiento
                            ResDocIdentidad.LugarNacimientoConfianza = SegundoDocIdentidad.LugarNacimientoConfianza
                        ElseIf (intCorregirDocTipoCorrecion < 2 OrElse intCorregirDocTipoCorrecion = 7) AndAlso ResDocIdentidad.LugarNacimientoConfianza = 0 AndAlso ResDocIdentidad.LugarNacimientoConfianza = SegundoDocIdentidad.LugarNacimientoConfianza Then
                            SegundoDocIdentidad.LugarNacimiento = ResDocIdentidad.LugarNacimiento
                            SegundoDocIdentidad.LugarNacimientoConfianza = ResDocIdentidad.LugarNacimientoConfianza
                        ElseIf Not String.IsNullOrEmpty(SegundoDocIdentidad.LugarNacimiento) AndAlso EsCadenaSoloLetrasNombresValidos(SegundoDocIdentidad.LugarNacimiento) AndAlso Not intCorregirDocTipoCorrecion = 9 Then
                            ResDocIdentidad.LugarNacimiento = SegundoDocIdentidad.LugarNacimiento
                            ResDocIdentidad.LugarNacimientoConfianza = SegundoDocIdentidad.LugarNacimientoConfianza
                        End If

                    Else
                        SegundoDocIdentidad.LugarNacimiento = ResDocIdentidad.LugarNacimiento
                        SegundoDocIdentidad.LugarNacimientoConfianza = ResDocIdentidad.LugarNacimientoConfianza
                    End If
                Else
                    SegundoDocIdentidad.LugarNacimiento = ResDocIdentidad.LugarNacimiento
                    SegundoDocIdentidad.LugarNacimientoConfianza = ResDocIdentidad.LugarNacimientoConfianza
                End If
            Else
                SegundoDocIdentidad.LugarNacimiento = ResDocIdentidad.LugarNacimiento
                SegundoDocIdentidad.LugarNacimientoConfianza = ResDocIdentidad.LugarNacimientoConfianza
            End If
        Else
            SegundoDocIdentidad.LugarNacimiento = ResDocIdentidad.LugarNacimiento
            SegundoDocIdentidad.LugarNacimientoConfianza = ResDocIdentidad.LugarNacimientoConfianza
        End If

        ' Localidad
        If ResDocIdentidad.LocalidadConfianza < 95 Then
            ' A locality below 95 confidence is replaced when it is empty or the retry's is
            ' letters only, the two differ, and the retry's confidence is at least as high, so
            ' ties go to the retry.
            If String.IsNullOrEmpty(ResDocIdentidad.Localidad) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.Localidad) AndAlso EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.Localidad)) Then
                If ResDocIdentidad.Localidad <> SegundoDocIdentidad.Localidad Then
                    If ResDocIdentidad.LocalidadConfianza <= SegundoDocIdentidad.LocalidadConfianza Then
                        ResDocIdentidad.Localidad = SegundoDocIdentidad.Localidad
                        ResDocIdentidad.LocalidadConfianza = SegundoDocIdentidad.LocalidadConfianza
                    Else
                        SegundoDocIdentidad.Localidad = ResDocIdentidad.Localidad
                    End If
                Else
                    SegundoDocIdentidad.Localidad = ResDocIdentidad.Localidad
                End If
            Else
                SegundoDocIdentidad.Localidad = ResDocIdentidad.Localidad
            End If

        Else
            SegundoDocIdentidad.Localidad = ResDocIdentidad.Localidad
        End If

        ' Provincia
        If ResDocIdentidad.ProvinciaConfianza < 95 Then
            ' The province uses the same rule as the locality, without writing anything back into
            ' SegundoDocIdentidad.
            If String.IsNullOrEmpty(ResDocIdentidad.Provincia) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.Provincia) AndAlso EsCadenaCorrectaSoloLetras(SegundoDocIdentidad.Provincia)) Then
                If ResDocIdentidad.Provincia <> SegundoDocIdentidad.Provincia Then
                    If ResDocIdentidad.ProvinciaConfianza <= SegundoDocIdentidad.ProvinciaConfianza Then
                        ResDocIdentidad.Provincia = SegundoDocIdentidad.Provincia
                        ResDocIdentidad.ProvinciaConfianza = SegundoDocIdentidad.ProvinciaConfianza
                    End If
                End If
            End If
        End If

        ' Provincia de Nacimiento
        If ResDocIdentidad.ProvinciaNacimientoConfianza < 95 Then
            ' The birth province skips the letters-only check, and the EsUnPais flag is copied
            ' with it so the two stay in step.
            If String.IsNullOrEmpty(ResDocIdentidad.ProvinciaNacimiento) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.ProvinciaNacimiento)) Then
                If ResDocIdentidad.ProvinciaNacimiento <> SegundoDocIdentidad.ProvinciaNacimiento Then
                    If ResDocIdentidad.ProvinciaNacimientoConfianza <= SegundoDocIdentidad.ProvinciaNacimientoConfianza Then
                        ResDocIdentidad.ProvinciaNacimiento = SegundoDocIdentidad.ProvinciaNacimiento
                        ResDocIdentidad.ProvinciaNacimientoConfianza = SegundoDocIdentidad.ProvinciaNacimientoConfianza
                        ResDocIdentidad.ProvinciaNacimientoEsUnPais = SegundoDocIdentidad.ProvinciaNacimientoEsUnPais
                    End If
                End If
            End If
        End If


        ' Domicilio

        If String.IsNullOrEmpty(ResDocIdentidad.Domicilio) OrElse (ResDocIdentidad.Domicilio <> SegundoDocIdentidad.Domicilio AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.Domicilio) AndAlso Not EsCadenaSoloLetrasConSeparadorPadres(SegundoDocIdentidad.Domicilio)) Then
            If String.IsNullOrEmpty(ResDocIdentidad.Domicilio) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.Domicilio) Then
                ResDocIdentidad.Domicilio = SegundoDocIdentidad.Domicilio
                ResDocIdentidad.DomicilioConfianza = SegundoDocIdentidad.DomicilioConfianza
            ElseIf (ResDocIdentidad.DomicilioConfianza <= SegundoDocIdentidad.DomicilioConfianza OrElse (ResDocIdentidad.Domicilio.Length < 5 AndAlso SegundoDocIdentidad.Domicilio.Length > 5)) AndAlso ResDocIdentidad.DomicilioConfianza < 100 AndAlso intCorregirDocTipoCorrecion <> 6 Then
                ResDocIdentidad.Domicilio = SegundoDocIdentidad.Domicilio
                ResDocIdentidad.DomicilioConfianza = SegundoDocIdentidad.DomicilioConfianza
            ElseIf ResDocIdentidad.DomicilioConfianza = SegundoDocIdentidad.DomicilioConfianza AndAlso ResDocIdentidad.DomicilioConfianza = 100 AndAlso intCorregirDocTipoCorrecion = 12 Then
                ResDocIdentidad.Domicilio = SegundoDocIdentidad.Domicilio
                ResDocIdentidad.DomicilioConfianza = SegundoDocIdentidad.DomicilioConfianza
            End If
        End If
        ' Apart from the block above, a strictly higher retry confidence always wins when the
        ' retry's address is non-empty.
        If ResDocIdentidad.DomicilioConfianza < SegundoDocIdentidad.DomicilioConfianza AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.Domicilio) Then
            ResDocIdentidad.Domicilio = SegundoDocIdentidad.Domicilio
            ResDocIdentidad.DomicilioConfianza = SegundoDocIdentidad.DomicilioConfianza
        End If
        ' When the current address ends with the side A country code, the second read replaces it
        ' whatever the confidences. This needs both addresses and both reads'
        ' CodigoPaisCaraA to be non-empty.
        If Not String.IsNullOrEmpty(ResDocIdentidad.Domicilio) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.Domicilio) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.CodigoPaisCaraA) AndAlso Not String.IsNullOrEmpty(ResDocIdentidad.CodigoPaisCaraA) AndAlso ResDocIdentidad.Domicilio.EndsWith(ResDocIdentidad.CodigoPaisCaraA) Then
            ResDocIdentidad.Domicilio = SegundoDocIdentidad.Domicilio
            ResDocIdentidad.DomicilioConfianza = SegundoDocIdentidad.DomicilioConfianza
        End If

        ' Fecha de Expedicion
        If (ResDocIdentidad.FechaExpedicionConfianza < SegundoDocIdentidad.FechaExpedicionConfianza OrElse (ResDocIdentidad.FechaExpedicionConfianza = SegundoDocIdentidad.FechaExpedicionConfianza AndAlso (intCorregirDocTipoCorrecion = 5))) AndAlso ((ResDocIdentidad.FechaExpedicion <> SegundoDocIdentidad.FechaExpedicion) AndAlso (String.IsNullOrEmpty(ResDocIdentidad.FechaExpedicion) OrElse (Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaExpedicion) AndAlso IsDate(DarFormatoFeccha(SegundoDocIdentidad.FechaExpedicion, True))))) OrElse (String.IsNullOrEmpty(ResDocIdentidad.FechaExpedicion) AndAlso Not String.IsNullOrEmpty(SegundoDocIdentidad.FechaExpedicion)) Then
            ResDocIdentidad.FechaExpedicion = SegundoDocIdentidad.FechaExpedicion
            ResDocIdentidad.FechaExpedicionConfianza = SegundoDocIdentidad.FechaExpedicionConfianza
        End If

    End Sub

#End Region

End Class
